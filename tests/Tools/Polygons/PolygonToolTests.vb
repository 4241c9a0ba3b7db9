Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geoprocessing
Imports NetTopologySuite.Geometries
Imports NetTopologySuite.IO.Esri
Imports NetTopologySuite.IO.Esri.Dbf.Fields
Imports NetTopologySuite.IO.Esri.Shapefiles.Writers

Namespace PolygonTests
' The polygon tools, each run as the host runs a tool: its parameters given text values, Validate,
' then Execute (called here behind the tool's licence check, which stays closed).
Public Class PolygonToolTests
    Implements IDisposable

    ''' <summary>
    ''' A folder of its own for each test instance, removed in Dispose.
    ''' </summary>
    Private ReadOnly m_folder As String = Path.Combine(Path.GetTempPath(), "polygons_" & Guid.NewGuid().ToString("N"))
    Private Shared ReadOnly Factory As New GeometryFactory

    Public Sub New()
        Directory.CreateDirectory(m_folder)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(m_folder, True)
    End Sub

    ' Writes a shapefile of this shape type holding the geometries, each with a NAME attribute ("f" and
    ' its number) and, where values are given, numeric fields ID, BEARING and DIST from them.
    Private Function MakeShapefile(ByVal name As String, ByVal type As ShapeType, ByVal geometries As Geometry(), Optional ByVal values As Double()() = Nothing) As String
        Dim file = Path.Combine(m_folder, name & ".shp")
        ' NAME is a character field 10 wide, enough for "f" and a small number.
        Dim fields As New List(Of DbfField) From {New DbfCharacterField("NAME", 10)}
        ' With values, each values(i) must hold three numbers, in the order ID, BEARING, DIST.
        If values IsNot Nothing Then fields.AddRange({New DbfNumericDoubleField("ID"), New DbfNumericDoubleField("BEARING"), New DbfNumericDoubleField("DIST")})
        Using writer = Shapefile.OpenWrite(file, New ShapefileWriterOptions(type, fields.ToArray()))
            For i = 0 To geometries.Length - 1
                writer.Geometry = geometries(i)
                writer.Fields(0).Value = "f" & i
                ' Without values, fields holds only NAME, so this loop does not run.
                For k = 1 To fields.Count - 1
                    writer.Fields(k).Value = values(i)(k - 1)
                Next
                writer.Write()
            Next
        End Using
        Return file
    End Function

    Private Shared Function Box(ByVal x0 As Double, ByVal y0 As Double, ByVal x1 As Double, ByVal y1 As Double) As Polygon
        ' The ring runs (x0, y0), (x0, y1), (x1, y1), (x1, y0): clockwise when x0 < x1 and y0 <
        ' y1, turned the other way when x0 > x1, as in the corner-option test.
        Return Factory.CreatePolygon({New Coordinate(x0, y0), New Coordinate(x0, y1), New Coordinate(x1, y1), New Coordinate(x1, y0), New Coordinate(x0, y0)})
    End Function

    ' Sets the tool's parameters from the values in order and validates them; when execute says so,
    ' checks that the licence keeps the tool closed and executes it behind that check. Returns
    ' Validate's messages, or Execute's.
    Private Shared Function RunTool(ByVal tool As IGPFunction, ByVal execute As Boolean, ByVal ParamArray values As String()) As IGPMessages
        Dim params = tool.ParameterInfo
        For i = 0 To values.Length - 1
            DirectCast(params.Element(i), IGPParameter).Value.SetAsText(values(i))
        Next
        Dim env As New GPEnvironmentManager
        Dim validation = tool.Validate(params, True, env)
        ' A validate-only call returns before the licence assertion and never executes the tool.
        If Not execute Then Return validation
        Assert.False(tool.IsLicensed())
        Dim messages As New GPMessages
        tool.Execute(params, Nothing, env, messages)
        Return messages
    End Function

    Private Shared Function Errors(ByVal messages As IGPMessages) As Integer
        Return Enumerable.Range(0, messages.Count).Count(Function(i) messages.GetMessage(i).IsError)
    End Function

    ''' <summary>
    ''' Every test writes to the same out.shp, which is safe to reuse because each test has its own
    ''' folder.
    ''' </summary>
    Private Function Output() As String
        Return Path.Combine(m_folder, "out.shp")
    End Function

    <Fact>
    Public Sub AggregatePolygons_JoinsThePolygonsCloserThanTheGapAndLeavesTheOthers()
        ' The first two squares are 1 apart, under the gap of 2; the third is 29 away.
        Dim input = MakeShapefile("parcels", ShapeType.Polygon, {Box(0, 0, 10, 10), Box(11, 0, 21, 10), Box(50, 0, 60, 10)})

        Dim messages = RunTool(New RaldeLia.LORBEVANAggregatePolygons, True, input, Output(), "2", "0")

        Assert.Equal(0, Errors(messages))
        Dim written = Shapefile.ReadAllFeatures(Output()).OrderBy(Function(f) f.Geometry.EnvelopeInternal.MinX).ToArray()
        Assert.Equal(2, written.Length)
        ' 100 + 100 plus the 1 by 10 strip that fills the gap gives 210, and the joined polygon
        ' keeps the NAME of the first one, f0.
        Assert.Equal(210, written(0).Geometry.Area, 0)
        Assert.Equal("f0", written(0).Attributes("NAME"))
        Assert.Equal(100, written(1).Geometry.Area, 6)
        Assert.Equal("f2", written(1).Attributes("NAME"))
    End Sub

    <Fact>
    Public Sub AggregatePolygons_ValidateRejectsANegativeGap()
        Dim input = MakeShapefile("parcels", ShapeType.Polygon, {Box(0, 0, 10, 10)})

        Dim messages = RunTool(New RaldeLia.LORBEVANAggregatePolygons, False, input, Output(), "-1", "0")

        ' The gap is the third parameter, so its error is message 2.
        Assert.True(messages.GetMessage(2).IsError)
    End Sub

    <Fact>
    Public Sub PartitionPolygons_CutsEachPolygonAlongTheLinesThatCrossIt()
        Dim polygons = MakeShapefile("parcels", ShapeType.Polygon, {Box(0, 0, 10, 10)})
        ' The cut at x = 4 runs from below the square to above it, so it crosses the square
        ' entirely.
        Dim lines = MakeShapefile("cuts", ShapeType.PolyLine, {Factory.CreateLineString({New Coordinate(4, -1), New Coordinate(4, 11)})})

        Dim messages = RunTool(New RaldeLia.LORBEVANPartitionPolygons, True, polygons, lines, Output())

        Assert.Equal(0, Errors(messages))
        Dim areas = Shapefile.ReadAllFeatures(Output()).Select(Function(f) Math.Round(f.Geometry.Area, 6)).OrderBy(Function(a) a).ToArray()
        ' The cut leaves 4 × 10 = 40 and 6 × 10 = 60.
        Assert.Equal({40.0, 60.0}, areas)
    End Sub

    <Fact>
    Public Sub CreateCenterlines_WritesTheMiddleLineOfALongPolygonWithoutItsCornerBranches()
        Dim input = MakeShapefile("road", ShapeType.Polygon, {Box(0, 0, 20, 4)})

        ' The parameters after the output are "0.5", "3", the corner option OPEN and the
        ' orientation flag "false".
        Dim messages = RunTool(New RaldeLia.LORBEVANCreateCenterlines, True, input, Output(), "0.5", "3", "OPEN", "false")

        Assert.Equal(0, Errors(messages))
        Dim line = Shapefile.ReadAllFeatures(Output()).Single().Geometry
        ' Every vertex lies on y = 2, halfway across the road's width of 4.
        Assert.All(line.Coordinates, Sub(c) Assert.Equal(2, c.Y, 6))
        ' With the corner branches left out, the line is shorter than the road's length of 20.
        Assert.InRange(line.Length, 14, 17)
    End Sub

    ' A 20 by 4 road digitized from its lower right corner: OPEN without orientation gives the middle
    ' line inside, from its left end; CLOSE with orientation carries it on to the outline at both
    ' ends, from the end at the start of the outline.
    <Fact>
    Public Sub CreateCenterlines_CornerOptionAndOrientation_EndAndTurnTheLineAsChosen()
        ' With x0 = 20 and x1 = 0, Box starts the ring at (20, 0), the lower right corner.
        Dim input = MakeShapefile("road", ShapeType.Polygon, {Box(20, 0, 0, 4)})
        Dim closed = Path.Combine(m_folder, "closed.shp")

        Assert.Equal(0, Errors(RunTool(New RaldeLia.LORBEVANCreateCenterlines, True, input, Output(), "0.5", "3", "OPEN", "false")))
        Assert.Equal(0, Errors(RunTool(New RaldeLia.LORBEVANCreateCenterlines, True, input, closed, "0.5", "3", "CLOSE", "true")))

        Dim open = DirectCast(Shapefile.ReadAllFeatures(Output()).Single().Geometry.GetGeometryN(0), LineString)
        ' The open line runs left to right and starts inside the polygon, not on its outline at x
        ' = 0.
        Assert.True(open.StartPoint.X < open.EndPoint.X AndAlso open.StartPoint.X > 0)
        Dim carried = DirectCast(Shapefile.ReadAllFeatures(closed).Single().Geometry.GetGeometryN(0), LineString)
        ' With CLOSE the line reaches the outline at both ends, and with orientation it starts at
        ' x = 20, the end nearer the ring's start.
        Assert.Equal({20.0, 2.0, 0.0, 2.0}, {carried.StartPoint.X, carried.StartPoint.Y, carried.EndPoint.X, carried.EndPoint.Y}.Select(Function(v) Math.Round(v, 6)))
    End Sub

    <Fact>
    Public Sub PolygonAdjacency_ListsTheIdsOfThePolygonsSharingAnEdge()
        ' f0 and f1 share the edge at x = 1, f1 and f3 the edge at y = 1, and f3 and f2 the edge
        ' at x = 2; f0 meets f3 only at the corner (1, 1).
        Dim input = MakeShapefile("parcels", ShapeType.Polygon, {Box(0, 0, 1, 1), Box(1, 0, 2, 1), Box(2, 1, 3, 2), Box(1, 1, 2, 2)})

        Dim messages = RunTool(New RaldeLia.LORBEVANPolygonAdjacency, True, input, Output(), "NAME")

        Assert.Equal(0, Errors(messages))
        ' The ids are trimmed before comparing, so padding in the text field does not matter.
        Dim ids = Shapefile.ReadAllFeatures(Output()).Select(Function(f) CStr(f.Attributes("PolygonID")).Trim()).ToArray()
        ' The third touches the second at a corner only.
        Assert.Equal({"f1", "f0,f3", "f3", "f1,f2"}, ids)
    End Sub

    <Fact>
    Public Sub PolygonToPolylineAdvanced_WritesEachStretchOfOutlineOnce()
        Dim input = MakeShapefile("parcels", ShapeType.Polygon, {Box(0, 0, 1, 1), Box(1, 0, 2, 1)})

        ' Two unit squares sharing one edge.
        Dim messages = RunTool(New RaldeLia.LORBEVANPolygonToPolylineAdvanced, True, input, Output(), "0.001", "NAME", "")

        Assert.Equal(0, Errors(messages))
        Dim written = Shapefile.ReadAllFeatures(Output())
        ' 4 + 4 edges less the shared one written once gives a total length of 7.
        Assert.Equal(7, written.Sum(Function(f) f.Geometry.Length), 6)
        ' The shared edge at x = 1 comes out as a single piece of length 1.
        Assert.Equal(1, written.Count(Function(f) f.Geometry.Length = 1 AndAlso f.Geometry.Coordinates.All(Function(c) c.X = 1)))
    End Sub

    <Fact>
    Public Sub SmoothPolygonsBS_ReplacesEachRingByItsClosedBSpline()
        Dim input = MakeShapefile("parcels", ShapeType.Polygon, {Box(0, 0, 10, 10)})

        ' The parameters after the output are "2", "4", "0" and a minimum angle of "0".
        Dim messages = RunTool(New RaldeLia.LORBEVANSmoothPolygonsBS, True, input, Output(), "2", "4", "0", "0")

        Assert.Equal(0, Errors(messages))
        ' The closed quadratic B-spline of a square passes through the middles of its sides.
        Dim ring = DirectCast(Shapefile.ReadAllFeatures(Output()).Single().Geometry.GetGeometryN(0), Polygon).Shell.Coordinates
        ' Four control points with four vertices a span give 16, plus the repeated closing vertex,
        ' 17.
        Assert.Equal(17, ring.Length)
        For Each middle In {New Coordinate(0, 5), New Coordinate(5, 10), New Coordinate(10, 5), New Coordinate(5, 0)}
            Assert.Contains(ring, Function(c) c.Distance(middle) < 0.000001)
        Next
    End Sub

    ' A square with a vertex halfway up its left side, where the ring goes straight on: a minimum
    ' angle of 0 keeps it (5 control points, 4 vertices a span), one of 10 degrees drops it (4).
    <Fact>
    Public Sub SmoothPolygonsBS_MinAngle_DropsTheVerticesWhereTheRingTurnsLess()
        Dim square = Factory.CreatePolygon({New Coordinate(0, 0), New Coordinate(0, 5), New Coordinate(0, 10), New Coordinate(10, 10), New Coordinate(10, 0), New Coordinate(0, 0)})
        Dim input = MakeShapefile("parcels", ShapeType.Polygon, {square})
        Dim turned = Path.Combine(m_folder, "turned.shp")

        Assert.Equal(0, Errors(RunTool(New RaldeLia.LORBEVANSmoothPolygonsBS, True, input, Output(), "2", "4", "0", "0")))
        Assert.Equal(0, Errors(RunTool(New RaldeLia.LORBEVANSmoothPolygonsBS, True, input, turned, "2", "4", "0", "10")))

        ' 5 × 4 + 1 = 21 with the straight-on vertex kept, and 4 × 4 + 1 = 17 once it is dropped.
        Assert.Equal({21, 17}, {Output(), turned}.Select(Function(f) Shapefile.ReadAllFeatures(f).Single().Geometry.NumPoints))
    End Sub

    ' The loop option's codes are hidden strings (""), so Validate finds its required value empty;
    ' Execute runs on the values given all the same.
    <Fact>
    Public Sub SmoothTSpline_WritesTheSplineOfTheLinesVertices()
        ' The line has four vertices, and its middle segment runs level from (1, 2) to (3, 2).
        Dim input = MakeShapefile("roads", ShapeType.PolyLine, {Factory.CreateLineString({New Coordinate(0, 0), New Coordinate(1, 2), New Coordinate(3, 2), New Coordinate(4, 0)})})

        Dim messages = RunTool(New RaldeLia.LORBEVANSmoothTSpline, True, input, Output(), "2", "3", "")

        Assert.Equal(0, Errors(messages))
        Dim points = Shapefile.ReadAllFeatures(Output()).Single().Geometry.Coordinates
        ' The spline starts and ends at the line's end vertices.
        Assert.Equal(New Coordinate(0, 0), points.First())
        ' Vertex 6 lands on (2, 2), the middle of the level segment.
        Assert.Equal(New Coordinate(2, 2), points(6))
        Assert.Equal(New Coordinate(4, 0), points.Last())
    End Sub

    <Fact>
    Public Sub DispersePoints_SpreadsThePointsAtOnePlaceOnACircleTheDistanceApart()
        ' Three points coincide at the origin, and the fourth, at (10, 10), stands alone.
        Dim input = MakeShapefile("wells", ShapeType.Point, {Factory.CreatePoint(New Coordinate(0, 0)), Factory.CreatePoint(New Coordinate(0, 0)), Factory.CreatePoint(New Coordinate(0, 0)), Factory.CreatePoint(New Coordinate(10, 10))})

        Dim messages = RunTool(New RaldeLia.LORBEVANDispersePoints, True, input, Output(), "1")

        Assert.Equal(0, Errors(messages))
        Dim points = Shapefile.ReadAllFeatures(Output()).Select(Function(f) f.Geometry.Coordinate).ToArray()
        Assert.Equal(1, points(0).Distance(points(1)), 6)
        Assert.Equal(1, points(1).Distance(points(2)), 6)
        ' Three points 1 apart form an equilateral triangle of side 1, whose circumradius is 1 /
        ' √3.
        Assert.Equal(1 / Math.Sqrt(3), points(0).Distance(New Coordinate(0, 0)), 6)
        ' The lone point keeps its place.
        Assert.Equal(New Coordinate(10, 10), points(3))
    End Sub

    <Fact>
    Public Sub PointsToPieSegments_CutsEachPieAtTheBearingsOfItsPoints()
        Dim at = Factory.CreatePoint(New Coordinate(0, 0))
        ' Pie 1 has two points at the origin, at bearings 0 and 90 with radius 10; pie 2 has one
        ' point at (100, 0), at bearing 45 with radius 1.
        Dim input = MakeShapefile("pies", ShapeType.Point, {at, at, Factory.CreatePoint(New Coordinate(100, 0))}, {New Double() {1, 0, 10}, New Double() {1, 90, 10}, New Double() {2, 45, 1}})

        ' The ID, bearing and distance fields are named in that order, and the last two parameters
        ' are left empty.
        Dim messages = RunTool(New RaldeLia.LORBEVANPointsToPieSegments, True, input, Output(), "ID", "BEARING", "DIST", "", "")

        Assert.Equal(0, Errors(messages))
        Dim written = Shapefile.ReadAllFeatures(Output())
        Assert.Equal(3, written.Length)
        ' From bearing 0 to 90 is a quarter of π × 10², and from 90 back round to 0 is the other
        ' three quarters.
        Assert.Equal(Math.PI * 100 / 4, written(0).Geometry.Area, 0)
        Assert.Equal(Math.PI * 100 * 3 / 4, written(1).Geometry.Area, 0)
        ' A single point gives the whole circle, π × 1².
        Assert.Equal(Math.PI, written(2).Geometry.Area, 2)
        ' (3, 3) lies at bearing 45, within radius 10, so it falls in the 0 to 90 segment.
        Assert.True(written(0).Geometry.Contains(Factory.CreatePoint(New Coordinate(3, 3))))
    End Sub

    <Fact>
    Public Sub TransferAttributes_GivesEachPolygonTheChosenFieldOfThePolygonItOverlapsMost()
        ' Lot f0 lies wholly in the first zone; lot f1 overlaps the first zone by 2 × 4 = 8 and
        ' the second by 9 × 4 = 36.
        Dim lots = MakeShapefile("lots", ShapeType.Polygon, {Box(1, 1, 4, 4), Box(8, 1, 19, 5)})
        Dim zones = MakeShapefile("zones", ShapeType.Polygon, {Box(0, 0, 10, 10), Box(10, 0, 20, 10)}, {New Double() {7, 0, 0}, New Double() {9, 0, 0}})

        ' The field row "ID First" names the one field to carry over.
        Dim messages = RunTool(New RaldeLia.LORBEVANTransferAttributes, True, lots, zones, Output(), "ID First")

        Assert.Equal(0, Errors(messages))
        Dim written = Shapefile.ReadAllFeatures(Output())
        ' f0 gets ID 7 and f1 gets ID 9, from the zone with the larger overlap.
        Assert.Equal({"f0 7", "f1 9"}, written.Select(Function(f) CStr(f.Attributes("NAME")) & " " & Convert.ToString(f.Attributes("ID"))))
        ' Fields not named in the row, such as BEARING, are not carried over.
        Assert.DoesNotContain("BEARING", written(0).Attributes.GetNames())
    End Sub

    <Fact>
    Public Sub TransferAttributes_ValidateAcceptsAShapefileOutput()
        Dim lots = MakeShapefile("lots", ShapeType.Polygon, {Box(1, 1, 4, 4)})
        Dim zones = MakeShapefile("zones", ShapeType.Polygon, {Box(0, 0, 10, 10)}, {New Double() {7, 0, 0}})

        ' Validate only, with out.shp as the output.
        Dim messages = RunTool(New RaldeLia.LORBEVANTransferAttributes, False, lots, zones, Output(), "ID First")

        Assert.Equal(0, Errors(messages))
    End Sub
End Class
End Namespace
