Imports System.Reflection
Imports NetTopologySuite.Geometries
Imports NetTopologySuite.IO.Esri
Imports Nts = NetTopologySuite.Features
Imports ArcMap
Imports GeoWizards
Imports RaldeLia

Namespace WizardTests
' The conversion wizards, each opened from the launcher in the host started on a polygon and a
' polyline shapefile, run to Finish as a user would.
Public Class ConversionWizardsTests
    Implements IDisposable

    Private ReadOnly m_folder As String = Path.Combine(Path.GetTempPath(), "convwizard_" & Guid.NewGuid().ToString("N"))
    Private Shared ReadOnly Factory As New GeometryFactory
    Private ReadOnly m_launcher As UI_Wizard

    ' Two parcels, the first with a hole; roads meeting at (10,0) (three ends), (20,0) (two ends),
    ' with dead ends at (0,0), (10,10) and (30,0).
    Public Sub New()
        Directory.CreateDirectory(m_folder)
        Dim parcels = {Factory.CreatePolygon(Ring(0, 0, 10), {Ring(2, 2, 2)}), Factory.CreatePolygon(Ring(20, 0, 4))}
        Shapefile.WriteAllFeatures(parcels.Select(Function(p, i) New Nts.Feature(p, New Nts.AttributesTable From {{"ID", i + 1}})), Path.Combine(m_folder, "parcels.shp"))
        Dim roads = {Line(0, 0, 10, 0), Line(10, 0, 10, 10), Line(10, 0, 20, 0), Line(20, 0, 30, 0)}
        Shapefile.WriteAllFeatures(roads.Select(Function(r, i) New Nts.Feature(r, New Nts.AttributesTable From {{"ROAD", i + 1}})), Path.Combine(m_folder, "roads.shp"))
        Dim h As New Host
        h.AddShapefile(Path.Combine(m_folder, "parcels.shp"))
        h.AddShapefile(Path.Combine(m_folder, "roads.shp"))
        h.Register(GetType(ETGWCommand).Assembly)
        h.Load()
        m_launcher = New UI_Wizard
        m_launcher.Show()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        m_launcher.Dispose()
        Directory.Delete(m_folder, True)
    End Sub

    Private Shared Function Ring(ByVal x As Double, ByVal y As Double, ByVal size As Double) As LinearRing
        Return Factory.CreateLinearRing({New Coordinate(x, y), New Coordinate(x + size, y), New Coordinate(x + size, y + size), New Coordinate(x, y + size), New Coordinate(x, y)})
    End Function

    Private Shared Function Line(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double) As LineString
        Return Factory.CreateLineString({New Coordinate(x1, y1), New Coordinate(x2, y2)})
    End Function

    ' Chooses the layer and, through the save dialog, the output.
    Private Sub Choose(ByVal layers As ComboBox, ByVal layer As String, ByVal browse As Button, ByVal output As String)
        layers.SelectedItem = layer
        Answering(Sub() browse.PerformClick(), output)
    End Sub

    ' Answers each modal window that opens while the press runs: a question or the report with
    ' Yes or OK (also the save dialog's question to replace a file), the save dialog with the file
    ' name, any other with its close.
    Private Sub Answering(ByVal press As Action, Optional ByVal saveAs As String = "")
        Dim t As New Timer With {.Interval = 200}
        AddHandler t.Tick, Sub()
                               ' The newest modal window only; a press that opens another goes after this tick.
                               Dim f = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(x) x.Modal)
                               If f Is Nothing Then Return
                               Dim buttons = AllControls(f).OfType(Of Button)().ToList()
                               Dim yes = buttons.FirstOrDefault(Function(b) b.Text.Replace("&", "") = "Yes" OrElse b.Text = "OK")
                               Dim save = buttons.FirstOrDefault(Function(b) b.Text.Replace("&", "") = "Save")
                               If yes IsNot Nothing Then
                                   f.BeginInvoke(New Action(AddressOf yes.PerformClick))
                               ElseIf save IsNot Nothing Then
                                   AllControls(f).OfType(Of ComboBox)().First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = saveAs
                                   f.BeginInvoke(New Action(AddressOf save.PerformClick))
                               Else
                                   f.Close()
                               End If
                           End Sub
        t.Start()
        Try
            press()
        Finally
            t.Stop()
            t.Dispose()
        End Try
    End Sub

    Private Shared Function AllControls(ByVal c As Control) As IEnumerable(Of Control)
        Return c.Controls.Cast(Of Control)().SelectMany(Function(x) {x}.Concat(AllControls(x)))
    End Function

    Private Shared Sub UserClick(ByVal box As CheckBox)
        GetType(Control).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(box, {EventArgs.Empty})
    End Sub

    Private Function Input(ByVal name As String) As Geometry()
        Return Shapefile.ReadAllGeometries(Path.Combine(m_folder, name & ".shp"))
    End Function

    Private Shared Function Places(ByVal file As String) As String()
        Return Shapefile.ReadAllGeometries(file).Select(Function(g) g.Coordinate.X & " " & g.Coordinate.Y).OrderBy(Function(s) s).ToArray()
    End Function

    <Fact>
    Public Sub PolygonToPolyline_WritesTheRingsOfEachPolygon()
        Dim output = Path.Combine(m_folder, "outlines.shp")
        Using wiz = Open(Of PolygonToPolylineWizard)(m_launcher.bndConvert)
            Choose(wiz.cmbLay, "parcels", wiz.cmdResultShape, output)
            Answering(Sub() wiz.Wizard1.btnFinish.PerformClick())
        End Using
        Dim lines = Shapefile.ReadAllGeometries(output)
        Dim parcels = Input("parcels")
        Assert.Equal(parcels.Length, lines.Length)
        For i = 0 To parcels.Length - 1
            Assert.True(lines(i).EqualsTopologically(parcels(i).Boundary))
        Next
    End Sub

    <Fact>
    Public Sub PolylinesToPoints_WritesEachNodeOnce()
        Dim output = Path.Combine(m_folder, "nodes.shp")
        Using wiz = Open(Of PolylinesToPointsWizard)(m_launcher.bndConvert)
            Choose(wiz.cmbLay, "roads", wiz.cmdResultShape, output)
            wiz.Wizard1.btnNext.PerformClick()
            wiz.opNodes.Checked = True
            Answering(Sub() wiz.Wizard1.btnFinish.PerformClick())
        End Using
        Assert.Equal({"0 0", "10 0", "10 10", "20 0", "30 0"}, Places(output))
    End Sub

    <Fact>
    Public Sub PolygonsToPoints_WritesTheCentroidOfEachPolygon()
        Dim output = Path.Combine(m_folder, "centres.shp")
        Using wiz = Open(Of PolygonsToPointsWizard)(m_launcher.bndConvert)
            Choose(wiz.cmbLay, "parcels", wiz.cmdResultShape, output)
            wiz.Wizard1.btnNext.PerformClick()
            wiz.opCenters.Checked = True
            Answering(Sub() wiz.Wizard1.btnFinish.PerformClick())
        End Using
        Dim points = Shapefile.ReadAllGeometries(output)
        Assert.Equal(Input("parcels").Select(Function(p) p.Centroid.Coordinate), points.Select(Function(p) p.Coordinate))
    End Sub

    <Fact>
    Public Sub ExportNodes_WritesTheDanglersAndPseudoNodesAsked()
        Dim output = Path.Combine(m_folder, "ends.shp")
        Using wiz = Open(Of ExportNodesWizard)(m_launcher.bndPolylines)
            Choose(wiz.cmbLay, "roads", wiz.cmdResultShape, output)
            wiz.Wizard1.btnNext.PerformClick()
            UserClick(wiz.chkDangling)
            Assert.False(wiz.chkAll.Checked)
            Answering(Sub() wiz.Wizard1.btnFinish.PerformClick())
        End Using
        Assert.Equal({"0 0", "10 10", "20 0", "30 0"}, Places(output))
    End Sub

    <Fact>
    Public Sub FillPolygonHoles_WritesThePolygonsWithoutHolesAndALog()
        Dim output = Path.Combine(m_folder, "filled.shp")
        Using wiz = Open(Of FillPolygonHolesWizard)(m_launcher.bndPolygons)
            Choose(wiz.cmbLay, "parcels", wiz.cmdResultShape, output)
            wiz.Wizard1.btnNext.PerformClick()
            Answering(Sub() wiz.Wizard1.btnFinish.PerformClick())
        End Using
        Dim filled = Shapefile.ReadAllGeometries(output)
        Assert.Equal(Input("parcels").Select(Function(p) Factory.CreatePolygon(DirectCast(p.GetGeometryN(0), Polygon).Shell).Area), filled.Select(Function(p) p.Area))
        Assert.True(File.Exists(Path.Combine(m_folder, "filled_log.txt")))
    End Sub

    <Fact>
    Public Sub ExportNodes_FinishStaysOffWhileNoNodeTypeIsTicked()
        Using wiz = Open(Of ExportNodesWizard)(m_launcher.bndPolylines)
            Choose(wiz.cmbLay, "roads", wiz.cmdResultShape, Path.Combine(m_folder, "none.shp"))
            wiz.Wizard1.btnNext.PerformClick()
            For Each box In {wiz.chkDangling, wiz.chkPseudo, wiz.chkRegular}
                UserClick(box)
            Next
            Assert.False(wiz.Wizard1.CurrentPage.FinishEnabled)
            UserClick(wiz.chkRegular)
            Assert.True(wiz.Wizard1.CurrentPage.FinishEnabled)
        End Using
    End Sub

    <Fact>
    Public Sub PolygonToPolyline_ReplacesAnOutputThatExists()
        Dim output = Path.Combine(m_folder, "outlines.shp")
        Shapefile.WriteAllFeatures({New Nts.Feature(Factory.CreatePoint(New Coordinate(1, 1)), New Nts.AttributesTable From {{"ID", 1}})}, output)
        Using wiz = Open(Of PolygonToPolylineWizard)(m_launcher.bndConvert)
            Choose(wiz.cmbLay, "parcels", wiz.cmdResultShape, output)
            Answering(Sub() wiz.Wizard1.btnFinish.PerformClick())
        End Using
        Assert.Equal(Input("parcels").Length, Shapefile.ReadAllGeometries(output).OfType(Of MultiLineString)().Count())
    End Sub
    <Fact>
    Public Sub FeaturesToEHPolygons_WritesTheRectangleOfEachFeature()
        Dim output = Path.Combine(m_folder, "bands.shp")
        Using wiz = Open(Of FeaturesToEHPolygonsWizard)(m_launcher.bndConvert)
            Choose(wiz.cmbLay, "parcels", wiz.cmdResultShape, output)
            Answering(Sub() wiz.Wizard1.btnFinish.PerformClick())
        End Using
        Assert.Equal(Input("parcels").Select(Function(p) Factory.ToGeometry(p.EnvelopeInternal).Area), Shapefile.ReadAllGeometries(output).Select(Function(p) p.Area))
    End Sub

    <Fact>
    Public Sub FeaturesToEHPolygons_RefusesAnOutputThatALayerOfTheMapShows()
        Dim parcels = Path.Combine(m_folder, "parcels.shp")
        Using wiz = Open(Of FeaturesToEHPolygonsWizard)(m_launcher.bndConvert)
            Choose(wiz.cmbLay, "roads", wiz.cmdResultShape, parcels)
            Answering(Sub() wiz.Wizard1.btnFinish.PerformClick())
            Assert.False(wiz.IsDisposed)
            Assert.Equal("", wiz.txtResult.Text)
        End Using
        Assert.Equal({96.0, 16.0}, Input("parcels").Select(Function(p) p.Area))
    End Sub
End Class
End Namespace
