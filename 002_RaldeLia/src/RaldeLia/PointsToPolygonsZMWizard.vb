' Runs a two-page wizard that builds 3D polygons from a point layer that is already on the map.
' The constructor fills the layer list. Picking a layer fills the field lists. The Next and Finish
' buttons are enabled only while the choices on their page are complete. On Finish, the choices
' are collected into plain strings and flags and handed to one call on theEntry, whose outcome is
' written to the log and shown in a progress dialog before the wizard closes.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Windows.Forms
Imports RaldeLia.TorvaRiaWizDataLib
Imports RaldeLia.E00Lib
Imports RaldeLia.ET_ArcMap
Imports RaldeLia.ET_ArcCatalog
Imports RaldeLia.LanguageClass
Imports RaldeLia.modGeneral
Namespace RaldeLia
Public Class PointsToPolygonsZMWizard


    ''' <summary>
    ''' Holds the output feature class that the user picks with cmdResultShape. FinishClick reads
    ''' its fullName, classReplace and location parts, so Finish relies on the output button having
    ''' succeeded first.
    ''' </summary>
    Private WizNewFeatClass As uBrowseDataset
    Private m_outPutFeaturePath As uBrowseDataset
    Private lhWizName As String
    ''' <summary>
    ''' The engine object that does the conversion. It is created in the constructor only after the
    ''' layer list has been filled.
    ''' </summary>
    Private theEntry As etgw_100_92.WGTEGeneralFR


    Public Sub New()
        MyBase.New()
        System.Windows.Forms.Application.DoEvents()
        InitializeComponent()
        'Check input Data
        '************************************************************************************
        Dim theColNames As New Collection
        Dim retval As Integer
        Dim i As Integer, TheStr As String

        ' Asks for the names of the layers that match this help string. If the result is Nothing
        ' or an empty collection, the user is told the inputs are missing and the form is closed.
        TheStr = glbHelpString(15813) 'Points 3D
        theColNames = pColNames(TheStr)

        If theColNames Is Nothing Then
            MsgBox(glbHelpString(109534), MsgBoxStyle.OkOnly, glbHelpString(109593)) 'Not all required feature classes are available in the Table of Contents
            Me.Close()
            Exit Sub
        End If

        If theColNames.Count = 0 Then
            MsgBox(glbHelpString(109534), MsgBoxStyle.OkOnly, glbHelpString(109593)) 'Not all required feature classes are available in the Table of Contents
            Me.Close()
            Exit Sub
        End If

        ' Collection indexes start at 1, so the loop runs from 1 to Count inclusive.
        For i = 1 To theColNames.Count
            retval = cmbLay.Items.Add(theColNames.Item(i))
        Next i
        theEntry = New etgw_100_92.WGTEGeneralFRClass()

        Me.WizardPage1.HelpText = glbHelpString(122947)
        Me.WizardPage2.HelpText = Me.WizardPage1.HelpText
    End Sub

    ''' <summary>
    ''' F1 opens the same help topic as the wizard's Help button, so both routes lead to one page.
    ''' </summary>
    Private Sub PointsToPolygonsZMWizard_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Dim KeyCode As System.Windows.Forms.Keys = eventArgs.KeyCode

        Select Case KeyCode
            Case System.Windows.Forms.Keys.F1
                ShowHTMLHelpTopic(Me.Handle.ToInt32, "165_Points_To_Polygons_3D_wizard.htm")
        End Select
    End Sub


    Private Sub PointsToPolygonsZMWizard_HelpClick() Handles Wizard1.HelpClick
        ShowHTMLHelpTopic(Me.Handle.ToInt32, "165_Points_To_Polygons_3D_wizard.htm")
    End Sub


    ''' <summary>
    ''' Closes only on an explicit Yes. A No does nothing, and the wizard stays open with its state
    ''' unchanged.
    ''' </summary>
    Private Sub PointsToPolygonsZMWizard_CancelClick() Handles Wizard1.CancelClick
        Dim Msg As MsgBoxResult
        Msg = MsgBox(glbHelpString(109046), MsgBoxStyle.Question Or MsgBoxStyle.YesNo, glbHelpString(109131)) 'Are you really sure you want to cancel the action? // Cancel
        Select Case Msg
            Case MsgBoxResult.Yes
                Me.Close()
            Case MsgBoxResult.No

        End Select
    End Sub

    ''' <summary>
    ''' Re-checks the Finish rules when the reported page is WizardPage2, so Finish reflects the
    ''' field choices already made on that page.
    ''' </summary>
    Private Sub PointsToPolygonsZMWizard_MoveNext(ByVal CurrentPage As NorlaTro.WizardPage) Handles Wizard1.OnMoveNext
        If CurrentPage Is WizardPage2 Then
            Call setFinishButton()
        End If

    End Sub

    Private Sub PointsToPolygonsZMWizard_FinishClick() Handles Wizard1.FinishClick
        Dim Found As Boolean
        Dim OuterProgress As frmOuterProgress
        Dim lhSourceMap As ESRI.ArcGIS.Carto.IMap
        Dim m_Application As ESRI.ArcGIS.Framework.IApplication
        Dim pMxDoc As ESRI.ArcGIS.ArcMapUI.IMxDocument
        m_Application = RaldeLia.modGeneral.m_Application
        pMxDoc = m_Application.Document
        lhSourceMap = pMxDoc.FocusMap
        Dim WizName As String = Me.Text
        Dim inPoints As String, outPolynSName As String, lnPtIdentifFName As String, addObserOrd As Boolean, observOrdFName As String
        Dim addLnkFName As String, FuncStr As String, Ort As String

        inPoints = Me.cmbLay.Text
        outPolynSName = WizNewFeatClass.fullName

        ' When the user chose to replace an existing class, the target must pass
        ' pCheckNewFeatureClass first. On failure the message is shown in red, the output path is
        ' cleared and the routine returns, leaving the wizard open so another target can be
        ' chosen.
        If WizNewFeatClass.classReplace Then
            If Not pCheckNewFeatureClass(WizNewFeatClass.locationPath, WizNewFeatClass.baseName, WizNewFeatClass.locationCategory) Then
                Me.Wizard1.labDescription.Text = glbHelpString(110463) + WizNewFeatClass.fullName + glbHelpString(110498)
                Me.Wizard1.labDescription.ForeColor = Color.Red
                Me.txtResult.Text = ""
                Exit Sub
            End If
        End If

        lnPtIdentifFName = Me.cmbID.Text


        ' Builds the Z/M label and the field spec from the two checkboxes. For example, with both
        ' checked and fields ELEV and MEAS, m_Zfld becomes "ELEV/MEAS". setNextButton blocks Next
        ' unless at least one box is checked, so the all-empty case should not reach the run.
        Dim m_Zfld As String = "", Zval As String = ""
        If chkZ.Checked And chkM.Checked Then
            Zval = glbHelpString(70634) 'Z/M
            m_Zfld = Me.cmbZ.Text & "/" & Me.cmbM.Text
        ElseIf chkZ.Checked Then
            Zval = glbHelpString(43099) 'Z
            m_Zfld = Me.cmbZ.Text
        ElseIf chkM.Checked Then
            Zval = glbHelpString(70444) 'M
            m_Zfld = Me.cmbM.Text
        End If

        ' addObserOrd stays at its default of False when the order box is unchecked, and the field
        ' name is then empty.
        If Me.chkOrder.Checked Then
            addObserOrd = True
            observOrdFName = Me.cmbOrder.Text
        Else
            observOrdFName = ""
        End If

        If chkLink.Checked Then
            addLnkFName = Me.cmbLink.Text
        Else
            addLnkFName = ""
        End If


        ' Ort starts empty and is passed to the run call. If it is still empty after a successful
        ' run, a generic success text is shown instead of it.
        Ort = String.Empty

        FuncStr = glbHelpString(109163) 'Points To Polygons 3D |Error Messages

        Call LogFileAddContent(glbHelpString(109206), WizName, True)

        ' The single call that does the work. Its Boolean result decides which message and log
        ' lines follow.
        Found = theEntry.ET_PointToPolylineZMRun(inPoints, outPolynSName, lnPtIdentifFName, addObserOrd, observOrdFName, glbHelpString(7513), FuncStr, m_Zfld, Zval, addLnkFName, lhSourceMap, Ort)

        OuterProgress = New frmOuterProgress
        OuterProgress.Text = WizName
        If Not Found Then
            OuterProgress.labAction.Text = glbHelpString(53674) 'The wizard operation failed.
            Call LogFileAddContent(glbHelpString(109219), WizName, True)    'The operation <op name> 
            Call LogFileAddContent(glbHelpString(109238), "", False)
        Else
            If Ort = System.String.Empty Then
                OuterProgress.labAction.Text = glbHelpString(109329) 'All input feature classes saved
            Else
                OuterProgress.labAction.Text = Ort
            End If
            Call LogFileAddContent(glbHelpString(109519), WizName, True)
            Call LogFileAddContent(glbHelpString(109238), "", False)
        End If

        ' The result dialog opens at the wizard's own screen position and is modal. The wizard
        ' closes only after the user dismisses it.
        OuterProgress.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        OuterProgress.Left = Me.Left
        OuterProgress.Top = Me.Top
        OuterProgress.ShowDialog()
        OuterProgress.Dispose()
        Me.Close()
        ' The map document and map are released only after the form has closed, at the end of the
        ' Finish path.
        ReleaseComObject(pMxDoc)
        ReleaseComObject(lhSourceMap)

    End Sub

    ''' <summary>
    ''' Choosing a layer reveals the output and Z/M controls, refills every field list from that
    ''' layer, and then re-checks Next.
    ''' </summary>
    Private Sub cmbLay_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbLay.SelectedIndexChanged

        labS1.Visible = True
        txtResult.Visible = True
        cmdResultShape.Visible = True
        chkZ.Visible = True
        chkM.Visible = True
        Call Populate_ChkCmbBox_With_Field_Names(cmbLay.Text)
        setNextButton()
    End Sub

    Private Sub cmdResultShape_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdResultShape.Click
        Dim theResult As Boolean
        ' An output class cannot be set before an input layer is chosen, so the user is warned and
        ' nothing changes.
        If Me.cmbLay.SelectedIndex < 0 Then
            MsgBox(glbHelpString(110688), MsgBoxStyle.OkOnly, glbHelpString(214))
            Exit Sub
        End If
        ' If pSetResultFC returns False, the path box is emptied, which also keeps Next disabled.
        theResult = pSetResultFC(glbHelpString(110739), WizNewFeatClass, Me)
        If theResult = True Then
            'Set the textbox equal to the text of the path.
            Me.txtResult.Text = WizNewFeatClass.fullName
        Else
            Me.txtResult.Text = System.String.Empty
        End If

        setNextButton()
    End Sub


    ''' <summary>
    ''' Next is enabled only when all of these hold: a layer is selected, an output path is set, at
    ''' least one of Z or M is checked, and each checked option has a field selected. The checks
    ''' stop at the first one that fails.
    ''' </summary>
    Private Sub setNextButton()
        Dim i As Integer

        i = Me.cmbLay.SelectedIndex
        If i < 0 Then
            Wizard1.CurrentPage.NextEnabled = False
            Exit Sub
        End If

        If Me.txtResult.Text = System.String.Empty Then
            Wizard1.CurrentPage.NextEnabled = False
            Exit Sub
        End If

        If Me.chkZ.Checked Or Me.chkM.Checked Then
            If Me.chkZ.Checked Then
                i = Me.cmbZ.SelectedIndex
                If i < 0 Then
                    Wizard1.CurrentPage.NextEnabled = False
                    Exit Sub
                End If
            End If

            If Me.chkM.Checked Then
                i = Me.cmbM.SelectedIndex
                If i < 0 Then
                    Wizard1.CurrentPage.NextEnabled = False
                    Exit Sub
                End If
            End If
        Else
            Wizard1.CurrentPage.NextEnabled = False
            Exit Sub
        End If

        Wizard1.CurrentPage.NextEnabled = True

    End Sub
    ''' <summary>
    ''' Finish needs an ID field. The order and link fields are required only while their checkboxes
    ''' are ticked, so a selection left in a hidden list is ignored.
    ''' </summary>
    Private Sub setFinishButton()
        Dim lp As String
        lp = System.String.Empty
        If Me.cmbID.SelectedIndex < 0 Then
            Wizard1.CurrentPage.FinishEnabled = False
            Exit Sub
        End If

        If Me.chkOrder.Checked Then
            If Me.cmbOrder.SelectedIndex < 0 Then
                Wizard1.CurrentPage.FinishEnabled = False
                Exit Sub
            End If
        End If

        If chkLink.Checked Then
            If Me.cmbLink.SelectedIndex < 0 Then
                Wizard1.CurrentPage.FinishEnabled = False
                Exit Sub
            End If
        End If

        Wizard1.CurrentPage.FinishEnabled = True

    End Sub
    ''' <summary>
    ''' Refills all five field lists from the named layer's feature class. The lists are cleared
    ''' first so that switching layers does not pile up old names.
    ''' </summary>
    Private Sub Populate_ChkCmbBox_With_Field_Names(ByVal LayerName As String)
        Dim pointsFLayer As ESRI.ArcGIS.Carto.IFeatureLayer
        Dim pFields As ESRI.ArcGIS.Geodatabase.IFields
        Dim loopc As Integer
        Dim pField As ESRI.ArcGIS.Geodatabase.IField = Nothing
        Dim pFeatClass As ESRI.ArcGIS.Geodatabase.IFeatureClass

        ' The layer lookup and field access sit outside the Try, so any failure there is not
        ' caught by the handler below.
        pointsFLayer = pGetFeatureLayer(LayerName)

        pFeatClass = pointsFLayer.FeatureClass
        pFields = pFeatClass.Fields

        Try

            cmbID.Items.Clear()
            cmbOrder.Items.Clear()
            cmbLink.Items.Clear()
            Me.cmbZ.Items.Clear()
            Me.cmbM.Items.Clear()

            For loopc = 0 To pFields.FieldCount - 1
                pField = pFields.Field(loopc)

                ' Uses the esriFieldType order, in which SmallInteger, Integer, Single and Double
                ' come before String. Numeric fields go to every list, including Z and M. String
                ' fields go only to the ID, order and link lists. Fields of any other type, such
                ' as date or geometry, are skipped.
                If pField.Type < ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeString Then
                    cmbID.Items.Add(pField.Name)
                    cmbOrder.Items.Add(pField.Name)
                    cmbLink.Items.Add(pField.Name)
                    Me.cmbZ.Items.Add(pField.Name)
                    Me.cmbM.Items.Add(pField.Name)
                ElseIf pField.Type = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeString Then
                    cmbID.Items.Add(pField.Name)
                    cmbOrder.Items.Add(pField.Name)
                    cmbLink.Items.Add(pField.Name)
                End If

            Next loopc
        Catch
        Finally
            ReleaseComObject(pointsFLayer)
            ReleaseComObject(pFeatClass)
            ReleaseComObject(pFields)
            ReleaseComObject(pField)
        End Try

    End Sub

    Private Sub cmbID_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbID.SelectedIndexChanged
        setFinishButton()
    End Sub

    ''' <summary>
    ''' Shows or hides the order field list to match the checkbox. The list keeps its selection when
    ''' hidden, and setFinishButton then skips it.
    ''' </summary>
    Private Sub chkOrder_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkOrder.CheckedChanged
        If Me.chkOrder.Checked Then
            labOrder.Visible = True
            cmbOrder.Visible = True
        Else
            labOrder.Visible = False
            cmbOrder.Visible = False
        End If

        setFinishButton()
    End Sub

    ''' <summary>
    ''' Same pattern as the order option, applied to the link field.
    ''' </summary>
    Private Sub chkLink_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkLink.CheckedChanged
        If Me.chkLink.Checked Then
            labLink.Visible = True
            cmbLink.Visible = True
        Else
            labLink.Visible = False
            cmbLink.Visible = False
        End If

        setFinishButton()
    End Sub

    Private Sub cmbOrder_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbOrder.SelectedIndexChanged
        setFinishButton()
    End Sub

    Private Sub cmbLink_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbLink.SelectedIndexChanged
        setFinishButton()
    End Sub

    ''' <summary>
    ''' Shows or hides the Z field list. Unchecking Z can enable Next if M is still checked with a
    ''' field selected.
    ''' </summary>
    Private Sub chkZ_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkZ.CheckedChanged
        If Me.chkZ.Checked Then
            labZ.Visible = True
            cmbZ.Visible = True
        Else
            labZ.Visible = False
            cmbZ.Visible = False
        End If
        setNextButton()
    End Sub

    ''' <summary>
    ''' Same pattern as Z, for the M field list.
    ''' </summary>
    Private Sub chkM_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkM.CheckedChanged
        If Me.chkM.Checked Then
            labM.Visible = True
            cmbM.Visible = True
        Else
            labM.Visible = False
            cmbM.Visible = False
        End If
        setNextButton()
    End Sub

    Private Sub cmbZ_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbZ.SelectedIndexChanged
        setNextButton()
    End Sub

    Private Sub cmbM_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbM.SelectedIndexChanged
        setNextButton()
    End Sub

End Class
End Namespace
