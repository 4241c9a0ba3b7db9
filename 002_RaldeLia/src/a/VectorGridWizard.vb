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
''' a generalization run.
''' </summary>
Friend Class VectorGridWizard

#Region "Core"
    Private abq As i.ar
    Private abr As ESRI.ArcGIS.Geometry.ISpatialReference
    Private abs As ESRI.ArcGIS.Geometry.ISpatialReference
    Private abt As ESRI.ArcGIS.Geometry.IEnvelope
    Private abu As etgw_100_92.WGTEGeneralFR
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
        collLay = j.cs("APPLICABLE")
        ' Nothing and an empty collection both warn and leave early; the rest of the constructor
        ' then never runs, so no handlers are attached and abu stays Nothing.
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

        abu = New etgw_100_92.WGTEGeneralFR

        WizardPage1.HelpText = "Result Shapefile"
        WizardPage2.HelpText = "KeyLayer"
        WizardPage3.HelpText = "Change Config"

        AddHandler Me.KeyDown, AddressOf abw
        AddHandler Wizard1.HelpClick, AddressOf abx
        AddHandler Wizard1.FinishClick, AddressOf aca
        AddHandler Wizard1.OnMoveNext, AddressOf abz
        AddHandler Wizard1.CancelClick, AddressOf aby
        AddHandler cmdResultShape.Click, AddressOf acc
        AddHandler cmbLay.SelectedIndexChanged, AddressOf acb
        ' From here on one handler serves several controls; the sender tells which one fired.
        AddHandler opPolygon.Click, AddressOf acg
        AddHandler opPolyline.Click, AddressOf acg
        AddHandler chkChange.CheckedChanged, AddressOf aci
        AddHandler txtYmax.TextChanged, AddressOf ack
        AddHandler txtYmax.KeyPress, AddressOf acj
        AddHandler txtYmin.TextChanged, AddressOf ack
        AddHandler txtYmin.KeyPress, AddressOf acj
        AddHandler txtXmax.TextChanged, AddressOf ack
        AddHandler txtXmax.KeyPress, AddressOf acj
        AddHandler txtXmin.TextChanged, AddressOf ack
        AddHandler txtXmin.KeyPress, AddressOf acj
        AddHandler txtY.TextChanged, AddressOf acm
        AddHandler txtY.KeyPress, AddressOf acl
        AddHandler txtX.TextChanged, AddressOf acm
        AddHandler txtX.KeyPress, AddressOf acl
        AddHandler btnY.Click, AddressOf acn
        AddHandler btnX.Click, AddressOf acn
        AddHandler opOutput.Click, AddressOf acf
        AddHandler opInput.Click, AddressOf acf
        AddHandler btnOutCS.Click, AddressOf ace

    End Sub

    Private Sub abw(ByVal sender As Object, ByVal e As KeyEventArgs)
        If e.KeyCode = Keys.F1 Then abx()
    End Sub

    Private Sub abx()
        ShowHelpTopic(Me.Handle.ToInt32, "")
    End Sub

    Private Sub aby()
        Me.Close()
    End Sub

    ''' <summary>
    ''' Writes the grid of polygon or polyline cells of the typed sizes over the layer's extent, or the
    ''' typed one, in the output's coordinate system where one was chosen; the core's run adds it to
    ''' the map. Logs and reports the outcome.
    ''' </summary>
    Private Sub aca()
        Dim pMap As ESRI.ArcGIS.Carto.IMap = RaldeLia.MapLayers.FocusMap()
        abt = CType(RaldeLia.MapLayers.Find(cmbLay.Text).FeatureClass, IGeoDataset).Extent
        If chkChange.Checked Then abt = New EnvelopeClass With {.XMin = CDbl(txtXmin.Text), .XMax = CDbl(txtXmax.Text), .YMin = CDbl(txtYmin.Text), .YMax = CDbl(txtYmax.Text)}
        Dim sMessage As String = String.Empty
        k.dd(an.afq(109206), Me.Text, True)
        Dim bResult = abu.ET_VectorGrid(abt, abq.fullName, abr, If(abs, abr), If(opPolygon.Checked, "POLYGON", "LINE"), CDbl(txtX.Text), CDbl(txtY.Text), sMessage, pMap)
        RaldeLia.DialogRuns.Ended(Me, bResult, sMessage)
    End Sub

    ''' <summary>The extent page starts as the user left it; the cell size page in the input's units.</summary>
    Private Sub abz(ByVal page As NorlaTro.WizardPage)
        If page Is WizardPage2 Then ack(Nothing, EventArgs.Empty)
        If page Is WizardPage3 Then acf(Nothing, EventArgs.Empty) : acm(Nothing, EventArgs.Empty)
    End Sub

    ''' <summary>A layer (not the placeholder) gives the input spatial reference and its units.</summary>
    Private Sub acb(ByVal sender As Object, ByVal e As EventArgs)
        Dim layer = RaldeLia.MapLayers.Find(cmbLay.Text)
        abr = If(layer Is Nothing, Nothing, CType(layer.FeatureClass, IGeoDataset).SpatialReference)
        lblUnits.Text = If(abr Is Nothing, "", RaldeLia.MapLayers.UnitName(abr))
        acd()
    End Sub

    Private Sub acc(ByVal sender As Object, ByVal e As EventArgs)
        If i.cn("", abq, Me) Then txtResult.Text = abq.fullName
        acd()
    End Sub

    ''' <summary>Next needs a layer, an output and a kind of output.</summary>
    Private Sub acd()
        WizardPage1.NextEnabled = cmbLay.SelectedIndex > 0 AndAlso txtResult.Text <> "" AndAlso (opPolygon.Checked OrElse opPolyline.Checked)
    End Sub

    Private Sub acg(ByVal sender As Object, ByVal e As EventArgs)
        acd()
    End Sub

    ''' <summary>The extent is typed only when it is to be changed.</summary>
    Private Sub aci(ByVal sender As Object, ByVal e As EventArgs)
        For Each box In {txtXmin, txtXmax, txtYmin, txtYmax}
            box.Enabled = chkChange.Checked
        Next
        ack(sender, e)
    End Sub

    ''' <summary>A changed extent must be numbers with its minimums below its maximums.</summary>
    Private Sub ack(ByVal sender As Object, ByVal e As EventArgs)
        Dim ok = Not chkChange.Checked OrElse (IsNumeric(txtXmin.Text) AndAlso IsNumeric(txtXmax.Text) AndAlso IsNumeric(txtYmin.Text) AndAlso IsNumeric(txtYmax.Text))
        If ok AndAlso chkChange.Checked Then ok = CDbl(txtXmin.Text) < CDbl(txtXmax.Text) AndAlso CDbl(txtYmin.Text) < CDbl(txtYmax.Text)
        WizardPage2.NextEnabled = ok
    End Sub

    Private Sub acj(ByVal sender As Object, ByVal e As KeyPressEventArgs)
        e.Handled = RaldeLia.KeyFilter.Reject(sender, e.KeyChar, True)
    End Sub

    ''' <summary>Finish needs both cell sizes, above zero.</summary>
    Private Sub acm(ByVal sender As Object, ByVal e As EventArgs)
        WizardPage3.FinishEnabled = IsNumeric(txtX.Text) AndAlso IsNumeric(txtY.Text) AndAlso CDbl(txtX.Text) > 0 AndAlso CDbl(txtY.Text) > 0
    End Sub

    Private Sub acl(ByVal sender As Object, ByVal e As KeyPressEventArgs)
        e.Handled = RaldeLia.KeyFilter.Reject(sender, e.KeyChar)
    End Sub

    ''' <summary>Each button gives its cell size the other one's value.</summary>
    Private Sub acn(ByVal sender As Object, ByVal e As EventArgs)
        If sender Is btnX Then txtX.Text = txtY.Text Else txtY.Text = txtX.Text
    End Sub

    ''' <summary>The cell size is in the input's or the output's units, as chosen.</summary>
    Private Sub acf(ByVal sender As Object, ByVal e As EventArgs)
        lblCellUnits.Text = If(opOutput.Checked, lblOutUnits.Text, lblUnits.Text)
    End Sub

    ''' <summary>The output coordinate system, read from a .prj file.</summary>
    Private Sub ace(ByVal sender As Object, ByVal e As EventArgs)
        Using dlg As New OpenFileDialog With {.Filter = "Projection (*.prj)|*.prj"}
            If dlg.ShowDialog(Me) <> DialogResult.OK Then Exit Sub
            abs = SpatialReference.FromWkt(IO.File.ReadAllText(dlg.FileName))
        End Using
        lblOutUnits.Text = RaldeLia.MapLayers.UnitName(abs)
        acf(sender, e)
    End Sub
#End Region

End Class
End Namespace
