Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geoprocessing
Imports Nts = NetTopologySuite.Features
Imports NetTopologySuite.Geometries
Imports NetTopologySuite.IO.Esri

Namespace OverlayTests
' The overlay, split and merge tools, each run as the host runs a tool: its parameters given text
' values, Validate, then Execute (called here behind the tool's licence check, which stays closed).
Public Class OverlayToolTests
    Implements IDisposable

    ''' <summary>
    ''' Each test instance gets its own temporary folder, named from a new GUID, so the shapefiles
    ''' of different tests never share a path.
    ''' </summary>
    Private ReadOnly m_folder As String = Path.Combine(Path.GetTempPath(), "overlay_" & Guid.NewGuid().ToString("N"))
    Private Shared ReadOnly Factory As New GeometryFactory

    Public Sub New()
        Directory.CreateDirectory(m_folder)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Deletes the folder and everything the tools wrote into it.
        Directory.Delete(m_folder, True)
    End Sub

    ' Writes a shapefile of the geometries, the i-th with the text values(i) in the field, and returns its path.
    Private Function MakeShapefile(ByVal name As String, ByVal field As String, ByVal values As String(), ByVal ParamArray geometries As Geometry()) As String
        Dim file = Shp(name)
        ' Feature i takes values(i), so values needs at least as many entries as there are
        ' geometries.
        Shapefile.WriteAllFeatures(geometries.Select(Function(g, i) New Nts.Feature(g, New Nts.AttributesTable From {{field, values(i)}})), file)
        Return file
    End Function

    Private Function Shp(ByVal name As String) As String
        Return Path.Combine(m_folder, name & ".shp")
    End Function

    Private Shared Function Box(ByVal x0 As Double, ByVal y0 As Double, ByVal x1 As Double, ByVal y1 As Double) As Polygon
        ' Envelope takes x0, x1, y0, y1 in that order, so the corners are reordered here.
        Return DirectCast(Factory.ToGeometry(New Envelope(x0, x1, y0, y1)), Polygon)
    End Function

    Private Shared Function Line(ByVal x0 As Double, ByVal y0 As Double, ByVal x1 As Double, ByVal y1 As Double) As LineString
        Return Factory.CreateLineString({New Coordinate(x0, y0), New Coordinate(x1, y1)})
    End Function

    ' Runs a tool as the host does; returns Validate's and Execute's messages.
    Private Shared Function RunTool(ByVal tool As IGPFunction, ByVal ParamArray values As String()) As (Validated As IGPMessages, Executed As IGPMessages)
        ' The licence is asserted closed before any run, so every result comes from Execute
        ' working behind that check.
        Assert.False(tool.IsLicensed())
        Dim params = tool.ParameterInfo
        For i = 0 To values.Length - 1
            ' Values are set by position; parameters past the end of values keep their defaults.
            DirectCast(params.Element(i), IGPParameter).Value.SetAsText(values(i))
        Next
        Dim env As New GPEnvironmentManager
        ' Execute runs whatever Validate reported, so a test can look at Execute's messages after
        ' Validate has asked for a value.
        Dim validated = tool.Validate(params, True, env)
        Dim messages As New GPMessages
        tool.Execute(params, Nothing, env, messages)
        Return (validated, messages)
    End Function

    Private Shared Function Errors(ByVal messages As IGPMessages) As Integer
        ' Only messages marked as errors are counted, so warnings and information never fail a
        ' test.
        Return Enumerable.Range(0, messages.Count).Count(Function(i) messages.GetMessage(i).IsError)
    End Function

    ' Runs the tool and checks that Validate and Execute reported no error.
    Private Shared Sub RunClean(ByVal tool As IGPFunction, ByVal ParamArray values As String())
        Dim result = RunTool(tool, values)
        Assert.Equal(0, Errors(result.Validated))
        Assert.Equal(0, Errors(result.Executed))
    End Sub

    Private Function Read(ByVal name As String) As Nts.Feature()
        Return Shapefile.ReadAllFeatures(Shp(name))
    End Function

    <Fact>
    Public Sub Erase_TakesTheErasePolygonsOutOfEachFeature()
        ' Parcel c (6..8 by 2..4) lies wholly inside the lake (5..15 by 0..10), so nothing of it
        ' is left; a keeps 0..5, and b, which the lake does not reach, keeps its full area.
        Dim input = MakeShapefile("parcels", "NAME", {"a", "b", "c"}, Box(0, 0, 10, 10), Box(20, 0, 30, 10), Box(6, 2, 8, 4))
        Dim eraser = MakeShapefile("lake", "NAME", {"x"}, Box(5, 0, 15, 10))

        RunClean(New RaldeLia.LORBEVANErase, input, eraser, Shp("erased"), "0.001")

        Dim written = Read("erased")
        ' Only a and b come out, so a feature erased entirely is not written.
        Assert.Equal({"a", "b"}, written.Select(Function(f) CStr(f.Attributes("NAME"))))
        Assert.True(written(0).Geometry.EqualsTopologically(Box(0, 0, 5, 10)))
        Assert.Equal(100, written(1).Geometry.Area)
    End Sub

    <Fact>
    Public Sub Erase_ValidateRejectsANegativeTolerance()
        Dim input = MakeShapefile("parcels", "NAME", {"a"}, Box(0, 0, 10, 10))

        Dim messages = RunTool(New RaldeLia.LORBEVANErase, input, input, Shp("erased"), "-1").Validated

        ' The tolerance is the fourth parameter, and the error is read from message 3, the entry
        ' at that parameter's index.
        Assert.True(messages.GetMessage(3).IsError)
    End Sub

    <Fact>
    Public Sub SymmetricalDifference_WritesWhatOnlyOneInputCoversWithItsInput()
        ' The boxes overlap between x = 5 and x = 10, which neither output keeps.
        Dim first = MakeShapefile("old", "NAME", {"a"}, Box(0, 0, 10, 10))
        Dim second = MakeShapefile("new", "NAME", {"b"}, Box(5, 0, 15, 10))

        RunClean(New RaldeLia.LORBEVANSymmetricalDifference, first, second, Shp("diff"), "0.001")

        Dim written = Read("diff")
        Assert.Equal({"a", "b"}, written.Select(Function(f) CStr(f.Attributes("NAME"))))
        ' st_symmetricalDifference_inputid, cut to the 10 characters a dbf column name takes.
        Assert.Equal({1, 2}, written.Select(Function(f) Convert.ToInt32(f.Attributes("st_symmetr"))))
        Assert.True(written(0).Geometry.EqualsTopologically(Box(0, 0, 5, 10)))
        ' a keeps 0..5 and b keeps 10..15.
        Assert.True(written(1).Geometry.EqualsTopologically(Box(10, 0, 15, 10)))
    End Sub

    <Fact>
    Public Sub SplitByAttributes_WritesOneShapefileForEachValueOfTheField()
        ' Two oil wells, at x = 1 and x = 3, and one gas well at x = 2.
        Dim input = MakeShapefile("wells", "KIND", {"oil", "gas", "oil"}, Factory.CreatePoint(New Coordinate(1, 1)), Factory.CreatePoint(New Coordinate(2, 2)), Factory.CreatePoint(New Coordinate(3, 3)))

        ' The parameters are the input, the output folder, the field and the separator; each file
        ' is named field, separator, value, as in KIND_oil.
        RunClean(New RaldeLia.LORBEVANSplitByAttributes, input, m_folder, "KIND", "_")

        Assert.Equal({1.0, 3.0}, Read("KIND_oil").Select(Function(f) f.Geometry.Coordinate.X))
        Assert.Equal({2.0}, Read("KIND_gas").Select(Function(f) f.Geometry.Coordinate.X))
    End Sub

    <Fact>
    Public Sub SplitByLocation_ClipsTheFeaturesWithThePolygonsOfEachValue()
        ' Road r0 runs across both zones at y = 5, and r1 lies inside the west zone.
        Dim roads = MakeShapefile("roads", "NAME", {"r0", "r1"}, Line(0, 5, 20, 5), Line(2, 1, 2, 3))
        ' The third box, also w, touches no road, so it adds nothing to z_w.
        Dim zones = MakeShapefile("zones", "ZONE", {"w", "e", "w"}, Box(0, 0, 10, 10), Box(10, 0, 20, 10), Box(30, 0, 40, 10))

        ' The parameters are the features, the zones, the output folder, the tolerance, the zone
        ' field and the file prefix.
        RunClean(New RaldeLia.LORBEVANSplitByLocation, roads, zones, m_folder, "0.001", "ZONE", "z_")

        Dim west = Read("z_w"), east = Read("z_e")
        Assert.Equal({"r0", "r1"}, west.Select(Function(f) CStr(f.Attributes("NAME"))))
        Assert.True(west(0).Geometry.EqualsTopologically(Line(0, 5, 10, 5)))
        Assert.Equal("r0", CStr(east.Single().Attributes("NAME")))
        ' r0 is cut at x = 10, the border of the two zones.
        Assert.True(east(0).Geometry.EqualsTopologically(Line(10, 5, 20, 5)))
    End Sub

    <Fact>
    Public Sub Merge_WritesTheFeaturesOfBothInputsWithTheFirstInputsFields()
        Dim first = MakeShapefile("north", "NAME", {"a", "b"}, Box(0, 0, 1, 1), Box(2, 0, 3, 1))
        Dim second = MakeShapefile("south", "NAME", {"c"}, Box(0, -2, 1, -1))

        RunClean(New RaldeLia.LORBEVANMerge, first, second, Shp("merged"))

        Dim written = Read("merged")
        ' The features of the first input come first and keep their order, followed by those of
        ' the second.
        Assert.Equal({"a", "b", "c"}, written.Select(Function(f) CStr(f.Attributes("NAME"))))
        Assert.True(written(2).Geometry.EqualsTopologically(Box(0, -2, 1, -1)))
    End Sub

    <Fact>
    Public Sub SelectAndExport_WritesTheFeaturesThatMeetTheWhereClause()
        Dim input = MakeShapefile("wells", "KIND", {"oil", "gas", "oil"}, Factory.CreatePoint(New Coordinate(1, 1)), Factory.CreatePoint(New Coordinate(2, 2)), Factory.CreatePoint(New Coordinate(3, 3)))

        ' FID > 0 drops the oil well at FID 0, leaving only the one at x = 3.
        RunClean(New RaldeLia.LORBEVANSelectAndExport, input, Shp("oil"), """KIND"" = 'oil' AND FID > 0")

        Assert.Equal({3.0}, Read("oil").Select(Function(f) f.Geometry.Coordinate.X))
    End Sub

    <Fact>
    Public Sub PointIntersection_WritesAPointWhereALineCrossesAPolygonsBoundary()
        ' r0 at y = 5 crosses both parcels, and r1 at y = 20 misses both.
        Dim roads = MakeShapefile("roads", "NAME", {"r0", "r1"}, Line(0, 5, 20, 5), Line(0, 20, 1, 20))
        Dim parcels = MakeShapefile("parcels", "NAME", {"a", "b"}, Box(2, 0, 8, 10), Box(14, 0, 16, 10))

        RunClean(New RaldeLia.LORBEVANPointIntersection, roads, parcels, Shp("crossings"))

        Dim written = Read("crossings")
        ' The line at y = 5 crosses the boundary of the 2..8 parcel at x = 2 and 8 and of the
        ' 14..16 parcel at 14 and 16; the x values are sorted, so the order of writing does not
        ' matter.
        Assert.Equal({2.0, 8.0, 14.0, 16.0}, written.Select(Function(f) f.Geometry.Coordinate.X).OrderBy(Function(x) x))
        ' Each point carries the attributes of the line it lies on.
        Assert.All(written, Sub(f) Assert.Equal("r0", CStr(f.Attributes("NAME"))))
    End Sub

    <Fact>
    Public Sub SpatialJoin_GivesEachTargetFeatureTheAttributesOfTheJoinFeatureItMeets()
        ' p0 lies in w, p1 in e, and p2 in neither zone.
        Dim wells = MakeShapefile("wells", "NAME", {"p0", "p1", "p2"}, Factory.CreatePoint(New Coordinate(1, 1)), Factory.CreatePoint(New Coordinate(15, 5)), Factory.CreatePoint(New Coordinate(50, 50)))
        Dim zones = MakeShapefile("zones", "ZONE", {"w", "e"}, Box(0, 0, 10, 10), Box(10, 0, 20, 10))

        ' The join operation's codes are hidden texts (""), so its value stays empty: Validate asks
        ' for one, and Execute takes the plainest operation, one to one.
        Dim executed = RunTool(New RaldeLia.LORBEVANSpatialJoin, wells, zones, Shp("joined"), "", "true", "0").Executed

        Assert.Equal(0, Errors(executed))
        Dim written = Read("joined")
        Assert.Equal({"p0", "p1", "p2"}, written.Select(Function(f) CStr(f.Attributes("NAME"))))
        ' p2 meets no zone, and a missing or null ZONE is turned into Nothing before the
        ' comparison.
        Assert.Equal({"w", "e", Nothing}, written.Select(Function(f) If(f.Attributes("ZONE"), Nothing)))
        ' p0 lies inside zone w, so its distance is 0.
        Assert.Equal(0.0, Convert.ToDouble(written(0).Attributes("ET_Dist")))
    End Sub

    <Theory>
    <InlineData("NAME x;DEPTH y")>
    <InlineData("DEPTH y;NAME x;NAME z")>
    Public Sub SortShapes_ValidateDropsTheSortRowsThatNameNoFieldOfTheInput(ByVal rows As String)
        Dim input = MakeShapefile("wells", "NAME", {"b", "a"}, Factory.CreatePoint(New Coordinate(1, 1)), Factory.CreatePoint(New Coordinate(2, 2)))
        ' Only Validate is called, so RunTool is not used and the parameter's value can be read
        ' back straight afterwards.
        Dim tool As IGPFunction = New RaldeLia.LORBEVANSortShapes
        Dim params = tool.ParameterInfo
        Dim values = {input, Shp("sorted"), rows}
        For i = 0 To 2
            DirectCast(params.Element(i), IGPParameter).Value.SetAsText(values(i))
        Next

        Dim messages = tool.Validate(params, True, New GPEnvironmentManager)

        Assert.Equal(0, Errors(messages))
        ' Validate rewrites the sort rows in place: DEPTH is not a field of the input, and in the
        ' second case the second NAME row is dropped too, leaving "NAME x" in both.
        Assert.Equal("NAME x", DirectCast(params.Element(2), IGPParameter).Value.GetAsText())
    End Sub

    <Fact>
    Public Sub Merge_ValidateRejectsInputsOfDifferentShapeTypes()
        Dim polygons = MakeShapefile("north", "NAME", {"a"}, Box(0, 0, 1, 1))
        Dim lines = MakeShapefile("roads", "NAME", {"r"}, Line(0, 0, 1, 1))

        Dim messages = RunTool(New RaldeLia.LORBEVANMerge, polygons, lines, Shp("merged")).Validated

        ' Message 1 belongs to the second parameter, the lines input whose shape type differs from
        ' the polygons.
        Assert.True(messages.GetMessage(1).IsError)
    End Sub
End Class
End Namespace
