Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geoprocessing
Imports Nts = NetTopologySuite.Features
Imports NetTopologySuite.Geometries
Imports NetTopologySuite.IO.Esri

Namespace ConversionTests
''' <summary>
''' Tests for the conversion tools, each run through RunTool with overwrite off. Every instance gets
''' its own temporary folder, which is deleted in Dispose.
''' </summary>
Public Class ConversionToolTests
    Implements IDisposable

    ''' <summary>
    ''' The GUID in "N" form keeps the folder unique to this instance, so parallel tests never share
    ''' an output path.
    ''' </summary>
    Private ReadOnly m_folder As String = Path.Combine(Path.GetTempPath(), "conversions_" & Guid.NewGuid().ToString("N"))
    Private Shared ReadOnly Factory As New GeometryFactory

    Public Sub New()
        Directory.CreateDirectory(m_folder)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(m_folder, True)
    End Sub

    ' Writes a shapefile of the geometries, each with a NAME attribute f0, f1, ..., and returns its path.
    Private Function MakeShapefile(ByVal name As String, ByVal ParamArray geometries As Geometry()) As String
        Dim file = Path.Combine(m_folder, name & ".shp")
        ' The index overload of Select gives each feature NAME "f" plus its position.
        Dim features = geometries.Select(Function(g, i) New Nts.Feature(g, New Nts.AttributesTable From {{"NAME", "f" & i}}))
        Shapefile.WriteAllFeatures(features, file)
        Return file
    End Function

    Private Function OutPath(ByVal name As String) As String
        Return Path.Combine(m_folder, name & ".shp")
    End Function

    Private Shared Function Pt(ByVal x As Double, ByVal y As Double) As Coordinate
        Return New Coordinate(x, y)
    End Function

    Private Shared Function Square(ByVal x As Double, ByVal y As Double, ByVal size As Double) As LinearRing
        Return Factory.CreateLinearRing({Pt(x, y), Pt(x + size, y), Pt(x + size, y + size), Pt(x, y + size), Pt(x, y)})
    End Function

    ' Runs a tool as the host does: its parameters given these texts in order, Validate, then Execute
    ' (called here behind the tool's licence check). Returns Validate's and Execute's messages.
    Private Shared Function RunTool(ByVal tool As IGPFunction, ByVal ParamArray values As String()) As (Validated As IGPMessages, Executed As IGPMessages)
        ' This assertion requires IsLicensed to return False for each tool run here.
        Assert.False(tool.IsLicensed())
        Dim params = tool.ParameterInfo
        For i = 0 To values.Length - 1
            DirectCast(params.Element(i), IGPParameter).Value.SetAsText(values(i))
        Next
        ' With OverwriteOutput off, the tests that pass an existing file as the output expect
        ' Execute to report an error.
        Dim env As New GPEnvironmentManager With {.OverwriteOutput = False}
        Dim validated = tool.Validate(params, True, env)
        Dim messages As New GPMessages
        tool.Execute(params, Nothing, env, messages)
        Return (validated, messages)
    End Function

    Private Shared Function Errors(ByVal messages As IGPMessages) As Integer
        Return Enumerable.Range(0, messages.Count).Count(Function(i) messages.GetMessage(i).IsError)
    End Function

    ' Runs the tool, checks that Validate and Execute reported no error and returns the features it wrote.
    Private Shared Function Output(ByVal tool As IGPFunction, ByVal ParamArray values As String()) As Nts.Feature()
        Dim result = RunTool(tool, values)
        ' Validate must report no error here too, so a tool whose Validate flags a parameter is
        ' run through RunTool directly instead, as PolylineToPoints is.
        Assert.Equal(0, Errors(result.Validated))
        Assert.Equal(0, Errors(result.Executed))
        ' The output is read from values(1), so the output path must be the second value.
        Return Shapefile.ReadAllFeatures(values(1))
    End Function

    Private Shared Function Names(ByVal features As IEnumerable(Of Nts.Feature)) As String()
        Return features.Select(Function(f) CStr(f.Attributes("NAME"))).ToArray()
    End Function

    <Fact>
    Public Sub PolygonToPolyline_WritesEachPolygonsRingsAsOnePolyline()
        ' The first polygon has a 3 by 3 hole, so its boundary is two rings and must be written as
        ' one polyline of two parts.
        Dim polygons = {Factory.CreatePolygon(Square(0, 0, 10), {Square(2, 2, 3)}), Factory.CreatePolygon(Square(20, 0, 5))}
        Dim written = Output(New RaldeLia.LORBEVANPolygonToPolyline, MakeShapefile("parcels", polygons), OutPath("rings"))

        Assert.Equal({"f0", "f1"}, Names(written))
        For i = 0 To 1
            Assert.True(polygons(i).Boundary.EqualsTopologically(written(i).Geometry))
        Next
        Assert.Equal(2, written(0).Geometry.NumGeometries)
    End Sub

    <Fact>
    Public Sub PolylineToPoints_WritesLineEndsAndInnerVerticesOnceEach()
        Dim input = MakeShapefile("roads", Factory.CreateLineString({Pt(0, 0), Pt(5, 0), Pt(10, 0)}), Factory.CreateLineString({Pt(10, 0), Pt(10, 5)}))
        ' Point type as the host offers it: its codes are hidden strings (""), so the host's own check
        ' flags that parameter alone. Remove duplicates, no forks, at vertices.
        Dim result = RunTool(New RaldeLia.LORBEVANPolylineToPoints, input, OutPath("stops"), "", "true", "false", "true")
        Assert.Equal({2}, Enumerable.Range(0, result.Validated.Count).Where(Function(i) result.Validated.GetMessage(i).IsError))
        Assert.Equal(0, Errors(result.Executed))
        Dim written = Shapefile.ReadAllFeatures(OutPath("stops"))

        ' The two lines share (10,0), which is written once as the end of f0. The four points come
        ' in line order.
        Assert.Equal({Pt(0, 0), Pt(5, 0), Pt(10, 0), Pt(10, 5)}, written.Select(Function(f) f.Geometry.Coordinate).ToArray())
        Assert.Equal({"f0", "f0", "f0", "f1"}, Names(written))
    End Sub

    <Fact>
    Public Sub PolygonToPoints_WritesAPointInsideEachPolygon()
        ' The first polygon is an L shape; its centroid, near (7.1, 2.9), lies outside it, so the
        ' check below needs a point truly inside, not the centroid.
        Dim polygons = {Factory.CreatePolygon({Pt(0, 0), Pt(10, 0), Pt(10, 10), Pt(9, 10), Pt(9, 1), Pt(0, 1), Pt(0, 0)}), Factory.CreatePolygon(Square(20, 0, 4))}
        Dim written = Output(New RaldeLia.LORBEVANPolygonToPoints, MakeShapefile("lots", polygons), OutPath("lot_points"), "1:500", "false")

        Assert.Equal({"f0", "f1"}, Names(written))
        For i = 0 To 1
            Assert.True(polygons(i).Contains(written(i).Geometry))
        Next
    End Sub

    <Fact>
    Public Sub PolygonToPoints_KeepsAnExistingOutputWhenTheEnvironmentDoesNotOverwrite()
        ' The tool's own overwrite flag is on, the environment's is off: an error, and the output stays.
        Dim existing = MakeShapefile("lot_points", Factory.CreatePoint(Pt(5, 5)))
        Dim result = RunTool(New RaldeLia.LORBEVANPolygonToPoints, MakeShapefile("lots", Factory.CreatePolygon(Square(20, 0, 4))), existing, "1:500", "true")

        Assert.Equal(1, Errors(result.Executed))
        ' The existing file still holds its one point at (5,5), so the output was not replaced.
        Assert.Equal({Pt(5, 5)}, Shapefile.ReadAllFeatures(existing).Select(Function(f) f.Geometry.Coordinate).ToArray())
    End Sub

    <Fact>
    Public Sub ExportNodes_WritesTheNodesOfTheKindsAskedForWithTheirBranchCount()
        ' Ends: (0,0) one, (10,0) three (a cross node), (20,0) two (a line node), (10,10) and (30,0) one.
        Dim input = MakeShapefile("pipes", Factory.CreateLineString({Pt(0, 0), Pt(10, 0)}), Factory.CreateLineString({Pt(10, 0), Pt(20, 0)}),
                                  Factory.CreateLineString({Pt(10, 0), Pt(10, 10)}), Factory.CreateLineString({Pt(20, 0), Pt(30, 0)}))
        ' PointID field NAME; line nodes off, cross nodes and dead ends on.
        Dim written = Output(New RaldeLia.LORBEVANExportNodes, input, OutPath("nodes"), "NAME", "false", "true", "true")

        ' ToDictionary throws on a repeated coordinate, so this also requires each node to be
        ' written only once.
        Dim nodes = written.ToDictionary(Function(f) f.Geometry.Coordinate, Function(f) f.Attributes)
        ' (20,0) joins two lines, so it is a line node and is left out because line nodes are off.
        Assert.Equal(New HashSet(Of Coordinate) From {Pt(0, 0), Pt(10, 0), Pt(10, 10), Pt(30, 0)}, New HashSet(Of Coordinate)(nodes.Keys))
        Assert.Equal(3, CInt(nodes(Pt(10, 0))("INNODE")))
        Assert.Equal(3, CInt(nodes(Pt(10, 0))("COD")))
        Assert.Equal(1, CInt(nodes(Pt(30, 0))("COD")))
        Assert.Equal(30.0, CDbl(nodes(Pt(30, 0))("XPOS")))
        Assert.Equal("f3", CStr(nodes(Pt(30, 0))("NAME")))
        ' The node at (30,0) gets f3, the only line ending there. The node at (10,0) gets f0, the
        ' first stored line that ends there.
        Assert.Equal("f0", CStr(nodes(Pt(10, 0))("NAME")))
    End Sub

    <Fact>
    Public Sub ExportNodes_WritesEveryKindWhenNoneIsChosen()
        Dim input = MakeShapefile("pipes", Factory.CreateLineString({Pt(0, 0), Pt(10, 0)}), Factory.CreateLineString({Pt(10, 0), Pt(20, 0)}))
        ' With every kind off, all nodes are written: (0,0), (10,0) and (20,0). The middle node
        ' has COD 2, its branch count.
        Dim written = Output(New RaldeLia.LORBEVANExportNodes, input, OutPath("nodes"), "NAME", "false", "false", "false")

        Assert.Equal(3, written.Length)
        Assert.Equal(2, CInt(written.Single(Function(f) f.Geometry.Coordinate.Equals2D(Pt(10, 0))).Attributes("COD")))
    End Sub

    <Fact>
    Public Sub FeaturesToEnvelopes_WritesEachFeaturesExtentAsARectangle()
        ' The first line's extent is x 0 to 4 and y 0 to 6; the second's is x 10 to 12 and y 10 to
        ' 15.
        Dim lines = {Factory.CreateLineString({Pt(0, 0), Pt(4, 3), Pt(1, 6)}), Factory.CreateLineString({Pt(10, 10), Pt(12, 15)})}
        Dim written = Output(New RaldeLia.LORBEVANFeaturesToEnvelopes, MakeShapefile("tracks", lines), OutPath("boxes"))

        Assert.Equal({"f0", "f1"}, Names(written))
        For i = 0 To 1
            Assert.True(lines(i).Envelope.EqualsTopologically(written(i).Geometry))
        Next
    End Sub

    <Fact>
    Public Sub FeaturesToEnvelopes_ReportsAnErrorAndWritesNothingWhenNoExtentSpansAnArea()
        ' A horizontal line has zero height and a vertical line has zero width, so neither extent
        ' spans an area.
        Dim input = MakeShapefile("straight", Factory.CreateLineString({Pt(0, 0), Pt(5, 0)}), Factory.CreateLineString({Pt(1, 1), Pt(1, 9)}))
        Dim result = RunTool(New RaldeLia.LORBEVANFeaturesToEnvelopes, input, OutPath("flat"))

        Assert.Equal(1, Errors(result.Executed))
        Assert.False(File.Exists(OutPath("flat")))
    End Sub

    <Fact>
    Public Sub FeaturesToEnvelopes_ReportsAnErrorAndLeavesAnExistingOutputWithoutOverwrite()
        Dim input = MakeShapefile("tracks", Factory.CreateLineString({Pt(0, 0), Pt(4, 3)}))
        Dim existing = MakeShapefile("boxes", Factory.CreatePoint(Pt(9, 9)))
        ' The bytes are kept so the assertion below can show the existing file was not touched at
        ' all.
        Dim before = File.ReadAllBytes(existing)

        Dim result = RunTool(New RaldeLia.LORBEVANFeaturesToEnvelopes, input, existing)

        Assert.Equal(1, Errors(result.Executed))
        Assert.Equal(before, File.ReadAllBytes(existing))
    End Sub

    <Fact>
    Public Sub FeaturesToConvexPolygons_WritesEachFeaturesConvexHull()
        Dim polygons = {Factory.CreatePolygon({Pt(0, 0), Pt(10, 0), Pt(10, 10), Pt(9, 10), Pt(9, 1), Pt(0, 1), Pt(0, 0)}), Factory.CreatePolygon({Pt(20, 0), Pt(30, 0), Pt(25, 2), Pt(25, 8), Pt(20, 0)})}
        Dim written = Output(New RaldeLia.LORBEVANFeaturesToConvexPolygons, MakeShapefile("shapes", polygons), OutPath("hulls"))

        Assert.Equal({"f0", "f1"}, Names(written))
        For i = 0 To 1
            Assert.True(polygons(i).ConvexHull().EqualsTopologically(written(i).Geometry))
        Next
    End Sub

    <Fact>
    Public Sub FeaturesToCircles_WritesEachFeaturesSmallestEnclosingCircle()
        ' The smallest circle round a 2 by 2 square is centred at (1,1) with radius √2, passing
        ' through the corners.
        Dim written = Output(New RaldeLia.LORBEVANFeaturesToCircles, MakeShapefile("squares", Factory.CreatePolygon(Square(0, 0, 2))), OutPath("circles"))

        Dim circle = written.Single().Geometry
        ' The circle is written as a polygon whose edges cut just inside the corners, so the
        ' square is shrunk by 0.0001 before the Contains check.
        Assert.True(circle.Contains(Factory.CreatePolygon(Square(0, 0, 2)).Buffer(-0.0001)))
        For Each c In circle.Coordinates
            Assert.Equal(Math.Sqrt(2), c.Distance(Pt(1, 1)), 6)
        Next
    End Sub

    <Fact>
    Public Sub ExplodeMultiPart_WritesEachPartAsAFeature()
        Dim twoParts = Factory.CreateMultiPolygon({Factory.CreatePolygon(Square(0, 0, 1)), Factory.CreatePolygon(Square(5, 5, 2))})
        ' The two-part f0 gives two features, both named f0, with areas 1 and 4; f1 stays one
        ' feature.
        Dim written = Output(New RaldeLia.LORBEVANExplodeMultiPart, MakeShapefile("islands", twoParts, Factory.CreatePolygon(Square(9, 9, 1))), OutPath("parts"))

        Assert.Equal({"f0", "f0", "f1"}, Names(written))
        Assert.Equal({1.0, 4.0, 1.0}, written.Select(Function(f) f.Geometry.Area).ToArray())
    End Sub

    <Fact>
    Public Sub FillPolygonHoles_FillsTheHolesUpToTheMaximumArea()
        ' The holes have areas 1 and 16, so a maximum area of 4 fills only the 1 by 1 hole.
        Dim input = MakeShapefile("fields", Factory.CreatePolygon(Square(0, 0, 20), {Square(1, 1, 1), Square(5, 5, 4)}))
        Dim written = Output(New RaldeLia.LORBEVANFillPolygonHoles, input, OutPath("filled"), "4")

        Assert.True(Factory.CreatePolygon(Square(0, 0, 20), {Square(5, 5, 4)}).EqualsTopologically(written.Single().Geometry))
        Assert.Equal(1, CInt(written.Single().Attributes("ET_Exp")))
    End Sub

    <Fact>
    Public Sub FillPolygonHoles_ValidateRejectsANegativeMaximumArea()
        Dim input = MakeShapefile("fields", Factory.CreatePolygon(Square(0, 0, 20), {Square(1, 1, 1)}))
        Dim result = RunTool(New RaldeLia.LORBEVANFillPolygonHoles, input, OutPath("filled"), "-1")

        ' Message position 2 belongs to the maximum area, given "-1".
        Assert.True(result.Validated.GetMessage(2).IsError)
    End Sub
End Class
End Namespace
