' Wizard form that takes an input layer and an output location from the user and passes them to
' m_WGTEGeneralFR.ET_MultiPointZMToPointRun, then reports the outcome. The constructor fills
' cmbLay. Choosing a layer reveals the output controls. The output button fills newSaveLayerProp
' through SaveKO. enableFinish turns Finish on only when both a layer and an output path are set.
' Finish checks for overwrite conflicts, runs the call, logs the result, shows a modal report and
' closes the wizard.
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Framework
Imports System.Windows.Forms
Imports ESRI.ArcGIS.Geodatabase
Imports System.Drawing
Imports System.Runtime.InteropServices.Marshal

Namespace RaldeLia
Public Class MultipointToPointWizard
    ''' <summary>
    ''' Output settings read by Finish (fullName, classReplace, locationPath, baseName,
    ''' locationCategory); SaveKO receives it when the user picks the output.
    ''' </summary>
    Private newSaveLayerProp As clsSaveLayerProp
    Private m_WGTEGeneralFR As etgw_100_92.WGTEGeneralFR
    Sub New()

        System.Windows.Forms.Application.DoEvents()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()


        ' Add any initialization after the InitializeComponent() call.

        Dim pEnumLayer As New Collection
        Dim intCount As Integer
        ' A Nothing result and an empty collection get the same handling: a message, then Close
        ' and an early exit, so m_WGTEGeneralFR and the help text are left unset.
        pEnumLayer = List("LAYER;MATCHTYPE:BASIC;GEOMETRY:POINT;POLYLINE;POLYGON")
        If pEnumLayer Is Nothing Then
            Dim result As MsgBoxResult = MsgBox("At least one layer into the map is needed", vbOKOnly, Me.Text)
            Me.Close()
            Exit Sub
        End If
        If pEnumLayer.Count = 0 Then
            Dim result As MsgBoxResult = MsgBox("At least one layer into the map is needed", vbOKOnly, Me.Text)
            Me.Close()
            Exit Sub
        End If
        ' VB Collection indexing starts at 1, so the loop runs from 1 to Count.
        For intCount = 1 To pEnumLayer.Count
            cmbLay.Items.Add(pEnumLayer(intCount))
        Next
        m_WGTEGeneralFR = New etgw_100_92.WGTEGeneralFR

        Me.WizardPage1.HelpText = "MultiPointToPoint.htm"
    End Sub
    Private Sub MultipointToPointWizard_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Select Case e.KeyCode
            Case Keys.F1
                ' F1 and the wizard's Help button open the same help topic.
                ShowHelp(Me.Handle.ToInt32, Me.Wizard1.HelpText)
        End Select
    End Sub

    Private Sub Wizard1_Help() Handles Wizard1.HelpClick
        ShowHelp(Me.Handle.ToInt32, Me.Wizard1.HelpText)
    End Sub

    Private Sub Wizard1_Cancel() Handles Wizard1.CancelClick
        ' The wizard closes only on Yes; No leaves it open with its current entries.
        Dim result As MsgBoxResult = MsgBox("Are you sure to close the wizard ?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, Me.Text)
        If result = MsgBoxResult.Yes Then
            Me.Close()
            Exit Sub
        End If
    End Sub

    Private Sub Wizard1_MoveNext(ByVal NewPage As NorlaTro.WizardPage) Handles Wizard1.OnMoveNext

    End Sub
    Private Sub Wizard1_Finish() Handles Wizard1.FinishClick
        Dim pApp As IApplication
        Dim pDoc As IMxDocument
        Dim pMxDoc As IMxDocument
        Dim pMap As IMap
        Dim strWindowTitle As String
        Dim strlayer As String
        Dim strResultShape As String
        Dim strReturnMessage As String
        Dim strInfoMessage As String
        Dim blnRetStatus As Boolean
        Dim frmReport As ReportForm
        Dim strDummy As String

        pApp = m_application
        pMxDoc = pApp.Document
        pMap = pMxDoc.FocusMap

        strWindowTitle = Me.Text
        strlayer = cmbLay.Text
        strResultShape = newSaveLayerProp.fullName

        'Check the overwrite conditions
        If newSaveLayerProp.classReplace Then
            ' When replacing, the run is refused if the target is already loaded as a layer or as
            ' an item. A red notice appears and txtResult is cleared, so the user has to pick the
            ' output again.
            If isLayerAlreadyLoaded(newSaveLayerProp.locationPath, newSaveLayerProp.baseName) Or isItemAlreadyLoaded(newSaveLayerProp.locationPath, newSaveLayerProp.baseName, newSaveLayerProp.locationCategory) Then

                Me.Wizard1.labDescription.Text = "The file " + newSaveLayerProp.fullName + " is already opened into ArcGIS. Please close it and then retry to run it"
                Me.Wizard1.labDescription.ForeColor = Color.Red
                txtResult.Text = ""
                Exit Sub
            End If

        End If

        'Define the info message   
        strInfoMessage = String.Empty
        ' The return message is preset to C_FALSE_FR and the info message to empty. A failed run
        ' that writes no info message therefore still shows C_FALSE_FR in the report.
        strReturnMessage = C_FALSE_FR
        AddMessageToLogFile(strWindowTitle, True)

        blnRetStatus = m_WGTEGeneralFR.ET_MultiPointZMToPointRun(strlayer, strResultShape, "", strReturnMessage, pMap, strInfoMessage)

        'Display report form
        frmReport = New ReportForm
        frmReport.Text = strWindowTitle

        If blnRetStatus = True Then
            frmReport.txtReturnMessage.Text = C_TRUE_FR

            AddMessageToLogFile(C_INFO_RESULT, strWindowTitle, True)
            AddMessageToLogFile(C_INFO_MESSAGE, strInfoMessage, False)

        Else
            ' On failure the report prefers the tool's info message and falls back to C_FALSE_FR
            ' only when it is empty.
            If strInfoMessage = String.Empty Then
                frmReport.txtReturnMessage.Text = C_FALSE_FR
            Else
                frmReport.txtReturnMessage.Text = strInfoMessage
            End If


            AddMessageToLogFile(C_ERROR_RESULT, strWindowTitle, True)
            AddMessageToLogFile(C_ERROR_MESSAGE, strInfoMessage, False)

        End If

        ' Manual start position puts the report at the wizard's top-left corner.
        frmReport.StartPosition = FormStartPosition.Manual
        frmReport.Left = Me.Left
        frmReport.Top = Me.Top

        ' ShowDialog blocks, so the wizard closes and releases pMxDoc and pMap only after the
        ' report is dismissed.
        Dim res As Windows.Forms.DialogResult = frmReport.ShowDialog
        frmReport.Dispose()
        Me.Close()
        ReleaseObject(pMxDoc)
        ReleaseObject(pMap)
    End Sub

    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged
        labS1.Visible = True
        txtResult.Visible = True
        cmdResultShape.Visible = True
        enableFinish()
    End Sub

    Private Sub cmdResultShape_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdResultShape.Click
        ' The save dialog opens only once a layer is chosen; otherwise the user is asked to pick
        ' one first.
        Dim slctIndex As Integer = cmbLay.SelectedIndex
        If slctIndex >= 0 Then
            If SaveKO(C_DATASET_DATABASE_FR, newSaveLayerProp, Me) Then
                Me.txtResult.Text = newSaveLayerProp.fullName
            Else
                Me.txtResult.Text = String.Empty
            End If
            enableFinish()
        Else
            MsgBox("Please choose an input layer", vbOKOnly, C_TITLE_MESSAGE_BOX)
        End If
    End Sub
    ''' <summary>
    ''' Finish is enabled only when a layer is selected and txtResult is non-empty. For example,
    ''' index 0 with an empty path leaves Finish disabled.
    ''' </summary>
    Private Sub enableFinish()
        If cmbLay.SelectedIndex < 0 Then
            Me.Wizard1.CurrentPage.FinishEnabled = False
            Return
        End If

        Select Case Me.txtResult.Text
            Case String.Empty
                Me.Wizard1.CurrentPage.FinishEnabled = False
                Return
        End Select
        Me.Wizard1.CurrentPage.FinishEnabled = True
    End Sub

End Class
End Namespace
