' A three-page wizard that gathers inputs for a route calibration run, calls
' ETLinearRef.ET_CalibrateRoutes, and adds the resulting feature class to the focused map. Page 1
' takes the layer listed from GetLineLayers, its ID field and an output path, and the layer's
' spatial reference (optionally replaced through cmdSRef) is kept in _SpatialReference. Page 2
' takes a layer from GetPointLayers, its point ID and measure fields, a distance and the start and
' interpolation options. Each control event re-runs the gate for its page (CheckNextPage,
' CheckNextPage1), and moving to page 3 enables Finish. Finish reads every control again at that
' moment and does not reuse values cached by earlier events.
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geometry



Namespace RaldeLia
Partial Public Class CalibrateRoutesWizard
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Filled by the save-to dialog in cmdResultShape_Click and read at Finish for the output name,
    ''' the replace flag and the location details.
    ''' </summary>
    Dim _OutputSelection As RaldeLia.AcSelec
    ''' <summary>
    ''' Starts as the first layer's own spatial reference and is reset to it whenever that layer
    ''' changes. cmdSRef_Click may then replace it with a compatible user choice.
    ''' </summary>
    Dim _SpatialReference As ESRI.ArcGIS.Geometry.ISpatialReference
    ''' <summary>
    ''' Created only after the layer check in the constructor passes, so it is never set on the
    ''' early-close paths.
    ''' </summary>
    Dim CalibrateRoutes As etgw_100_92.ETLinearRef

    Public Sub New()
        MyBase.New()
        ' Pumps pending window messages before the designer builds the controls.
        System.Windows.Forms.Application.DoEvents()
        'This call is required by the Windows Form Designer.
        InitializeComponent()

        Dim LineLayers As New Collection

        LineLayers = GetLineLayers()
        ' A missing collection and an empty one get the same message, and the form closes without
        ' filling any combo.
        If LineLayers Is Nothing Then
            MsgBox(msg5, MsgBoxStyle.OkOnly, MsgTitle)
            Me.Close()
            Exit Sub
        End If
        If LineLayers.Count = 0 Then
            MsgBox(msg5, MsgBoxStyle.OkOnly, MsgTitle)
            Me.Close()
            Exit Sub
        End If
        Dim lLayerIndex As Integer
        ' VB Collection items are 1-based, so the loop runs from 1 to Count.
        For lLayerIndex = 1 To LineLayers.Count
            cmbLay.Items.Add(LineLayers.Item(lLayerIndex))
        Next
        CalibrateRoutes = New etgw_100_92.ETLinearRef
        ' All three pages share one help text, which cmdSRef_Click also uses to restore the
        ' description line after an error.
        WizardPage1.HelpText = msgNorlaTro308
        WizardPage2.HelpText = WizardPage1.HelpText
        WizardPage3.HelpText = WizardPage1.HelpText
    End Sub

    Private Sub CalibrateRoutesWizard_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Select Case eventArgs.KeyCode
            Case System.Windows.Forms.Keys.F1
                ' F1 opens the same help topic as the wizard's Help button.
                Call ShowHelp(Me.Handle.ToInt32, HELPCalibrateRoutes)
        End Select
    End Sub

    Private Sub Wizard1_CancelClick() Handles Wizard1.CancelClick
        ' Only Yes closes the wizard. No leaves every page and value as it was.
        Dim YesNo As MsgBoxResult = MsgBox(msg9, MsgBoxStyle.Question Or MsgBoxStyle.YesNo, MsgTitleCancel)
        Select Case YesNo
            Case MsgBoxResult.Yes
                Me.Close()
            Case MsgBoxResult.No
        End Select
    End Sub

    Private Sub Wizard1_HelpClick() Handles Wizard1.HelpClick
        Call ShowHelp(Me.Handle.ToInt32, HELPCalibrateRoutes)
    End Sub

    ''' <summary>
    ''' NewPage is the page being entered, so entering page 2 re-checks its gate against the current
    ''' controls, and entering page 3 enables Finish without any further check.
    ''' </summary>
    Private Sub Wizard1_OnMoveNext(ByVal NewPage As NorlaTro.WizardPage) Handles Wizard1.OnMoveNext
        If NewPage Is WizardPage2 Then
            CheckNextPage1()
        ElseIf NewPage Is WizardPage3 Then
            CheckNextPage2()
        End If
    End Sub


    Private Sub Wizard1_FinishClick() Handles Wizard1.FinishClick
        'Perform Calibrate Routes
        Dim lLayer As IFeatureLayer
        Dim lLayer1 As IFeatureLayer
        Dim lFeatureClass As IFeatureClass
        Dim lFeatureClass1 As IFeatureClass
        Dim loutputFeatureClass As IFeatureClass
        Dim lOutputFilename As String
        Dim lInputFC As String
        Dim lFieldName As String
        Dim lPointIdFieldName As String
        Dim lFieldMZ As String

        Dim pMxApplication As ESRI.ArcGIS.Framework.IApplication
        Dim pMxDocument As IMxDocument
        Dim pMap As IMap
        Dim ErrMsg As String
        Dim temp_result As String
        Dim op As Boolean
        Dim offset As Boolean


        Dim isselect As Boolean
        Dim Interpolate As Integer
        Dim strMop As String
        Dim dbOut As Boolean


        'Input Point Events
        pMxApplication = ThisApplication
        pMxDocument = pMxApplication.Document
        pMap = pMxDocument.FocusMap
        ' Both layers are looked up again by their combo text, so a layer removed from the map or
        ' renamed after it was picked is not caught here.
        lLayer = GetLayerBayName(cmbLay.Text)
        lFeatureClass = lLayer.FeatureClass

        lLayer1 = GetLayerBayName(cmbLay1.Text)
        lFeatureClass1 = lLayer1.FeatureClass
        lInputFC = cmbLay.Text
        lFieldName = cmbIdField.Text

        lOutputFilename = _OutputSelection.fullName


        'Check if the output feature class is a Personal Geodatabase feature class, and if it is out of
        ' the folder for Personal Geodatabase, and inside an existing Personal Geodatabase.
        'In that case the output will not be created. It has to be in a Personal Geodatabase not in a Folder.
        If _OutputSelection.classReplace = True Then
            ' Runs only when the chosen output replaces an existing class. On failure the error is
            ' shown in red and the output path is cleared, and the wizard stays open so another
            ' output can be picked.
            If Not PerformPersonalCheckClass(_OutputSelection.locationPath, _OutputSelection.baseName, _
            _OutputSelection.locationCategory) Then
                Wizard1.labDescription.Text = msg20 & _OutputSelection.fullName & msg21
                Wizard1.labDescription.ForeColor = Color.Red
                txtResult.Text = ""
                Exit Sub
            End If

        End If
        lPointIdFieldName = cmbPointId.Text
        ' If neither option button is checked, op keeps its default of False, the same as op0.
        If op0.Checked = True Then
            op = False
        Else
            If op1.Checked = True Then op = True
        End If
        lFieldMZ = cmbM.Text

        ' Check distance
        Dim lDistance As Double
        ' A distance that is not numeric skips the whole run silently, and the wizard stays open.
        ' The key filter does not catch pasted text, so this is the only numeric check.
        If IsNumeric(txtDistance.Text) Then
            lDistance = CDbl(txtDistance.Text)
            If opStart0.Checked = True Then
                offset = True
            Else
                If opStart1.Checked = True Then offset = False
            End If
            isselect = chkSelected.Checked
            ' The three interpolation boxes form a bit mask. For example, boxes 0 and 2 checked
            ' give 1 + 4 = 5.
            Interpolate = 0
            If chkInterpolate0.Checked = True Then Interpolate = Interpolate + 1
            If chkInterpolate1.Checked = True Then Interpolate = Interpolate + 2
            If chkInterpolate2.Checked = True Then Interpolate = Interpolate + 4
            ErrMsg = String.Empty
            temp_result = "CalibrateRoutes_log.txt"
            ' Resource strings are picked by appending a number to rString. Entry 40 is logged
            ' before the run, 41 then 42 on success, and 43 then 42 on failure.
            strMop = GetResString(rString & 40)
            dbOut = AddInfoMessage(strMop, Me.Text, True)

            ' All inputs are passed by position, so the argument order must match
            ' ET_CalibrateRoutes. temp_result is a log file name, not a result. A Nothing return
            ' is treated as failure.
            loutputFeatureClass = CalibrateRoutes.ET_CalibrateRoutes(lFeatureClass, lFeatureClass1, lOutputFilename, lFieldName, lPointIdFieldName, temp_result, op, lFieldMZ, _SpatialReference, offset, Interpolate, isselect, lDistance)

            ' The status form takes the wizard's caption and opens at the wizard's top-left
            ' corner. It is modal, so the wizard closes only after it is dismissed.
            Dim StatForm As New dbfrmStat
            StatForm.Text = Me.Text


            If Not loutputFeatureClass Is Nothing Then
                StatForm.labMessage.Text = "CalibrateRoutes Completed!"
                strMop = GetResString(rString & 41)
                dbOut = AddInfoMessage(strMop, Me.Text, True)

                strMop = GetResString(rString & 42)
                dbOut = AddInfoMessage(strMop, String.Empty, False)
                ' Adds the output to the map that was focused when Finish was clicked.
                Call AddLayer2Map(loutputFeatureClass, pMap)

            Else
                If ErrMsg = String.Empty Then
                    StatForm.labMessage.Text = "CalibrateRoutes did not complete."
                Else
                    StatForm.labMessage.Text = ErrMsg
                End If
                strMop = GetResString(rString & 43)
                dbOut = AddInfoMessage(strMop, Me.Text, True)
                strMop = GetResString(rString & 42)
                dbOut = AddInfoMessage(strMop, String.Empty, False)
            End If
            With StatForm
                ' Manual positioning is needed, otherwise Left and Top would be ignored.
                .StartPosition = Windows.Forms.FormStartPosition.Manual
                .Left = Me.Left
                .Top = Me.Top
                .ShowDialog()
                .Dispose()
            End With

            ' The wizard closes, and the document and map references are released, only on the
            ' numeric-distance path.
            Me.Close()


            destroyObject(pMxDocument)
            destroyObject(pMap)
        End If
    End Sub
    ''' <summary>
    ''' Choosing the first layer resets the whole dependent state. It sets the spatial reference
    ''' from the layer, dropping any earlier custom choice, and empties the second layer list and
    ''' its text. It then refills the ID field list and reveals the controls for the rest of page 1.
    ''' </summary>
    Private Sub cmbLay_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbLay.SelectedIndexChanged
        Dim LayerIndex As Integer

        Dim FeatureLayer As IFeatureLayer
        Dim FeatureClass As IFeatureClass
        Dim GeoDataset As IGeoDataset
        Dim SpatialReference As ISpatialReference

        FeatureLayer = GetLayerBayName(cmbLay.Text)
        FeatureClass = FeatureLayer.FeatureClass
        ' The feature class is cast to IGeoDataset to read its spatial reference.
        GeoDataset = FeatureClass
        SpatialReference = GeoDataset.SpatialReference
        labUnits.Text = GetCoordinateSystemDescription(SpatialReference)
        labSRef.Text = SpatialReference.Name
        _SpatialReference = SpatialReference
        Dim lLayers As New Collection
        ' Clearing the second list also empties page 2's field combos the next time a layer is
        ' picked there.
        cmbLay1.Items.Clear()
        cmbLay1.Text = String.Empty
        lLayers = GetPointLayers()
        For LayerIndex = 1 To lLayers.Count
            cmbLay1.Items.Add(lLayers.Item(LayerIndex))
        Next
        Call Ridisegna_Lista_Campi(cmbLay.Text, 1)
        cmdResultShape.Visible = True
        txtResult.Visible = True

        labS1.Visible = True
        labS2.Visible = True
        cmbIdField.Visible = True
        fraSRef.Visible = True

        CheckNextPage()

    End Sub

    Private Sub cmdResultShape_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdResultShape.Click
        'Specifies result path
        Dim BayLayerIndex As Integer = 0

        BayLayerIndex = cmbLay.SelectedIndex
        ' An output cannot be chosen before the first layer, so the path gate in CheckNextPage
        ' stays closed until then.
        If BayLayerIndex < 0 Then
            MsgBox(msg47, MsgBoxStyle.OkOnly, MsgTitle)
            Exit Sub
        End If

        If ShowSelectETDataSetSaveToForm("Calibrate Routes feature class selection", _
                                  _OutputSelection, _
                                  Me) Then
            ' txtResult is filled only when the dialog returns True, so a non-empty path implies
            ' _OutputSelection was set by it.
            txtResult.Text = _OutputSelection.fullName
        Else
            txtResult.Text = String.Empty
        End If
        CheckNextPage()

    End Sub
    ''' <summary>
    ''' Gate for page 1. Next is enabled only when a first layer, an ID field and an output path are
    ''' all set, and the first missing item disables it.
    ''' </summary>
    Private Sub CheckNextPage()
        Dim BayLayerIndex As Integer
        Dim ComboBayId As Integer
        BayLayerIndex = cmbLay.SelectedIndex
        If BayLayerIndex < 0 Then
            Wizard1.CurrentPage.NextEnabled = False
            Exit Sub
        End If


        ComboBayId = cmbIdField.SelectedIndex
        If ComboBayId < 0 Then
            Wizard1.CurrentPage.NextEnabled = False
            Exit Sub
        End If

        If txtResult.Text = String.Empty Then
            Wizard1.CurrentPage.NextEnabled = False

            Exit Sub
        End If

        Wizard1.CurrentPage.NextEnabled = True

    End Sub

    Private Sub cmdSRef_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSRef.Click
        Dim FeatureLayer As IFeatureLayer
        Dim FeatureClass As IFeatureClass
        Dim GeoDataset As IGeoDataset
        Dim SpatialReference As ISpatialReference
        FeatureLayer = GetLayerBayName(cmbLay.Text)
        FeatureClass = FeatureLayer.FeatureClass
        GeoDataset = FeatureClass
        SpatialReference = GeoDataset.SpatialReference
        ' The form is seeded with the layer's own reference and its XY, Z and M precision flags.
        _SpatialReference = ShowSpatialReferenceForm(SpatialReference, _
                                                    SpatialReference.HasXYPrecision(), _
                                                    SpatialReference.HasZPrecision(), _
                                                    SpatialReference.HasMPrecision(), _
                                                    Me.Handle.ToInt32)
        ' Nothing from the form keeps the layer's own reference.
        If _SpatialReference Is Nothing Then
            _SpatialReference = SpatialReference
        Else
            ' An incompatible choice is discarded in favour of the layer's reference. The red
            ' message stays until a compatible choice is made, and this path returns before
            ' re-gating.
            If ComparesSpatialReference2(SpatialReference, _SpatialReference) = False Then
                _SpatialReference = SpatialReference
                Wizard1.labDescription.Text = msgNorlaTro307
                Wizard1.labDescription.ForeColor = Color.Red
                Exit Sub
            Else
                labUnits.Text = GetCoordinateSystemDescription(_SpatialReference)
                Wizard1.labDescription.Text = Wizard1.CurrentPage.HelpText
                Wizard1.labDescription.ForeColor = System.Drawing.SystemColors.ControlText
                labSRef.Text = _SpatialReference.Name

            End If
        End If

        ' This runs the page 2 gate, although the button sits on page 1.
        CheckNextPage1()
    End Sub

    ''' <summary>
    ''' Gate for page 2, which also sets cmbM's state. With op0, measures come from a field, so cmbM
    ''' is enabled and required. With op1, cmbM is cleared and disabled. A point ID field and a
    ''' non-empty distance are always required.
    ''' </summary>
    Private Sub CheckNextPage1()
        Dim ComboBayId As Integer
        ComboBayId = cmbLay1.SelectedIndex
        If ComboBayId < 0 Then
            Wizard1.CurrentPage.NextEnabled = False
            Exit Sub
        End If
        If op0.Checked = True Then
            cmbM.Enabled = True
            If cmbM.SelectedIndex < 0 Then
                Wizard1.CurrentPage.NextEnabled = False
                Exit Sub
            End If
        Else
            If op1.Checked = True Then
                cmbM.Text = String.Empty
                cmbM.Enabled = False
            End If
        End If
        ComboBayId = cmbPointId.SelectedIndex
        If ComboBayId < 0 Then
            Wizard1.CurrentPage.NextEnabled = False
            Exit Sub
        End If
        If txtDistance.Text = String.Empty Then
            Wizard1.CurrentPage.NextEnabled = False
            Exit Sub
        End If

        Wizard1.CurrentPage.NextEnabled = True

    End Sub

    Private Sub CheckNextPage2()
        ' Page 3 has no inputs to check, so Finish is enabled unconditionally.
        Wizard1.CurrentPage.FinishEnabled = True
    End Sub
    ''' <summary>
    ''' paramTOOL 1 fills the ID field list of the first layer. Any other value fills page 2's point
    ''' ID and measure lists. Each call clears the lists it fills, so earlier selections are lost.
    ''' </summary>
    Private Sub Ridisegna_Lista_Campi(ByVal LayerName As String, ByVal paramTOOL As Integer)
        Dim ipInFeatLayer As IFeatureLayer
        Dim pFeatureClass As IFeatureClass
        Dim pfields As IFields
        Dim pField As IField
        Dim itemsCount As Integer
        Dim conta As Integer
        pField = Nothing




        ipInFeatLayer = GetLayerBayName(LayerName)
        pFeatureClass = ipInFeatLayer.FeatureClass
        pfields = pFeatureClass.Fields
        Select Case paramTOOL
            Case 1
                cmbIdField.Items.Clear()
                For itemsCount = 0 To pfields.FieldCount - 1
                    pField = pfields.Field(itemsCount)
                    Select Case pField.Type
                        ' Only integer, small integer, single, double and string fields are
                        ' listed. OID, geometry and other field types are skipped.
                        Case ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeInteger, esriFieldType.esriFieldTypeSmallInteger, _
                            esriFieldType.esriFieldTypeSingle, esriFieldType.esriFieldTypeDouble, esriFieldType.esriFieldTypeString
                            conta = cmbIdField.Items.Add(pField.Name)
                        Case Else
                    End Select
                Next

            Case Else
                cmbPointId.Items.Clear()
                cmbM.Items.Clear()
                For itemsCount = 0 To pfields.FieldCount - 1
                    pField = pfields.Field(itemsCount)
                    Select Case pField.Type
                        ' Numeric fields go to both lists. For example, a Double field appears as
                        ' both a point ID and a measure, while a String field at 393 is offered
                        ' only as a point ID.
                        Case ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeInteger, esriFieldType.esriFieldTypeSmallInteger, _
                            esriFieldType.esriFieldTypeSingle, esriFieldType.esriFieldTypeDouble

                            conta = cmbPointId.Items.Add(pField.Name)
                            conta = cmbM.Items.Add(pField.Name)

                        Case esriFieldType.esriFieldTypeString
                            conta = cmbPointId.Items.Add(pField.Name)

                    End Select

                Next

                ' Without M values in the point class, the op1 choice is disabled and op0 is
                ' forced on, so cmbM becomes required.
                If CheckIfShapeFileIsM(pFeatureClass) Then
                    op1.Enabled = True
                Else
                    op1.Enabled = False
                    op0.Checked = True
                End If

        End Select

    End Sub

    Private Sub op0_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles op0.CheckedChanged


    End Sub

    ''' <summary>
    ''' The same cmbM handling as in CheckNextPage1, applied at once on click and then re-gated.
    ''' </summary>
    Private Sub op0_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles op0.Click
        cmbM.Enabled = True
        CheckNextPage1()

    End Sub



    Private Sub op1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles op1.Click
        cmbM.Text = String.Empty
        cmbM.Enabled = False
        CheckNextPage1()
    End Sub
    Private Sub txtDistance_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtDistance.KeyPress
        Dim keyascii As Char = eventArgs.KeyChar
        ' Setting Handled to True suppresses the typed character, so ValidateNumeric returning
        ' True rejects the key.
        eventArgs.Handled = ValidateNumeric(CType(eventSender, System.Windows.Forms.TextBox), keyascii, False)
    End Sub
    Private Sub txtDistance_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtDistance.TextChanged
        ' Re-gates on every edit, because CheckNextPage1 only tests that the text is non-empty.
        CheckNextPage1()
    End Sub


    Private Sub CmbLay1_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbLay1.SelectedIndexChanged
        ' Refills the point ID and measure lists for the new second layer and resets the op
        ' options by M support. The re-gate then finds both field combos empty and disables Next
        ' until they are chosen again.
        Ridisegna_Lista_Campi(cmbLay1.Text, 2)
        CheckNextPage1()
    End Sub

    Private Sub cmbPointId_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbPointId.SelectedIndexChanged
        ' Re-gates page 2 after the point ID choice changes.
        CheckNextPage1()
    End Sub

    Private Sub cmbM_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbM.SelectedIndexChanged
        ' Re-gates page 2 after the measure field choice changes, which matters only while op0 is
        ' checked.
        CheckNextPage1()
    End Sub

End Class
End Namespace
