Imports NetTopologySuite.Geometries
Imports NetTopologySuite.IO.Esri
Imports Nts = NetTopologySuite.Features
Imports RaldeLia

Namespace WizardTests
' The polygon wizards, each opened from the launcher in the host started on shapefiles, run to Finish
' as a user would; then the checks the wizards make before they run.
Public Class PolygonWizardsTests
    Inherits WizardFixture

    ' parcels: the squares of side 1000 at x 0, 1000 (the first two sharing a side, ZONE "A") and 3000
    ' (ZONE "B"), ID 1 to 3; plots: the squares 0..1000 and 1000..2000 and the sliver 500..2000 x
    ' 1000..1010 along their tops (thickness 10 / 1500); overlaps: the squares 0..2 and 1..3 (x and y);
    ' strip: the rectangle 0..100 x 0..10; extra: the square 3500..4500; cut: the line x = 500 across
    ' the first parcel; edge: the line x = 1003 along the first parcels' shared side; track: two tracks
    ' of points (TRACK 1 and 2).
    Public Sub New()
        Write("parcels", {Square(0, 0, 1000), Square(1000, 0, 1000), Square(3000, 0, 1000)}, {"A", "A", "B"})
        Write("plots", {Square(0, 0, 1000), Square(1000, 0, 1000), Rect(500, 1000, 2000, 1010)}, {"A", "B", "C"})
        Write("overlaps", {Square(0, 0, 2), Square(1, 1, 2)}, {"A", "B"})
        Write("strip", {Rect(0, 0, 100, 10)}, {"S"})
        Write("extra", {Square(3500, 0, 1000)}, {"E"})
        Write("cut", {Line(500, -100, 500, 1100)}, {"L"})
        Write("edge", {Line(1003, -100, 1003, 1100)}, {"L"})
        Write("track", {P(0, 0), P(10, 0), P(0, 5), P(20, 0), P(20, 10)}, Function(i) New Nts.AttributesTable From {{"TRACK", If(i < 3, 1, 2)}})
        Start("parcels", "plots", "overlaps", "strip", "extra", "cut", "edge", "track")
    End Sub

    Private Overloads Sub Write(ByVal name As String, ByVal shapes As Geometry(), ByVal zones As String())
        Write(name, shapes, Function(i) New Nts.AttributesTable From {{"ID", i + 1}, {"ZONE", zones(i)}})
    End Sub

    Private Shared Function Areas(ByVal path As String) As Double()
        Return Shapefile.ReadAllGeometries(path).Select(Function(g) Math.Round(g.Area, 3)).OrderBy(Function(a) a).ToArray()
    End Function

    ' Closer than the gap of 500: the first two parcels (touching) make one aggregate, the third stays apart.
    <Fact>
    Public Sub AggregatePolygons_FromTheLauncher_JoinsPolygonsCloserThanTheTolerance()
        Using wiz = Open(Of AggregatePolygonsWizard)(m_launcher.bndPolygons)
            wiz.cmbLay.SelectedItem = "parcels"
            Answering(Sub() wiz.cmdResultShape.PerformClick(), Output("aggr"))
            wiz.Wizard1.btnNext.PerformClick()
            wiz.txtTolerance.Text = "500"
            Answering(Sub() wiz.Wizard1.btnFinish.PerformClick())
        End Using
        Assert.Equal({1000000.0, 2000000.0}, Areas(Output("aggr")))
    End Sub

    ' The two overlapping squares are cut into the three faces their outlines enclose; the output that
    ' exists already is replaced.
    <Fact>
    Public Sub BuildPolygons_FromTheLauncher_WritesTheFacesOfTheOutlines()
        Write("faces", {Square(0, 0, 5)}, {"X"})
        Using wiz = Open(Of BuildPolygonsWizard)(m_launcher.bndConvert)
            wiz.cmbLay.SelectedItem = "overlaps"
            Answering(Sub() wiz.cmdResultShape.PerformClick(), Output("faces"))
            Answering(Sub() wiz.Wizard1.btnFinish.PerformClick())
        End Using
        Assert.Equal({1.0, 3.0, 3.0}, Areas(Output("faces")))
    End Sub

    ' The default tolerance of a layer without a coordinate system (0.001) is the one cleaned with:
    ' the tip of the triangle 0.0005 off the square's side is moved onto it (area 50, not 49.9975).
    <Fact>
    Public Sub BuildPolygons_TheDefaultTolerance_SnapsTheTipWithinIt()
        Dim tip = Factory.CreatePolygon({New Coordinate(10.0005, 5), New Coordinate(20, 0), New Coordinate(20, 10), New Coordinate(10.0005, 5)})
        Write("tip", {Square(0, 0, 10), tip}, {"A", "B"})
        AddLayers("tip")
        Using wiz = Open(Of BuildPolygonsWizard)(m_launcher.bndConvert)
            wiz.cmbLay.SelectedItem = "tip"
            Answering(Sub() wiz.cmdResultShape.PerformClick(), Output("snapped"))
            wiz.chkClean.Checked = True
            Answering(Sub() wiz.Wizard1.btnFinish.PerformClick())
        End Using
        Assert.Equal({50.0, 100.0}, Areas(Output("snapped")))
    End Sub

    ' The centerline of the rectangle 100 x 10 runs along y = 5 from x = 5 to 95; the corner branches
    ' (about 7 long) are shorter than the minimum 20 and dropped.
    <Fact>
    Public Sub CreateCenterlines_FromTheLauncher_WritesTheMiddleLineOfEachPolygon()
        Using wiz = Open(Of CreateCenterlinesWizard)(m_launcher.bndPolygons)
            wiz.cmbLay.SelectedItem = "strip"
            Answering(Sub() wiz.cmdResultShape.PerformClick(), Output("centre"))
            wiz.Wizard1.btnNext.PerformClick()
            wiz.txtMax.Text = "1"
            wiz.txtMin.Text = "20"
            Answering(Sub() wiz.Wizard1.btnFinish.PerformClick())
        End Using
        Dim line = Shapefile.ReadAllGeometries(Output("centre")).Single()
        Assert.Equal(90.0, line.Length, 6)
        Assert.All(line.Coordinates, Sub(c) Assert.Equal(5.0, c.Y, 6))
    End Sub

    ' Dissolved by ZONE: A the first two parcels (their first ID, 1), B the third.
    <Fact>
    Public Sub DissolvePolygons_FromTheLauncher_JoinsThePolygonsOfOneValue()
        Using wiz = Open(Of DissolvePolygonsWizard)(m_launcher.bndPolygons)
            wiz.cmbLay.SelectedItem = "parcels"
            Answering(Sub() wiz.cmdResultShape.PerformClick(), Output("zones"))
            wiz.Wizard1.btnNext.PerformClick()
            wiz.lst1.SelectedItem = "ZONE"
            wiz.cmd0.PerformClick()
            wiz.Wizard1.btnNext.PerformClick()
            Answering(Sub() wiz.Wizard1.btnFinish.PerformClick())
        End Using
        Dim written = Shapefile.ReadAllFeatures(Output("zones")).OrderBy(Function(f) CStr(f.Attributes("ZONE"))).ToList()
        Assert.Equal({"A 1 2000000", "B 3 1000000"}, written.Select(Function(f) f.Attributes("ZONE") & " " & Convert.ToString(f.Attributes("ID")) & " " & Math.Round(f.Geometry.Area, 3)))
    End Sub

    ' The sliver (thickness 10 / 1500) is the one polygon thinner than 1.2 times the least thickness:
    ' Calculate selects it in the map's layer, Finish joins it to the square with which it shares the
    ' longer stretch (1000 against 500), the second.
    <Fact>
    Public Sub EliminatePolygons_FromTheLauncher_SelectsTheSliverAndJoinsItToItsLongestNeighbour()
        Dim layer = CType(MapLayers.Find("plots"), ESRI.ArcGIS.Carto.IFeatureSelection)
        Using wiz = Open(Of EliminatePolygonsWizard)(m_launcher.bndPolygons)
            wiz.cmbLay.SelectedItem = "plots"
            Answering(Sub() wiz.cmdResultShape.PerformClick(), Output("merged"))
            wiz.Wizard1.btnNext.PerformClick()
            wiz.opThickness.PerformClick()
            Assert.Equal(10 / 1500 * 1.2, CDbl(wiz.txtRatio.Text), 6)
            wiz.cmdRatio.PerformClick()
            Assert.Equal("1", wiz.labSelected.Text)
            Assert.Equal(1, layer.SelectionSet.Count)
            wiz.Wizard1.btnNext.PerformClick()
            wiz.opLongest.PerformClick()
            Answering(Sub() wiz.Wizard1.btnFinish.PerformClick())
        End Using
        Assert.Equal({1000000.0, 1015000.0}, Areas(Output("merged")))
    End Sub

    ' The line x = 500 cuts the first parcel in two halves; the others stay whole.
    <Fact>
    Public Sub PartitionPolygonsWithPolylines_FromTheLauncher_CutsThePolygonsTheLinesCross()
        Using wiz = Open(Of PartitionPolygonsWithPolylinesWizard)(m_launcher.bndPolygons)
            wiz.cmbLay.SelectedItem = "parcels"
            wiz.cmbLay1.SelectedItem = "cut"
            Answering(Sub() wiz.cmdResultShape.PerformClick(), Output("parts"))
            Answering(Sub() wiz.Wizard1.btnFinish.PerformClick())
        End Using
        Assert.Equal({500000.0, 500000.0, 1000000.0, 1000000.0}, Areas(Output("parts")))
    End Sub

    ' One polygon through the points of each TRACK: the three of track 1 span a triangle of area 25,
    ' the two of track 2 no area.
    <Fact>
    Public Sub PointsToPolygons_FromTheLauncher_JoinsThePointsOfEachId()
        Using wiz = Open(Of PointsToPolygonsWizard)(m_launcher.bndConvert)
            wiz.cmbLay.SelectedItem = "track"
            Answering(Sub() wiz.cmdResultShape.PerformClick(), Output("tracks"))
            wiz.Wizard1.btnNext.PerformClick()
            wiz.cmbID.SelectedItem = "TRACK"
            Answering(Sub() wiz.Wizard1.btnFinish.PerformClick())
        End Using
        Assert.Equal({25.0}, Areas(Output("tracks")))
    End Sub

    ' The closed cubic B-spline of the rectangle 100 x 10 (the defaults: degree 3, five vertices a
    ' span) passes at each corner through (corner's neighbours + 4 corner) / 6: (83.333, 8.333) near
    ' (100, 10).
    <Fact>
    Public Sub SmoothPolygons_FromTheLauncher_WritesTheClosedBSplineOfEachRing()
        Using wiz = Open(Of SmoothPolygonsWizard)(m_launcher.bndPolygons)
            wiz.cmbLay.SelectedItem = "strip"
            Answering(Sub() wiz.cmdResultShape.PerformClick(), Output("smooth"))
            wiz.Wizard1.btnNext.PerformClick()
            Answering(Sub() wiz.Wizard1.btnFinish.PerformClick())
        End Using
        Dim ring = Shapefile.ReadAllGeometries(Output("smooth")).Single().Coordinates
        Assert.Equal(21, ring.Length)
        Assert.Contains(ring, Function(c) Math.Abs(c.X - 250 / 3) < 0.000001 AndAlso Math.Abs(c.Y - 25 / 3) < 0.000001)
    End Sub

    ' A lone decimal separator in the ticked densify box reads as no offset, as an empty box does:
    ' the same closed B-spline of 21 vertices.
    <Fact>
    Public Sub SmoothPolygons_ALoneSeparatorAsTheDensifyOffset_SmoothsWithoutIt()
        Using wiz = Open(Of SmoothPolygonsWizard)(m_launcher.bndPolygons)
            wiz.cmbLay.SelectedItem = "strip"
            Answering(Sub() wiz.cmdResultShape.PerformClick(), Output("smooth"))
            wiz.Wizard1.btnNext.PerformClick()
            wiz.chkDensify.Checked = True
            wiz.txtDensify.Text = "."
            Answering(Sub() wiz.Wizard1.btnFinish.PerformClick())
        End Using
        Assert.Equal(21, Shapefile.ReadAllGeometries(Output("smooth")).Single().NumPoints)
    End Sub

    ' The parcels' vertices within 5 of the line x = 1003 move onto it: the first parcel grows by 3 x
    ' 1000, the second loses as much.
    <Fact>
    Public Sub SnapPolygons_FromTheLauncher_MovesVerticesOntoTheNearLine()
        Using wiz = Open(Of SnapPolygonsWizard)(m_launcher.bndPolygons)
            wiz.cmbLay.SelectedItem = "parcels"
            wiz.cmbLay1.SelectedItem = "edge"
            Answering(Sub() wiz.cmdResultShape.PerformClick(), Output("snapped"))
            wiz.Wizard1.btnNext.PerformClick()
            wiz.txtTolerance.Text = "5"
            Answering(Sub() wiz.Wizard1.btnFinish.PerformClick())
        End Using
        Assert.Equal({997000.0, 1000000.0, 1003000.0}, Areas(Output("snapped")))
    End Sub

    ' Selected only, ticked for plots (a polygon selected), is unticked when the source becomes parcels
    ' (none selected): all the parcels are snapped, as above.
    <Fact>
    Public Sub SnapPolygons_SourceChangedToALayerWithoutSelection_SnapsAllItsPolygons()
        CType(MapLayers.Find("plots"), ESRI.ArcGIS.Carto.IFeatureSelection).SelectionSet.Add(0)
        Using wiz = Open(Of SnapPolygonsWizard)(m_launcher.bndPolygons)
            wiz.cmbLay.SelectedItem = "plots"
            wiz.cmbLay1.SelectedItem = "edge"
            Answering(Sub() wiz.cmdResultShape.PerformClick(), Output("snapped"))
            wiz.Wizard1.btnNext.PerformClick()
            UserClick(wiz.chkSel)
            wiz.Wizard1.btnBack.PerformClick()
            wiz.cmbLay.SelectedItem = "parcels"
            wiz.Wizard1.btnNext.PerformClick()
            wiz.txtTolerance.Text = "5"
            Answering(Sub() wiz.Wizard1.btnFinish.PerformClick())
        End Using
        Assert.Equal({997000.0, 1000000.0, 1003000.0}, Areas(Output("snapped")))
    End Sub

    ' A lone decimal separator in the tolerance is no number: Finish stays off.
    <Fact>
    Public Sub SnapPolygons_ToleranceNotANumber_KeepsFinishOff()
        Using wiz = Open(Of SnapPolygonsWizard)(m_launcher.bndPolygons)
            wiz.cmbLay.SelectedItem = "parcels"
            wiz.cmbLay1.SelectedItem = "edge"
            Answering(Sub() wiz.cmdResultShape.PerformClick(), Output("snapped"))
            wiz.Wizard1.btnNext.PerformClick()
            wiz.txtTolerance.Text = "."
            Assert.False(wiz.Wizard1.CurrentPage.FinishEnabled)
        End Using
    End Sub

    ' Each square cut into two triangles of 500000, with its ZONE in the field of the role given, Name.
    <Fact>
    Public Sub TriangulatePolygons_FromTheLauncher_CutsEachPolygonIntoTriangles()
        Using wiz = Open(Of TriangulatePolygonsWizard)(m_launcher.bndPolygons)
            wiz.cmbLay.SelectedItem = "parcels"
            Answering(Sub() wiz.cmdResultShape.PerformClick(), Output("triangles"))
            Dim zone = wiz.pFlexGrid.Rows.Cast(Of DataGridViewRow)().Single(Function(r) CStr(r.Cells(0).Value) = "ZONE")
            zone.Cells(1).Value = "Name"
            wiz.Wizard1.btnNext.PerformClick()
            Answering(Sub() wiz.Wizard1.btnFinish.PerformClick())
        End Using
        Dim written = Shapefile.ReadAllFeatures(Output("triangles"))
        Assert.Equal(Enumerable.Repeat(500000.0, 6), written.Select(Function(f) Math.Round(f.Geometry.Area, 3)))
        Assert.Equal({"A", "A", "A", "A", "B", "B"}, written.Select(Function(f) CStr(f.Attributes("Name"))).OrderBy(Function(z) z))
    End Sub

    ' Low (the default): the first layer keeps the overlap, so the extra square loses its half over
    ' the third parcel.
    <Fact>
    Public Sub AdvancedMerge_FromTheLauncher_MergesTheLayersWithoutOverlaps()
        Using wiz = Open(Of AdvancedMergeWizard)(m_launcher.bndGeoproc)
            wiz.cmbLay.SelectedItem = "parcels"
            Answering(Sub() wiz.cmdResultShape.PerformClick(), Output("merge"))
            wiz.Wizard1.btnNext.PerformClick()
            wiz.cmbLay2.SelectedItem = "extra"
            Answering(Sub() wiz.Wizard1.btnFinish.PerformClick())
        End Using
        Assert.Equal({500000.0, 1000000.0, 1000000.0, 1000000.0}, Areas(Output("merge")))
    End Sub

    ' The first two parcels share a side; the third touches none.
    <Fact>
    Public Sub GetAdjacentPolygons_FromTheLauncher_ListsTheNeighboursOfEachPolygon()
        Using wiz = Open(Of GetAdjacentPolygonsWizard)(m_launcher.bndPolygons)
            wiz.cmbLay.SelectedItem = "parcels"
            Answering(Sub() wiz.cmdResultShape.PerformClick(), Output("adjacent"))
            wiz.cmbField.SelectedItem = "ID"
            Answering(Sub() wiz.Wizard1.btnFinish.PerformClick())
        End Using
        Assert.Equal({"2", "1", ""}, Shapefile.ReadAllFeatures(Output("adjacent")).Select(Function(f) If(CStr(f.Attributes("PolygonID")), "")))
    End Sub

    ' The checks the wizards' own code makes: no Next or Finish while a layer, an output, a field or
    ' a usable number is missing.
    <Fact>
    Public Sub Checks_NextAndFinishStayOffUntilTheirInputsAreGiven()
        Using wiz = Open(Of AggregatePolygonsWizard)(m_launcher.bndPolygons)
            wiz.cmbLay.SelectedItem = "parcels"
            Assert.False(wiz.Wizard1.CurrentPage.NextEnabled)
            Answering(Sub() wiz.cmdResultShape.PerformClick(), Output("aggr"))
            wiz.Wizard1.btnNext.PerformClick()
            Assert.False(wiz.Wizard1.CurrentPage.FinishEnabled)
            wiz.txtTolerance.Text = "5"
            Assert.True(wiz.Wizard1.CurrentPage.FinishEnabled)
        End Using
        Using wiz = Open(Of CreateCenterlinesWizard)(m_launcher.bndPolygons)
            wiz.cmbLay.SelectedItem = "strip"
            Answering(Sub() wiz.cmdResultShape.PerformClick(), Output("centre"))
            wiz.Wizard1.btnNext.PerformClick()
            wiz.txtMin.Text = "0"
            Assert.False(wiz.Wizard1.CurrentPage.FinishEnabled)
        End Using
        Using wiz = Open(Of TransferPolygonAttributesWizard)(m_launcher.bndPolygons)
            wiz.cmbLay.SelectedItem = "parcels"
            Answering(Sub() wiz.cmdResultShape.PerformClick(), Output("moved"))
            Assert.False(wiz.Wizard1.CurrentPage.NextEnabled)
            wiz.cmbLay1.SelectedItem = "extra"
            wiz.Wizard1.btnNext.PerformClick()
            Assert.False(wiz.Wizard1.CurrentPage.NextEnabled)
            wiz.lst1.SelectedItem = "ZONE"
            wiz.cmd0.PerformClick()
            Assert.True(wiz.Wizard1.CurrentPage.NextEnabled)
        End Using
        Using wiz = Open(Of AdvancedMergeWizard)(m_launcher.bndGeoproc)
            wiz.cmbLay.SelectedItem = "parcels"
            Answering(Sub() wiz.cmdResultShape.PerformClick(), Output("merge"))
            wiz.txtFuzzy.Text = "-1"
            Assert.False(wiz.Wizard1.CurrentPage.NextEnabled)
        End Using
        Using wiz = Open(Of EliminatePolygonsWizard)(m_launcher.bndPolygons)
            wiz.cmbLay.SelectedItem = "plots"
            Answering(Sub() wiz.cmdResultShape.PerformClick(), Output("merged"))
            wiz.Wizard1.btnNext.PerformClick()
            wiz.opThickness.PerformClick()
            Assert.False(wiz.Wizard1.CurrentPage.NextEnabled)
            wiz.cmdRatio.PerformClick()
            wiz.Wizard1.btnNext.PerformClick()
            wiz.opField.PerformClick()
            wiz.Wizard1.btnBack.PerformClick()
            wiz.Wizard1.btnNext.PerformClick()
            Assert.False(wiz.Wizard1.CurrentPage.FinishEnabled)
        End Using
        Using wiz = Open(Of GetAdjacentPolygonsWizard)(m_launcher.bndPolygons)
            wiz.cmbLay.SelectedItem = "parcels"
            Answering(Sub() wiz.cmdResultShape.PerformClick(), Output("adjacent"))
            Assert.False(wiz.Wizard1.CurrentPage.FinishEnabled)
        End Using
    End Sub

    ' An output that a layer of the map shows is not replaced: the wizard says so and stays open.
    <Fact>
    Public Sub Checks_AnOutputOpenInTheMapIsNotReplaced()
        Using wiz = Open(Of TriangulatePolygonsWizard)(m_launcher.bndPolygons)
            wiz.cmbLay.SelectedItem = "parcels"
            Answering(Sub() wiz.cmdResultShape.PerformClick(), Output("extra"))
            wiz.Wizard1.btnNext.PerformClick()
            Answering(Sub() wiz.Wizard1.btnFinish.PerformClick())
            Assert.True(wiz.Visible)
            Assert.Equal("", wiz.txtResult.Text)
        End Using
        Assert.Equal({1000000.0}, Areas(Output("extra")))
    End Sub

    ' Selection mode takes the polygons selected in the map's layer: a selection in another layer
    ' is refused (the count stays 0); the sliver selected in plots is the one polygon left out (Delete).
    <Fact>
    Public Sub EliminatePolygons_SelectionMode_TakesTheLayersOwnSelection()
        Dim map = m_host.Application.MxDocument.FocusMap
        CType(MapLayers.Find("parcels"), ESRI.ArcGIS.Carto.IFeatureSelection).SelectionSet.Add(0)
        Using wiz = Open(Of EliminatePolygonsWizard)(m_launcher.bndPolygons)
            wiz.cmbLay.SelectedItem = "plots"
            Answering(Sub() wiz.cmdResultShape.PerformClick(), Output("kept"))
            wiz.Wizard1.btnNext.PerformClick()
            Answering(Sub() wiz.opAttribute.PerformClick())
            Assert.Equal("0", wiz.labSelected.Text)
            map.ClearSelection()
            Dim sliver = Shapefile.ReadAllFeatures(Output("plots")).ToList().FindIndex(Function(f) CInt(f.Attributes("ID")) = 3)
            CType(MapLayers.Find("plots"), ESRI.ArcGIS.Carto.IFeatureSelection).SelectionSet.Add(sliver)
            wiz.opAttribute.PerformClick()
            Assert.Equal("1", wiz.labSelected.Text)
            wiz.Wizard1.btnNext.PerformClick()
            wiz.opDelete.PerformClick()
            Answering(Sub() wiz.Wizard1.btnFinish.PerformClick())
        End Using
        Assert.Equal({1000000.0, 1000000.0}, Areas(Output("kept")))
    End Sub
End Class
End Namespace
