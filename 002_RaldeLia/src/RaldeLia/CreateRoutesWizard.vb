' A wizard form that builds route features from a map feature layer. The constructor fills the
' layer list, and picking a layer loads its spatial reference and field lists. Enable checks then
' gate the Next and Finish buttons across the three wizard pages. The output location and spatial
' reference are kept in fields set by the click handlers and read at Finish. At Finish the option
' buttons are turned into mode constants, one of three ETGW_Core creation calls runs, a report
' dialog shows the outcome and the wizard closes.
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.esriSystem


Namespace RaldeLia
Public Class CreateRoutesWizard

    ''' <summary>
    ''' Output location filled by getNewDataBrowserByCaption in cmdFile_Click; FinishClick reads
    ''' fullName, classReplace, locationPath, baseName and locationCategory from it.
    ''' </summary>
    Dim stFileResultName As ETWGDB_Module.structGDBBrowser
    ''' <summary>
    ''' Spatial reference given to every route creation call; set from the layer on selection and
    ''' possibly replaced through the reference dialog in cmdSetSRef_Click.
    ''' </summary>
    Dim pSpatialReference As ESRI.ArcGIS.Geometry.ISpatialReference
    ''' <summary>
    ''' Route engine, created in the constructor only after at least one layer was found.
    ''' </summary>
    Dim oETBase As etgw_100_92.ETGW_Core

    Public Sub New()
        System.Windows.Forms.Application.DoEvents()
        InitializeComponent()

        Dim coFields As New Collection

        coFields = ModGeneral.chargeFeatLyrInToCombo(RaldeLia.ModConstantesWeb_Batch.gcsCAPA_ORIGEN)
        ' Whatever button closes the message box, Case Else closes the form and leaves setup, so
        ' no layer is listed and oETBase is never created.
        If coFields Is Nothing Then
            Select Case MsgBox(RaldeLia.ModConstantesWeb_Batch.gcsNO_LOCAL_LAYERS_WITH_FEATURES, , RaldeLia.ModConstantesWeb_Batch.gcsNO_VALID_LAYERS)
                Case Else
                    Me.Close()
                    Exit Sub
            End Select
        End If

        With coFields
            ' An empty collection is handled like Nothing: message, close, stop.
            Select Case .Count
                Case 0
                    MsgBox(RaldeLia.ModConstantesWeb_Batch.gcsNO_LOCAL_LAYERS_WITH_FEATURES, , RaldeLia.ModConstantesWeb_Batch.gcsNO_VALID_LAYERS)
                    Me.Close()
                    Exit Sub
            End Select

            Dim intI As Integer
            ' The Collection is 1-based, so the loop runs from 1 to Count.
            For intI = 1 To .Count
                cmbLay.Items.Add(coFields.Item(intI))
            Next
        End With

        Me.oETBase = New etgw_100_92.ETGW_CoreClass

        '######## código relacionado con el contextual ########
        Me.WizardPage1.HelpText = RaldeLia.ModConstantesWeb_Batch.gcsGENERAL_HELP_HOW_TO_USE_HELP

        ' All three pages show the same general help text in the description label.
        Me.WizardPage2.HelpText = Me.WizardPage1.HelpText
        Me.WizardPage3.HelpText = Me.WizardPage1.HelpText
    End Sub

#Region "eventos Designer"
    Private Sub CreateRoutesWizard_KeyDown(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Select Case eventArgs.KeyCode
            Case System.Windows.Forms.Keys.F1
                ' F1 opens the same help topic as the wizard's Help button.
                ShowHelp(Me.Handle.ToInt32, ModConstantesWeb_Batch.gcshelp_section & "Helptxt.chm::/curv_to_route.htm")
        End Select
    End Sub
    Private Sub Wizard1_Help() Handles Wizard1.HelpClick
        ShowHelp(Me.Handle.ToInt32, ModConstantesWeb_Batch.gcshelp_section & "Helptxt.chm::/curv_to_route.htm")
    End Sub
    Private Sub Wizard1_CancelClick() Handles Wizard1.CancelClick
        Dim response As MsgBoxResult

        ' Only Yes closes the form; No leaves the wizard and its entries untouched.
        response = MsgBox(ModConstantesWeb_Batch.gcsCANCEL_BUTTON_WIZARD_MESSAGE, MsgBoxStyle.YesNo + MsgBoxStyle.Question, ModConstantesWeb_Batch.gcsCANCEL_BUTTON_WIZARD_TITLE)
        Select Case response
            Case MsgBoxResult.Yes
                Me.Close()
        End Select
    End Sub
    ''' <summary>
    ''' Re-evaluates the button flags for the reported page: page 2 uses the measure-mode checks,
    ''' page 3 simply enables Finish.
    ''' </summary>
    Private Sub Wizard1_OnMoveNext(ByVal Page As NorlaTro.WizardPage) Handles Wizard1.OnMoveNext
        If Page Is Me.WizardPage2 Then
            Call setOptionsUsingM()

        ElseIf Page Is Me.WizardPage3 Then
            Call setLastPageOptions()
        End If
    End Sub
    Private Sub Wizard1_FinishClick() Handles Wizard1.FinishClick

        Dim resShape As String, joinField As String
        Dim strTextForm As String
        Dim featLayer As ESRI.ArcGIS.Carto.IFeatureLayer
        Dim sMapName As String


        Dim appROT As ESRI.ArcGIS.Framework.IApplication = ETWGDB_Module.m_application
        Dim docROT As ESRI.ArcGIS.ArcMapUI.IMxDocument = appROT.Document
        Dim mapROT As ESRI.ArcGIS.Carto.IMap = docROT.FocusMap


        ' The layer is looked up again by the combo text, so that text must still match a layer
        ' name in the map.
        featLayer = ModGeneral.getFeatureLayerByName(cmbLay.Text)
        Dim lotDef As ESRI.ArcGIS.Geodatabase.IFeatureClass = featLayer.FeatureClass

        strTextForm = Me.Text
        sMapName = cmbLay.Text
        joinField = cmbIdField.Text

        resShape = stFileResultName.fullName
        ' When the chosen output would replace an existing class, the helper decides whether that
        ' may go ahead. On False the path is shown in red, the result box is cleared and Finish
        ' returns with the wizard still open.
        If stFileResultName.classReplace = True Then
            If ETWGDB_Module.verify_replace_and_message_for_Shape(stFileResultName.locationPath, stFileResultName.baseName, stFileResultName.locationCategory) = False Then
                Me.Wizard1.labDescription.Text = "" & stFileResultName.fullName & ""
                Me.Wizard1.labDescription.ForeColor = Color.Red
                txtResult.Text = ""
                Exit Sub
            End If
        End If

        ' All three measure combos are read whatever the mode; only the ones the chosen mode needs
        ' are passed on.
        Dim measure As String = cmbM.Text
        Dim measureFrom As String = cmbMFrom.Text
        Dim measureTo As String = cmbMTo.Text

        Dim measureMode As String
        ' op0 measures by distance, op1 by one field, and anything else, meaning op2, by a from/to
        ' field pair.
        If op0.Checked = True Then
            measureMode = ModConstantesWeb_Batch.gcsM_MEASURE_MODE_BYDISTANCE
        ElseIf op1.Checked = True Then
            measureMode = ModConstantesWeb_Batch.gcsM_MEASURE_MODE_BYONEFIELD
        Else
            measureMode = ModConstantesWeb_Batch.gcsM_MEASURE_MODE_BYFIELDS
        End If

        Dim startMode As String
        ' When none of the first three start options is checked, the fourth one is used.
        If opStart0.Checked = True Then
            startMode = ModConstantesWeb_Batch.gcsOption0FORMNAME
        ElseIf opStart1.Checked = True Then
            startMode = ModConstantesWeb_Batch.gcsOption1FORMNAME
        ElseIf opStart2.Checked = True Then
            startMode = ModConstantesWeb_Batch.gcsOption2FORMNAME
        Else
            startMode = ModConstantesWeb_Batch.gcsOption3FORMNAME
        End If

        Dim useSelection As Boolean
        useSelection = Me.chkSelected.Checked

        Dim sMessage As String = String.Empty

        ' The form title is logged before the engine runs, and logged again after it.
        LogFile(ModConstantesWeb_Batch.gclogfile, strTextForm, True)

        Dim feaRT As ESRI.ArcGIS.Geodatabase.IFeatureClass = Nothing
        ' feaRT stays Nothing if no case matches. The two-field call takes neither startMode nor
        ' useSelection.
        Select Case measureMode
            Case ModConstantesWeb_Batch.gcsM_MEASURE_MODE_BYDISTANCE
                feaRT = Me.oETBase.CreateRoutesDistance(lotDef, resShape, joinField, startMode, useSelection, pSpatialReference, sMessage)
            Case ModConstantesWeb_Batch.gcsM_MEASURE_MODE_BYONEFIELD
                feaRT = Me.oETBase.CreateRoutesSingleField(lotDef, resShape, joinField, startMode, useSelection, measure, pSpatialReference, sMessage)
            Case ModConstantesWeb_Batch.gcsM_MEASURE_MODE_BYFIELDS
                feaRT = Me.oETBase.CreateRoutesTwoFields(lotDef, resShape, joinField, measureFrom, measureTo, pSpatialReference, sMessage)
        End Select

        Dim dialog2 As New WizardReport

        dialog2.Text = strTextForm
        ' On success the new class and the focus map go to showDataView_s. On failure the engine's
        ' sMessage is shown, or the generic error text when the engine left it empty.
        If Not feaRT Is Nothing Then
            dialog2.Box.Text = ModConstantesWeb_Batch.gcsCOMPLETE
            LogFile("", strTextForm, True)
            LogFile("", "", False)
            ModGeneral.showDataView_s(feaRT, mapROT)
        Else
            If sMessage = String.Empty Then
                dialog2.Box.Text = ModConstantesWeb_Batch.gsERROR
            Else
                dialog2.Box.Text = sMessage
            End If
            LogFile("", strTextForm, True)
            LogFile("", "", False)
        End If

        ' Places the report at the wizard's top-left corner instead of the default position.
        dialog2.StartPosition = FormStartPosition.Manual
        dialog2.Left = Me.Left
        dialog2.Top = Me.Top

        ' ShowDialog blocks until the report is closed; only then is the wizard closed.
        Dim jj As System.Windows.Forms.DialogResult = dialog2.ShowDialog
        dialog2.Dispose()

        Me.Close()

        ' The document and map references are released after the form closes; they are not used
        ' past this point.
        releaseObject(docROT)
        releaseObject(mapROT)

    End Sub
#End Region

#Region "Open layer button"

    ''' <summary>
    ''' On a new layer, reads the spatial reference through the IGeoDataset view of its feature
    ''' class. It stores that reference as the default output reference, refills the field combos
    ''' and reveals the output controls.
    ''' </summary>
    Private Sub cmbLayers_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbLay.SelectedIndexChanged
        '-- obtenemos las capas con sus campos
        Dim pFeatureLayer As ESRI.ArcGIS.Carto.IFeatureLayer

        pFeatureLayer = ModGeneral.getFeatureLayerByName(cmbLay.Text)

        Dim pFeatureClass As ESRI.ArcGIS.Geodatabase.IFeatureClass
        pFeatureClass = pFeatureLayer.FeatureClass

        Dim pGeoDataset As ESRI.ArcGIS.Geodatabase.IGeoDataset
        pGeoDataset = pFeatureClass

        Dim pSpRef As ESRI.ArcGIS.Geometry.ISpatialReference
        pSpRef = pGeoDataset.SpatialReference

        labSRef.Text = pSpRef.Name
        Me.pSpatialReference = pSpRef

        ' setFields clears the ID combo, so its index becomes -1 and setStatusNextButtons below
        ' disables Next until an ID field is picked again.
        Me.setFields(cmbLay.Text)

        cmdResultShape.Visible = True
        txtResult.Visible = True
        labS1.Visible = True
        labS2.Visible = True
        cmbIdField.Visible = True
        fraSRef.Visible = True

        Call setStatusNextButtons()

    End Sub

    '-- permite abrir un shape o una capa nueva
    Private Sub cmdFile_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdResultShape.Click
        ' The output browser needs a layer first, so nothing happens until one is chosen.
        If cmbLay.SelectedIndex < 0 Then
            MsgBox(ModConstantesWeb_Batch.gcsMUST_SELECT_LAYER_ERROR_MESSAGE, MsgBoxStyle.OkOnly, "")
            Exit Sub
        End If

        Dim sCaption As String = ModConstantesWeb_Batch.gcsRESULT_LAYER_BROWSER_TITLE
        ' On True the browser has filled stFileResultName; on cancel the result box is emptied,
        ' which disables Next.
        If ETWGDB_Module.getNewDataBrowserByCaption(sCaption, stFileResultName, Me) = True Then
            txtResult.Text = stFileResultName.fullName
        Else
            txtResult.Text = String.Empty
        End If

        Call setStatusNextButtons()

    End Sub

    ''' <summary>
    ''' Next is enabled only when a layer, an ID field and an output path are all set. The checks
    ''' run in that order, and the first missing item disables Next and returns.
    ''' </summary>
    Private Sub setStatusNextButtons()

        If cmbLay.SelectedIndex < 0 Then
            Me.Wizard1.CurrentPage.NextEnabled = False
            Exit Sub
        End If

        If cmbIdField.SelectedIndex < 0 Then
            Me.Wizard1.CurrentPage.NextEnabled = False
            Exit Sub
        End If

        If txtResult.Text = String.Empty Then
            Me.Wizard1.CurrentPage.NextEnabled = False
            Exit Sub
        End If


        Me.Wizard1.CurrentPage.NextEnabled = True

    End Sub

    Private Sub txtIngresaTexto_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs)
        Dim KeyAscii As Char
        Dim txt As TextBox

        txt = CType(eventSender, TextBox)
        KeyAscii = eventArgs.KeyChar

        ' Handled takes the helper's result, so a key is suppressed whenever
        ' isValidKeyAsciiPositiveNumeric returns True.
        eventArgs.Handled = isValidKeyAsciiPositiveNumeric(txt, KeyAscii, False)
    End Sub

    '-- resulta casi inutil este procedimiento ya que siempre saldra el resultado
    Private Sub cmbUseShapeFile_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Call setOptionsUsingM()
    End Sub

    '--fichero de referencia--
    Private Sub cmdSetSRef_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSRef.Click
        Dim pFeatureLayer As ESRI.ArcGIS.Carto.IFeatureLayer
        Dim pFeatureClass As ESRI.ArcGIS.Geodatabase.IFeatureClass
        ' The dialog starts from the layer's own reference and its XY, Z and M precision flags.
        pFeatureLayer = ModGeneral.getFeatureLayerByName(cmbLay.Text)

        Dim pGeoDataset As ESRI.ArcGIS.Geodatabase.IGeoDataset
        pFeatureClass = pFeatureLayer.FeatureClass
        pGeoDataset = pFeatureClass

        Dim sRef As ESRI.ArcGIS.Geometry.ISpatialReference
        sRef = pGeoDataset.SpatialReference

        pSpatialReference = showAndSetSpatialReferenceByObj(sRef, sRef.HasXYPrecision, sRef.HasZPrecision, sRef.HasMPrecision, Me.Handle.ToInt32)
        ' Nothing means the dialog was cancelled, so the layer's reference is restored and the
        ' buttons are re-evaluated.
        If pSpatialReference Is Nothing Then
            '-- pulso el boton cancelar, dejamos los datos tal cual
            pSpatialReference = sRef
            Call setStatusNextButtons()
            Exit Sub
        End If

        ' Only a reference equal to the layer's is accepted. Any other is replaced by the layer's
        ' own, a red warning is shown, and the method returns without re-checking the buttons.
        If isEqualsSpatialReference(sRef, pSpatialReference) = False Then
            pSpatialReference = sRef
            Me.Wizard1.labDescription.Text = ModConstantesWeb_Batch.gcsINITIAL_SPATIAL_REFERENCE_CANNOT_BE_CHANGED
            Me.Wizard1.labDescription.ForeColor = Color.Red
            Exit Sub
        Else
            Me.Wizard1.labDescription.Text = Me.Wizard1.CurrentPage.HelpText
            Me.Wizard1.labDescription.ForeColor = SystemColors.ControlText
            Me.labSRef.Text = pSpatialReference.Name
        End If

        Call setStatusNextButtons()

    End Sub
