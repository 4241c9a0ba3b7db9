' A three-page wizard collects the parameters for converting a polygon layer of the active ArcMap
' data frame into polylines, then runs the conversion through a utility object. On page 1 the user
' picks a polygon layer and a result shape; picking a layer fills the tolerance box, the units
' label and the field list. Page 2 checks the fuzzy tolerance and requires an ID field, and page 3
' can also ask for an overlaps shape. The handlers call a pPopulate routine after each change to
' enable the page's Next or Finish button. Finish deletes any existing output marked for
' replacement, runs the conversion and shows the outcome in a result dialog.
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

Namespace RaldeLia
Public Class PolygonToPolylineAdvancedWizard
    Inherits System.Windows.Forms.Form

#Region "UserDefinedVariables"
    Private strApplication As String ' Application name
    ''' <summary>
    ''' The tolerance read from the selected layer's feature class each time the layer changes,
    ''' shown formatted with frmXFormat.
    ''' </summary>
    Private dblFuzzyDefault As Double
    ''' <summary>
    ''' Result shape definition filled by fDefineNewShape from the result button; Finish reads its
    ''' full name and its replace flag and location.
    ''' </summary>
    Private newShape As ETshapeDatapath
    ''' <summary>
    ''' Overlaps shape definition; Finish reads it only when the overlaps box is checked.
    ''' </summary>
    Private resultShape As New ETshapeDatapath
    ''' <summary>
    ''' Runs the actual conversion in Finish; it is created once in the constructor.
    ''' </summary>
    Private myUtilities As etgw_100_92.WGTEGeneralFR
#End Region

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()
        System.Windows.Forms.Application.DoEvents()
        'Required by the Windows Form Designer
        InitializeComponent()

        'Get list of layers using currently active data frame
        Dim col As New Collection
        ' The layer list replaces the empty collection created above; only polygon layers are
        ' requested.
        col = cArcGisLayers("Polygon")

        ' Nothing and an empty collection are tested separately because Count cannot be read on
        ' Nothing; both show the same message and close the form.
        If col Is Nothing Then
            Dim rvVar As MsgBoxResult = MsgBox(msgZeroLay, MsgBoxStyle.OkOnly, cOhje)
            Me.Close()
            Exit Sub
        End If
        If col.Count = 0 Then
            Dim rvVar As MsgBoxResult = MsgBox(msgZeroLay, MsgBoxStyle.OkOnly, cOhje)
            Me.Close()
            Exit Sub
        End If

        'Loop through collection and add to combobox
        Dim i As Integer
        ' Collection is 1-based, so the loop runs from 1 to Count.
        For i = 1 To col.Count
            cmbLay.Items.Add(col(i))
        Next

        'Create instance of utility class
        myUtilities = New etgw_100_92.WGTEGeneralFR

        'Add KeyTips
        WizardPage1.HelpText = keytipHorizontal
        ' All three pages share the same help text.
        WizardPage2.HelpText = WizardPage1.HelpText
        WizardPage3.HelpText = WizardPage1.HelpText
    End Sub

#End Region

