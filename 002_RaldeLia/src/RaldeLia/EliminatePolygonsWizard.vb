' Collects the settings for eliminating polygons from a map feature layer and passes them to
' WGTEGeneralFR.ET_EliminateRun2 when Finish is clicked. The user picks an input layer from
' cmbLay, an output target through the save dialog, and how candidate polygons are chosen: the
' current map selection, or a thickness or circularity threshold applied through WGTEGeneralFR.
' The user also picks how those polygons are merged or deleted. The count of candidates is kept as
' text in labSelected, and gQueryDefinition and rec_GP1Fields carry the selection filter and the
' output target to the Finish handler. After each change, the event handlers call
' GP1LimitExitCols2, GP1LimitExitCols5 or GP1LimitExitCols5b to enable or disable Next and Finish
' on the current page.
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Framework
Imports RaldeLia.VBARUtils.Module_Generals
Imports RaldeLia.VBARUtils.VelriVan_Settings
Imports RaldeLia.VBARUtils.EnviroSettings
Imports RaldeLia.VBARUtils.Module1
Imports RaldeLia.VBARUtils.Module_helperFunctions_for_se
Imports RaldeLia.VBARUtils.ModLayoutTools
Imports RaldeLia.VBARUtils.ModApplication
Imports RaldeLia.VBARUtils.ModFile_management
Imports RaldeLia.VBARUtils.ModRasterTools
Imports RaldeLia.VBARUtils.ModStringFunctions
Imports RaldeLia.VBARUtils.ModFields
Imports RaldeLia.VBARUtils.ModFeatureClass
Imports RaldeLia.VBARUtils.ModFiles_and_Folders
Imports RaldeLia.VBARUtils.ModMapLayers
Imports RaldeLia.VBARUtils.ModReg
Imports RaldeLia.VBARUtils.ModTables
Imports RaldeLia.VBARUtils.ModGeneralTools_3
Imports RaldeLia.VBARUtils.ModGeneralTools_2

Namespace RaldeLia
    Public Class EliminatePolygonsWizard

        ''' <summary>
        ''' Holds whatever filter the last opAttribute_Click check returned, possibly Nothing; it is
        ''' passed to the eliminate run whichever candidate option is chosen at Finish.
        ''' </summary>
        Private gQueryDefinition As IQueryFilter2
        ''' <summary>
        ''' Output target filled by pSaveFileGeodatabase in cmdResultShape_Click; fullName is both
        ''' shown in txtResult and used as the save path, and classReplace triggers an existence
        ''' check at Finish.
        ''' </summary>
        Private rec_GP1Fields As SaveFileRecord
        ''' <summary>
        ''' Engine object created once in the constructor and reused for the statistics, the
        ''' threshold selections and the final eliminate run.
        ''' </summary>
        Private WGTEGeneralFR As etgw_100_92.WGTEGeneralFR

        Public Sub New()
            MyBase.New()
            'This call is required by the Windows Form Designer.
            Application.DoEvents()

            InitializeComponent()

            'Get Layers
            Dim lLayers As Collection
            lLayers = New Collection
            Dim lLayerCode As Integer
            ' The code is handed to pFillLayers, whose returned items become the entries of
            ' cmbLay; cmbLay.Text is later resolved back to a layer with pFLayer.
            lLayerCode = 7513                   '***** Enter a Layer Code for the layers to be opened
            lLayers = pFillLayers(lLayerCode)   '***** Get the Layers based on the layer code

            ' A Nothing result and an empty collection are handled the same way: the same message
            ' is shown and the form is closed before the combo is filled.
            If lLayers Is Nothing Then
                Dim i As MsgBoxResult = MsgBox(pLanguage.getTranslationNoAutoSize(109534), MsgBoxStyle.OkOnly, pLanguage.getTranslationNoAutoSize(109593))
                Me.Close()
                Exit Sub
            Else
                If lLayers.Count = 0 Then
                    MsgBox(pLanguage.getTranslationNoAutoSize(109534), MsgBoxStyle.OkOnly, pLanguage.getTranslationNoAutoSize(109593))
                    Me.Close()
                    Exit Sub
                End If
            End If
            ' VB Collection items are 1-based, so the loop runs from 1 to Count.
            For i As Integer = 1 To lLayers.Count
                cmbLay.Items.Add(lLayers.Item(i))
            Next i

            ' Created only after the layer check passes, so an early exit leaves this field unset.
            WGTEGeneralFR = New etgw_100_92.WGTEGeneralFRClass

            'Input parameters tooltips
            WizardPage1.HelpText = pLanguage.getTranslation11(20251)
            ' Each wizard page gets its own translated help text.
            WizardPage2.HelpText = pLanguage.getTranslation11(191735)
            WizardPage3.HelpText = pLanguage.getTranslation11(192487)

        End Sub

#Region "Help Click"
        ''' <summary>
        ''' F1 opens the same help topic as the wizard's Help button.
        ''' </summary>
        Private Sub EliminatePolygonsWizard_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
            Select Case e.KeyCode
                Case Keys.F1
                    Help_Open(Me.Handle.ToInt32, pLanguage.getTranslation11(191198))
            End Select
        End Sub

        Private Sub Wizard1_HelpClick() Handles Wizard1.HelpClick
            Help_Open(Me.Handle.ToInt32, pLanguage.getTranslation11(191198))        'General Polygon Wizard
        End Sub
