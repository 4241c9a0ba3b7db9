Imports Nts = NetTopologySuite.Features
Imports NetTopologySuite.Geometries
Imports NetTopologySuite.IO.Esri

Namespace SurfaceTests
Public Class GridToolTests
    Implements IDisposable

    Private ReadOnly m_folder As String = Path.Combine(Path.GetTempPath(), "grids_" & Guid.NewGuid().ToString("N"))
    Private Shared ReadOnly Factory As New GeometryFactory

    Public Sub New()
        Directory.CreateDirectory(m_folder)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(m_folder, True)
    End Sub

    Private Function OutPath(ByVal name As String) As String
        Return Path.Combine(m_folder, name & ".shp")
    End Function

    ' Runs the tool and returns the features it wrote, checking that Validate flagged only the
    ' parameters given (those whose codes are hidden strings) and Execute reported no error.
    Private Shared Function Output(ByVal flagged As Integer(), ByVal tool As ESRI.ArcGIS.Geoprocessing.IGPFunction, ByVal ParamArray values As String()) As Nts.Feature()
        Dim result = SurfaceToolTests.RunTool(tool, values)
        Assert.Equal(flagged, SurfaceToolTests.ErrorIndexes(result.Validated))
        Assert.Empty(SurfaceToolTests.ErrorIndexes(result.Executed))
        Return Shapefile.ReadAllFeatures(values(0))
    End Function

    Private Shared Function Places(ByVal features As Nts.Feature()) As Coordinate()
        Return features.Select(Function(f) New Coordinate(f.Geometry.Coordinate.X, f.Geometry.Coordinate.Y)).ToArray()
    End Function

    <Fact>
    Public Sub PointGridExtents_WritesPointsOverTheClipLayersExtent()
        Dim clip = Path.Combine(m_folder, "area.shp")
        Shapefile.WriteAllFeatures({New Nts.Feature(Factory.CreateMultiPointFromCoords({New Coordinate(0, 0), New Coordinate(20, 10)}), New Nts.AttributesTable From {{"NAME", "a"}})}, clip)
        ' Arrangement as the host offers it: its codes are hidden strings (""), the host's own check
        ' flags it and the tool takes its plain arrangement. No envelope: Validate fills it from the
        ' clip layer. Spacing 10, the Y spacing left to follow it.
        Dim written = Output({2}, New RaldeLia.LORBEVANPointGridExtents, OutPath("grid"), "", "", clip, "", "10", "")

        Assert.Equal({New Coordinate(0, 0), New Coordinate(10, 0), New Coordinate(20, 0), New Coordinate(0, 10), New Coordinate(10, 10), New Coordinate(20, 10)}, Places(written))
        Assert.Equal({1, 2, 3, 4, 5, 6}, written.Select(Function(f) CInt(f.Attributes("ET_ID"))).ToArray())
    End Sub

    <Fact>
    Public Sub PointGridExtents_ReportsAnErrorForASpacingOfZero()
        Dim result = SurfaceToolTests.RunTool(New RaldeLia.LORBEVANPointGridExtents, OutPath("grid"), "", "", "", "0 0 20 10", "0", "")
        Assert.Equal({2}, SurfaceToolTests.ErrorIndexes(result.Validated))
        Assert.NotEmpty(SurfaceToolTests.ErrorIndexes(result.Executed))
        Assert.False(File.Exists(OutPath("grid")))
    End Sub

    <Fact>
    Public Sub PointGridOrigin_WritesAPointAtEachCellsCentre()
        ' Type "" (hidden codes): points. Origin 100,200; 2 rows, 3 columns of 10 (height follows width).
        Dim written = Output({2}, New RaldeLia.LORBEVANPointGridOrigin, OutPath("plots"), "", "", "100", "200", "2", "3", "10", "")

        Assert.Equal({New Coordinate(105, 205), New Coordinate(115, 205), New Coordinate(125, 205), New Coordinate(105, 215), New Coordinate(115, 215), New Coordinate(125, 215)}, Places(written))
    End Sub

    <Fact>
    Public Sub VectorGridExtents_WritesTheOutlinesOfTheCellsThatCoverTheExtent()
        ' Geometry "" (hidden codes): lines. Cells 10 by 10 over 0..20 x 0..8.
        Dim written = Output({2}, New RaldeLia.LORBEVANVectorGridExtents, OutPath("cells"), "", "", "", "0 0 20 8", "10", "")

        Assert.Equal(2, written.Length)
        Assert.True(Factory.ToGeometry(New Envelope(0, 10, 0, 10)).Boundary.EqualsTopologically(written(0).Geometry))
        Assert.True(Factory.ToGeometry(New Envelope(10, 20, 0, 10)).Boundary.EqualsTopologically(written(1).Geometry))
    End Sub

    <Fact>
    Public Sub VectorGridOrigin_WritesEachCellAsAPolygon()
        ' Origin 0,0; 2 rows, 1 column; cells 4 wide and 3 high.
        Dim written = Output({}, New RaldeLia.LORBEVANVectorGridOrigin, OutPath("cells"), "", "POLygon", "0", "0", "2", "1", "4", "3")

        Assert.True(Factory.ToGeometry(New Envelope(0, 4, 0, 3)).EqualsTopologically(written(0).Geometry))
        Assert.True(Factory.ToGeometry(New Envelope(0, 4, 3, 6)).EqualsTopologically(written(1).Geometry))
    End Sub

    <Fact>
    Public Sub VectorGridOrigin_ValidateRejectsANegativeCount()
        Dim result = SurfaceToolTests.RunTool(New RaldeLia.LORBEVANVectorGridOrigin, OutPath("cells"), "", "POLygon", "0", "0", "-2", "1", "4", "3")
        Assert.Equal({5}, SurfaceToolTests.ErrorIndexes(result.Validated))
    End Sub
End Class
End Namespace
