Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.Geoprocessing
Imports ArcMap
Imports NetTopologySuite.Features
Imports NetTopologySuite.Geometries
Imports NetTopologySuite.IO.Esri

Namespace HostTests
Public Class FactoryTests

    ' The factory as the host finds it: registered with the extension, created by Load.
    Private Shared Function StartedFactory() As IGPFunctionFactory
        ' The host finds the factory only after its assembly is registered, and it is created by
        ' Load.
        Dim h As New Host
        h.Register(GetType(RaldeLia.LORBEVANFactory).Assembly)
        h.Load()
        ' The registration is checked before the factory is handed to any test.
        Assert.Contains("HKEY_CLASSES_ROOT\CLSID\{88CFD6D9-325D-4FC9-8FBD-4887B006EB92}", GPFunctionFactories.Registered)
        ' Single requires that loading created exactly one factory.
        Return h.Factories.Single()
    End Function

    <Fact>
    Public Sub Factory_ListsEveryToolAndCreatesEachByItsName()
        Dim factory = StartedFactory()
        Dim names = Host.ToolNames(factory)
        ' The tests fix the count, the absence of duplicates, and the first and last names, so a
        ' tool added, removed or reordered shows up here.
        Assert.Equal(108, names.Count)
        Assert.Equal(names.Count, names.Distinct().Count())
        Assert.Equal("ETCleanPolygon", names.First())
        Assert.Equal("ReleaseLicense", names.Last())
        For Each name In names
            Assert.NotNull(factory.GetFunction(name))
            ' Every listed name must give back a tool and a function name that round-trips
            ' unchanged.
            Assert.Equal(name, factory.GetFunctionName(name).Name)
        Next
        Assert.IsType(Of RaldeLia.LORBEVANSplitPolylines)(factory.GetFunction("ETSplitPolyline"))
        ' An unknown name gives Nothing rather than throwing.
        Assert.Null(factory.GetFunction("ETNoSuchTool"))
    End Sub

    <Fact>
    Public Sub Host_RunsNoToolThatIsNotLicensed()
        Dim factory = StartedFactory()
        Dim output = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".shp")
        ' The output path is random and never created beforehand, so its absence afterwards shows
        ' the tool wrote nothing.
        Dim messages = Host.RunTool(factory, "ETConvexHull", {"towns", output})
        Assert.Equal(1, messages.Count)
        Assert.True(messages.GetMessage(0).IsError)
        Assert.False(File.Exists(output))
    End Sub

    ' ETCalculateArea is always licensed and takes polygons only. Given a polyline shapefile, Validate
    ' reports an error and the host does not execute the tool: the shapefile keeps its fields. Given
    ' the map's layer of a 3 by 3 square, it runs and writes the area 9.
    <Fact>
    Public Sub Host_ExecutesAToolOnlyWhenValidateReportsNoError()
        Dim factory = StartedFactory()
        Dim folder = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))).FullName
        Dim shapes = New GeometryFactory()
        Dim road = Path.Combine(folder, "road.shp")
        Shapefile.WriteAllFeatures({New Feature(shapes.CreateLineString({New Coordinate(0, 0), New Coordinate(3, 4)}), New AttributesTable From {{"NAME", "f0"}})}, road)
        Dim lot = Path.Combine(folder, "lot.shp")
        Shapefile.WriteAllFeatures({New Feature(shapes.ToGeometry(New Envelope(0, 3, 0, 3)), New AttributesTable From {{"NAME", "f0"}})}, lot)
        Dim h As New Host
        h.AddShapefile(lot)

        ' The arguments are the input, two empty values and the field name "AREA". The road is a
        ' polyline, so Validate's error is the first message.
        Assert.True(Host.RunTool(factory, "ETCalculateArea", {road, "", "", "AREA"}).GetMessage(0).IsError)
        ' The road's fields still being only NAME shows that Execute never ran.
        Assert.Equal({"NAME"}, Shapefile.ReadAllFeatures(road).Single().Attributes.GetNames())
        Host.RunTool(factory, "ETCalculateArea", {"lot", "", "", "AREA"})
        ' The 3-by-3 square has area 3 × 3 = 9, and that value is written to the lot's AREA field.
        Assert.Equal(9.0, CDbl(Shapefile.ReadAllFeatures(lot).Single().Attributes("AREA")))
        Directory.Delete(folder, True)
    End Sub
End Class
End Namespace
