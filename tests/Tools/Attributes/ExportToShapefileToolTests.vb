Imports ESRI.ArcGIS.Geoprocessing
Imports NetTopologySuite.Geometries
Imports NetTopologySuite.IO.Esri

Namespace AttributeToolTests
Public Class ExportToShapefileToolTests
    Inherits AttributeToolRun

    ' The tool stays unlicensed here; its work is tried behind that check.
    <Fact>
    Public Sub Execute_WritesTheFeaturesWithTheirAttributesToANewShapefile()
        Dim shapes = {Square(0, 0, 2), Square(5, 5, 1)}
        ' The array is passed straight through as the ParamArray, so the shapefile gets f0 and f1.
        Dim input = MakeShapefile("parcels", shapes)
        Dim output = Path.Combine(Folder, "copy.shp")
        Dim tool As IGPFunction = New RaldeLia.LORBEVANExportToShapefile

        Dim result = Run(tool, {input, output})

        Assert.False(tool.IsLicensed())
        Assert.Empty(Errors(result.Validate))
        Assert.Empty(Errors(result.Execute))
        Dim written = Shapefile.ReadAllFeatures(output)
        Assert.Equal({"f0", "f1"}, written.Select(Function(f) CStr(f.Attributes("NAME"))))
        ' Each written geometry is paired in order with its source; EqualsTopologically ignores
        ' where a ring starts and how its vertices run.
        Assert.True(written.Select(Function(f) f.Geometry).Zip(shapes, Function(w, s) w.EqualsTopologically(s)).All(Function(same) same))
    End Sub

    <Fact>
    Public Sub Execute_ReportsAnErrorAndLeavesAnExistingOutputWithoutOverwrite()
        Dim input = MakeShapefile("parcels", Square(0, 0, 2))
        ' An existing output with Run's default of no overwrite: Execute must fail once and leave
        ' the .shp bytes as they were.
        Dim output = MakeShapefile("existing", Factory.CreatePoint(New Coordinate(9, 9)))
        Dim before = File.ReadAllBytes(output)

        Dim result = Run(New RaldeLia.LORBEVANExportToShapefile, {input, output})

        Assert.Single(Errors(result.Execute))
        Assert.Equal(before, File.ReadAllBytes(output))
    End Sub
End Class
End Namespace
