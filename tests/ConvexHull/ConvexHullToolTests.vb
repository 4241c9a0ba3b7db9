Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geoprocessing
Imports Nts = NetTopologySuite.Features
Imports NetTopologySuite.Geometries
Imports NetTopologySuite.IO.Esri

Namespace ConvexHullTests
''' <summary>
''' Each test gets its own instance, so each one runs in a fresh temporary folder that the
''' constructor creates and Dispose removes. Tests therefore never see each other's shapefiles or
''' outputs.
''' </summary>
Public Class ConvexHullToolTests
    Implements IDisposable

    ''' <summary>
    ''' The "N" format writes the GUID as 32 hex digits without hyphens, which keeps the folder name
    ''' unique and usable as a path.
    ''' </summary>
    Private ReadOnly m_folder As String = Path.Combine(Path.GetTempPath(), "convexhull_" & Guid.NewGuid().ToString("N"))
    ''' <summary>
    ''' One default factory serves two purposes: it builds the input shapes, and HullOf uses it to
    ''' combine them, so both sides share one precision model.
    ''' </summary>
    Private Shared ReadOnly Factory As New GeometryFactory

    Public Sub New()
        ' The folder has to exist before MakeShapefile or the tool writes into it.
        Directory.CreateDirectory(m_folder)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The delete is recursive, so it also removes each shapefile's companion files and every
        ' output the tests wrote.
        Directory.Delete(m_folder, True)
    End Sub

    ' Writes a shapefile of the geometries, each with a NAME attribute, and returns its path.
    Private Function MakeShapefile(ByVal name As String, ByVal ParamArray geometries As Geometry()) As String
        Dim file = Path.Combine(m_folder, name & ".shp")
        ' Select's index overload names the features in input order: the first is "f0", the second
        ' "f1", and so on.
        Dim features = geometries.Select(Function(g, i) New Nts.Feature(g, New Nts.AttributesTable From {{"NAME", "f" & i}}))
        Shapefile.WriteAllFeatures(features, file)
        Return file
    End Function

    ''' <summary>
    ''' Coordinates have x and y only, so every test shape is plain 2D.
    ''' </summary>
    Private Shared Function Pt(ByVal x As Double, ByVal y As Double) As Coordinate
        Return New Coordinate(x, y)
    End Function

    ' Runs the tool as the host does: its parameters given the input and output paths, Validate,
    ' then Execute (called here behind the tool's licence check). Returns Execute's messages.
    Private Shared Function RunTool(ByVal input As String, ByVal output As String, ByVal overwrite As Boolean) As IGPMessages
        ' Parameter 0 takes the input as text, either a file path or a layer name from the map
        ' (see the layer test), and parameter 1 takes the output path. Validate runs before
        ' Execute, in the host's order.
        Dim tool As IGPFunction = New RaldeLia.LORBEVANConvexHull
        Dim params = tool.ParameterInfo
        DirectCast(params.Element(0), IGPParameter).Value.SetAsText(input)
        DirectCast(params.Element(1), IGPParameter).Value.SetAsText(output)
        ' Whether an existing output may be replaced comes only from the environment's
        ' OverwriteOutput flag.
        Dim env As New GPEnvironmentManager With {.OverwriteOutput = overwrite}
        tool.Validate(params, True, env)
        Dim messages As New GPMessages
        tool.Execute(params, Nothing, env, messages)
        Return messages
    End Function

    Private Shared Function Errors(ByVal messages As IGPMessages) As Integer
        ' The tests expect zero errors on success and exactly one on each failure, so only
        ' messages flagged IsError are counted.
        Return Enumerable.Range(0, messages.Count).Count(Function(i) messages.GetMessage(i).IsError)
    End Function

    Private Shared Function HullOf(ByVal shapefilePath As String) As Geometry
        ' The expected result combines all the input shapes into one geometry and takes its hull.
        ' EqualsTopologically compares shapes regardless of vertex order or starting vertex.
        Return Factory.BuildGeometry(Shapefile.ReadAllGeometries(shapefilePath)).ConvexHull()
    End Function

    <Fact>
    Public Sub Execute_WritesTheConvexHullOfPointsPolylinesAndPolygonsAsAPolygonShapefile()
        ' In the points file, (5, 2) lies inside the triangle (0, 0), (10, 0), (5, 8). Its hull is
        ' therefore that triangle, with area 10 × 8 / 2 = 40.
        Dim inputs = {
            MakeShapefile("points", Factory.CreatePoint(Pt(0, 0)), Factory.CreatePoint(Pt(10, 0)), Factory.CreatePoint(Pt(5, 8)), Factory.CreatePoint(Pt(5, 2))),
            MakeShapefile("lines", Factory.CreateLineString({Pt(0, 0), Pt(4, 6)}), Factory.CreateLineString({Pt(8, 1), Pt(12, 9), Pt(3, 3)})),
            MakeShapefile("polygons", Factory.CreatePolygon({Pt(0, 0), Pt(2, 0), Pt(1, 3), Pt(0, 0)}), Factory.CreatePolygon({Pt(6, 6), Pt(9, 6), Pt(9, 10), Pt(6, 6)}))}
        For Each source In inputs
            Dim output = Path.Combine(m_folder, Path.GetFileNameWithoutExtension(source) & "_hull.shp")
            Dim messages = RunTool(source, output, False)

            Assert.Equal(0, Errors(messages))
            Dim written = Shapefile.ReadAllFeatures(output)
            Assert.Single(written)
            ' GetGeometryN(0) returns a lone polygon itself and the first member of a
            ' multipolygon, so the check works whichever one is read back.
            Assert.IsAssignableFrom(Of Polygon)(written(0).Geometry.GetGeometryN(0))
            ' The source path is passed as the message, so a failure names the input that broke.
            Assert.True(HullOf(source).EqualsTopologically(written(0).Geometry), source)
            Assert.Contains("NAME", written(0).Attributes.GetNames())
        Next
    End Sub

    <Fact>
    Public Sub Execute_TakesItsInputAsALayerOfTheHostsFocusMap()
        ' Three corners of a 4-by-4 right triangle give a hull of area 8. The tool receives the
        ' layer name "towns" rather than a path.
        Dim source = MakeShapefile("towns", Factory.CreatePoint(Pt(0, 0)), Factory.CreatePoint(Pt(4, 0)), Factory.CreatePoint(Pt(0, 4)))
        Dim host As New ArcMap.Host
        host.AddShapefile(source)
        Dim output = Path.Combine(m_folder, "towns_hull.shp")

        Dim messages = RunTool("towns", output, False)

        Assert.Equal(0, Errors(messages))
        Assert.True(HullOf(source).EqualsTopologically(Shapefile.ReadAllGeometries(output).Single()))
    End Sub

    <Fact>
    Public Sub Execute_ReportsAnErrorAndLeavesAnExistingOutputWithoutOverwrite()
        Dim input = MakeShapefile("points", Factory.CreatePoint(Pt(0, 0)), Factory.CreatePoint(Pt(4, 0)), Factory.CreatePoint(Pt(0, 4)))
        Dim output = MakeShapefile("existing", Factory.CreatePoint(Pt(100, 100)))
        ' The bytes are captured before the run so the test can show the refused output was left
        ' byte-for-byte unchanged.
        Dim before = File.ReadAllBytes(output)

        Dim messages = RunTool(input, output, False)

        Assert.Equal(1, Errors(messages))
        Assert.Equal(before, File.ReadAllBytes(output))
    End Sub

    <Fact>
    Public Sub Execute_ReplacesAnExistingOutputWithOverwrite()
        Dim input = MakeShapefile("points", Factory.CreatePoint(Pt(0, 0)), Factory.CreatePoint(Pt(4, 0)), Factory.CreatePoint(Pt(0, 4)))
        Dim output = MakeShapefile("existing", Factory.CreatePoint(Pt(100, 100)))

        Dim messages = RunTool(input, output, True)

        Assert.Equal(0, Errors(messages))
        Assert.True(HullOf(input).EqualsTopologically(Shapefile.ReadAllGeometries(output).Single()))
    End Sub

    <Fact>
    Public Sub Execute_ReportsAnErrorAndWritesNothingWhenTheFeaturesSpanNoArea()
        ' The three points lie on the line y = x, so their hull is a segment with no area. The
        ' tool must report one error and create no file.
        Dim input = MakeShapefile("inline", Factory.CreatePoint(Pt(0, 0)), Factory.CreatePoint(Pt(1, 1)), Factory.CreatePoint(Pt(2, 2)))
        Dim output = Path.Combine(m_folder, "flat.shp")

        Dim messages = RunTool(input, output, False)

        Assert.Equal(1, Errors(messages))
        Assert.False(File.Exists(output))
    End Sub
End Class
End Namespace
