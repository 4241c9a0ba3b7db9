Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geoprocessing
Imports Nts = NetTopologySuite.Features
Imports NetTopologySuite.Geometries
Imports NetTopologySuite.IO.Esri

Namespace BuilderTests
''' <summary>
''' Tests for the builder tools. xUnit makes a new instance for each test, so each test gets its own
''' temporary folder. The constructor creates the folder and Dispose deletes it with everything the
''' test wrote.
''' </summary>
Public Class BuilderToolTests
    Implements IDisposable

    ''' <summary>
    ''' The GUID in "N" form is 32 hex digits with no hyphens. It makes the folder name unique to
    ''' this instance, so tests that write the same names, such as "stops.shp", never collide.
    ''' </summary>
    Private ReadOnly m_folder As String = Path.Combine(Path.GetTempPath(), "builders_" & Guid.NewGuid().ToString("N"))
    Private Shared ReadOnly Factory As New GeometryFactory

    Public Sub New()
        Directory.CreateDirectory(m_folder)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The recursive delete removes every shapefile the test wrote, together with its companion
        ' files, so no output from one test can be seen by another.
        Directory.Delete(m_folder, True)
    End Sub

    ' Writes a shapefile of the geometries, each with a NAME attribute f0, f1, ... and the other
    ' attributes given for it (by name, in order), and returns its path.
    Private Function MakeShapefile(ByVal name As String, ByVal geometries As Geometry(), Optional ByVal attributes As (Name As String, Values As Object())() = Nothing) As String
        Dim file = Path.Combine(m_folder, name & ".shp")
        Dim features As New List(Of Nts.Feature)
        ' Each attribute's Values array is indexed by the geometry's position, so it needs at
        ' least as many entries as there are geometries. NAME is "f" plus that position, so the
        ' third geometry gets "f2".
        For i = 0 To geometries.Length - 1
            Dim table As New Nts.AttributesTable From {{"NAME", "f" & i}}
            ' When no attributes are given, an empty array is looped over, so NAME is the only
            ' field written.
            For Each attribute In If(attributes, New (Name As String, Values As Object())() {})
                table.Add(attribute.Name, attribute.Values(i))
            Next
            features.Add(New Nts.Feature(geometries(i), table))
        Next
        Shapefile.WriteAllFeatures(features, file)
        Return file
    End Function

    Private Function OutPath(ByVal name As String) As String
        Return Path.Combine(m_folder, name & ".shp")
    End Function

    Private Shared Function Pt(ByVal x As Double, ByVal y As Double) As Coordinate
        Return New Coordinate(x, y)
    End Function

    Private Shared Function Points(ByVal ParamArray coordinates As Coordinate()) As Geometry()
        Return coordinates.Select(Function(c) CType(Factory.CreatePoint(c), Geometry)).ToArray()
    End Function

    Private Shared Function Line(ByVal ParamArray coordinates As Coordinate()) As Geometry
        Return Factory.CreateLineString(coordinates)
    End Function

    ' Runs a tool as the host does: its parameters given these texts in order, Validate, then Execute
    ' (called here behind the tool's licence check). Returns Validate's and Execute's messages.
    Private Shared Function RunTool(ByVal tool As IGPFunction, ByVal ParamArray values As String()) As (Validated As IGPMessages, Executed As IGPMessages)
        ' This assertion requires IsLicensed to return False for every tool run here. A tool that
        ' reports itself licensed fails the test before any parameter is set.
        Assert.False(tool.IsLicensed())
        Dim params = tool.ParameterInfo
        ' Texts are assigned by position, so values(0) goes to the first parameter. Callers must
        ' list values in the tool's parameter order. Parameters past the last text keep whatever
        ' the tool gave them.
        For i = 0 To values.Length - 1
            DirectCast(params.Element(i), IGPParameter).Value.SetAsText(values(i))
        Next
        ' With OverwriteOutput off, an output path that already exists must not be replaced. The
        ' tests that pass an existing file as the output rely on this.
        Dim env As New GPEnvironmentManager With {.OverwriteOutput = False}
        ' Validate's messages are returned, not asserted. Callers can check them by parameter
        ' position, or ignore them when the host would flag a parameter.
        Dim validated = tool.Validate(params, True, env)
        Dim messages As New GPMessages
        tool.Execute(params, Nothing, env, messages)
        Return (validated, messages)
    End Function

    Private Shared Function Errors(ByVal messages As IGPMessages) As Integer
        ' Only messages with IsError set are counted; warnings and informative messages do not
        ' change the result.
        Return Enumerable.Range(0, messages.Count).Count(Function(i) messages.GetMessage(i).IsError)
    End Function

    ' Runs the tool, checks that Execute reported no error and returns the features it wrote (the
    ' output is the second value).
    Private Shared Function Output(ByVal tool As IGPFunction, ByVal ParamArray values As String()) As Nts.Feature()
        Dim result = RunTool(tool, values)
        ' Only Execute's errors are checked here, so a tool whose Validate flags a parameter can
        ' still be run through Output.
        Assert.Equal(0, Errors(result.Executed))
        ' The output is read from values(1), so any tool run through Output must take its output
        ' path as the second parameter.
        Return Shapefile.ReadAllFeatures(values(1))
    End Function

    Private Shared Function Names(ByVal features As IEnumerable(Of Nts.Feature)) As String()
        Return features.Select(Function(f) CStr(f.Attributes("NAME"))).ToArray()
    End Function

    <Fact>
    Public Sub PointToPolyline_JoinsThePointsOfEachIdInTheOrderOfTheNextField()
        ' For route a, the points are f1 at (0,0) with SEQ 1, f3 at (5,5) with SEQ 2 and f0 at
        ' (10,0) with SEQ 3. Sorted by SEQ they give the expected line. Route b is f2 then f4.
        Dim input = MakeShapefile("stops", Points(Pt(10, 0), Pt(0, 0), Pt(50, 50), Pt(5, 5), Pt(60, 50)),
                                  {("ROUTE", {"a", "a", "b", "a", "b"}), ("SEQ", New Object() {3, 1, 1, 2, 2})})
        ' Field ROUTE, use the order, next field SEQ.
        Dim written = Output(New RaldeLia.LORBEVANPointToPolyline, input, OutPath("routes"), "ROUTE", "true", "SEQ")

        Assert.Equal(2, written.Length)
        Assert.Equal({Pt(0, 0), Pt(5, 5), Pt(10, 0)}, written(0).Geometry.Coordinates)
        Assert.Equal({Pt(50, 50), Pt(60, 50)}, written(1).Geometry.Coordinates)
        ' Each line keeps the NAME of its lowest-SEQ point: f1, not the stored-first f0, for route
        ' a. PointCount counts the points joined, 3 and 2.
        Assert.Equal({"f1", "f2"}, Names(written))
        Assert.Equal({3, 2}, written.Select(Function(f) CInt(f.Attributes("PointCount"))).ToArray())
    End Sub

    <Fact>
    Public Sub PointsToPolygons_MakesARingOfThePointsOfEachName()
        ' PARCEL 1 has four corners, PARCEL 2 has three and PARCEL 3 has the single point (20,20).
        Dim input = MakeShapefile("corners", Points(Pt(0, 0), Pt(4, 0), Pt(4, 4), Pt(0, 4), Pt(10, 10), Pt(12, 10), Pt(11, 12), Pt(20, 20)),
                                  {("PARCEL", New Object() {1, 1, 1, 1, 2, 2, 2, 3})})
        ' Name field PARCEL, stored order (no order field).
        Dim written = Output(New RaldeLia.LORBEVANPointsToPolygons, input, OutPath("parcels"), "PARCEL", "false", "")

        ' Only two polygons are written. The single point of PARCEL 3 makes no ring, and each
        ' polygon takes the NAME of its group's first point.
        Assert.Equal({"f0", "f4"}, Names(written))
        ' EqualsTopologically ignores the start vertex and the ring direction, so the tool may
        ' begin the ring at any corner.
        Assert.True(Factory.CreatePolygon({Pt(0, 0), Pt(4, 0), Pt(4, 4), Pt(0, 4), Pt(0, 0)}).EqualsTopologically(written(0).Geometry))
        Assert.True(Factory.CreatePolygon({Pt(10, 10), Pt(12, 10), Pt(11, 12), Pt(10, 10)}).EqualsTopologically(written(1).Geometry))
    End Sub

    <Fact>
    Public Sub PolylineToPolygon_ClosesRingsWithinTheAdjustmentFactor()
        ' The second outline ends 0.71 from its start (closing it cuts off a triangle of 2.5), the
        ' third 5 from its start.
        Dim input = MakeShapefile("outlines", {
            Line(Pt(0, 0), Pt(10, 0), Pt(10, 10), Pt(0, 10), Pt(0, 0)),
            Line(Pt(20, 0), Pt(30, 0), Pt(30, 10), Pt(20, 10), Pt(20.5, 0.5)),
            Line(Pt(40, 0), Pt(50, 0), Pt(50, 10), Pt(40, 10), Pt(40, 5))})
        ' Adjust extent on, adjustment factor 1: the second outline closes, the third does not.
        Dim written = Output(New RaldeLia.LORBEVANPolylineToPolygon, input, OutPath("areas"), "true", "1")

        ' The third outline, with its ends 5 apart, is beyond the factor of 1 and yields no
        ' polygon. 97.5 is the 10 by 10 square less the 2.5 triangle cut off by closing. POLYID
        ' runs 0 and 1 over the written polygons.
        Assert.Equal({"f0", "f1"}, Names(written))
        Assert.Equal(100.0, written(0).Geometry.Area, 6)
        Assert.Equal(97.5, written(1).Geometry.Area, 6)
        Assert.Equal({0, 1}, written.Select(Function(f) CInt(f.Attributes("POLYID"))).ToArray())
    End Sub

    <Fact>
    Public Sub PolylineToPolygon_ValidateRejectsANegativeAdjustmentFactor()
        Dim input = MakeShapefile("outlines", {Line(Pt(0, 0), Pt(10, 0), Pt(10, 10), Pt(0, 0))})
        Dim result = RunTool(New RaldeLia.LORBEVANPolylineToPolygon, input, OutPath("areas"), "true", "-1")

        ' Validate's messages are read by parameter position; position 3 is the adjustment factor,
        ' given "-1".
        Assert.True(result.Validated.GetMessage(3).IsError)
    End Sub

    <Fact>
    Public Sub BuildPolygons_BuildsTheFacesTheLinesCloseSnappingWithinTheTolerance()
        ' Two squares side by side; the right line stops 0.2 short of the top line.
        Dim input = MakeShapefile("network", {
            Line(Pt(-2, 0), Pt(22, 0)), Line(Pt(-2, 10), Pt(22, 10)),
            Line(Pt(0, -2), Pt(0, 12)), Line(Pt(10, -2), Pt(10, 12)), Line(Pt(20, -2), Pt(20, 9.8))})
        ' Clean the input on, tolerance 0.5.
        Dim written = Output(New RaldeLia.LORBEVANBuildPolygons, input, OutPath("faces"), "true", "0.5")

        ' The five lines bound two 10 by 10 cells, x 0 to 10 and x 10 to 20. The right line stops
        ' 0.2 below the top line, within 0.5, so the second cell closes. The overhangs to -2, 12
        ' and 22 bound no face.
        Assert.Equal(2, written.Length)
        ' The areas are sorted because face order is not fixed here, and rounded so that any shift
        ' from snapping does not matter.
        Assert.Equal({100.0, 100.0}, written.Select(Function(f) Math.Round(f.Geometry.Area)).OrderBy(Function(a) a).ToArray())
        ' POLYID here counts from 1, whereas PolylineToPolygon's count starts at 0.
        Assert.Equal({1, 2}, written.Select(Function(f) CInt(f.Attributes("POLYID"))).ToArray())
    End Sub

    <Fact>
    Public Sub BuildPolygons_ValidateFillsAnUnsetToleranceWithTheInputsCellSize()
        Dim input = MakeShapefile("network", {Line(Pt(0, 0), Pt(500, 0)), Line(Pt(0, 0), Pt(0, 250))})
        Dim tool As IGPFunction = New RaldeLia.LORBEVANBuildPolygons
        Dim params = tool.ParameterInfo
        ' Only the input is set; the tolerance at position 3 is left unset, and Execute is never
        ' run.
        DirectCast(params.Element(0), IGPParameter).Value.SetAsText(input)

        tool.Validate(params, True, New GPEnvironmentManager)

        ' Validate writes the tolerance back into the parameter, so it is read as text after the
        ' call. For lines spanning 500 by 250 it must be 1 to nine decimals.
        Assert.Equal(1.0, CDbl(DirectCast(params.Element(3), IGPParameter).Value.GetAsText()), 9)
    End Sub

    <Fact>
    Public Sub FeaturesToRectangles_WritesEachFeaturesSmallestRectangle()
        ' The diamond is a square turned 45 degrees, so its smallest rectangle is the diamond
        ' itself. The multipolygon of the same diamond must give the same rectangle as feature f1.
        Dim diamond = Factory.CreatePolygon({Pt(5, 0), Pt(10, 5), Pt(5, 10), Pt(0, 5), Pt(5, 0)})
        Dim track = Line(Pt(0, 0), Pt(6, 8), Pt(12, 0))
        ' Rectangle kind: its codes are hidden strings (""), the plainest kind.
        Dim written = Output(New RaldeLia.LORBEVANFeaturesToRectangles, MakeShapefile("shapes", {diamond, Factory.CreateMultiPolygon({diamond})}), OutPath("boxes"), "")
        Dim lines = Output(New RaldeLia.LORBEVANFeaturesToRectangles, MakeShapefile("tracks", {track}), OutPath("track_boxes"), "")

        Assert.Equal({"f0", "f1"}, Names(written))
        Assert.True(diamond.EqualsTopologically(written(0).Geometry))
        ' The track's hull is a triangle of area 48, and its smallest rectangle is 12 along the
        ' base by 8 high, giving 96.
        Assert.Equal(96.0, lines.Single().Geometry.Area, 6)
    End Sub

    <Fact>
    Public Sub PointsToRectangles_StandsARectangleOfEachPointsSizeOnItInTheDirectionGiven()
        ' Worked: point (10,10) has H 1 and W 6, so it gets x 7 to 13 and y 9 to 10. Each
        ' rectangle is centred across its point and extends its height southward from the point.
        ' Point (0,0), with H 4 and W 2, gets x -1 to 1 and y -4 to 0.
        Dim input = MakeShapefile("signs", Points(Pt(0, 0), Pt(10, 10)), {("ID", New Object() {2, 1}), ("H", New Object() {4, 1}), ("W", New Object() {2, 6})})
        ' ID field, height field, width field, direction south.
        Dim written = Output(New RaldeLia.LORBEVANPointsToRectangles, input, OutPath("boards"), "ID", "H", "W", "S")

        ' The output is ordered by ID, so ID 1 (f1) comes before ID 2 (f0).
        Assert.Equal({"f1", "f0"}, Names(written))
        ' The same rectangles, up to the rounding of the turn.
        Assert.Equal(0.0, Factory.ToGeometry(New Envelope(7, 13, 9, 10)).SymmetricDifference(written(0).Geometry).Area, 9)
        Assert.Equal(0.0, Factory.ToGeometry(New Envelope(-1, 1, -4, 0)).SymmetricDifference(written(1).Geometry).Area, 9)
    End Sub

    <Fact>
    Public Sub PointToMultipoint_GathersThePointsOfEachValueNumberingTheMultipoints()
        ' KIND oak holds f0, f2 and f3; elm holds f1.
        Dim input = MakeShapefile("trees", Points(Pt(0, 0), Pt(5, 5), Pt(1, 1), Pt(9, 9)), {("KIND", {"oak", "elm", "oak", "oak"})})
        Dim written = Output(New RaldeLia.LORBEVANPointToMultipoint, input, OutPath("groves"), "KIND")

        Assert.Equal({"f0", "f1"}, Names(written))
        Assert.Equal({Pt(0, 0), Pt(1, 1), Pt(9, 9)}, written(0).Geometry.Coordinates)
        Assert.Equal({Pt(5, 5)}, written(1).Geometry.Coordinates)
        ' ADD_ID numbers the groups from 1 in the order first met, so oak, met first, gets 1; it
        ' is not alphabetical. Each multipoint keeps the NAME of its group's first point.
        Assert.Equal({1, 2}, written.Select(Function(f) CInt(f.Attributes("ADD_ID"))).ToArray())
    End Sub

    <Fact>
    Public Sub SplitPolylines_SplitsTheLinesAtThePointsWithinTheSnapDistance()
        Dim roads = MakeShapefile("roads", {Line(Pt(0, 0), Pt(10, 0)), Line(Pt(0, 5), Pt(10, 5))})
        Dim stops = MakeShapefile("stops", Points(Pt(4, 0.3), Pt(7, 5), Pt(5, 2.5)))
        ' Source polylines, split layer, output, snap distance.
        Dim result = RunTool(New RaldeLia.LORBEVANSplitPolylines, roads, stops, OutPath("pieces"), "0.5")
        Assert.Equal(0, Errors(result.Executed))
        Dim written = Shapefile.ReadAllFeatures(OutPath("pieces"))

        Assert.Equal({"f0", "f0", "f1", "f1"}, Names(written))
        ' (4,0.3) lies 0.3 from the first road and cuts it at x 4 into 4 and 6. (7,5) lies on the
        ' second road and cuts it into 7 and 3. (5,2.5) is 2.5 from both roads, so it cuts
        ' neither.
        Assert.Equal({4.0, 6.0, 7.0, 3.0}, written.Select(Function(f) Math.Round(f.Geometry.Length, 6)).ToArray())
        ' GUID_Text holds the index of the source line, 0 or 1, and every piece keeps its source's
        ' NAME.
        Assert.Equal({0, 0, 1, 1}, written.Select(Function(f) CInt(f.Attributes("GUID_Text"))).ToArray())
    End Sub

    <Fact>
    Public Sub SplitPolylines_ReportsAnErrorWhenPointsAreGivenNoSnapDistance()
        Dim roads = MakeShapefile("roads", {Line(Pt(0, 0), Pt(10, 0))})
        Dim stops = MakeShapefile("stops", Points(Pt(4, 0)))
        Dim result = RunTool(New RaldeLia.LORBEVANSplitPolylines, roads, stops, OutPath("pieces"), "")

        Assert.True(result.Validated.GetMessage(3).IsError)
        Assert.Equal(1, Errors(result.Executed))
        ' With no snap distance, Execute reports one error and creates no output file.
        Assert.False(File.Exists(OutPath("pieces")))
    End Sub

    <Fact>
    Public Sub SplitPolylines_LeavesAnOutputThatExistsAsItIsWhenOverwriteIsOff()
        Dim roads = MakeShapefile("roads", {Line(Pt(0, 0), Pt(10, 0))})
        Dim stops = MakeShapefile("stops", Points(Pt(4, 0)))
        Dim pieces = MakeShapefile("pieces", {Line(Pt(0, 5), Pt(1, 5))})
        Dim result = RunTool(New RaldeLia.LORBEVANSplitPolylines, roads, stops, pieces, "0.5")

        Assert.Equal(1, Errors(result.Executed))
        ' The existing output held one line of length 1. Because overwrite is off, Execute fails
        ' and leaves that line as it was.
        Assert.Equal({1.0}, Shapefile.ReadAllFeatures(pieces).Select(Function(f) f.Geometry.Length).ToArray())
    End Sub

    <Fact>
    Public Sub SplitPolylinesBasic_SplitsEachLineAtItsVertices()
        Dim input = MakeShapefile("tracks", {Line(Pt(0, 0), Pt(3, 4), Pt(3, 10)), Line(Pt(20, 0), Pt(21, 0))})
        ' Split option as the host offers it: its codes are hidden strings (""), so the host's own
        ' check flags that required parameter alone; "" is the option that takes no length.
        Dim result = RunTool(New RaldeLia.LORBEVANSplitPolylinesBasic, input, OutPath("segments"), "", "")
        Assert.Equal({2}, Enumerable.Range(0, result.Validated.Count).Where(Function(i) result.Validated.GetMessage(i).IsError))
        Assert.Equal(0, Errors(result.Executed))
        Dim written = Shapefile.ReadAllFeatures(OutPath("segments"))

        Assert.Equal({"f0", "f0", "f1"}, Names(written))
        ' The first track splits at its vertex (3,4) into lengths 5 and 6. The second track has no
        ' inner vertex and stays whole at length 1.
        Assert.Equal({5.0, 6.0, 1.0}, written.Select(Function(f) f.Geometry.Length).ToArray())
    End Sub

    <Fact>
    Public Sub ConnectPoints_ChainsEachPointToTheNearestWithinTheConnectDistance()
        ' Stored order: f0 (0,0), f1 (20,0), f2 (3,0), f3 (1,2), f4 (22,1).
        Dim input = MakeShapefile("wells", Points(Pt(0, 0), Pt(20, 0), Pt(3, 0), Pt(1, 2), Pt(22, 1)))
        Dim written = Output(New RaldeLia.LORBEVANConnectPoints, input, OutPath("links"), "5")

        Assert.Equal({"f0", "f1"}, Names(written))
        ' From (0,0), (1,2) is nearer (about 2.24) than (3,0) (3). Then (3,0) is about 2.83 from
        ' (1,2). The two clusters are at least 17 apart, beyond 5, so they form two chains, each
        ' named after its first stored point.
        Assert.Equal({Pt(0, 0), Pt(1, 2), Pt(3, 0)}, written(0).Geometry.Coordinates)
        Assert.Equal({Pt(20, 0), Pt(22, 1)}, written(1).Geometry.Coordinates)
    End Sub
End Class
End Namespace