#Region "UserDefinedFunctions"
    ''' <summary>
    ''' F1 opens the same help topic as the wizard's help button, keyed to this window's handle.
    ''' </summary>
    Private Sub frmPolygonToPolylineAdvanced_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Select Case eventArgs.KeyCode
            Case Keys.F1
                Call VelriVanHelp(Me.Handle.ToInt32, myTopicHelpDll)
        End Select
    End Sub

    Private Sub Wizard1_HelpClick() Handles Wizard1.HelpClick
        Call VelriVanHelp(Me.Handle.ToInt32, myTopicHelpDll)
    End Sub

    Private Sub Wizard1_CancelClick() Handles Wizard1.CancelClick
        ' Cancel only closes the wizard after the user confirms with Yes.
        Dim rvVar As MsgBoxResult = MsgBox(msgCancel, MsgBoxStyle.YesNo + MsgBoxStyle.Question, msgTitle)
        If rvVar = MsgBoxResult.Yes Then
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Each forward move revalidates the destination page, so its Next or Finish state reflects
    ''' values entered earlier: page 2 rechecks tolerance and field, page 3 the overlaps path.
    ''' </summary>
    Private Sub Wizard1_OnMoveNext(ByVal NewPage As NorlaTro.WizardPage) Handles Wizard1.OnMoveNext
        If NewPage Is WizardPage2 Then
            Call pPopulateFuzzyControls()
        ElseIf NewPage Is WizardPage3 Then
            Call pPopulateOverlaps()
        End If
    End Sub

    ''' <summary>
    ''' Run the conversion with the parameters of all pages
    ''' </summary>
    Private Sub Wizard1_FinishClick() Handles Wizard1.FinishClick
        Dim blnOverlaps As Boolean
        Dim blnResult As Boolean
        Dim blnAddOverlaps As Boolean
        Dim strMessage As String
        Dim myResult As frmResult
        Dim dblFuzzy As Double
        Dim myApplication As IApplication = CType(m_application, IApplication)
        Dim myMap As IMap
        Dim myDocument As IMxDocument = CType(myApplication.Document, IMxDocument)
        myMap = myDocument.FocusMap
        Dim strTitle As String = Me.Text
        Dim strOverlaps As String
        Dim strLayer As String = cmbLay.Text
        Dim strOverlapsPath As String
        Dim strField As String = cmbField.Text
        Dim strError As String
        ' The result path is taken from the definition made on page 1, not from the text box.
        Dim strResult As String = newShape.fullName

        'Check if existing result shape can be replaced
        If newShape.classReplace Then
            ' When the result is marked for replacement, the existing class is deleted before
            ' running; if that fails, the name is shown in red, the result box is cleared and
            ' nothing runs.
            If Not fDeleteExisting(newShape.locationPath, newShape.baseName, newShape.locationCategory) Then
                Wizard1.labDescription.Text = "" & newShape.fullName & ""
                Wizard1.labDescription.ForeColor = Color.Red
                txtResult.Text = ""
                Exit Sub
            End If
        End If

        ' CDbl uses the current culture and throws if the text is not a number, so this depends on
        ' the page 2 validation having passed.
        dblFuzzy = CDbl(txtFuzzy.Text)
        If chkOverlaps.Checked Then
            blnOverlaps = True
            strOverlaps = resultShape.fullName
        Else
            blnOverlaps = False
            strOverlaps = ""
        End If

        'Check if existing overlaps shape can be replaced
        If blnOverlaps AndAlso resultShape.classReplace Then
            If Not fDeleteExisting(resultShape.locationPath, resultShape.baseName, resultShape.locationCategory) Then
                Wizard1.labDescription.Text = "" & resultShape.fullName & ""
                Wizard1.labDescription.ForeColor = Color.Red
                txtResult.Text = ""
                Exit Sub
            End If
        End If

        blnAddOverlaps = False
        strOverlapsPath = String.Empty
        If chkOverlaps.Checked Then
            blnAddOverlaps = True
            strOverlapsPath = txtOverlaps.Text
        End If

        strError = String.Empty
        strMessage = ""
        Call fWriteLog("", strTitle, True)
        ' Returns True on success; on failure, strError, passed in empty, is shown if it is no
        ' longer empty.
        blnResult = myUtilities.ET_PolygonToPolylineAdvancedRun(strLayer, strResult, dblFuzzy, strField, myMap, strError, blnAddOverlaps, strOverlapsPath)

        'Show result
        myResult = New frmResult
        myResult.Text = strTitle
        If blnResult Then
            myResult.labResult.Text = ""
            Call fWriteLog("", strTitle, True)
            Call fWriteLog("", "", False)
        Else
            If strError = String.Empty Then
                myResult.labResult.Text = ""
            Else
                myResult.labResult.Text = strError
            End If
            Call fWriteLog("", strTitle, True)
            Call fWriteLog("", "", False)
        End If

        ' The modal result dialog opens at the wizard's top-left corner; the wizard closes after
        ' it is dismissed, and the map COM references are then released.
        myResult.StartPosition = FormStartPosition.Manual
        myResult.Left = Me.Left
        myResult.Top = Me.Top
        myResult.ShowDialog()
        myResult.Dispose()
        Me.Close()

        releaseObject(myDocument)
        releaseObject(myMap)
    End Sub

    ''' <summary>
    ''' Button for result shape
    ''' </summary>
    Private Sub cmdResultShape_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdResultShape.Click
        'Check for available layers
        If cmbLay.SelectedIndex < 0 Then
            MsgBox(msgResultLayersNone, MsgBoxStyle.OkOnly, msgTitle)
            Exit Sub
        End If
        'Call subroutine for definition
        If fDefineNewShape(msgResultTitle, newShape, Me) = True Then
            txtResult.Text = newShape.fullName
        Else
            txtResult.Text = String.Empty
        End If

        'Enable Next button
        Call pPopulateControls()
    End Sub

    ''' <summary>
    ''' Button for overlap shape
    ''' </summary>
    Private Sub cmdOverlapShape_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOverlapShape.Click
        'Call subroutine for definition
        If fDefineNewShape(msgAddOverlapsResultShape, resultShape, Me) = True Then
            txtOverlaps.Text = resultShape.fullName
        End If

        'Warn if overlaps shape equals result shape
        If txtOverlaps.Text = txtResult.Text Then
            Wizard1.labDescription.Text = msgResultLayersShape
            Wizard1.labDescription.ForeColor = Color.Red
        End If

        'Enable Finish button
        Call pPopulateOverlaps()
    End Sub
