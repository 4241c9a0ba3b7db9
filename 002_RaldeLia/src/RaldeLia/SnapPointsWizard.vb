'**************************************************************************************
' Snap Points Wizard
'**************************************************************************************
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase

Namespace RaldeLia
''' <summary>
''' Wizard form that collects two layers, an output location, a tolerance and options, then runs
''' ET_PointGlobalSnap and shows the outcome in a ResultForm; Next is gated by cambiosControls and
''' Finish by txtTolerance_TextChanged.
''' </summary>
Public Class SnapPointsWizard
    ''' <summary>
    ''' Output target filled in by BrowseForOutput in cmdResultShape_Click; FinishClick reads its
    ''' fullName, classReplace, locationPath, baseName and locationCategory.
    ''' </summary>
    Private lscOutput As AppGlobals.OutputLocation
    ''' <summary>
    ''' Created only after both layer lists load, and used once in FinishClick to run the snap.
    ''' </summary>
    Private WGTEGeneralFR As etgw_100_92.WGTEGeneralFR

    Public Sub New()
        MyBase.New()
        Application.DoEvents()

        'This call is required by the Windows Form Designer.
        Me.InitializeComponent()

        Dim i As Integer
        Dim pColKwds As New Collection
        ' The first list of layer names comes from GetLayerNames with a keyword from the text
        ' table; a Nothing or empty result shows a message, closes the form and stops the
        ' constructor before the second list is read.
        pColKwds = LayerFunctions.GetLayerNames(TextTable.GetText(15813))
        If pColKwds Is Nothing Then
            MsgBox(TextTable.GetText(109534), MsgBoxStyle.OkOnly, TextTable.GetText(109593))
            Me.Close()
            Exit Sub
        End If

        If pColKwds.Count = 0 Then
            MsgBox(TextTable.GetText(109534), MsgBoxStyle.OkOnly, TextTable.GetText(109593))
            Me.Close()
            Exit Sub
        End If

        'add elements to both comboboxes
        For i = 1 To pColKwds.Count
            Me.cmbLay.Items.Add(pColKwds.Item(i))
        Next i

        'Second
        pColKwds = LayerFunctions.GetLayerNames(TextTable.GetText(49181))
        If pColKwds Is Nothing Then
            MsgBox(TextTable.GetText(109534), MsgBoxStyle.OkOnly, TextTable.GetText(109593))
            Me.Close()
            Exit Sub
        End If

        If pColKwds.Count = 0 Then
            MsgBox(TextTable.GetText(109534), MsgBoxStyle.OkOnly, TextTable.GetText(109593))
            Me.Close()
            Exit Sub
        End If

        'add elements to both comboboxes
        For i = 1 To pColKwds.Count
            Me.cmbLay1.Items.Add(pColKwds.Item(i))
        Next i

        WGTEGeneralFR = New etgw_100_92.WGTEGeneralFR

        ' Both pages share one help text, which txtTolerance_TextChanged later copies back into
        ' the description label.
        Me.WizardPage1.HelpText = TextTable.GetText(184014)
        Me.WizardPage2.HelpText = Me.WizardPage1.HelpText
    End Sub

    ''' <summary>
    ''' F1 opens the same help topic as the wizard's Help button.
    ''' </summary>
    Private Sub frmSnapPoints_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Dim KeyCode As System.Windows.Forms.Keys = eventArgs.KeyCode

        Select Case KeyCode
            Case System.Windows.Forms.Keys.F1
                HelpFunctions.ShowHelpTopic(Me.Handle.ToInt32, TextTable.GetText(183971))

        End Select
    End Sub

    Private Sub Wizard1_HelpClick() Handles Wizard1.HelpClick
        HelpFunctions.ShowHelpTopic(Me.Handle.ToInt32, TextTable.GetText(183971))
    End Sub

    ''' <summary>
    ''' The form closes only when the user answers Yes; any other answer keeps the wizard open.
    ''' </summary>
    Private Sub Wizard1_CancelClick() Handles Wizard1.CancelClick
        Dim res As MsgBoxResult

        res = MsgBox(TextTable.GetText(109046), MsgBoxStyle.Question + MsgBoxStyle.YesNo, TextTable.GetText(109131))

        Select Case res
            Case MsgBoxResult.Yes
                Me.Close()
        End Select
    End Sub

    ''' <summary>
    ''' TextChanged fires only on edits, so entering the second page re-evaluates the tolerance
    ''' already in the box to set Finish correctly.
    ''' </summary>
    Private Sub Wizard1_OnMoveNext(ByVal nextPage As NorlaTro.WizardPage) Handles Wizard1.OnMoveNext
        If nextPage Is WizardPage2 Then
            txtTolerance_TextChanged()
        End If
    End Sub

    ''' <summary>
    ''' Reads every control, optionally removes existing output, maps the options to flags, runs the
    ''' snap on the focus map, shows the result dialog, closes the wizard and finally releases the
    ''' document and map COM references.
    ''' </summary>
    Private Sub Wizard1_FinishClick() Handles Wizard1.FinishClick
        Dim OnlySelectedFeatures, poSelection, ValidateVerticesEdges As Boolean
        Dim pMxApp As ESRI.ArcGIS.Framework.IApplication = DirectCast(AppGlobals.ArcApplication, ESRI.ArcGIS.Framework.IApplication)
        Dim pMxDoc As ESRI.ArcGIS.ArcMapUI.IMxDocument = DirectCast(pMxApp.Document, ESRI.ArcGIS.ArcMapUI.IMxDocument)
        Dim pMap As ESRI.ArcGIS.Carto.IMap = pMxDoc.FocusMap

        Dim strWizName As String = Me.Text
        Dim layName As String = Me.cmbLay.Text
        Dim layName1 As String = Me.cmbLay1.Text
        Dim Tolerance As Double = Convert.ToDouble(Me.txtTolerance.Text)
        Dim outfile As String = Me.lscOutput.fullName

        ' With classReplace set, the old output must be removed first; if removal fails the
        ' message turns red, the output path is cleared and the wizard stays open without running
        ' the snap.
        If Me.lscOutput.classReplace = True Then
            If AppGlobals.RemoveExistingOutput(Me.lscOutput.locationPath, Me.lscOutput.baseName, Me.lscOutput.locationCategory) = True Then
            Else
                Me.Wizard1.labDescription.Text = TextTable.GetText(110463) & Me.lscOutput.fullName & TextTable.GetText(110498)
                Me.Wizard1.labDescription.ForeColor = System.Drawing.Color.Red
                Me.txtResult.Text = ""
                Exit Sub
            End If
        End If

        ' opV1 gives ValidateVerticesEdges True and poSelection False, opE1 gives False and True,
        ' and any other choice sets both to True.
        If Me.opV1.Checked = True Then
            ValidateVerticesEdges = True
            poSelection = False
        ElseIf Me.opE1.Checked = True Then
            ValidateVerticesEdges = False
            poSelection = True
        Else
            ValidateVerticesEdges = True
            poSelection = True
        End If

        If Me.chkSel.Checked Then
            OnlySelectedFeatures = True
        Else
            OnlySelectedFeatures = False
        End If

        Dim resultado, strMessage As String
        resultado = String.Empty
        ' strMessage goes in as the message text for the snap call, while resultado starts empty
        ' and is shown as the failure text only if it is non-empty afterwards.
        strMessage = TextTable.GetText(109163)

        StatusFunctions.ShowStatusMessage(TextTable.GetText(109206), strWizName, True)

        Dim rta As Boolean = WGTEGeneralFR.ET_PointGlobalSnap(layName, layName1, outfile, strMessage, Tolerance, ValidateVerticesEdges, poSelection, OnlySelectedFeatures, pMap, resultado)
        ' The result form opens modally at the wizard's top-left corner and is disposed once
        ' closed.
        Dim frmRes As New ResultForm
        frmRes.Text = strWizName

        ' On success a fixed text is shown; on failure the text is resultado, or a generic text
        ' when resultado is still empty.
        If rta = True Then
            frmRes.labIntro.Text = TextTable.GetText(53674)
            StatusFunctions.ShowStatusMessage(TextTable.GetText(109219), strWizName, True)
            StatusFunctions.ShowStatusMessage(TextTable.GetText(109238), "", False)
        Else
            If resultado = String.Empty Then
                frmRes.labIntro.Text = TextTable.GetText(109329)
            Else
                frmRes.labIntro.Text = resultado
            End If
            StatusFunctions.ShowStatusMessage(TextTable.GetText(109519), strWizName, True)
            StatusFunctions.ShowStatusMessage(TextTable.GetText(109238), "", False)
        End If

        frmRes.StartPosition = FormStartPosition.Manual
        frmRes.Left = Me.Left
        frmRes.Top = Me.Top
        frmRes.ShowDialog()
        frmRes.Dispose()

        Me.Close()

        ' Released only after the result dialog has been closed and the wizard closed.
        GeneralFunctions.ReleaseComObject(pMxDoc)
        GeneralFunctions.ReleaseComObject(pMap)
    End Sub

    ''' <summary>
    ''' Shows the units of the chosen layer's spatial reference, and reveals the second-layer and
    ''' output controls, which appear only once a first layer is picked.
    ''' </summary>
    Private Sub cmbLay_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbLay.SelectedIndexChanged
        Dim pLayer As ESRI.ArcGIS.Carto.IFeatureLayer
        Dim pGeoDataset As ESRI.ArcGIS.Geodatabase.IGeoDataset
        Dim pSpatialReference As ESRI.ArcGIS.Geometry.ISpatialReference
        Dim pFeatureClass As ESRI.ArcGIS.Geodatabase.IFeatureClass
        Dim textoUnits As String
        Dim pFeatureSelection As ESRI.ArcGIS.Carto.IFeatureSelection
        Dim pSelectionSet As ESRI.ArcGIS.Geodatabase.ISelectionSet

        pLayer = LayerFunctions.GetFeatureLayer(cmbLay.Text)
        pFeatureClass = pLayer.FeatureClass
        pGeoDataset = pFeatureClass
        pSpatialReference = pGeoDataset.SpatialReference
        textoUnits = GeneralFunctions.GetUnitsDescription(pSpatialReference)

        pFeatureSelection = pLayer
        pSelectionSet = pFeatureSelection.SelectionSet
        ' Selected-only is offered only when the layer has a selection; unchecking when disabled
        ' keeps FinishClick from asking for selected features when none exist.
        Me.chkSel.Enabled = pSelectionSet.Count > 0
        If Not Me.chkSel.Enabled Then Me.chkSel.Checked = False

        Me.lblUnits.Text = textoUnits
        Me.labS1.Visible = True
        Me.cmbLay1.Visible = True
        Me.cmdResultShape.Visible = True
        Me.txtResult.Visible = True
        Me.labS2.Visible = True

        cambiosControls()
    End Sub

    Private Sub cmbLay1_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbLay1.SelectedIndexChanged
        cambiosControls()
    End Sub

    ''' <summary>
    ''' Browsing needs a first layer; a cancelled browse clears the output path so that Next turns
    ''' off.
    ''' </summary>
    Private Sub cmdResultShape_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdResultShape.Click

        If cmbLay.SelectedIndex < 0 Then
            Dim res As MsgBoxResult = MsgBox(TextTable.GetText(110688), MsgBoxStyle.OkOnly, TextTable.GetText(214))
            Exit Sub
        End If

        If AppGlobals.BrowseForOutput(TextTable.GetText(110739), Me.lscOutput, Me) = True Then
            Me.txtResult.Text = Me.lscOutput.fullName
        Else
            Me.txtResult.Text = String.Empty
        End If

        cambiosControls()

    End Sub

    ''' <summary>
    ''' Next on the current page is enabled only when both combos have a selection and an output
    ''' path is set; each of those controls' handlers calls this after changing its value.
    ''' </summary>
    Private Sub cambiosControls()
        If cmbLay.SelectedIndex < 0 Then
            Me.Wizard1.CurrentPage.NextEnabled = False
            Exit Sub
        End If

        If cmbLay1.SelectedIndex < 0 Then
            Me.Wizard1.CurrentPage.NextEnabled = False
            Exit Sub
        End If

        If Me.txtResult.Text = String.Empty Then
            Wizard1.CurrentPage.NextEnabled = False
            Exit Sub
        End If

        Wizard1.CurrentPage.NextEnabled = True
    End Sub

    ''' <summary>
    ''' ValidateNumericKeyPress decides per character; a True result marks the key handled, so the
    ''' character never reaches the box.
    ''' </summary>
    Private Sub txtTolerance_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtTolerance.KeyPress
        Dim KeyAscii As Char = eventArgs.KeyChar
        Dim TextBox As System.Windows.Forms.TextBox = eventSender
        eventArgs.Handled = GeneralFunctions.ValidateNumericKeyPress(TextBox, KeyAscii, False)
    End Sub

    Private Sub txtTolerance_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtTolerance.TextChanged
        txtTolerance_TextChanged()
    End Sub
    ''' <summary>
    ''' Finish is enabled only for a numeric, non-zero tolerance: "abc" and "0" disable it, while
    ''' "0.5" enables it and resets the description to the page help in normal colour, clearing any
    ''' red error left by FinishClick.
    ''' </summary>
    Private Sub txtTolerance_TextChanged()
        If Not IsNumeric(Me.txtTolerance.Text) Then
            Me.Wizard1.CurrentPage.FinishEnabled = False
            Exit Sub
        End If

        ' The text is compared to 0 numerically, so "0.0" also counts as zero and disables Finish.
        If Me.txtTolerance.Text = 0 Then
            Me.Wizard1.CurrentPage.FinishEnabled = False
            Exit Sub
        End If

        Wizard1.labDescription.Text = Wizard1.CurrentPage.HelpText
        Wizard1.labDescription.ForeColor = System.Drawing.SystemColors.ControlText
        Wizard1.CurrentPage.FinishEnabled = True

    End Sub

End Class
End Namespace
