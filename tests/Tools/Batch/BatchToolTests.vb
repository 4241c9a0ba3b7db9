Imports Nts = NetTopologySuite.Features
Imports NetTopologySuite.Geometries
Imports NetTopologySuite.IO.Esri
Imports Tests.SurfaceTests

Namespace BatchTests
Public Class BatchToolTests
    Implements IDisposable

    ''' <summary>
    ''' A fresh folder for each test instance, deleted with its contents by Dispose.
    ''' </summary>
    Private ReadOnly m_folder As String = Path.Combine(Path.GetTempPath(), "batch_" & Guid.NewGuid().ToString("N"))
    Private Shared ReadOnly Factory As New GeometryFactory

    Public Sub New()
        Directory.CreateDirectory(m_folder)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(m_folder, True)
    End Sub

    ' Writes a shapefile of the geometries, each with NAME f0, f1, ... and H, 10 times its number plus 5.
    Private Function MakeShapefile(ByVal name As String, ByVal ParamArray geometries As Geometry()) As String
        Dim file = Path.Combine(m_folder, name & ".shp")
        ' H is 5 for f0 and 15 for f1, the Z values ShapeToShapeZ is checked against.
        Shapefile.WriteAllFeatures(geometries.Select(Function(g, i) New Nts.Feature(g, New Nts.AttributesTable From {{"NAME", "f" & i}, {"H", 10.0 * i + 5}})), file)
        Return file
    End Function

    Private Function OutPath(ByVal name As String) As String
        ' Outputs are named here without extension; the tool's file is the name plus .shp in the
        ' test folder.
        Return Path.Combine(m_folder, name & ".shp")
    End Function

    Private Shared Function Box(ByVal x0 As Double, ByVal y0 As Double, ByVal x1 As Double, ByVal y1 As Double) As Geometry
        ' Envelope takes both x bounds, then both y bounds, hence the reordering; ToGeometry turns
        ' it into a rectangle polygon.
        Return Factory.ToGeometry(New Envelope(x0, x1, y0, y1))
    End Function

    ' Runs the tool as the host would (behind its licence check) and expects no error from Validate or Execute.
    Private Shared Sub Run(ByVal tool As ESRI.ArcGIS.Geoprocessing.IGPFunction, ByVal ParamArray values As String())
        ' Uses the surface tests' runner so every tool here is driven the same way.
        Dim result = SurfaceToolTests.RunTool(tool, values)
        Assert.Empty(SurfaceToolTests.ErrorIndexes(result.Validated))
        Assert.Empty(SurfaceToolTests.ErrorIndexes(result.Executed))
    End Sub

    ' A triangle with Z values on the plane z = x.
    Private Shared Function Triangle(ByVal ParamArray xy As Double()) As Geometry
        ' Z equals X at each corner, so the surface rises eastward with slope 1.
        Return Factory.CreatePolygon({New CoordinateZ(xy(0), xy(1), xy(0)), New CoordinateZ(xy(2), xy(3), xy(2)), New CoordinateZ(xy(4), xy(5), xy(4)), New CoordinateZ(xy(0), xy(1), xy(0))})
    End Function

    <Fact>
    Public Sub BatchErase_WritesEachLayerWithoutWhatThePolygonsCover()
        Dim roads = MakeShapefile("roads", Factory.CreateLineString({New Coordinate(0, 5), New Coordinate(20, 5)}))
        Dim lots = MakeShapefile("lots", Box(0, 0, 10, 10), Box(12, 0, 14, 2))
        Dim lake = MakeShapefile("lake", Box(5, -5, 15, 15))
        ' The two inputs go in as one semicolon list; each output is its input's base name plus
        ' the suffix, written into the folder.
        Run(New RaldeLia.LORBEVANBatchErase, roads & ";" & lots, lake, m_folder, "_e", "")

        Dim road = Shapefile.ReadAllFeatures(OutPath("roads_e"))
        ' The lake spans x 5 to 15, so the road along y = 5 keeps 0 to 5 and 15 to 20 as one
        ' two-part feature.
        Assert.True(Factory.BuildGeometry({Factory.CreateLineString({New Coordinate(0, 5), New Coordinate(5, 5)}), Factory.CreateLineString({New Coordinate(15, 5), New Coordinate(20, 5)})}).EqualsTopologically(road.Single().Geometry))
        ' The lot wholly under the lake is left out.
        Dim lot = Shapefile.ReadAllFeatures(OutPath("lots_e"))
        Assert.Equal({"f0"}, lot.Select(Function(f) CStr(f.Attributes("NAME"))).ToArray())
        ' f1 (12 to 14) lies wholly inside the lake; f0 keeps only its part west of x = 5.
        Assert.True(Box(0, 0, 5, 10).EqualsTopologically(lot.Single().Geometry))
    End Sub

    <Fact>
    Public Sub BatchClip_WritesEachLayerInsideThePolygons()
        Dim lots = MakeShapefile("lots", Box(0, 0, 10, 10), Box(20, 0, 30, 10))
        Dim area = MakeShapefile("area", Box(5, 5, 15, 15))
        Run(New RaldeLia.LORBEVANBatchClip, lots, area, m_folder, "_c", "")

        Dim written = Shapefile.ReadAllFeatures(OutPath("lots_c"))
        Assert.Equal({"f0"}, written.Select(Function(f) CStr(f.Attributes("NAME"))).ToArray())
        ' f0 overlaps the area on 5 to 10 both ways; f1 at x 20 to 30 lies outside and is dropped.
        Assert.True(Box(5, 5, 10, 10).EqualsTopologically(written.Single().Geometry))
    End Sub

    <Fact>
    Public Sub BatchDropZM_WritesEachLayerWithoutZ()
        Dim pipe = MakeShapefile("pipe", Factory.CreateLineString({New CoordinateZ(0, 0, 1), New CoordinateZ(5, 0, 2)}))
        Run(New RaldeLia.LORBEVANBatchDropZM, pipe, m_folder, "_2d")

        Dim written = Shapefile.ReadAllFeatures(OutPath("pipe_2d")).Single()
        Assert.Equal({New Coordinate(0, 0), New Coordinate(5, 0)}, written.Geometry.Coordinates.Select(Function(c) New Coordinate(c.X, c.Y)).ToArray())
        ' X and Y are kept while Z reads as NaN, which is how a missing Z comes back from the
        ' reader.
        Assert.True(written.Geometry.Coordinates.All(Function(c) Double.IsNaN(c.Z)))
    End Sub

    <Fact>
    Public Sub BatchDropZM_ValidateRejectsALayerWithoutZOrM()
        Dim flat = MakeShapefile("flat", Factory.CreateLineString({New Coordinate(0, 0), New Coordinate(5, 0)}))
        Dim result = SurfaceToolTests.RunTool(New RaldeLia.LORBEVANBatchDropZM, flat, m_folder, "_2d")
        ' Only the input, parameter 0, is flagged, since the line has neither Z nor M.
        Assert.Equal({0}, SurfaceToolTests.ErrorIndexes(result.Validated))
    End Sub

    <Fact>
    Public Sub MergeMulti_WritesTheFeaturesOfAllLayersWithTheirSource()
        Dim a = MakeShapefile("a", Box(0, 0, 1, 1))
        Dim b = MakeShapefile("b", Box(2, 0, 3, 1), Box(4, 0, 5, 1))
        Run(New RaldeLia.LORBEVANMergeMulti, a, b, OutPath("merged"))

        Dim written = Shapefile.ReadAllFeatures(OutPath("merged"))
        ' Features follow layer order, a's one then b's two; ET_SOURCE holds the layer's base name
        ' while NAME restarts at f0 in each layer.
        Assert.Equal({"a", "b", "b"}, written.Select(Function(f) CStr(f.Attributes("ET_SOURCE"))).ToArray())
        Assert.Equal({"f0", "f0", "f1"}, written.Select(Function(f) CStr(f.Attributes("NAME"))).ToArray())
        Assert.True(Box(4, 0, 5, 1).EqualsTopologically(written(2).Geometry))
    End Sub

    <Fact>
    Public Sub MergeMulti_ValidateRejectsALayerOfAnotherShapeType()
        Dim a = MakeShapefile("a", Box(0, 0, 1, 1))
        Dim b = MakeShapefile("b", Factory.CreateLineString({New Coordinate(0, 0), New Coordinate(5, 0)}))
        Dim result = SurfaceToolTests.RunTool(New RaldeLia.LORBEVANMergeMulti, a, b, OutPath("merged"))
        ' The second layer, a polyline against a polygon, is flagged at index 1, and Execute fails
        ' as well.
        Assert.Equal({1}, SurfaceToolTests.ErrorIndexes(result.Validated))
        Assert.NotEmpty(SurfaceToolTests.ErrorIndexes(result.Executed))
    End Sub

    <Fact>
    Public Sub AdvancedMerge_Strictness_GivesTheOverlapToTheClassChosen()
        Dim a = MakeShapefile("a", Box(0, 0, 10, 10))
        Dim b = MakeShapefile("b", Box(5, 0, 15, 10))
        ' The strictness codes are hidden texts (""), so no value passes Validate's domain check.
        Dim result = SurfaceToolTests.RunTool(New RaldeLia.LORBEVANAdvancedMerge, a, b, OutPath("merged"), "LOW", "0")
        Assert.Equal({3}, SurfaceToolTests.ErrorIndexes(result.Validated))
        ' Execute still runs after Validate flags parameter 3, and writes the merge.
        Assert.Empty(SurfaceToolTests.ErrorIndexes(result.Executed))

        Dim written = Shapefile.ReadAllFeatures(OutPath("merged"))
        ' Here ET_SOURCE holds the class number, 1 and 2, not the name; the overlap x 5 to 10
        ' stays with a, which is whole, and b keeps 10 to 15.
        Assert.Equal({1, 2}, written.Select(Function(f) CInt(f.Attributes("ET_SOURCE"))).ToArray())
        Assert.True(Box(0, 0, 10, 10).EqualsTopologically(written(0).Geometry))
        Assert.True(Box(10, 0, 15, 10).EqualsTopologically(written(1).Geometry))
        ' The empty code, the first case of the tool's list, is erase: neither keeps the overlap.
        Assert.Empty(SurfaceToolTests.ErrorIndexes(SurfaceToolTests.RunTool(New RaldeLia.LORBEVANAdvancedMerge, a, b, OutPath("erased"), "", "0").Executed))
        Dim erased = Shapefile.ReadAllFeatures(OutPath("erased"))
        ' With the overlap erased, a keeps 0 to 5 and b keeps 10 to 15.
        Assert.True(Box(0, 0, 5, 10).EqualsTopologically(erased(0).Geometry))
        Assert.True(Box(10, 0, 15, 10).EqualsTopologically(erased(1).Geometry))
    End Sub

    <Fact>
    Public Sub AnalyzeTIN_WritesEachTrianglesSlopeAspectAndHillshade()
        ' On the plane z = x: 45 degrees steep, facing west (downhill towards -x).
        Dim tin = MakeShapefile("tin", Triangle(0, 0, 0, 10, 10, 0))
        Run(New RaldeLia.LORBEVANAnalyzeTIN, tin, OutPath("analysed"), "315", "45")

        Dim values = Shapefile.ReadAllFeatures(OutPath("analysed")).Single().Attributes
        ' The plane z = x has gradient 1, and atan 1 is 45 degrees.
        Assert.Equal(45.0, CDbl(values("ET_SLOPE")), 6)
        Assert.Equal(270.0, CDbl(values("ET_ASPECT")), 6)
        ' 255 * (cos 45 cos 45 + sin 45 sin 45 cos(315 - 270))
        Assert.Equal(218, CInt(values("ET_HILLSH")))
    End Sub

    <Fact>
    Public Sub InterpolateContours_WritesOneLineForEachHeight()
        ' Two triangles of the square 0..10 on the plane z = x, interval 4 from 0: the contour at 4
        ' runs along x = 4 (its pieces in both triangles joined), that at 8 along x = 8.
        Dim tin = MakeShapefile("tin", Triangle(0, 0, 0, 10, 10, 0), Triangle(10, 0, 0, 10, 10, 10))
        ' Heights run from 0 to 10, interval 4 from base 0.
        Run(New RaldeLia.LORBEVANInterpolateContours, tin, OutPath("contours"), "4", "0")

        Dim written = Shapefile.ReadAllFeatures(OutPath("contours"))
        ' Only the 4 and 8 levels are written, in rising order.
        Assert.Equal({4.0, 8.0}, written.Select(Function(f) CDbl(f.Attributes("CONTOUR"))).ToArray())
        Assert.True(Factory.CreateLineString({New Coordinate(4, 0), New Coordinate(4, 10)}).EqualsTopologically(written(0).Geometry))
        ' One geometry shows the two triangles' pieces were joined, not left as a multi-line.
        Assert.Equal(1, written(0).Geometry.NumGeometries)
        ' Each contour vertex carries the contour's height as Z.
        Assert.All(written(0).Geometry.Coordinates, Sub(c) Assert.Equal(4.0, c.Z))
    End Sub

    ' Points with Z values, each with LINE 1 and H its place in the line's order (stored out of order).
    Private Function MakeStations() As String
        Dim file = Path.Combine(m_folder, "stations.shp")
        Dim points = {New CoordinateZ(5, 5, 3), New CoordinateZ(0, 0, 1), New CoordinateZ(5, 0, 2), New CoordinateZ(0, 5, 4)}
        Dim order = {3, 1, 2, 4}
        Shapefile.WriteAllFeatures(points.Select(Function(c, i) New Nts.Feature(Factory.CreatePoint(c), New Nts.AttributesTable From {{"LINE", 1}, {"H", order(i)}})), file)
        Return file
    End Function

    ' The kind codes (Z, M, ZM) are hidden texts (""): the kind given fails Validate's domain check
    ' and names no value fields, so the vertices keep the points' own Z values.
    Private Function RunZM(ByVal tool As ESRI.ArcGIS.Geoprocessing.IGPFunction, ByVal name As String) As Nts.Feature
        ' The texts are input, output, grouping field, kind at index 3, the two value fields left
        ' empty, the flag, and H as the order field.
        Dim result = SurfaceToolTests.RunTool(tool, MakeStations(), OutPath(name), "LINE", "Z", "", "", "true", "H")
        Assert.Equal({3}, SurfaceToolTests.ErrorIndexes(result.Validated))
        Assert.Empty(SurfaceToolTests.ErrorIndexes(result.Executed))
        Return Shapefile.ReadAllFeatures(OutPath(name)).Single()
    End Function

    <Fact>
    Public Sub PointToPolylineZM_JoinsEachGroupsPointsInOrderWithTheirZ()
        Dim written = RunZM(New RaldeLia.LORBEVANPointToPolylineZM, "line")
        ' Sorting by H gives (0,0), (5,0), (5,5), (0,5), each with its own Z of 1 to 4.
        Assert.Equal({New CoordinateZ(0, 0, 1), New CoordinateZ(5, 0, 2), New CoordinateZ(5, 5, 3), New CoordinateZ(0, 5, 4)},
                     written.Geometry.Coordinates.Select(Function(c) New CoordinateZ(c.X, c.Y, c.Z)).ToArray())
    End Sub

    <Fact>
    Public Sub PointToPolygonZM_RingsEachGroupsPointsWithTheirZ()
        Dim written = RunZM(New RaldeLia.LORBEVANPointToPolygonZM, "area")
        Assert.True(Box(0, 0, 5, 5).EqualsTopologically(written.Geometry))
        ' The ring's start point is not fixed, so the first four Z values are sorted before
        ' comparing; the fifth only closes the ring.
        Assert.Equal({1.0, 2.0, 3.0, 4.0}, written.Geometry.Coordinates.Take(4).Select(Function(c) c.Z).OrderBy(Function(z) z).ToArray())
    End Sub

    ' The empty kind code is the first case of the tool's list, Z and M: the Z values from LINE (1)
    ' and the M values from H (the order), where the kind "Z" above keeps the points' own Z.
    <Fact>
    Public Sub PointToPolylineZM_ZMKind_TakesZAndMFromTheFieldsChosen()
        ' LINE feeds Z and H feeds M, with H also ordering the points.
        Dim result = SurfaceToolTests.RunTool(New RaldeLia.LORBEVANPointToPolylineZM, MakeStations(), OutPath("zm"), "LINE", "", "LINE", "H", "true", "H")
        Assert.Empty(SurfaceToolTests.ErrorIndexes(result.Executed))

        Dim line = Shapefile.ReadAllFeatures(OutPath("zm")).Single().Geometry.Coordinates
        Assert.All(line, Sub(c) Assert.Equal(1.0, c.Z))
        Assert.Equal({1.0, 2.0, 3.0, 4.0}, line.Select(Function(c) c.M))
    End Sub

    <Fact>
    Public Sub ShapeToShapeZ_GivesEachShapeTheHeightFieldAsItsZ()
        Dim lots = MakeShapefile("lots", Box(0, 0, 1, 1), Box(2, 0, 3, 1))
        Run(New RaldeLia.LORBEVANShapeToShapeZ, lots, OutPath("lots3d"), "H")

        Dim written = Shapefile.ReadAllFeatures(OutPath("lots3d"))
        Assert.All(written(0).Geometry.Coordinates, Sub(c) Assert.Equal(5.0, c.Z))
        ' The H field gives each shape one height: 5 for f0 and 15 for f1 on every vertex.
        Assert.All(written(1).Geometry.Coordinates, Sub(c) Assert.Equal(15.0, c.Z))
    End Sub

    <Fact>
    Public Sub EsriTINToPolygonZ_ReportsThatNoTINCanBeRead()
        Dim result = SurfaceToolTests.RunTool(New RaldeLia.LORBEVANEsriTINToPolygonZ, Path.Combine(m_folder, "tin"), OutPath("triangles"))
        Assert.NotEmpty(SurfaceToolTests.ErrorIndexes(result.Executed))
        ' No TIN exists at the path given, so Execute fails and no output shapefile is created.
        Assert.False(File.Exists(OutPath("triangles")))
    End Sub
End Class
End Namespace
