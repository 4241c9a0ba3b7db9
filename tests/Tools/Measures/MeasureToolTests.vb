Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geoprocessing
Imports Nts = NetTopologySuite.Features
Imports NetTopologySuite.Geometries
Imports NetTopologySuite.IO.Esri

Namespace MeasureTests
' The measure tools, each run as the host runs a tool: its parameters given text values, Validate,
' then Execute (called here behind the tool's licence check, which stays closed).
Public Class MeasureToolTests
    Implements IDisposable

    ''' <summary>
    ''' A fresh temporary folder per test instance, removed with its contents by Dispose.
    ''' </summary>
    Private ReadOnly m_folder As String = Path.Combine(Path.GetTempPath(), "measures_" & Guid.NewGuid().ToString("N"))
    Private Shared ReadOnly Factory As New GeometryFactory

    Public Sub New()
        Directory.CreateDirectory(m_folder)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(m_folder, True)
    End Sub

    ' Writes a shapefile of the geometries, the i-th with the number values(i) in the field N, and returns its path.
    Private Function MakeShapefile(ByVal name As String, ByVal values As Integer(), ByVal ParamArray geometries As Geometry()) As String
        Dim file = Shp(name)
        ' Select's index pairs the i-th geometry with values(i), so values needs at least as many
        ' entries as there are geometries; features are written in that order.
        Shapefile.WriteAllFeatures(geometries.Select(Function(g, i) New Nts.Feature(g, New Nts.AttributesTable From {{"N", values(i)}})), file)
        Return file
    End Function

    Private Function Shp(ByVal name As String) As String
        Return Path.Combine(m_folder, name & ".shp")
    End Function

    Private Shared Function Pt(ByVal x As Double, ByVal y As Double) As Point
        Return Factory.CreatePoint(New Coordinate(x, y))
    End Function

    Private Shared Function Line(ByVal ParamArray xy As Double()) As LineString
        ' Consecutive values are taken as x then y; a trailing odd value is dropped.
        Return Factory.CreateLineString(Enumerable.Range(0, xy.Length \ 2).Select(Function(i) New Coordinate(xy(2 * i), xy(2 * i + 1))).ToArray())
    End Function

    ' Runs a tool as the host does; returns Validate's and Execute's messages.
    Private Shared Function RunTool(ByVal tool As IGPFunction, ByVal ParamArray values As String()) As (Validated As IGPMessages, Executed As IGPMessages)
        ' Every run first asserts that the tool reports itself unlicensed, so the tests confirm
        ' that Execute still does its work with that check closed.
        Assert.False(tool.IsLicensed())
        Dim params = tool.ParameterInfo
        For i = 0 To values.Length - 1
            DirectCast(params.Element(i), IGPParameter).Value.SetAsText(values(i))
        Next
        Dim env As New GPEnvironmentManager
        ' Execute always follows, even after Validate reports errors; both message sets are
        ' returned separately.
        Dim validated = tool.Validate(params, True, env)
        Dim messages As New GPMessages
        tool.Execute(params, Nothing, env, messages)
        Return (validated, messages)
    End Function

    Private Shared Function Errors(ByVal messages As IGPMessages) As Integer
        Return Enumerable.Range(0, messages.Count).Count(Function(i) messages.GetMessage(i).IsError)
    End Function

    ' Runs the tool, checks that Validate and Execute reported no error and returns what it wrote.
    Private Function Output(ByVal tool As IGPFunction, ByVal outName As String, ByVal ParamArray values As String()) As Nts.Feature()
        Dim result = RunTool(tool, values)
        Assert.Equal(0, Errors(result.Validated))
        Assert.Equal(0, Errors(result.Executed))
        ' outName must be the same name used for the output value, since the file is found from it
        ' here.
        Return Shapefile.ReadAllFeatures(Shp(outName))
    End Function

    ' Checks that a written line runs through the expected line's vertices in order (to a micrometre).
    Private Shared Sub SameLine(ByVal expected As Geometry, ByVal actual As Geometry)
        ' Both sides are rounded to 6 decimals, so computed vertices a hair off whole numbers
        ' still match; vertex count and order must agree, direction included.
        Assert.Equal(expected.Coordinates.Select(Function(c) (Math.Round(c.X, 6), Math.Round(c.Y, 6))), actual.Coordinates.Select(Function(c) (Math.Round(c.X, 6), Math.Round(c.Y, 6))))
    End Sub

    Private Shared Function Num(ByVal feature As Nts.Feature, ByVal field As String) As Double
        Return Convert.ToDouble(feature.Attributes(field))
    End Function

    <Fact>
    Public Sub PointDistance_PairsEachPointWithTheNearPointsWithinTheRadius()
        Dim from = MakeShapefile("wells", {1, 2}, Pt(0, 0), Pt(10, 0))
        Dim near = MakeShapefile("pumps", {7, 8}, Pt(3, 4), Pt(100, 100))
        ' Radius 10: (0,0) to (3,4) is 5 and (10,0) to (3,4) is √(49+16) = √65 ≈ 8.06, both
        ' inside; (100,100) is beyond both, so each well gets one row.
        Dim written = Output(New RaldeLia.LORBEVANPointDistance, "pairs", from, near, Shp("pairs"), "10")

        Assert.Equal({1, 2}, written.Select(Function(f) CInt(f.Attributes("N"))))
        Assert.Equal(5.0, Num(written(0), "NEAR_DIST"), 6)
        Assert.Equal(Math.Sqrt(65), Num(written(1), "NEAR_DIST"), 6)
        ' Both rows point at the same near feature, (3,4).
        Assert.Equal(Num(written(0), "NEAR_FID"), Num(written(1), "NEAR_FID"))
    End Sub

    <Fact>
    Public Sub PointAngleAndPosition_GivesTheNearestLinesAngleAndTheSideOfThePoint()
        Dim points = MakeShapefile("signs", {1, 2, 3}, Pt(5, 3), Pt(12, -1), Pt(50, 50))
        Dim lines = MakeShapefile("road", {0}, Line(0, 0, 10, 0, 10, 10))
        ' Distance 5 leaves out (50,50); (5,3) is 3 above the eastbound first segment, on its
        ' left, and (12,-1) is √5 ≈ 2.24 from the corner.
        Dim written = Output(New RaldeLia.LORBEVANPointAngleAndPosition, "signs_pos", points, lines, Shp("signs_pos"), "5")

        Assert.Equal({1, 2}, written.Select(Function(f) CInt(f.Attributes("N"))))
        Assert.Equal("LEFT", CStr(written(0).Attributes("POSITION")))
        Assert.Equal(0.0, Num(written(0), "ANGLE"), 6)
        Assert.Equal(3.0, Num(written(0), "DISTANCE"), 6)
        ' (12,-1) lies nearest the corner (10,0), right of both segments that meet there.
        Assert.Equal("RIGHT", CStr(written(1).Attributes("POSITION")))
    End Sub

    <Fact>
    Public Sub MeasurePoints_GivesTheDistanceAlongTheNearestLine()
        Dim points = MakeShapefile("posts", {1}, Pt(12, 6))
        Dim lines = MakeShapefile("route", {0}, Line(0, 0, 10, 0, 10, 10))
        ' (12,6) is nearest (10,6) on the second segment, 2 away; its measure is 10 along the
        ' first segment plus 6 up the second, 16.
        Dim written = Output(New RaldeLia.LORBEVANMeasurePoints, "posts_m", points, lines, Shp("posts_m"), "5")

        Assert.Equal(16.0, Num(written.Single(), "MEASURE"), 6)
        Assert.Equal(2.0, Num(written.Single(), "DISTANCE"), 6)
    End Sub

    <Fact>
    Public Sub StationPoints_PutsAPointEveryIntervalAndAtTheEnd()
        Dim lines = MakeShapefile("rail", {4}, Line(0, 0, 25, 0))
        ' A 25-long line with interval 10: stations at 0, 10 and 20, then the end at 25 although
        ' it is less than a full interval on.
        Dim written = Output(New RaldeLia.LORBEVANStationPoints, "stations", lines, Shp("stations"), "10")

        Assert.Equal({0.0, 10.0, 20.0, 25.0}, written.Select(Function(f) f.Geometry.Coordinate.X))
        Assert.Equal({0.0, 10.0, 20.0, 25.0}, written.Select(Function(f) Num(f, "STATION")))
        Assert.All(written, Sub(f) Assert.Equal(4, CInt(f.Attributes("N"))))
    End Sub

    <Fact>
    Public Sub StationLines_DrawsALineAcrossTheRouteAtEachStation()
        Dim routes = MakeShapefile("routes", {1}, Line(0, 0, 20, 0))
        ' A 20-long route with interval 10 has stations at 0, 10 and 20, hence three ticks.
        Dim written = Output(New RaldeLia.LORBEVANStationLines, "ticks", routes, Shp("ticks"), "10", "LEFT", "Map Units", "0")

        Assert.Equal(3, written.Length)
        For i = 0 To 2
            ' Each tick starts on the route and runs 10 north to y = 10, which is left of a route
            ' heading east.
            SameLine(Line(10 * i, 0, 10 * i, 10), written(i).Geometry)
        Next
    End Sub

    <Fact>
    Public Sub PointsAlongPolylines_LeavesOutTheEndWhenTheRestIsBelowTheThreshold()
        Dim lines = MakeShapefile("streams", {1, 2}, Line(0, 0, 25, 0), Line(0, 10, 28, 10))
        ' Spacing 10 with a threshold of 0.6 of it, i.e. 6 units.
        Dim written = Output(New RaldeLia.LORBEVANPointsAlongPolylines, "along", lines, Shp("along"), "10", "METERS", "0.6")

        ' The first line's rest (5) is below 0.6 of the distance, the second's (8) is not.
        Assert.Equal({0.0, 10.0, 20.0, 0.0, 10.0, 20.0, 28.0}, written.Select(Function(f) f.Geometry.Coordinate.X))
    End Sub

    <Fact>
    Public Sub RandomPointsOnPolylines_PutsAsManyPointsOnEachLineAsItsFieldSays()
        Dim lines = {Line(0, 0, 10, 0), Line(0, 5, 10, 15)}
        Dim written = Output(New RaldeLia.LORBEVANRandomPointsOnPolylines, "random_on", MakeShapefile("tracks", {3, 2}, lines), Shp("random_on"), "N")

        ' Each line's points come together, the first line's three before the second's two.
        Assert.Equal({3, 3, 3, 2, 2}, written.Select(Function(f) CInt(f.Attributes("N"))))
        For Each f In written
            ' N tells which line a point came from, so the check picks that line and requires the
            ' point to lie on it within 1e-6.
            Assert.True(lines(If(CInt(f.Attributes("N")) = 3, 0, 1)).Distance(f.Geometry) < 0.000001)
        Next
    End Sub

    <Fact>
    Public Sub RandomPointsOnPolylines_ReportsAnErrorWithNeitherFieldNorCount()
        ' Only input and output are set, leaving both the count field and the count empty.
        Dim result = RunTool(New RaldeLia.LORBEVANRandomPointsOnPolylines, MakeShapefile("tracks", {3}, Line(0, 0, 10, 0)), Shp("random_none"))
        ' The failure must come from Execute as exactly one error, with no output file left
        ' behind.
        Assert.Equal(1, Errors(result.Executed))
        Assert.False(File.Exists(Shp("random_none")))
    End Sub

    <Fact>
    Public Sub RandomPointsInPolygons_PutsTheFieldsNumberOfPointsInsideEachPolygon()
        Dim square = Factory.CreatePolygon({New Coordinate(0, 0), New Coordinate(10, 0), New Coordinate(10, 10), New Coordinate(0, 10), New Coordinate(0, 0)})
        ' Field N asks for 4 points; the test below requires every two of them to be at least 1
        ' apart.
        Dim written = Output(New RaldeLia.LORBEVANRandomPointsInPolygons, "random_in", MakeShapefile("plots", {4}, square), Shp("random_in"), "N", "1")

        Assert.Equal(4, written.Length)
        ' Contains needs each point inside the square, not on its edge.
        Assert.All(written, Sub(f) Assert.True(square.Contains(f.Geometry)))
        ' Every ordered pair is checked, so each distance is tested twice.
        Assert.All(written, Sub(f) Assert.All(written.Where(Function(g) g IsNot f), Sub(g) Assert.True(g.Geometry.Distance(f.Geometry) >= 1)))
    End Sub

    <Fact>
    Public Sub PerpendicularsToPolylines_DrawsTheShortestLineFromEachPointToTheNearestLine()
        Dim points = MakeShapefile("houses", {1}, Pt(5, 3))
        Dim lines = MakeShapefile("street", {0}, Line(0, 0, 10, 0))
        Dim written = Output(New RaldeLia.LORBEVANPerpendicularsToPolylines, "links", points, lines, Shp("links"), "10")

        ' The foot of the perpendicular from (5,3) on y = 0 is (5,0); EqualsTopologically ignores
        ' the line's direction.
        Assert.True(Line(5, 3, 5, 0).EqualsTopologically(written.Single().Geometry))
        Assert.Equal(3.0, Num(written.Single(), "LENGTH"), 6)
    End Sub

    <Fact>
    Public Sub LinesFromPointDirDist_DrawsALineOfTheGivenAzimuthAndLength()
        Dim file = Shp("origins")
        Shapefile.WriteAllFeatures({New Nts.Feature(Pt(100, 100), New Nts.AttributesTable From {{"DIR", 90.0}, {"DIST", 2.0}})}, file)
        ' Direction field, distance field, kilometres, degrees.
        Dim written = Output(New RaldeLia.LORBEVANLinesFromPointDirDist, "rays", file, Shp("rays"), "DIR", "DIST", "Km", "Μοίρες")

        ' Azimuth 90 runs along +x, and 2 km becomes 2000 units, so the line ends at (2100, 100).
        SameLine(Line(100, 100, 2100, 100), written.Single().Geometry)
    End Sub

    <Fact>
    Public Sub CogoInverse_WritesEachSegmentWithItsDistanceAndAzimuth()
        Dim lines = MakeShapefile("traverse", {1}, Line(0, 0, 0, 10, 10, 10))
        Dim written = Output(New RaldeLia.LORBEVANCogoInverse, "courses", lines, Shp("courses"), "Meters", "Quadrant Bearing", "", "", "false", "false")

        Assert.Equal({10.0, 10.0}, written.Select(Function(f) Num(f, "DISTANCE")))
        ' The first course runs due north, N 0.00 E; the second runs due east, 90 degrees from
        ' north toward east.
        Assert.Equal({"N 0.00 E", "N 90.00 E"}, written.Select(Function(f) CStr(f.Attributes("DIRECTION"))))
        ' FROM_PT numbers the vertices from 1, so the two courses start at vertices 1 and 2.
        Assert.Equal({1, 2}, written.Select(Function(f) CInt(f.Attributes("FROM_PT"))))
    End Sub

    ' A level course 1000 m long, 6371 m up: the orthometric factor 6371000 / 6377371 reduces it to
    ' 999.001 m at sea level.
    <Fact>
    Public Sub CogoInverse_OrthometricFactor_ReducesTheDistanceToSeaLevel()
        ' Z is 6371 at both ends, so the course is level at that height.
        Dim course = MakeShapefile("high", {1}, Factory.CreateLineString({New CoordinateZ(0, 0, 6371), New CoordinateZ(1000, 0, 6371)}))
        Dim ground = Output(New RaldeLia.LORBEVANCogoInverse, "ground", course, Shp("ground"), "Meters", "Azimuth", "3", "", "false", "false")
        ' The two runs differ only in the last value.
        Dim sea = Output(New RaldeLia.LORBEVANCogoInverse, "sea", course, Shp("sea"), "Meters", "Azimuth", "3", "", "false", "true")

        ' 6371000 / 6377371 × 1000 = 999.000999…, which the expected value gives to three
        ' decimals.
        Assert.Equal({1000.0, 999.001}, {ground, sea}.Select(Function(w) Num(w.Single(), "DISTANCE")))
    End Sub
End Class
End Namespace
