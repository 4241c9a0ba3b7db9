Imports Nts = NetTopologySuite.Features
Imports NetTopologySuite.Geometries
Imports NetTopologySuite.IO.Esri

Namespace SurfaceTests
' The EsriTINToPolygonZ tool on the host's TIN (a shapefile of points with Z, triangulated), given as
' a TIN dataset by its path or as a TIN layer of the host's map by its name.
Public Class TinToolTests
    Implements IDisposable

    Private ReadOnly m_folder As String = Path.Combine(Path.GetTempPath(), "tins_" & Guid.NewGuid().ToString("N"))
    Private Shared ReadOnly Factory As New GeometryFactory
    Private ReadOnly m_points As String

    ' The points (0,0,0), (10,0,10) and (0,10,0): one triangle on the plane z = x.
    Public Sub New()
        Directory.CreateDirectory(m_folder)
        m_points = Path.Combine(m_folder, "terrain.shp")
        Shapefile.WriteAllFeatures({New CoordinateZ(0, 0, 0), New CoordinateZ(10, 0, 10), New CoordinateZ(0, 10, 0)}.Select(Function(c) New Nts.Feature(Factory.CreatePoint(c), New Nts.AttributesTable From {{"ID", 1}})), m_points)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(m_folder, True)
    End Sub

    Private Function Triangles(ByVal input As String) As Nts.Feature()
        Dim output = Path.Combine(m_folder, "triangles.shp")
        Dim result = SurfaceToolTests.RunTool(New RaldeLia.LORBEVANEsriTINToPolygonZ, input, output)
        Assert.Empty(SurfaceToolTests.ErrorIndexes(result.Validated))
        Assert.Empty(SurfaceToolTests.ErrorIndexes(result.Executed))
        Return Shapefile.ReadAllFeatures(output)
    End Function

    <Fact>
    Public Sub EsriTINToPolygonZ_WritesTheTrianglesOfATINDatasetWithTheirSlopeAspectAndHillshade()
        Dim triangle = Triangles(m_points).Single()
        ' Strike and dip left empty: lit from 315 at 45 degrees. 45 degrees steep, facing west:
        ' 255 * (cos 45 cos 45 + sin 45 sin 45 cos(315 - 270)) = 218.
        Assert.Equal(1, CInt(triangle.Attributes("ID")))
        Assert.Equal(45.0, CDbl(triangle.Attributes("ET_SLOPE")), 6)
        Assert.Equal(270.0, CDbl(triangle.Attributes("ET_ASPECT")), 6)
        Assert.Equal(218, CInt(triangle.Attributes("ET_HILLSH")))
        Assert.All(triangle.Geometry.Coordinates, Sub(c) Assert.Equal(c.X, c.Z))
    End Sub

    <Fact>
    Public Sub EsriTINToPolygonZ_TakesTheTINOfATINLayerOfTheMap()
        Dim h As New ArcMap.Host
        h.AddTin(m_points)
        Assert.Equal(50.0, Triangles("terrain").Single().Geometry.Area, 6)
    End Sub
End Class
End Namespace
