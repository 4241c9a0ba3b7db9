Imports System.Windows.Forms
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.Geometry
Imports System

Namespace a
''' <summary>
''' Wizard form that collects the layer, output file, output type, extent and cell size settings for
''' a vector grid run.
''' </summary>
Friend Class VectorGridWizard

#Region "Core"
    Private m_OutputShape As RaldeLia.OutputDataset
    Private m_InputSRef As ESRI.ArcGIS.Geometry.ISpatialReference
    Private m_OutputSRef As ESRI.ArcGIS.Geometry.ISpatialReference
    Private m_Extent As ESRI.ArcGIS.Geometry.IEnvelope
    Private m_pGeoWiz As etgw_100_92.WGTEGeneralFR
#End Region

#Region "Constructor"
    Public Sub New()
        'For Changing the cursor
        Application.DoEvents()

        'open the form
        InitializeComponent()

        'Add the maps tolayer combobox
        Dim lnm As Integer
        Dim collLay As New Collection
        collLay = RaldeLia.MapLayers.Names("APPLICABLE")
        ' Nothing and an empty collection both warn and leave early; the rest of the constructor
        ' then never runs, so no handlers are attached and m_pGeoWiz stays Nothing.
        If collLay Is Nothing Then
            MsgBox("COMPLETE MAP", vbOKOnly, "WARNING")
            Me.Close()
            Exit Sub
        End If
        If collLay.Count = 0 Then
            MsgBox("COMPLETE MAP", vbOKOnly, "WARNING")
            Me.Close()
            Exit Sub
        Else
            ' The placeholder takes index 0, so combobox index n matches item n of the 1-based
            ' collection.
            cmbLay.Items.Add("< Select a layer>")
            For lnm = 1 To collLay.Count
                cmbLay.Items.Add(collLay.Item(lnm))
            Next
        End If

        m_pGeoWiz = New etgw_100_92.WGTEGeneralFR

        WizardPage1.HelpText = "Result Shapefile"
        WizardPage2.HelpText = "KeyLayer"
        WizardPage3.HelpText = "Change Config"

        AddHandler Me.KeyDown, AddressOf Form_KeyDown
        AddHandler Wizard1.HelpClick, AddressOf Wizard1_HelpClick
        AddHandler Wizard1.FinishClick, AddressOf Wizard1_FinishClick
        AddHandler Wizard1.OnMoveNext, AddressOf Wizard1_OnMoveNext
        AddHandler Wizard1.CancelClick, AddressOf Wizard1_CancelClick
        AddHandler cmdResultShape.Click, AddressOf cmdResultShape_Click
        AddHandler cmbLay.SelectedIndexChanged, AddressOf cmbLay_SelectedIndexChanged
        ' From here on one handler serves several controls; the sender tells which one fired.
        AddHandler opPolygon.Click, AddressOf opShape_Click
        AddHandler opPolyline.Click, AddressOf opShape_Click
        AddHandler chkChange.CheckedChanged, AddressOf chkChange_CheckedChanged
        AddHandler txtYmax.TextChanged, AddressOf txtExtent_TextChanged
        AddHandler txtYmax.KeyPress, AddressOf txtExtent_KeyPress
        AddHandler txtYmin.TextChanged, AddressOf txtExtent_TextChanged
        AddHandler txtYmin.KeyPress, AddressOf txtExtent_KeyPress
        AddHandler txtXmax.TextChanged, AddressOf txtExtent_TextChanged
        AddHandler txtXmax.KeyPress, AddressOf txtExtent_KeyPress
        AddHandler txtXmin.TextChanged, AddressOf txtExtent_TextChanged
        AddHandler txtXmin.KeyPress, AddressOf txtExtent_KeyPress
        AddHandler txtY.TextChanged, AddressOf txtCellSize_TextChanged
        AddHandler txtY.KeyPress, AddressOf txtCellSize_KeyPress
        AddHandler txtX.TextChanged, AddressOf txtCellSize_TextChanged
        AddHandler txtX.KeyPress, AddressOf txtCellSize_KeyPress
        AddHandler btnY.Click, AddressOf btnCellSize_Click
        AddHandler btnX.Click, AddressOf btnCellSize_Click
        AddHandler opOutput.Click, AddressOf opUnits_Click
        AddHandler opInput.Click, AddressOf opUnits_Click
        AddHandler btnOutCS.Click, AddressOf btnOutCS_Click

    End Sub

    Private Sub Form_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
        If e.KeyCode = Keys.F1 Then Wizard1_HelpClick()
    End Sub

    Private Sub Wizard1_HelpClick()
        ShowHelpTopic(Me.Handle.ToInt32, "")
    End Sub

    Private Sub Wizard1_CancelClick()
        Me.Close()
    End Sub

    ''' <summary>
    ''' Writes the grid of polygon or polyline cells of the typed sizes over the layer's extent, or the
    ''' typed one, in the output's coordinate system where one was chosen; the core's run adds it to
    ''' the map. Logs and reports the outcome.
    ''' </summary>
    Private Sub Wizard1_FinishClick()
        Dim pMap As ESRI.ArcGIS.Carto.IMap = RaldeLia.MapLayers.FocusMap()
        m_Extent = CType(RaldeLia.MapLayers.Find(cmbLay.Text).FeatureClass, IGeoDataset).Extent
        If chkChange.Checked Then m_Extent = New EnvelopeClass With {.XMin = CDbl(txtXmin.Text), .XMax = CDbl(txtXmax.Text), .YMin = CDbl(txtYmin.Text), .YMax = CDbl(txtYmax.Text)}
        Dim sMessage As String = String.Empty
        RaldeLia.ETGWLog.WriteToLog(RaldeLia.ResourceText.GetText(109206), Me.Text, True)
        Dim bResult = m_pGeoWiz.ET_VectorGrid(m_Extent, m_OutputShape.fullName, m_InputSRef, If(m_OutputSRef, m_InputSRef), If(opPolygon.Checked, "POLYGON", "LINE"), CDbl(txtX.Text), CDbl(txtY.Text), sMessage, pMap)
        RaldeLia.DialogRuns.Ended(Me, bResult, sMessage)
    End Sub

    ''' <summary>The extent page starts as the user left it; the cell size page in the input's units.</summary>
    Private Sub Wizard1_OnMoveNext(ByVal page As NorlaTro.WizardPage)
        If page Is WizardPage2 Then txtExtent_TextChanged(Nothing, EventArgs.Empty)
        If page Is WizardPage3 Then opUnits_Click(Nothing, EventArgs.Empty) : txtCellSize_TextChanged(Nothing, EventArgs.Empty)
    End Sub

    ''' <summary>A layer (not the placeholder) gives the input spatial reference and its units.</summary>
    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)
        Dim layer = RaldeLia.MapLayers.Find(cmbLay.Text)
        m_InputSRef = If(layer Is Nothing, Nothing, CType(layer.FeatureClass, IGeoDataset).SpatialReference)
        lblUnits.Text = If(m_InputSRef Is Nothing, "", RaldeLia.MapLayers.UnitName(m_InputSRef))
        CheckPage1()
    End Sub

    Private Sub cmdResultShape_Click(ByVal sender As Object, ByVal e As EventArgs)
        If RaldeLia.OutputDataset.Choose("", m_OutputShape, Me) Then txtResult.Text = m_OutputShape.fullName
        CheckPage1()
    End Sub

    ''' <summary>Next needs a layer, an output and a kind of output.</summary>
    Private Sub CheckPage1()
        WizardPage1.NextEnabled = cmbLay.SelectedIndex > 0 AndAlso txtResult.Text <> "" AndAlso (opPolygon.Checked OrElse opPolyline.Checked)
    End Sub

    Private Sub opShape_Click(ByVal sender As Object, ByVal e As EventArgs)
        CheckPage1()
    End Sub

    ''' <summary>The extent is typed only when it is to be changed.</summary>
    Private Sub chkChange_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs)
        For Each box In {txtXmin, txtXmax, txtYmin, txtYmax}
            box.Enabled = chkChange.Checked
        Next
        txtExtent_TextChanged(sender, e)
    End Sub

    ''' <summary>A changed extent must be numbers with its minimums below its maximums.</summary>
    Private Sub txtExtent_TextChanged(ByVal sender As Object, ByVal e As EventArgs)
        Dim ok = Not chkChange.Checked OrElse (IsNumeric(txtXmin.Text) AndAlso IsNumeric(txtXmax.Text) AndAlso IsNumeric(txtYmin.Text) AndAlso IsNumeric(txtYmax.Text))
        If ok AndAlso chkChange.Checked Then ok = CDbl(txtXmin.Text) < CDbl(txtXmax.Text) AndAlso CDbl(txtYmin.Text) < CDbl(txtYmax.Text)
        WizardPage2.NextEnabled = ok
    End Sub

    Private Sub txtExtent_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs)
        e.Handled = RaldeLia.KeyFilter.Reject(sender, e.KeyChar, True)
    End Sub

    ''' <summary>Finish needs both cell sizes, above zero.</summary>
    Private Sub txtCellSize_TextChanged(ByVal sender As Object, ByVal e As EventArgs)
        WizardPage3.FinishEnabled = IsNumeric(txtX.Text) AndAlso IsNumeric(txtY.Text) AndAlso CDbl(txtX.Text) > 0 AndAlso CDbl(txtY.Text) > 0
    End Sub

    Private Sub txtCellSize_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs)
        e.Handled = RaldeLia.KeyFilter.Reject(sender, e.KeyChar)
    End Sub

    ''' <summary>Each button gives its cell size the other one's value.</summary>
    Private Sub btnCellSize_Click(ByVal sender As Object, ByVal e As EventArgs)
        If sender Is btnX Then txtX.Text = txtY.Text Else txtY.Text = txtX.Text
    End Sub

    ''' <summary>The cell size is in the input's or the output's units, as chosen.</summary>
    Private Sub opUnits_Click(ByVal sender As Object, ByVal e As EventArgs)
        lblCellUnits.Text = If(opOutput.Checked, lblOutUnits.Text, lblUnits.Text)
    End Sub

    ''' <summary>The output coordinate system, read from a .prj file.</summary>
    Private Sub btnOutCS_Click(ByVal sender As Object, ByVal e As EventArgs)
        Using dlg As New OpenFileDialog With {.Filter = "Projection (*.prj)|*.prj"}
            If dlg.ShowDialog(Me) <> DialogResult.OK Then Exit Sub
            m_OutputSRef = SpatialReference.FromWkt(IO.File.ReadAllText(dlg.FileName))
        End Using
        lblOutUnits.Text = RaldeLia.MapLayers.UnitName(m_OutputSRef)
        opUnits_Click(sender, e)
    End Sub
#End Region

End Class
End Namespace