#End Region

#Region "panel de tableros"
    ''' <summary>
    ''' Distance and single-field modes move on through Next with Finish off, while two-field mode
    ''' finishes here with Next off. For example, op1 with no measure field disables Next, and op2
    ''' with only a from field chosen keeps Finish disabled.
    ''' </summary>
    Private Sub setOptionsUsingM()
        If op0.Checked = True Then
            Me.Wizard1.CurrentPage.FinishEnabled = False
            Me.Wizard1.CurrentPage.NextEnabled = True
        ElseIf op1.Checked = True Then
            Me.Wizard1.CurrentPage.FinishEnabled = False
            If cmbM.SelectedIndex < 0 Then
                Me.Wizard1.CurrentPage.NextEnabled = False
            Else
                Me.Wizard1.CurrentPage.NextEnabled = True
            End If
        ElseIf op2.Checked = True Then
            Me.Wizard1.CurrentPage.NextEnabled = False
            If cmbMFrom.SelectedIndex < 0 Or cmbMTo.SelectedIndex < 0 Then
                Me.Wizard1.CurrentPage.FinishEnabled = False
            Else
                Me.Wizard1.CurrentPage.FinishEnabled = True
            End If
        End If
    End Sub
    Private Sub setLastPageOptions()
        ' The last page allows Finish unconditionally; its options are read directly in
        ' FinishClick.
        Me.Wizard1.CurrentPage.FinishEnabled = True
    End Sub


    ''' <summary>
    ''' Rebuilds the four field combos from the layer's field list.
    ''' </summary>
    Private Sub setFields(ByVal capaSelect As String)
        Dim pFieldL As ESRI.ArcGIS.Carto.IFeatureLayer = ModGeneral.getFeatureLayerByName(capaSelect)
        Dim pFieldFeaCl As ESRI.ArcGIS.Geodatabase.IFeatureClass = pFieldL.FeatureClass
        Dim pFields As ESRI.ArcGIS.Geodatabase.IFields = pFieldFeaCl.Fields
        '-- el tablero 0 es el de medidas y vamos a recorrer todos lo campos
        '--si es un texto solo nos pediria un campo un ID, si son dos si es rlativo
        'si son mas es absoluto sino campos con valores única M
        Dim pField As ESRI.ArcGIS.Geodatabase.IField = Nothing
        Dim intF As Integer
        ' All four combos are cleared first, so no field of a previously selected layer remains.
        Me.cmbIdField.Items.Clear()
        Me.cmbM.Items.Clear()
        Me.cmbMFrom.Items.Clear()
        Me.cmbMTo.Items.Clear()
        For intF = 0 To pFields.FieldCount - 1
            pField = pFields.Field(intF)
            Select Case pField.Type
                ' The range covers the numeric types SmallInteger, Integer, Single and Double.
                ' Those fields may serve as ID or measure fields.
                Case esriFieldType.esriFieldTypeSmallInteger To esriFieldType.esriFieldTypeDouble


                    Me.cmbIdField.Items.Add(pField.Name)
                    Me.cmbM.Items.Add(pField.Name)
                    Me.cmbMFrom.Items.Add(pField.Name)
                    Me.cmbMTo.Items.Add(pField.Name)

                Case Else
                    ' String fields may only be IDs. Every other type, such as date, geometry or
                    ' object ID, is left out.
                    If pField.Type = esriFieldType.esriFieldTypeString Then
                        Me.cmbIdField.Items.Add(pField.Name)
                    End If

            End Select
        Next
    End Sub
