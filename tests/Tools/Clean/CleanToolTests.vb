Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geoprocessing
Imports Nts = NetTopologySuite.Features
Imports NetTopologySuite.Geometries
Imports NetTopologySuite.IO.Esri
Imports NetTopologySuite.IO.Esri.Dbf.Fields
Imports NetTopologySuite.IO.Esri.Shapefiles.Writers

Namespace CleanTests
' The cleaning and snapping tools, each run as the host runs a tool: its parameters given text values,
' Validate, then Execute (called here behind the tool's licence check, which stays closed).
Public Class CleanToolTests
    Implements IDisposable

    Private ReadOnly m_folder As String = Path.Combine(Path.GetTempPath(), "clean_" & Guid.NewGuid().ToString("N"))
    Private Shared ReadOnly Factory As New GeometryFactory

    Public Sub New()
        Directory.CreateDirectory(m_folder)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(m_folder, True)
    End Sub

    Private Function Shp(ByVal name As String) As String
        Return Path.Combine(m_folder, name & ".shp")
    End Function

    ' Writes a shapefile of this shape type holding the geometries, with NAME "f0", "f1", ... and H.
    Private Function Make(ByVal name As String, ByVal type As ShapeType, ByVal heights As Integer(), ByVal ParamArray geometries As Geometry()) As String
        Using writer = Shapefile.OpenWrite(Shp(name), New ShapefileWriterOptions(type, New DbfCharacterField("NAME", 10), New DbfNumericInt32Field("H")))
            For i = 0 To geometries.Length - 1
                writer.Geometry = geometries(i)
                writer.Fields(0).Value = "f" & i
                writer.Fields(1).Value = If(heights Is Nothing, 0, heights(i))
                writer.Write()
            Next
        End Using
        Return Shp(name)
    End Function

    Private Shared Function Box(ByVal x0 As Double, ByVal y0 As Double, ByVal x1 As Double, ByVal y1 As Double) As Polygon
        Return DirectCast(Factory.ToGeometry(New Envelope(x0, x1, y0, y1)), Polygon)
    End Function

    Private Shared Function Line(ByVal ParamArray xy As Double()) As LineString
        Return Factory.CreateLineString(Enumerable.Range(0, xy.Length \ 2).Select(Function(i) New Coordinate(xy(2 * i), xy(2 * i + 1))).ToArray())
    End Function

    ' Runs a tool as the host does (its licence check stays closed); returns Execute's messages.
    Private Shared Function Run(ByVal tool As IGPFunction, ByVal ParamArray values As String()) As IGPMessages
        Return Run(tool, True, values)
    End Function

    Private Shared Function Run(ByVal tool As IGPFunction, ByVal validate As Boolean, ByVal ParamArray values As String()) As IGPMessages
        Assert.False(tool.IsLicensed())
        Dim params = tool.ParameterInfo
        For i = 0 To values.Length - 1
            DirectCast(params.Element(i), IGPParameter).Value.SetAsText(values(i))
        Next
        Dim env As New GPEnvironmentManager
        If validate Then
            Dim checked = tool.Validate(params, True, env)
            Assert.Empty(Enumerable.Range(0, checked.Count).Select(Function(i) checked.GetMessage(i)).Where(Function(m) m.IsError).Select(Function(m) m.Description))
        End If
        Dim messages As New GPMessages
        tool.Execute(params, Nothing, env, messages)
        Dim errors = Enumerable.Range(0, messages.Count).Select(Function(i) messages.GetMessage(i)).Where(Function(m) m.IsError).Select(Function(m) m.Description)
        Assert.Empty(errors)
        Return messages
    End Function

    Private Function Read(ByVal name As String) As Nts.Feature()
        Return Shapefile.ReadAllFeatures(Shp(name))
    End Function

    Private Shared Function XY(ByVal g As Geometry) As String
        Return String.Join(" ", g.Coordinates.Select(Function(c) c.X & "," & c.Y))
    End Function

    <Fact>
    Public Sub CleanPolygon_TakesTheOverlapOutOfTheLaterPolygonAndWritesIt()
        Dim input = Make("parcels", ShapeType.Polygon, Nothing, Box(0, 0, 10, 10), Box(5, 0, 15, 10))

        Run(New RaldeLia.LORBEVANCleanPolygon, input, Shp("clean"), "0.001", Shp("overlaps"))

        Dim written = Read("clean")
        Assert.Equal({100.0, 50.0}, written.Select(Function(f) f.Geometry.Area))
        Dim overlap = Read("overlaps").Single()
        Assert.Equal(50.0, overlap.Geometry.Area)
        Assert.Equal("f1", overlap.Attributes("NAME"))
    End Sub

    <Fact>
    Public Sub CleanPolyline_CutsCrossingLinesAndTakesOutTheSharedStretch()
        Dim input = Make("roads", ShapeType.PolyLine, Nothing, Line(0, 0, 10, 0), Line(5, -5, 5, 5), Line(2, 0, 4, 0))

        Run(New RaldeLia.LORBEVANCleanPolyline, input, Shp("clean"), "0.001", Shp("errors"))

        Assert.Equal({"0,0 5,0", "5,0 10,0", "5,-5 5,0", "5,0 5,5"}, Read("clean").Select(Function(f) XY(f.Geometry)))
        Assert.Equal("2,0 4,0", XY(Read("errors").Single().Geometry))
    End Sub

    <Fact>
    Public Sub CleanDangle_DropsTheShortDangleAndClosesTheUndershoot()
        Dim input = Make("roads", ShapeType.PolyLine, Nothing, Line(0, 0, 10, 0), Line(5, 0, 5, 1), Line(8, 0.2, 8, 5))

        Run(New RaldeLia.LORBEVANCleanDangle, input, Shp("clean"), "0.5", "false", "false", "2")

        Dim written = Read("clean")
        Assert.Equal({"f0", "f2"}, written.Select(Function(f) CStr(f.Attributes("NAME"))))
        Assert.Equal("8,0 8,5", XY(written(1).Geometry))
    End Sub

    ' The spur (15,0)-(15,0.5), shorter than the diameter 2, meets the road at one end; its free end
    ' lies 0.5 from that same road, within the search distance: it is not folded onto the road but
    ' left out, and the road alone is written.
    <Fact>
    Public Sub CleanDangle_DropsAShortDangleThatLiesWithinTheSearchDistanceOfItsOwnLine()
        Dim input = Make("roads", ShapeType.PolyLine, Nothing, Line(0, 0, 20, 0), Line(15, 0, 15, 0.5))

        Run(New RaldeLia.LORBEVANCleanDangle, input, Shp("clean"), "0.5", "false", "false", "2")

        Assert.Equal("0,0 20,0", XY(Read("clean").Single().Geometry))
    End Sub

    <Fact>
    Public Sub CleanPseudo_JoinsTheTwoLinesMeetingAtAPseudoNodeOnly()
        Dim input = Make("roads", ShapeType.PolyLine, Nothing, Line(0, 0, 5, 0), Line(5, 0, 10, 0), Line(10, 0, 10, 5), Line(10, 0, 15, 0))

        Run(New RaldeLia.LORBEVANCleanPseudo, input, Shp("clean"), "")

        Dim written = Read("clean")
        Assert.Equal({"f0", "f2", "f3"}, written.Select(Function(f) CStr(f.Attributes("NAME"))))
        Assert.Equal("0,0 5,0 10,0", XY(written(0).Geometry))
    End Sub

    <Fact>
    Public Sub CleanGaps_GivesTheGapToTheNeighbourWithTheLongestBorder()
        Dim input = Make("parcels", ShapeType.Polygon, Nothing, Box(0, 0, 4, 10), Box(6, 0, 10, 10), Box(4, 0, 6, 3), Box(4, 7, 6, 10))

        Run(New RaldeLia.LORBEVANCleanGaps, input, Shp("clean"))

        ' The 2 by 4 gap borders the first two by 4 each, the others by 2; the first of a tie takes it.
        Assert.Equal({48.0, 40.0, 6.0, 6.0}, Read("clean").Select(Function(f) f.Geometry.Area))
    End Sub

    <Fact>
    Public Sub Renode_CutsEachLineWhereAnotherCrossesIt()
        Dim input = Make("roads", ShapeType.PolyLine, Nothing, Line(0, 0, 10, 0), Line(5, -5, 5, 5))

        Run(New RaldeLia.LORBEVANRenode, input, Shp("noded"))

        Dim written = Read("noded")
        Assert.Equal({"0,0 5,0", "5,0 10,0", "5,-5 5,0", "5,0 5,5"}, written.Select(Function(f) XY(f.Geometry)))
        Assert.Equal("f1", written(3).Attributes("NAME"))
    End Sub

    <Fact>
    Public Sub SnapPoints_MovesThePointWithinTheDistanceOntoTheLine()
        Dim points = Make("wells", ShapeType.Point, Nothing, Factory.CreatePoint(New Coordinate(2, 1)), Factory.CreatePoint(New Coordinate(5, 5)))
        Dim lines = Make("roads", ShapeType.PolyLine, Nothing, Line(0, 0, 10, 0))

        ' Not validated: its Validate cuts the last two characters off an input whose text holds the
        ' marker S37, a hidden string that reads "" here and so is in every text.
        Run(New RaldeLia.LORBEVANSnapPoints, False, points, lines, Shp("snapped"), "1.5", "false", "false")

        Assert.Equal({"2,0", "5,5"}, Read("snapped").Select(Function(f) XY(f.Geometry)))
    End Sub

    <Fact>
    Public Sub SnapPolylines_MovesTheEndWithinTheDistanceOntoTheTargetLine()
        Dim input = Make("streams", ShapeType.PolyLine, Nothing, Line(3, 0.4, 3, 5))
        Dim target = Make("roads", ShapeType.PolyLine, Nothing, Line(0, 0, 10, 0))

        ' Not validated: its delete option is a required choice whose codes are hidden strings that
        ' read "" here, so no value can be chosen and Validate reports it required.
        Run(New RaldeLia.LORBEVANSnapPolylines, False, input, target, Shp("snapped"), "0.5", "", "false", "false")

        Assert.Equal("3,0 3,5", XY(Read("snapped").Single().Geometry))
    End Sub

    <Fact>
    Public Sub Eliminate_MergesTheSelectedPolygonIntoTheNeighbourWithTheLongestBorder()
        Dim input = Make("parcels", ShapeType.Polygon, Nothing, Box(0, 0, 10, 10), Box(10, 0, 11, 10), Box(11, 0, 20, 5))

        ' Not validated: its option and criterion are required choices whose codes are hidden strings
        ' that read "" here, so no value can be chosen and Validate reports them required. Execute
        ' takes "" as the first option (no area limit) and the criterion by field (the field named).
        Run(New RaldeLia.LORBEVANEliminate, False, input, Shp("clean"), "", "", "NAME = 'f1'", "", "NAME")

        Dim written = Read("clean")
        Assert.Equal({"f0", "f2"}, written.Select(Function(f) CStr(f.Attributes("NAME"))))
        Assert.Equal({110.0, 45.0}, written.Select(Function(f) f.Geometry.Area))
    End Sub

    <Fact>
    Public Sub CleanContourGaps_JoinsTheEndsOfOneHeightWithinTheTolerance()
        Dim input = Make("contours", ShapeType.PolyLine, {10, 10, 20}, Line(0, 0, 5, 0), Line(5.5, 0, 10, 0), Line(5.2, 1, 9, 1))

        Run(New RaldeLia.LORBEVANCleanContourGaps, input, Shp("clean"), "H", "1")

        Dim written = Read("clean")
        Assert.Equal({"f0", "f2"}, written.Select(Function(f) CStr(f.Attributes("NAME"))))
        Assert.Equal("0,0 5,0 5.5,0 10,0", XY(written(0).Geometry))
    End Sub

    <Fact>
    Public Sub CleanContourGaps_ValidateRejectsAToleranceOfZero()
        Dim params = CType(New RaldeLia.LORBEVANCleanContourGaps, IGPFunction).ParameterInfo
        DirectCast(params.Element(3), IGPParameter).Value.SetAsText("0")

        Dim messages = CType(New RaldeLia.LORBEVANCleanContourGaps, IGPFunction).Validate(params, True, New GPEnvironmentManager)

        Assert.True(messages.GetMessage(3).IsError)
    End Sub
End Class
End Namespace
