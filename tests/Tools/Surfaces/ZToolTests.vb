Imports Nts = NetTopologySuite.Features
Imports NetTopologySuite.Geometries
Imports NetTopologySuite.IO.Esri

Namespace SurfaceTests
''' <summary>
''' Each test builds its input shapefile in a private temporary folder that Dispose removes.
''' </summary>
Public Class ZToolTests
    Implements IDisposable

    Private ReadOnly m_folder As String = Path.Combine(Path.GetTempPath(), "ztools_" & Guid.NewGuid().ToString("N"))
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
        ' H is 10 * i + 5 with i from 0, so the first feature gets 5 and the second 15.
        Shapefile.WriteAllFeatures(geometries.Select(Function(g, i) New Nts.Feature(g, New Nts.AttributesTable From {{"NAME", "f" & i}, {"H", 10.0 * i + 5}})), file)
        Return file
    End Function

    Private Function OutPath(ByVal name As String) As String
        Return Path.Combine(m_folder, name & ".shp")
    End Function

    ''' <summary>
    ''' These tools take the input first and the output second, so the features are read back from
    ''' values(1). Any error from Validate or Execute fails the test first.
    ''' </summary>
    Private Shared Function Output(ByVal tool As ESRI.ArcGIS.Geoprocessing.IGPFunction, ByVal ParamArray values As String()) As Nts.Feature()
        Dim result = SurfaceToolTests.RunTool(tool, values)
        Assert.Empty(SurfaceToolTests.ErrorIndexes(result.Validated))
        Assert.Empty(SurfaceToolTests.ErrorIndexes(result.Executed))
        Return Shapefile.ReadAllFeatures(values(1))
    End Function

    Private Shared Function Xyz(ByVal features As Nts.Feature()) As CoordinateZ()
        ' Only each feature's first coordinate is kept, which for a point feature is the point
        ' itself.
        Return features.Select(Function(f) New CoordinateZ(f.Geometry.Coordinate.X, f.Geometry.Coordinate.Y, f.Geometry.Coordinate.Z)).ToArray()
    End Function

    <Fact>
    Public Sub PointToPointZM_GivesEachPointTheFieldsValueAsItsZ()
        Dim input = MakeShapefile("spots", Factory.CreatePoint(New Coordinate(1, 2)), Factory.CreatePoint(New Coordinate(3, 4)))
        Dim written = Output(New RaldeLia.LORBEVANPointToPointZM, input, OutPath("spots3d"), "H", "Z")

        ' The Z values 5 and 15 come from field H of f0 and f1, and X and Y are unchanged.
        Assert.Equal({New CoordinateZ(1, 2, 5), New CoordinateZ(3, 4, 15)}, Xyz(written))
        Assert.Equal({"f0", "f1"}, written.Select(Function(f) CStr(f.Attributes("NAME"))).ToArray())
    End Sub

    <Fact>
    Public Sub PolylineZMToPoints_WritesEachVertexWithItsZ()
        Dim line = Factory.CreateLineString({New CoordinateZ(0, 0, 1), New CoordinateZ(5, 0, 2), New CoordinateZ(5, 5, 3)})
        Dim written = Output(New RaldeLia.LORBEVANPolylineZMToPoints, MakeShapefile("pipe", line), OutPath("pipe_points"))

        Assert.Equal({New CoordinateZ(0, 0, 1), New CoordinateZ(5, 0, 2), New CoordinateZ(5, 5, 3)}, Xyz(written))
        ' Every vertex point carries the attributes of the line it came from, here NAME f0.
        Assert.All(written, Sub(f) Assert.Equal("f0", CStr(f.Attributes("NAME"))))
    End Sub

    <Fact>
    Public Sub PolylineZMToPoints_ValidateRejectsLinesWithoutZOrM()
        Dim input = MakeShapefile("flat", Factory.CreateLineString({New Coordinate(0, 0), New Coordinate(5, 0)}))
        Dim result = SurfaceToolTests.RunTool(New RaldeLia.LORBEVANPolylineZMToPoints, input, OutPath("flat_points"))
        ' A line with only X and Y is refused at the input parameter, index 0, before Execute.
        Assert.Equal({0}, SurfaceToolTests.ErrorIndexes(result.Validated))
    End Sub

    <Fact>
    Public Sub PolygonZMToPoints_WritesEachRingVertexOnceWithItsZ()
        Dim ring = {New CoordinateZ(0, 0, 1), New CoordinateZ(0, 4, 2), New CoordinateZ(4, 4, 3), New CoordinateZ(4, 0, 4), New CoordinateZ(0, 0, 1)}
        Dim written = Output(New RaldeLia.LORBEVANPolygonZMToPoints, MakeShapefile("roof", Factory.CreatePolygon(ring)), OutPath("roof_points"))

        ' The ring's last coordinate repeats its first, so Take(4) leaves the four distinct
        ' vertices, one point each.
        Assert.Equal(ring.Take(4).ToArray(), Xyz(written))
    End Sub
    <Fact>
    Public Sub GetZChars_WritesEachLineWithItsZCharacteristics()
        ' The middle vertex has the default no-data Z (-1000000000): it counts in no Z value.
        Dim line = Factory.CreateLineString({New CoordinateZ(0, 0, 10), New CoordinateZ(3, 0, -1000000000), New CoordinateZ(3, 4, 13.456)})
        ' Digits and no-data Z left empty: 2 decimals each, the default no-data Z.
        Dim written = Output(New RaldeLia.LORBEVANGetZChars, MakeShapefile("contour", line), OutPath("zchars"))

        Dim values = written.Single().Attributes
        Assert.Equal(10.0, CDbl(values("ET_ZSTART")))
        ' 13.456 rounded to the default 2 decimals gives 13.46.
        Assert.Equal(13.46, CDbl(values("ET_ZEND")))
        Assert.Equal(10.0, CDbl(values("ET_ZMIN")))
        Assert.Equal(13.46, CDbl(values("ET_ZMAX")))
        ' The no-data vertex is left out, so the mean is (10 + 13.456) / 2 = 11.728, which rounds
        ' to 11.73.
        Assert.Equal(11.73, CDbl(values("ET_ZMEAN")))
        ' Both segments touch the vertex with no Z: their plain lengths, 3 and 4.
        Assert.Equal(7.0, CDbl(values("ET_LEN3D")))
        ' The check is two-dimensional, so the line's X and Y are written unchanged whatever
        ' happens to Z.
        Assert.True(line.EqualsTopologically(written.Single().Geometry))
    End Sub
End Class
End Namespace