#End Region

    ''' <summary>
    ''' Each option enables just the combos its mode reads, then re-runs the button checks; distance
    ''' mode needs no field.
    ''' </summary>
    Private Sub op0_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles op0.Click
        Me.cmbMFrom.Enabled = False
        Me.cmbMTo.Enabled = False
        Me.cmbM.Enabled = False
        Call setOptionsUsingM()

    End Sub

    Private Sub op1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles op1.Click
        '-- es la pagina que solicita la información necesaria para el M
        Me.cmbMFrom.Enabled = False
        Me.cmbMTo.Enabled = False
        Me.cmbM.Enabled = True

        Call setOptionsUsingM()

    End Sub
    Private Sub op2_Click( _
        ByVal eventSender As System.Object, _
        ByVal eventArgs As System.EventArgs) _
        Handles op2.Click
        Me.cmbMFrom.Enabled = True
        Me.cmbMTo.Enabled = True
        Me.cmbM.Enabled = False

        Call setOptionsUsingM()
    End Sub

    ''' <summary>
    ''' Changing any measure field re-runs the mode check so Next or Finish follows the current
    ''' selection.
    ''' </summary>
    Private Sub cmbM_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbM.SelectedIndexChanged
        Call setOptionsUsingM()
    End Sub
    Private Sub cmbMFrom_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbMFrom.SelectedIndexChanged
        Call setOptionsUsingM()
    End Sub

    Private Sub cmbMTo_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbMTo.SelectedIndexChanged
        Call setOptionsUsingM()
    End Sub

    ''' <summary>
    ''' The ID field is one of the three inputs Next depends on.
    ''' </summary>
    Private Sub cmbIdField_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbIdField.SelectedIndexChanged
        Call setStatusNextButtons()
    End Sub

End Class
End Namespace