#End Region

#Region "Layer"
    Private Sub cmbLay_Changed(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbLay.SelectedIndexChanged
        Dim myFeature As IFeatureLayer
        Dim myFeatureClass As IFeatureClass

        'show options no 1
        labS1.Visible = True
        txtResult.Visible = True
        cmdResultShape.Visible = True

        'Set form up
        'Pick layer
        myFeature = cLayersfromCombo(cmbLay.Text)
        myFeatureClass = myFeature.FeatureClass

        'Get tolerances and fill textboxes
        'for fuzzy tolerance/dataset resolution
        dblFuzzyDefault = fTolerance(myFeatureClass)
        ' Setting the text raises TextChanged, which revalidates page 2 at once.
        txtFuzzy.Text = dblFuzzyDefault.ToString(frmXFormat)

        Dim myGeoDataset As IGeoDataset = CType(myFeatureClass, IGeoDataset)
        Dim mySpatialReference As ISpatialReference2 = CType(myGeoDataset.SpatialReference, ISpatialReference2)

        'Display units of the coordinate system in use
        lblFuzzyUnits.Text = myReadXY(mySpatialReference)

        'Get list of fields in combobox defining original featureID
        Call pGetListFields(cmbLay.Text)

        Call pPopulateControls()
    End Sub

    ''' <summary>
    ''' Next on page 1 needs both a selected layer and a non-empty result path; either check failing
    ''' disables it.
    ''' </summary>
    Private Sub pPopulateControls()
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
#End Region

#Region "TextboxFuzzyTolerance"
    Private Sub txtFuzzy_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtFuzzy.KeyPress
        ' Setting Handled to True discards the key, so fDefaultNumeric decides which characters
        ' reach the box.
        eventArgs.Handled = fDefaultNumeric(CType(eventSender, TextBox), eventArgs.KeyChar, False)
    End Sub


    Private Sub txtFuzzy_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtFuzzy.TextChanged
        pPopulateFuzzyControls()
    End Sub

    ''' <summary>
    ''' Button for resetting fuzzy tolerance value
    ''' </summary>
    Private Sub btnFuzzyReset_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnFuzzyReset.Click
        If cmbLay.SelectedIndex <> -1 Then
            ' The default is recomputed from the feature class rather than taken from
            ' dblFuzzyDefault; with no layer, only the revalidation runs.
            txtFuzzy.Text = fTolerance(cLayersfromCombo(cmbLay.Text).FeatureClass).ToString(frmXFormat)
        End If
        Call pPopulateFuzzyControls()
    End Sub

    ''' <summary>
    ''' Check fuzzy tolerance and field with original ID
    ''' </summary>
    Private Sub pPopulateFuzzyControls()
        Dim strMessage As String = String.Empty
        If cmbLay.SelectedIndex <> -1 Then
            Dim blnValid As Boolean
            ' fCheckTolerance returns validity and may set a message: valid with a message shows
            ' it as a red warning without blocking, while invalid shows it, disables Next and
            ' stops.
            blnValid = fCheckTolerance(cmbLay.Text, txtFuzzy.Text, strMessage)
            If blnValid Then
                If strMessage.Length > 0 Then
                    Wizard1.labDescription.Text = strMessage
                    Wizard1.labDescription.ForeColor = Color.Red
                Else
                    Wizard1.labDescription.Text = Wizard1.CurrentPage.HelpText
                    Wizard1.labDescription.ForeColor = SystemColors.ControlText
                End If
            Else
                Wizard1.labDescription.Text = strMessage
                Wizard1.labDescription.ForeColor = Color.Red
                Wizard1.CurrentPage.NextEnabled = False
                Exit Sub
            End If
        End If

        ' An ID field must also be chosen before Next is enabled.
        If cmbField.SelectedIndex < 0 Then
            Wizard1.CurrentPage.NextEnabled = False
            Exit Sub
        End If

        Wizard1.CurrentPage.NextEnabled = True
    End Sub

#End Region

#Region "OverlapShape"
    ''' <summary>
    ''' The overlaps path controls are shown only while the box is checked.
    ''' </summary>
    Private Sub chkOverlaps_End(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkOverlaps.CheckedChanged
        If chkOverlaps.Checked = True Then
            txtOverlaps.Visible = True
            cmdOverlapShape.Visible = True
            labOverlaps.Visible = True
        Else
            txtOverlaps.Visible = False
            cmdOverlapShape.Visible = False
            labOverlaps.Visible = False
        End If

        'Enable Finish button depending on overlaps selection
        Call pPopulateOverlaps()
    End Sub

    ''' <summary>
    ''' Finish is blocked only when overlaps are requested without a path; with the box unchecked it
    ''' is always enabled.
    ''' </summary>
    Private Sub pPopulateOverlaps()

        If chkOverlaps.Checked = True Then
            If txtOverlaps.Text = String.Empty Then
                Wizard1.CurrentPage.FinishEnabled = False
                Exit Sub
            End If
        End If

        Wizard1.CurrentPage.FinishEnabled = True
    End Sub

#End Region

#Region "ListfieldsFromFirstShapefile"
    ''' <summary>
    ''' Subroutine to loop through fields of a shape
    ''' </summary>
    Private Sub pGetListFields(ByVal str As String)
        Dim myFeature As IFeatureLayer
        Dim i As Integer
        Dim oField As IField = Nothing
        'Pick layer
        myFeature = cLayersfromCombo(str)
        Dim myFields As IFields
        Dim myFeatureClass As IFeatureClass = myFeature.FeatureClass
        myFields = myFeatureClass.Fields
        Try
            ' The list is cleared first, so switching layers does not add fields on top of the
            ' previous layer's.
            cmbField.Items.Clear()
            For i = 0 To myFields.FieldCount - 1
                oField = myFields.Field(i)
                ' In esriFieldType, SmallInteger through String (values 0 to 4) come first, so
                ' this keeps integer, floating and text fields plus the OID field (6); for
                ' example, a Date field (5) is left out.
                If oField.Type <= ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeString Or _
                                oField.Type = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeOID Then
                    Dim intIndex As Integer = cmbField.Items.Add(oField.Name)
                End If
            Next
        Catch
        Finally
            releaseObject(myFeature)
            releaseObject(myFeatureClass)
            releaseObject(myFields)
            releaseObject(oField)
        End Try
    End Sub
#End Region

#Region "EnableFinish"
    ''' <summary>
    ''' ComboBox for field with original ID
    ''' </summary>
    Private Sub cmbField_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbField.SelectedIndexChanged
        ' A field change reruns the whole page 2 check, tolerance included.
        Call pPopulateFuzzyControls()
    End Sub
#End Region

End Class
End Namespace
