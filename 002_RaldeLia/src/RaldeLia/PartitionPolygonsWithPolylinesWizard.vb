' A wizard form that collects a first layer, a second layer and an output class, runs the
' polygon-partitioning operation of WGTEGeneralFR on them, and reports the outcome. The
' constructor fills cmbLay from one layer filter. Picking an entry refills cmbLay1 from a second
' filter and reveals the remaining controls. The output button stores the chosen class in objRes1.
' ControlFinishStatus enables Finish only when all three inputs are present, and FinishClick then
' reads objRes1, runs the tool, writes the protocol, shows a result dialog and closes the wizard.
Option Strict Off
Option Explicit On

Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Carto
Imports etgw_100_92

Namespace RaldeLia
Public Class PartitionPolygonsWithPolylinesWizard
    ''' <summary>
    ''' Output class chosen in the ArcMap output dialog; FinishClick reads its name, path and
    ''' replace flag and relies on it having been set through cmdResultShape.
    ''' </summary>
    Dim objRes1 As FullFeatureClassName
    Dim objETGeneralFR As WGTEGeneralFR
    Public Sub New()
        System.Windows.Forms.Application.DoEvents()
        InitializeComponent()
        Dim i As Integer
        Dim rep As Collection
        rep = New Collection
        rep = LayerModule.ET_ReadLayerToCollection("LAYER_FILTER_1")
        ' A Nothing result and an empty collection both show the same message and end construction
        ' early, so cmbLay stays empty and objETGeneralFR is never created.
        If rep Is Nothing Then
            Dim MsgValue As MsgBoxResult
            MsgValue = MsgBox("There is no polygon or polyline layer within the map!", MsgBoxStyle.OkOnly, "Error")
            Me.Close()
            Exit Sub
        End If
        If rep.Count = 0 Then
            Dim MsgValueEmpty As MsgBoxResult
            MsgValueEmpty = MsgBox("There is no polygon or polyline layer within the map!", MsgBoxStyle.OkOnly, "Error")
            Me.Close()
            Exit Sub
        End If
        ' VB Collection indexes start at 1, so the loop runs from 1 to Count inclusive.
        For i = 1 To rep.Count
            Me.cmbLay.Items.Add(rep.Item(i))
        Next i
        ' Created only after the layer check passes; FinishClick calls the partition run through
        ' this instance.
        Me.objETGeneralFR = New WGTEGeneralFR

        WizardPage1.HelpText = "LABEL_MSG_Helper01"
    End Sub
    Private Sub PartitionPolygonsWithPolylinesWizard_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Dim KeyCode As System.Windows.Forms.Keys = e.KeyCode
        Select Case KeyCode
            ' F1 opens the same help topic as the wizard's help button.
            Case System.Windows.Forms.Keys.F1 : Call HelpModule.ET_ShowHTMLHelp(Me.Handle.ToInt32, "HELP_PartitionPolygonsWithPolylines")
        End Select
    End Sub
    Private Sub WizardHelpClick() Handles Wizard1.HelpClick
        Call HelpModule.ET_ShowHTMLHelp(Me.Handle.ToInt32, "HELP_PartitionPolygonsWithPolylines")
    End Sub
    Private Sub CancelClick() Handles Wizard1.CancelClick
        Dim MsgValue As MsgBoxResult
        MsgValue = MsgBox("Do you really want to cancel this wizard?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Cancel")
        If (MsgValue = MsgBoxResult.Yes) Then
            Me.Close()
        End If
    End Sub
    Private Sub MoveNext(ByVal currentPage As NorlaTro.WizardPage) Handles Wizard1.OnMoveNext
    End Sub
    Private Sub FinishClick() Handles Wizard1.FinishClick
        Dim blnOK As Boolean
        Dim pApp As IApplication
        Dim pMxDoc As IMxDocument
        Dim pMap As IMap
        Dim strMessage As String
        Dim strFunctionLabel As String
        Dim rep As FullFeatureClassName
        Dim rep1 As String
        Dim rep2 As String
        Dim strResultClass As String
        Dim objRelease As Object

        pApp = GeneralModule.ArcMapApplication
        pMxDoc = pApp.Document
        pMap = pMxDoc.FocusMap()

        rep1 = Me.Text
        rep2 = Me.cmbLay.Text
        rep = Me.objRes1
        strResultClass = rep.fullName

        ' When the chosen class is to replace an existing one, it must already exist at its
        ' location; otherwise the wizard shows a red message, clears the result box and does not
        ' run the tool.
        If rep.classReplace = True Then
            If Not GeneralModule.ET_CheckFeatureClassExist(rep.locationPath, rep.baseName, rep.locationCategory) Then
                CType(Me.Wizard1, NorlaTro.Wizard).labDescription.Text = "The class " & rep.fullName & " could not be created."
                CType(Me.Wizard1, NorlaTro.Wizard).labDescription.ForeColor = System.Drawing.Color.Red
                Me.txtResult.Text = ""
                Exit Sub
            End If
        End If
        Dim rep12 As String

        rep12 = cmbLay1.Text
        ' strMessage starts empty so that, after a failed run, the code can tell whether any error
        ' text was provided and fall back to a generic message if not.
        strMessage = String.Empty
        strFunctionLabel = "Partitions polygons of layer 2 with polyline layer. The result will be written to layer 2."
        Call ProtocolModule.ET_WriteProtocol("Partitions polygons of layer 2 with polyline layer:", rep1, True)
        ' rep2 is the first layer's name and rep12 the second's; the returned flag selects the
        ' success or abort branch below, and each branch ends the protocol entry with a separator
        ' line.
        blnOK = Me.objETGeneralFR.ET_PartitionWithPolylineRun(rep2, rep12, strResultClass, strFunctionLabel, pMap, strMessage)
        Dim rep11 As FormGeneralFR = New FormGeneralFR
        rep11.Text = rep1
        If blnOK Then
            rep11.lisInfo.Text = "Tool has been successfully finished"
            Call ProtocolModule.ET_WriteProtocol("Tool has been successfully finished", rep1, True)
            Call ProtocolModule.ET_WriteProtocol("**************************************************", "", False)
        Else
            If strMessage = String.Empty Then
                rep11.lisInfo.Text = "Tool has been aborted, because an unknown error occured."
            Else
                rep11.lisInfo.Text = strMessage
            End If
            Call ProtocolModule.ET_WriteProtocol("Tool has been aborted", rep1, True)
            Call ProtocolModule.ET_WriteProtocol("**************************************************", "", False)
        End If

        ' The result dialog opens at the wizard's top-left corner instead of a default position.
        rep11.StartPosition = FormStartPosition.Manual
        rep11.Left = Me.Left
        rep11.Top = Me.Top
        Call rep11.ShowDialog()
        rep11.Dispose()
        Call Me.Close()
        ' After the wizard closes, the document and map COM references obtained at the start are
        ' released.
        objRelease = pMxDoc
        Call ToolsModule.ET_ReleaseComObject(objRelease)
        objRelease = pMap
        Call ToolsModule.ET_ReleaseComObject(objRelease)
    End Sub
    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged
        Dim iOutLayer As Integer
        Dim rep As Collection
        Dim i As Integer

        ' Clearing first keeps entries from an earlier choice out of the list. Names equal to the
        ' first choice are skipped, so the same layer cannot be picked twice: if the filter
        ' returns A, B and C and A is chosen, cmbLay1 holds only B and C.
        Me.cmbLay1.Items.Clear()
        Me.cmbLay1.Text = String.Empty
        rep = New Collection
        rep = LayerModule.ET_ReadLayerToCollection("LAYER_FILTER_2")

        If Not rep Is Nothing Then
            For i = 1 To rep.Count
                If Me.cmbLay.Text <> rep.Item(i).ToString Then
                    iOutLayer = Me.cmbLay1.Items.Add(rep.Item(i))
                End If
            Next i
        End If
        ' These controls stay hidden until a first layer is chosen.
        Me.labS1.Visible = True
        Me.cmbLay1.Visible = True
        Me.labS2.Visible = True
        Me.txtResult.Visible = True
        Me.cmdResultShape.Visible = True
        Call ControlFinishStatus()
    End Sub
    Private Sub cmdResultShape_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdResultShape.Click
        Dim iSelIndex As Integer
        iSelIndex = Me.cmbLay.SelectedIndex
        ' An output class can only be requested after a first layer has been chosen.
        If iSelIndex < 0 Then
            Dim MsgValue As MsgBoxResult
            MsgValue = MsgBox("Please choose a layer for you output class!", MsgBoxStyle.OkOnly, "Information")
            Exit Sub
        End If

        ' A cancelled dialog clears the result text, which keeps Finish disabled.
        If GeneralModule.ET_OpenArcMapOutputDialog("Please specify the result class", objRes1, Me) Then
            Me.txtResult.Text = objRes1.fullName
        Else : Me.txtResult.Text = String.Empty
        End If


        Call ControlFinishStatus()
    End Sub
    Private Sub txtResult_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs)
        Dim KeyChar As Char
        Dim rep As System.Windows.Forms.TextBox = eventSender
        KeyChar = eventArgs.KeyChar
        ' Setting Handled to True suppresses the typed character, so the helper's result decides
        ' which keys reach the box.
        eventArgs.Handled = ToolsModule.ET_CheckKeyAsciiForClasses(rep, KeyChar, False)
    End Sub
    ''' <summary>
    ''' The checks run in order and the first missing input disables Finish, so it is enabled only
    ''' when both layers are selected and an output class name is present.
    ''' </summary>
    Private Sub ControlFinishStatus()
        Dim iSelIndex As Integer

        iSelIndex = Me.cmbLay.SelectedIndex
        If iSelIndex < 0 Then
            Me.Wizard1.CurrentPage.FinishEnabled = False
            Exit Sub
        End If

        iSelIndex = Me.cmbLay1.SelectedIndex
        If iSelIndex < 0 Then
            Me.Wizard1.CurrentPage.FinishEnabled = False
            Exit Sub
        End If

        If Me.txtResult.Text = String.Empty Then
            Me.Wizard1.CurrentPage.FinishEnabled = False
            Exit Sub
        End If

        Me.Wizard1.CurrentPage.FinishEnabled = True
    End Sub
End Class
End Namespace
