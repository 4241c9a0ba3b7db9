' Runs a two-page wizard that builds polylines from a point layer in the current ArcMap focus map.
' The first page collects the point layer, the output feature class (through GetSaveName into
' existResultLayer) and Z and/or M source fields. The second page collects the ID field and
' optional order and link fields. Control-change handlers re-run FinalValidateWizard or
' FinalValidateSecondWizard to gate Next and Finish. Wizard1_FinishClick then passes every choice,
' with the focus map, to PCWFRobj.ET_PointToPolylineZMRun, logs the outcome and reports it in a
' frmMessages dialog.
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Framework
Imports etgw_100_92

Namespace RaldeLia
Public Class PointsToPolylinesZMWizard
    Dim inputPoints As RaldeLia.clsGWTool_GeneralVariables.DataLayer
    ''' <summary>
    ''' Output destination read by Wizard1_FinishClick (fullName, classReplace, locationPath,
    ''' baseName, locationCategory); only cmdResultShape_click passes it to GetSaveName, and Next on
    ''' the first page stays disabled until that step has put a name into txtResult.
    ''' </summary>
    Dim existResultLayer As RaldeLia.clsGWTool_GeneralVariables.DataLayer

    ''' <summary>
    ''' Engine object that runs the conversion; it is created only after the constructor finds at
    ''' least one point layer.
    ''' </summary>
    Dim PCWFRobj As WGTEGeneralFR
    Dim nameResulthhh As String
    Public Sub New()

        'This call is required by the Windows Form Designer.
        System.Windows.Forms.Application.DoEvents()
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.
        Dim layers As New Collection
        ' GetPointFLayersNames returns a VB Collection, so the fill loop below runs from 1 to
        ' Count rather than from 0; both a Nothing result and an empty collection end construction
        ' with the same message.
        layers = GetPointFLayersNames("Point")
        If layers Is Nothing Then
            Dim answer As MsgBoxResult
            answer = MsgBox("There are no point layers in the map.", , "Points To Polylines")
            Me.Close()

            Exit Sub
        End If
        If layers.Count = 0 Then
            Dim answer As MsgBoxResult
            answer = MsgBox("There are no point layers in the map.", , "Points To Polylines")
            Me.Close()

            Exit Sub
        End If
        For i As Integer = 1 To layers.Count
            cmbLay.Items.Add(layers.Item(i))
        Next
        PCWFRobj = New WGTEGeneralFRClass
        ' F1 and the Help button open the compiled help file, and both pages share this topic.
        WizardPage1.HelpText = _
        "ET_PointToPolylineZM_wizard_start_pageH.htm"
        WizardPage2.HelpText = WizardPage1.HelpText
    End Sub


#Region "Controls Events"
    Private Sub Form_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Dim KeyCode As Integer = eventArgs.KeyCode
        If KeyCode = System.Windows.Forms.Keys.F1 Then

            ShowTopic(Me.Handle.ToInt32, _
        "v_rel_convert.chm")

        End If
    End Sub
    ''' <summary>
    ''' Builds the argument list from the controls, runs the conversion, shows the result dialog,
    ''' and closes the wizard whether or not the run succeeded.
    ''' </summary>
    Private Sub Wizard1_FinishClick() Handles Wizard1.FinishClick

        Dim resLayer, IDField As String
        Dim pApp As IApplication
        Dim pIMxDoc As IMxDocument
        Dim focusMap As IMap
        Dim featureClassName As String

        resLayer = cmbLay.Text

        Dim functiontype As String = Me.Text
        Dim status As Boolean


        pApp = appRef
        pIMxDoc = pApp.Document
        focusMap = pIMxDoc.FocusMap

        featureClassName = existResultLayer.fullName

        ' This check runs only when the save step marked the destination for replacement; on
        ' failure it shows a red message, clears txtResult and keeps the wizard open.
        If existResultLayer.classReplace = True Then
            If Not FeatureClassExists(existResultLayer.locationPath, _
            existResultLayer.baseName, existResultLayer.locationCategory) Then
                Wizard1.labDescription.Text = _
                "Class " + existResultLayer.fullName + " already exists"
                Wizard1.labDescription.ForeColor = Color.Red
                txtResult.Text = ""
                Exit Sub
            End If
        End If

        IDField = cmbID.Text

        Dim zfieldasmfield As Boolean
        Dim guid As String = ""
        Dim clsfield As String = ""
        ' With both boxes checked, clsfield joins the two names with a comma, e.g. ELEV and MEAS
        ' give "ELEV,MEAS". Otherwise at most one box is checked, because FinalValidateWizard
        ' needs at least one, so only one of the two inner branches sets the mode text and field.
        If chkZ.Checked And chkM.Checked Then
            guid = "Use M and Z from attributre field"
            clsfield = cmbZ.Text + "," + cmbM.Text
        Else
            If chkZ.Checked Then
                guid = "Use Z from attribute field"
                clsfield = cmbZ.Text
            End If
            If chkM.Checked Then
                guid = "Use M from attribute field"
                clsfield = cmbM.Text
            End If
        End If
        Dim orderfield As String
        ' zfieldasmfield starts False and becomes True only when an order field is chosen; an
        ' unchecked order or link option is sent as an empty string.
        If chkOrder.Checked Then
            zfieldasmfield = True
            orderfield = cmbOrder.Text
        Else
            orderfield = ""
        End If

        Dim linkfield As String
        If chkLink.Checked Then
            linkfield = cmbLink.Text
        Else
            linkfield = ""
        End If

        Dim ResultMessage As String = "0020"
        Dim eri As String = String.Empty

        ETGWLog.WriteToLog("Start", functiontype, True)
        ' The call reports success through its Boolean return; on failure, eri may carry error
        ' text that is shown in place of the generic message.
        status = PCWFRobj.ET_PointToPolylineZMRun( _
        resLayer, featureClassName, IDField, zfieldasmfield, orderfield, "0", ResultMessage, _
      clsfield, guid, linkfield, focusMap, eri)
        Dim frmMsg As New frmMessages
        frmMsg.Text = functiontype
        If status = True Then
            frmMsg.Label3.Text = "The Feature was created successfully: "
            ETGWLog.WriteToLog("Result", functiontype, True)
            ETGWLog.WriteToLog("", "", False)
        Else
            If eri = String.Empty Then
                frmMsg.Label3.Text = "An error has occurred"
            Else
                frmMsg.Label3.Text = eri
            End If
            ETGWLog.WriteToLog("Error", functiontype, True)
            ETGWLog.WriteToLog("", "", False)
        End If

        ' Places the result dialog at the wizard's top-left corner; it is modal, so the wizard
        ' closes only after the user dismisses it.
        frmMsg.StartPosition = FormStartPosition.Manual
        frmMsg.Left = Me.Left
        frmMsg.Top = Me.Top
        frmMsg.ShowDialog()
        frmMsg.Dispose()

        Me.Close()

        ' The document and map references are released only after the form has closed.
        ReleaseCOMObject(pIMxDoc)
        ReleaseCOMObject(focusMap)
    End Sub
    Private Sub Wizard1_HelpClick() Handles Wizard1.HelpClick
        ShowTopic(Me.Handle.ToInt32, _
        "v_rel_convert.chm")
    End Sub

    Private Sub Wizard1_CancelClick() Handles Wizard1.CancelClick
        ' Closes only on Yes; No leaves the wizard and all of its selections unchanged.
        Dim message As MsgBoxResult = MsgBox("Do you want to cancel the wizard?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, "Cancel")

        If message = MsgBoxResult.Yes Then
            Me.Close()
        Else
            Exit Sub

        End If
    End Sub


    Private Sub Wizard1_OnMoveNext(ByVal page As NorlaTro.WizardPage) Handles Wizard1.OnMoveNext

        ' When the page passed in is WizardPage2, the Finish state is recomputed so it reflects
        ' the current second-page selections.
        If page Is WizardPage2 Then

            FinalValidateSecondWizard()

        End If

    End Sub
    ''' <summary>
    ''' Choosing a layer shows the output and Z/M controls and reloads every field list, which drops
    ''' any field chosen for the previous layer.
    ''' </summary>
    Private Sub cmbLay_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbLay.SelectedIndexChanged
        Me.labS1.Visible = True
        Me.txtResult.Visible = True
        Me.cmdResultShape.Visible = True
        chkZ.Visible = True
        chkM.Visible = True
        FillFieldsComboBox(cmbLay.Text)
        FinalValidateWizard()
    End Sub
    Private Sub cmdResultShape_click(ByVal eventSender As System.Object, ByVal _
eventArgs As System.EventArgs) Handles cmdResultShape.Click
        ' Without a layer no destination can be chosen; cancelling the save dialog clears
        ' txtResult, which disables Next again.
        If cmbLay.SelectedIndex < 0 Then
            Dim answer As MsgBoxResult
            answer = MsgBox("Please select the point layer first.", , "Error")

            Return
        End If
        If GetSaveName("6057", existResultLayer, Me) = True Then
            txtResult.Text = existResultLayer.fullName
        Else
            txtResult.Text = String.Empty
        End If
        FinalValidateWizard()
    End Sub

    Private Sub cmbID_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbID.SelectedIndexChanged
        FinalValidateSecondWizard()
    End Sub

    ''' <summary>
    ''' The order and link handlers show or hide their field pickers, and a hidden picker is not
    ''' checked by FinalValidateSecondWizard.
    ''' </summary>
    Private Sub CheckBoxOrder_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkOrder.CheckedChanged
        If chkOrder.Checked = True Then
            labOrder.Visible = True
            cmbOrder.Visible = True
        Else
            labOrder.Visible = False
            cmbOrder.Visible = False
        End If
        FinalValidateSecondWizard()
    End Sub

    Private Sub chkLink_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkLink.CheckedChanged
        If chkLink.Checked = True Then
            labLink.Visible = True
            cmbLink.Visible = True
        Else
            labLink.Visible = False
            cmbLink.Visible = False
        End If
        FinalValidateSecondWizard()

    End Sub

    Private Sub cmbOrder_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbOrder.SelectedIndexChanged
        FinalValidateSecondWizard()


    End Sub



    Private Sub cmbLink_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbLink.SelectedIndexChanged
        FinalValidateSecondWizard()
    End Sub

    ''' <summary>
    ''' The Z and M handlers drive first-page validation, because choosing a Z or M source is part
    ''' of the first page.
    ''' </summary>
    Private Sub chkZ_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkZ.CheckedChanged
        If chkZ.Checked = True Then
            labZ.Visible = True
            cmbZ.Visible = True
        Else
            labZ.Visible = False
            cmbZ.Visible = False
        End If
        FinalValidateWizard()

    End Sub

    Private Sub chkM_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkM.CheckedChanged
        If chkM.Checked = True Then
            labM.Visible = True
            cmbM.Visible = True
        Else
            labM.Visible = False
            cmbM.Visible = False
        End If
        FinalValidateWizard()

    End Sub
    Private Sub cmbZ_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbZ.SelectedIndexChanged
        FinalValidateWizard()
    End Sub

    Private Sub cmbM_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbM.SelectedIndexChanged
        FinalValidateWizard()

    End Sub

#End Region
#Region "Functions"
    ''' <summary>
    ''' Enables Next only when a layer is chosen, txtResult is not empty, at least one of Z or M is
    ''' checked and each checked option has a field. For example, Z checked with a Z field chosen
    ''' and M unchecked enables Next; neither box checked disables it.
    ''' </summary>
    Private Sub FinalValidateWizard()

        If Me.cmbLay.SelectedIndex < 0 Then

            Wizard1.CurrentPage.NextEnabled = False

            Exit Sub

        End If


        If Me.txtResult.Text = String.Empty Then

            Wizard1.CurrentPage.NextEnabled = False

            Exit Sub

        End If
        If chkZ.Checked = True Or chkM.Checked = True Then
            If chkZ.Checked = True Then
                If cmbZ.SelectedIndex < 0 Then
                    Wizard1.CurrentPage.NextEnabled = False
                    Exit Sub
                End If
            End If
            If chkM.Checked = True Then
                If cmbM.SelectedIndex < 0 Then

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
    ''' Enables Finish only when an ID field is chosen and each checked option (order, link) has a
    ''' field; unchecked options are not checked.
    ''' </summary>
    Private Sub FinalValidateSecondWizard()

        Dim aaa As String = String.Empty

        If Me.cmbID.SelectedIndex < 0 Then

            Wizard1.CurrentPage.FinishEnabled = False

            Exit Sub

        End If

        If chkOrder.Checked Then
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
    ''' Rebuilds all five field lists from the named layer's feature class. Numeric fields (double,
    ''' integer, single, small integer) go to every list, and string fields go only to the ID, order
    ''' and link lists, so the Z and M lists hold numeric fields only. For example, fields NAME
    ''' (string) and ELEV (double) put both names in cmbID but only ELEV in cmbZ; field types not
    ''' listed, such as the object ID, appear in no list.
    ''' </summary>
    Private Sub FillFieldsComboBox(ByVal layerName As String)
        Dim pFields As IFields = Nothing
        Dim i As Integer

        Dim pField As IField
        Dim pIFeatureLayer As ESRI.ArcGIS.Carto.IFeatureLayer
        Dim pIFeatureClass As ESRI.ArcGIS.Geodatabase.IFeatureClass

        pField = Nothing
        pIFeatureLayer = getFeatureLayerByName(layerName)
        pIFeatureClass = pIFeatureLayer.FeatureClass
        pFields = pIFeatureClass.Fields


        Try
            ' Clearing first keeps names from an earlier layer out of the lists.
            Me.cmbID.Items.Clear()
            Me.cmbOrder.Items.Clear()
            Me.cmbLink.Items.Clear()
            Me.cmbZ.Items.Clear()
            Me.cmbM.Items.Clear()

            For i = 0 To pFields.FieldCount - 1
                pField = pFields.Field(i)
                Select Case pField.Type
                    Case ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeDouble, ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeInteger, _
                    ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeSingle, ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeSmallInteger
                        Me.cmbID.Items.Add(pField.Name)
                        Me.cmbOrder.Items.Add(pField.Name)
                        Me.cmbLink.Items.Add(pField.Name)
                        Me.cmbZ.Items.Add(pField.Name)
                        Me.cmbM.Items.Add(pField.Name)
                    Case ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeString

                        Me.cmbID.Items.Add(pField.Name)
                        Me.cmbOrder.Items.Add(pField.Name)
                        Me.cmbLink.Items.Add(pField.Name)

                End Select


            Next

        Catch

        Finally

            ' The Catch is empty, so an error while reading fields leaves the lists partly filled
            ' without any message; the COM references are released either way.
            ReleaseCOMObject(pIFeatureLayer)

            ReleaseCOMObject(pIFeatureClass)

            ReleaseCOMObject(pFields)

            ReleaseCOMObject(pField)

        End Try


    End Sub

#End Region
End Class
End Namespace
