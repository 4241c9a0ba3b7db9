Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geoprocessing
Imports Nts = NetTopologySuite.Features
Imports NetTopologySuite.Geometries
Imports NetTopologySuite.IO.Esri

Namespace SurfaceTests
''' <summary>
''' Each test gets its own instance, folder and shapefiles. RunTool and ErrorIndexes are Friend
''' Shared so the other surface test classes in this namespace can drive their tools the same way.
''' </summary>
Public Class SurfaceToolTests
    Implements IDisposable

    ''' <summary>
    ''' The GUID in "N" format gives each instance a distinct folder, so tests running side by side
    ''' never share output paths.
    ''' </summary>
    Private ReadOnly m_folder As String = Path.Combine(Path.GetTempPath(), "surfaces_" & Guid.NewGuid().ToString("N"))
    Private Shared ReadOnly Factory As New GeometryFactory

    Public Sub New()
        Directory.CreateDirectory(m_folder)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The recursive delete also removes the .shx and .dbf files written beside each .shp.
        Directory.Delete(m_folder, True)
    End Sub

    ' Writes a shapefile of the points, each with NAME p0, p1, ... and H, its height, and returns its path.
    Private Function MakePoints(ByVal name As String, ByVal ParamArray points As Coordinate()) As String
        Dim file = Path.Combine(m_folder, name & ".shp")
        ' Select's index i starts at 0, so H runs 10, 20, 30, ... (the fourth point gets 40, as
        ' the TIN test's height table expects). Any Z on the given coordinates is dropped.
        Shapefile.WriteAllFeatures(points.Select(Function(c, i) New Nts.Feature(Factory.CreatePoint(New Coordinate(c.X, c.Y)), New Nts.AttributesTable From {{"NAME", "p" & i}, {"H", 10.0 * (i + 1)}})), file)
        Return file
    End Function

    Private Function OutPath(ByVal name As String) As String
        Return Path.Combine(m_folder, name & ".shp")
    End Function

    ' Runs a tool as the host does: its parameters given these texts in order, Validate, then Execute
    ' (called here behind the tool's licence check). Returns Validate's and Execute's messages.
    Friend Shared Function RunTool(ByVal tool As IGPFunction, ByVal ParamArray values As String()) As (Validated As IGPMessages, Executed As IGPMessages)
        Assert.False(tool.IsLicensed())
        Dim params = tool.ParameterInfo
        ' Texts are matched to parameters by position. Parameters after the last text are left as
        ' they are, which is how callers leave trailing options unset.
        For i = 0 To values.Length - 1
            DirectCast(params.Element(i), IGPParameter).Value.SetAsText(values(i))
        Next
        ' With OverwriteOutput False an existing output is not replaced, which is why each test
        ' writes into a fresh folder.
        Dim env As New GPEnvironmentManager With {.OverwriteOutput = False}
        ' Passing True lets Validate update parameter values, such as the grid envelope that
        ' GridToolTests expects to be filled from the clip layer.
        Dim validated = tool.Validate(params, True, env)
        Dim messages As New GPMessages
        ' Execute runs even when Validate flagged errors, and its failures surface only as error
        ' messages, so callers check both message sets.
        tool.Execute(params, Nothing, env, messages)
        Return (validated, messages)
    End Function

    ''' <summary>
    ''' Validate's result holds one message per parameter, so there an index is a parameter's
    ''' position: {3} means the fourth parameter was flagged.
    ''' </summary>
    Friend Shared Function ErrorIndexes(ByVal messages As IGPMessages) As Integer()
        Return Enumerable.Range(0, messages.Count).Where(Function(i) messages.GetMessage(i).IsError).ToArray()
    End Function

    <Fact>
    Public Sub BuildThiessen_WritesEachPointsCellClippedToTheBufferedExtent()
        Dim input = MakePoints("wells", New Coordinate(0, 0), New Coordinate(10, 0), New Coordinate(0, 10), New Coordinate(10, 10))
        ' Buffer distance 5, with the points' attributes.
        Dim result = RunTool(New RaldeLia.LORBEVANBuildThiessen, input, OutPath("cells"), "true", "5", "true")
        Assert.Empty(ErrorIndexes(result.Validated))
        Assert.Empty(ErrorIndexes(result.Executed))

        Dim written = Shapefile.ReadAllFeatures(OutPath("cells"))
        ' Output features follow the input order, each keeping its point's NAME because the last
        ' parameter copies attributes.
        Assert.Equal({"p0", "p1", "p2", "p3"}, written.Select(Function(f) CStr(f.Attributes("NAME"))).ToArray())
        ' The extent 0..10 enlarged by 5: each cell is the 10 by 10 square around its point.
        Assert.True(Factory.ToGeometry(New Envelope(-5, 5, -5, 5)).EqualsTopologically(written(0).Geometry))
        ' The bisectors lie at 5, and the extent 0..10 grows by 5 to 15, so the cell of (10,10)
        ' spans 5..15 on both axes.
        Assert.True(Factory.ToGeometry(New Envelope(5, 15, 5, 15)).EqualsTopologically(written(3).Geometry))
    End Sub

    <Fact>
    Public Sub BuildThiessen_ValidateAsksForTheDistanceWhenBufferIsSet()
        Dim input = MakePoints("wells", New Coordinate(0, 0), New Coordinate(10, 0), New Coordinate(0, 10))
        Dim result = RunTool(New RaldeLia.LORBEVANBuildThiessen, input, OutPath("cells"), "true", "", "false")
        ' The empty buffer distance is the fourth parameter, hence index 3, while the buffer flag
        ' is "true".
        Assert.Equal({3}, ErrorIndexes(result.Validated))
    End Sub

    <Fact>
    Public Sub BuildTIN_WritesTheDelaunayTrianglesWithTheFieldsHeights()
        ' A triangle with a fourth point inside: three triangles that fill it.
        Dim input = MakePoints("spots", New Coordinate(0, 0), New Coordinate(10, 0), New Coordinate(5, 10), New Coordinate(5, 3))
        Dim result = RunTool(New RaldeLia.LORBEVANBuildTIN, input, OutPath("tin"), "H")
        Assert.Empty(ErrorIndexes(result.Validated))
        Assert.Empty(ErrorIndexes(result.Executed))

        Dim written = Shapefile.ReadAllFeatures(OutPath("tin"))
        ' Three triangles around the inner point (5,3); their areas add up to the outer triangle's
        ' 10 * 10 / 2 = 50, so they neither overlap nor leave gaps.
        Assert.Equal(3, written.Length)
        Assert.Equal(50.0, written.Sum(Function(f) f.Geometry.Area), 6)
        Dim heights As New Dictionary(Of Coordinate, Double) From {{New Coordinate(0, 0), 10}, {New Coordinate(10, 0), 20}, {New Coordinate(5, 10), 30}, {New Coordinate(5, 3), 40}}
        For Each c In written.SelectMany(Function(f) f.Geometry.Coordinates)
            ' Keys are looked up by X and Y only. Each vertex's Z must equal the H of the input
            ' point at that place, for example 40 at (5,3).
            Assert.Equal(heights(New Coordinate(c.X, c.Y)), c.Z)
        Next
    End Sub
End Class
End Namespace
