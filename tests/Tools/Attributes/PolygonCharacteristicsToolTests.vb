Imports ESRI.ArcGIS.Geoprocessing
Imports NetTopologySuite.IO.Esri

Namespace AttributeToolTests
Public Class PolygonCharacteristicsToolTests
    Inherits AttributeToolRun

    ' The tool stays unlicensed here; its work is tried behind that check, as the host would run it
    ' with a licence.
    <Fact>
    Public Sub Execute_AddsAreaLengthPerimeterAndVertexCountInHectaresAndKilometersToTheInput()
        ' Taking a unit as one metre: areas 10 000 and 90 000 give 1 and 9 hectares, perimeters
        ' 400 and 1200 give 0.4 and 1.2 km, diagonals 141.42 and 424.26 give 0.141 and 0.424 km,
        ' and each closed ring has 5 coordinates.
        Dim input = MakeShapefile("fields", Square(0, 0, 100), Square(1000, 0, 300))
        Dim tool As IGPFunction = New RaldeLia.LORBEVANPolygonCharacteristics

        ' The 3 given here matches the three decimals the lengths are written with.
        Dim result = Run(tool, {input, "3"})

        Assert.False(tool.IsLicensed())
        Assert.Empty(Errors(result.Validate))
        Assert.Empty(Errors(result.Execute))
        Dim written = Shapefile.ReadAllFeatures(input) ' a shapefile keeps 10 letters of a field name
        Assert.Equal({1.0, 9.0}, written.Select(Function(f) CDbl(f.Attributes("Area_Hecta"))))
        Assert.Equal({0.141, 0.424}, written.Select(Function(f) CDbl(f.Attributes("Length_Kil"))))
        Assert.Equal({0.4, 1.2}, written.Select(Function(f) CDbl(f.Attributes("Perimeter_"))))
        Assert.Equal({5.0, 5.0}, written.Select(Function(f) CDbl(f.Attributes("Coordinate"))))
    End Sub

    <Fact>
    Public Sub Execute_ReportsAnErrorForCoordinatesInDegreesAndLeavesTheShapefile()
        Dim input = MakeShapefile("fields", Square(0, 0, 1))
        ' A geographic coordinate system in degrees, which the tool must refuse with one error
        ' while leaving the .dbf unchanged.
        File.WriteAllText(Path.ChangeExtension(input, ".prj"), "GEOGCS[""GCS_WGS_1984"",DATUM[""D_WGS_1984"",SPHEROID[""WGS_1984"",6378137.0,298.257223563]],PRIMEM[""Greenwich"",0.0],UNIT[""Degree"",0.0174532925199433]]")
        Dim before = File.ReadAllBytes(Path.ChangeExtension(input, ".dbf"))

        Dim result = Run(New RaldeLia.LORBEVANPolygonCharacteristics, {input, "3"})

        Assert.Single(Errors(result.Execute))
        Assert.Equal(before, File.ReadAllBytes(Path.ChangeExtension(input, ".dbf")))
    End Sub
End Class
End Namespace