#End Region
        '*------------------------------------------------------------------------------------------
        ' * Cancel Button

#Region "Cancel Click"
        Private Sub Wizard1_CancelClick() Handles Wizard1.CancelClick
            ' Only a Yes answer closes the form; any other answer leaves the wizard where it was.
            Dim iresult As MsgBoxResult = MsgBox(pLanguage.getTranslationNoAutoSize(109046), MsgBoxStyle.Question + MsgBoxStyle.YesNo, pLanguage.getTranslation11(109131))      'would you like cancel this Wizard?
            Select Case iresult
                Case MsgBoxResult.Yes
                    Me.Close()
            End Select
        End Sub
#End Region
        ''' <summary>
        ''' Leaving page 2 re-checks the candidate count, and leaving page 3 re-checks the field
        ''' requirement, so the Next or Finish state matches the latest control values.
        ''' </summary>
        Private Sub Wizard1_OnMoveNext(ByVal CurrentPage As NorlaTro.WizardPage) Handles Wizard1.OnMoveNext


            If CurrentPage Is WizardPage2 Then
                GP1LimitExitCols5()

            ElseIf CurrentPage Is WizardPage3 Then
                GP1LimitExitCols5b()

            End If

        End Sub
        Private Sub Wizard1_FinishClick() Handles Wizard1.FinishClick
            Dim pResultOK As Boolean
            Dim User_Choice1 As Double
            Dim errorReportFolder As String
            Dim ErrorFeedback As ShowFeedBack

            Dim pApp As IApplication = pFramework
            Dim pMap As IMap
            Dim pMxDoc As IMxDocument = pApp.Document
            pMap = pMxDoc.FocusMap

            Dim pFormCaption As String
            Dim pMergeField As String
            Dim pMergeAttribute As String
            Dim pOutLayerName As String
            Dim rule As String

            'Get variables from Form
            pFormCaption = Me.Text
            ' The first argument to the run is the input layer's name from cmbLay.
            pOutLayerName = cmbLay.Text
            Dim pSaveResultsAs As String = rec_GP1Fields.fullName

            ' If the user chose to replace an existing class that has since disappeared, the run
            ' is abandoned with a red message, and txtResult is cleared so a new target must be
            ' picked.
            If rec_GP1Fields.classReplace = True Then
                If pFileExist(rec_GP1Fields.locationPath, rec_GP1Fields.baseName, rec_GP1Fields.locationCategory) = False Then
                    Wizard1.labDescription.Text = pLanguage.getTranslationNoAutoSize(110463) & rec_GP1Fields.fullName & pLanguage.getTranslationNoAutoSize(110498)              'The file   ' has been deleted and can not be replaced
                    Wizard1.labDescription.ForeColor = Drawing.Color.Red
                    Me.txtResult.Text = ""
                    Exit Sub
                End If
            End If

            ' orderedBy names the candidate method for the engine. The selection option sends a
            ' threshold of 0, and the other two parse txtRatio, for example "0.60000000" becomes
            ' 0.6.
            Dim orderedBy As String
            If Me.opAttribute.Checked = True Then
                orderedBy = "Selection"
                User_Choice1 = 0
            ElseIf Me.opThickness.Checked = True Then
                orderedBy = "Thickness"
                User_Choice1 = Convert.ToDouble(Me.txtRatio.Text)
            ElseIf Me.opCircularity.Checked = True Then
                orderedBy = "Circularity"
                User_Choice1 = Convert.ToDouble(Me.txtRatio.Text)
            Else
                ' With no candidate option checked, Finish returns without any message.
                Exit Sub
            End If

            ' pMergeField stays empty unless the field-value option is chosen, and in that case a
            ' field must be picked in cmbField.
            pMergeField = String.Empty
            If Me.opDelete.Checked Then
                pMergeAttribute = "Delete"
            ElseIf Me.opLargest.Checked Then
                pMergeAttribute = "largest"
            ElseIf Me.opLongest.Checked Then
                pMergeAttribute = "longestweed"
            ElseIf Me.opField.Checked Then
                pMergeAttribute = "Field_Value"
                If cmbField.SelectedIndex < 0 Then
                    Dim iresult As MsgBoxResult = MsgBox(pLanguage.getTranslationNoAutoSize(191225), MsgBoxStyle.OkOnly, pLanguage.getTranslation11(214))     'Missing Attribute Field Value
                    Exit Sub
                Else
                    pMergeField = Me.cmbField.Text
                End If

            ElseIf Me.opIdentify.Checked Then
                pMergeAttribute = "Identify"
            Else
                Exit Sub
            End If

            'Init Error Report
            rule = String.Empty
            ' The error report folder argument comes from a translated string, not from user
            ' input.
            errorReportFolder = pLanguage.getTranslationNoAutoSize(109163)
            pWriteLog(pLanguage.getTranslationNoAutoSize(109206), pFormCaption, True)

            ' Even for the thickness and circularity options, the filter left by the selection
            ' option is passed along; it is Nothing if that option was never used.
            Dim pQF As IQueryFilter = gQueryDefinition
            ' rule is read after the call, and if it is still empty the generic failure text is
            ' shown instead.
            pResultOK = WGTEGeneralFR.ET_EliminateRun2(pOutLayerName, pSaveResultsAs, orderedBy, User_Choice1, pMergeAttribute, pQF, errorReportFolder, pMergeField, pMap, rule)

            ErrorFeedback = New ShowFeedBack
            ErrorFeedback.Text = pFormCaption

            If pResultOK = True Then
                ErrorFeedback.txtFeedback.Text = pLanguage.getTranslationNoAutoSize(53674)
                pWriteLog(pLanguage.getTranslationNoAutoSize(109219), pFormCaption, True)
                pWriteLog(pLanguage.getTranslationNoAutoSize(109238), "", False)
            Else
                If rule = String.Empty Then
                    ErrorFeedback.txtFeedback.Text = pLanguage.getTranslationNoAutoSize(109329)
                Else
                    ErrorFeedback.txtFeedback.Text = rule
                End If
                pWriteLog(pLanguage.getTranslationNoAutoSize(109519), pFormCaption, True)
                pWriteLog(pLanguage.getTranslationNoAutoSize(109238), "", False)
            End If

            ' The feedback dialog opens modally at the wizard's top-left corner. After it closes
            ' it is disposed, the wizard closes, and the document and map COM references are
            ' released.
            ErrorFeedback.StartPosition = FormStartPosition.Manual
            ErrorFeedback.Left = Me.Left
            ErrorFeedback.Top = Me.Top
            Dim iresult2 As DialogResult = ErrorFeedback.ShowDialog
            ErrorFeedback.Dispose()
            Me.Close()
            ReleaseComObject(pMxDoc)
            ReleaseComObject(pMap)

        End Sub
        'Validate Input and output Layers
        '*******************************************************************************************

#Region "Validate Input and output Layers"

        ''' <summary>
        ''' Choosing a layer reveals the output controls, refills the field list for that layer, and
        ''' re-evaluates whether Next may be enabled.
        ''' </summary>
        Private Sub cmbLay_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbLay.SelectedIndexChanged
            labS1.Visible = True
            txtResult.Visible = True
            cmdResultShape.Visible = True

            Dim Ds As IFeatureClass
            Dim pFeatureLayer As IFeatureLayer
            Dim pGeoDS As IGeoDataset
            Dim pSpatialReference As ISpatialReference2
            pFeatureLayer = pFLayer(cmbLay.Text)

            Ds = pFeatureLayer.FeatureClass
            pGeoDS = Ds
            pSpatialReference = pGeoDS.SpatialReference

            ' The field combo must match the chosen layer, because the field-value merge option
            ' reads from it.
            GP1Combo_Table(cmbLay.Text)
            GP1LimitExitCols2()

        End Sub
        '******************************************************************************
        Private Sub cmdResultShape_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdResultShape.Click
            ' An output target can only be chosen once an input layer is selected.
            If cmbLay.SelectedIndex < 0 Then
                Dim iresult As MsgBoxResult = MsgBox(pLanguage.getTranslationNoAutoSize(110688), MsgBoxStyle.OkOnly, pLanguage.getTranslation11(214))
                Exit Sub
            End If
            Dim lCaption As String
            lCaption = pLanguage.getTranslationNoAutoSize(110739)
            ' A cancelled or failed save dialog clears txtResult, which GP1LimitExitCols2 treats
            ' as having no output, so Next is disabled.
            If pSaveFileGeodatabase(lCaption, rec_GP1Fields, Me) = True Then

                txtResult.Text = rec_GP1Fields.fullName

            Else
                txtResult.Text = String.Empty
            End If
            GP1LimitExitCols2()

        End Sub
        ''' <summary>
        ''' Next is enabled only when both an input layer and an output path are set.
        ''' </summary>
        Private Sub GP1LimitExitCols2()
            If cmbLay.SelectedIndex < 0 Then
                Wizard1.CurrentPage.NextEnabled = False
                Exit Sub
            End If
            If txtResult.Text = String.Empty Then
                Wizard1.CurrentPage.NextEnabled = False
                Exit Sub
            End If

            Wizard1.CurrentPage.NextEnabled = True
        End Sub
        ''' <summary>
        ''' The candidate count is read back from labSelected. A count of 0 blocks Next, while for
        ''' example "12" enables it.
        ''' </summary>
        Private Sub GP1LimitExitCols5()
            Dim pFormula As String = String.Empty
            Dim value As Double = Convert.ToDouble(Me.labSelected.Text)
            If value = 0 Then
                Wizard1.CurrentPage.NextEnabled = False
            Else
                Wizard1.CurrentPage.NextEnabled = True
            End If
        End Sub
        ''' <summary>
        ''' Finish is blocked only when the field-value option is chosen without a field; all other
        ''' merge options allow it.
        ''' </summary>
        Private Sub GP1LimitExitCols5b()
            Dim pFormula As String = String.Empty

            If opField.Checked = True Then
                If cmbField.SelectedIndex < 0 Then
                    Wizard1.CurrentPage.FinishEnabled = False
                    Exit Sub
                End If
            End If
            Wizard1.CurrentPage.FinishEnabled = True

        End Sub


#End Region

#Region "GroupBox1"
        ''' <summary>
        ''' The selection option hides the threshold controls and validates the user's existing map
        ''' selection instead.
        ''' </summary>
        Private Sub opAttribute_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles opAttribute.Click
            fraStats.Visible = False
            labRatio.Visible = False
            txtRatio.Visible = False
            cmdRatio.Visible = False
            Dim pLayerNames As New Collection
            Me.labSelected.Text = "0"
            Dim pHandle As IntPtr = Me.Handle
            ' The returned collection holds the name of the layer that has the selection as item 1
            ' and its query filter as item 2.
            pLayerNames = pGetLayerSelectionQF(cmbLay.Text, pHandle)
            Dim Count As Long

            Dim ipLayerField As String = CStr(pLayerNames(1))
            gQueryDefinition = CType(pLayerNames(2), IQueryFilter2)
            ' With no filter or no layer name, the count is reset to 0 so Next stays disabled.
            If gQueryDefinition Is Nothing Or ipLayerField = "" Then
                Dim iresult As MsgBoxResult = MsgBox(pLanguage.getTranslationNoAutoSize(191254), MsgBoxStyle.OkOnly, pLanguage.getTranslationNoAutoSize(109593))    '"Select at least one polygon at your layer before starting."
                Me.labSelected.Text = "0"
                GP1LimitExitCols5()
                Exit Sub
            End If
            ' A selection on a different layer than the one chosen in cmbLay is rejected, because
            ' the filter would not apply to the input layer.
            If ipLayerField <> cmbLay.Text Then
                Dim iresult As MsgBoxResult = MsgBox(pLanguage.getTranslationNoAutoSize(191289) & cmbLay.Text & pLanguage.getTranslationNoAutoSize(191316), MsgBoxStyle.OkOnly, pLanguage.getTranslationNoAutoSize(109593))
                Me.labSelected.Text = "0"
                GP1LimitExitCols5()
                Exit Sub
            End If

            ' The count returned by pGetCountOrderedBy becomes the gate value for Next.
            Count = pGetCountOrderedBy(cmbLay.Text)
            Me.labSelected.Text = CStr(Count)

            GP1LimitExitCols5()
        End Sub

        ''' <summary>
        ''' The threshold options show the statistics panel and clear the map selection, and
        ''' labSelected is reset to 0, so Next stays disabled until cmdRatio selects polygons.
        ''' </summary>
        Private Sub opThickness_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles opThickness.Click
            fraStats.Visible = True
            labRatio.Visible = True
            txtRatio.Visible = True
            cmdRatio.Visible = True
            Dim pac As IActiveView
            Dim pApp As IApplication = pFramework
            Dim pMap As IMap
            Dim mxDoc As IMxDocument
            mxDoc = pApp.Document
            pMap = mxDoc.FocusMap

            pac = pMap
            pac.Refresh()

            Me.labSelected.Text = "0"
            fraStats.Text = "Shape Stats"

            pMap.ClearSelection()

            GP1LimitExitCols5()
            Try
                'Get preliminary shape stats
                Dim overrall_stats() As String
                ' The engine returns statistics as "min;max;mean", and each part is formatted to 8
                ' decimals. The default threshold is min × 1.2, for example min 0.5 gives
                ' 0.60000000.
                overrall_stats = Split(WGTEGeneralFR.ET_EliminateThicknessStats(cmbLay.Text, pMap), ";")
                Me.labMin.Text = "Min: " & FormatNumber(overrall_stats(0), 8)
                Me.labMax.Text = "Max: " & FormatNumber(overrall_stats(1), 8)
                Me.labMean.Text = "Mean: " & FormatNumber(overrall_stats(2), 8)

                Me.txtRatio.Text = FormatNumber((CType(overrall_stats(0), Double) * 1.2), 8)
            Finally
                ReleaseComObject(mxDoc)
            End Try

        End Sub

        ''' <summary>
        ''' Works like opThickness_Click, but with circularity statistics and a different panel
        ''' caption.
        ''' </summary>
        Private Sub opCircularity_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles opCircularity.Click
            fraStats.Visible = True
            labRatio.Visible = True
            txtRatio.Visible = True
            cmdRatio.Visible = True
            Dim pac As IActiveView
            Dim pApp As IApplication = pFramework
            Dim pMap As IMap
            Dim mxDoc As IMxDocument
            mxDoc = pApp.Document
            pMap = mxDoc.FocusMap

            pac = pMap
            pac.Refresh()

            Me.labSelected.Text = "0"
            fraStats.Text = "Circularity Stats"

            pMap.ClearSelection()
            GP1LimitExitCols5()
            Try
                'Get preliminary shape stats
                Dim overrall_stats() As String
                ' Same "min;max;mean" layout as the thickness statistics, with the same min × 1.2
                ' default threshold.
                overrall_stats = Split(WGTEGeneralFR.ET_EliminateCircularityStats(cmbLay.Text, pMap), ";")
                Me.labMin.Text = "Min: " & FormatNumber(overrall_stats(0), 8)
                Me.labMax.Text = "Max: " & FormatNumber(overrall_stats(1), 8)
                Me.labMean.Text = "Mean: " & FormatNumber(overrall_stats(2), 8)

                Me.txtRatio.Text = FormatNumber((CType(overrall_stats(0), Double) * 1.2), 8)
            Finally
                ReleaseComObject(mxDoc)
            End Try
        End Sub
        Private Sub cmdRatio_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdRatio.Click

            Dim pLayer As IFeatureLayer = pFLayer(cmbLay.Text)
            Dim mxDoc As IMxDocument

            Dim pApp As IApplication = pFramework
            mxDoc = pApp.Document
            Dim pMap As IMap
            pMap = mxDoc.FocusMap
            Dim pac As IActiveView
            pac = pMap

            ' Min and max are recovered from the label text by splitting off the prefix, for
            ' example "Min: 0.50000000" becomes 0.5.
            Dim min_value As Double = CDbl(Split(Me.labMin.Text, "Min: ", 2)(1))
            Dim max As Double = CDbl(Split(Me.labMax.Text, "Max: ", 2)(1))

            ' Non-numeric input is replaced by min × 1.2 and nothing is selected, so the user must
            ' press the button again.
            If Not IsNumeric(Me.txtRatio.Text) Then
                Me.txtRatio.Text = CStr(min_value * 1.2)
                Exit Sub
            End If
            ' The threshold must satisfy min ≤ value < max. With min 0.5 and max 3, the values 3
            ' and 0.4 are reset to 0.6, while 1 is accepted.
            If CDbl(Me.txtRatio.Text) >= max Then
                Dim i As MsgBoxResult = MsgBox(pLanguage.getTranslationNoAutoSize(191485), MsgBoxStyle.OkOnly, pLanguage.getTranslationNoAutoSize(214))      'The ratio that you have informed is bigger than all polygons 
                Me.txtRatio.Text = CStr(min_value * 1.2)
                Exit Sub
            ElseIf CDbl(Me.txtRatio.Text) < min_value Then
                MsgBox(pLanguage.getTranslationNoAutoSize(191610), MsgBoxStyle.OkOnly, pLanguage.getTranslationNoAutoSize(214))      'The ratio that you have informed is smaller than all polygons
                Me.txtRatio.Text = CStr(min_value * 1.2)
                Exit Sub
            End If
            Try


                ' The select call returns how many polygons meet the threshold. That count goes to
                ' labSelected, the map is refreshed to show the new selection, and Next is
                ' re-evaluated.
                Dim returned_count As String
                If Me.opThickness.Checked Then
                    returned_count = CStr(WGTEGeneralFR.ET_EliminateThicknessSelect(pLayer, CDbl(Me.txtRatio.Text)))
                ElseIf Me.opCircularity.Checked Then
                    returned_count = CStr(WGTEGeneralFR.ET_EliminateCircularitySelect(pLayer, CDbl(Me.txtRatio.Text)))
                Else
                    returned_count = pLanguage.getTranslationNoAutoSize(44994)      '0
                End If
                Me.labSelected.Text = returned_count
                pac.Refresh()
                GP1LimitExitCols5()
            Finally
                ReleaseComObject(mxDoc)
            End Try
        End Sub

        Private Sub txtRatio_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtRatio.KeyPress
            Dim KeyChar As Char
            Dim Sender As System.Windows.Forms.TextBox = CType(eventSender, System.Windows.Forms.TextBox)
            KeyChar = eventArgs.KeyChar
            ' Setting Handled to True, as AllowOnlyNumericInput decides, discards the typed
            ' character.
            eventArgs.Handled = AllowOnlyNumericInput(Sender, KeyChar, False)
        End Sub
        Private Sub txtRatio_TextChanged(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles txtRatio.TextChanged


            ' Editing the threshold does not change labSelected, so Next keeps its state until
            ' cmdRatio recounts.
            GP1LimitExitCols5()
        End Sub

#End Region

#Region "Combo Tables"

        ''' <summary>
        ''' Lists the layer's attribute fields in cmbField so one can be chosen for the field-value
        ''' merge option.
        ''' </summary>
        Private Sub GP1Combo_Table(ByVal lGP1layerName As String)
            'Fills the field combo box based on the layer name

            '***** open Feature Layer
            Dim ipFeatureLayer As IFeatureLayer
            Dim i As Integer
            Dim lField As IField = Nothing
            ipFeatureLayer = pFLayer(lGP1layerName)

            '***** Open fields group
            Dim pFields As IFields
            Dim pDs As IFeatureClass = ipFeatureLayer.FeatureClass
            pFields = pDs.Fields

            Try
                Me.cmbField.Items.Clear()
                ' Geometry, BLOB, OID, raster, GlobalID and GUID fields are skipped, so only
                ' attribute-type fields are offered.
                For i = 0 To pFields.FieldCount - 1
                    lField = pFields.Field(i)
                    '***** Exclude geometry, BLOB, OID, raster, GlobalID and GUID
                    If lField.Type = esriFieldType.esriFieldTypeGeometry Or lField.Type = esriFieldType.esriFieldTypeBlob Or lField.Type = esriFieldType.esriFieldTypeOID Or lField.Type = esriFieldType.esriFieldTypeRaster Or lField.Type = esriFieldType.esriFieldTypeGlobalID Or lField.Type = esriFieldType.esriFieldTypeGUID Then Continue For
                    Me.cmbField.Items.Add(lField.Name)

                Next
            Catch
            Finally
                ReleaseComObject(ipFeatureLayer)
                ReleaseComObject(pDs)
                ReleaseComObject(pFields)
                ReleaseComObject(lField)
            End Try
        End Sub
        ''' <summary>
        ''' Only the field-value option shows cmbField; each of the other merge options hides it.
        ''' </summary>
        Private Sub opDelete_Click(sender As Object, e As EventArgs) Handles opDelete.Click
            cmbField.Visible = False
        End Sub

        Private Sub opLargest_Click(sender As Object, e As EventArgs) Handles opLargest.Click
            cmbField.Visible = False
        End Sub

        Private Sub opLongest_Click(sender As Object, e As EventArgs) Handles opLongest.Click
            cmbField.Visible = False
        End Sub

        Private Sub opField_Click(sender As Object, e As EventArgs) Handles opField.Click
            cmbField.Visible = True
        End Sub

        Private Sub opIdentify_Click(sender As Object, e As EventArgs) Handles opIdentify.Click
            cmbField.Visible = False
        End Sub

        ''' <summary>
        ''' Picking a field can enable Finish when the field-value option is active.
        ''' </summary>
        Private Sub cmbField_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbField.SelectedIndexChanged
            GP1LimitExitCols5b()
        End Sub

#End Region

    End Class

End Namespace
