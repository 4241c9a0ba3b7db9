Imports ESRI.ArcGIS.Geoprocessing
Imports NetTopologySuite.IO.Esri

Namespace MiscToolTests
' The import from Google tool as the host runs it: a KML file into a folder of new shapefiles.
Public Class ImportFromGoogleTests
    Inherits AttributeToolTests.AttributeToolRun

    Private Const Kml As String =
        "<kml xmlns=""http://www.opengis.net/kml/2.2""><Document><name>Trails</name>" &
        "<Placemark><name>Spring</name><description>water</description>" &
        "<ExtendedData><Data name=""depth""><value>3</value></Data></ExtendedData>" &
        "<Point><coordinates>10.5,45.25,120</coordinates></Point></Placemark>" &
        "<Placemark><name>Ridge</name><LineString><coordinates>10,45,0 11,45,0 11,46,0</coordinates></LineString></Placemark>" &
        "<Placemark><name>Lake</name><Polygon><outerBoundaryIs><LinearRing><coordinates>0,0 0,2 2,2 2,0 0,0</coordinates></LinearRing></outerBoundaryIs></Polygon></Placemark>" &
        "</Document></kml>"

    ' Validate, then Execute, called here behind the tool's licence check, which is off.
    <Fact>
    Public Sub Execute_ImportsEachPlacemarkIntoAShapefileOfItsShapeWithItsNameAndData()
        ' The tool is held through IGPFunction so that IsLicensed can be called on it, and the
        ' assertion pins the closed licence, so a passing run shows that Execute does the import
        ' without one.
        Dim tool As IGPFunction = New RaldeLia.LORBEVANImportFromGoogle
        Assert.False(tool.IsLicensed())
        ' The KML file is written into the same folder that is then given as the output folder, so
        ' the shapefiles land beside it.
        Dim input = Path.Combine(Folder, "trails.kml")
        File.WriteAllText(input, Kml)

        ' The parameters are the KML path and then the output folder; Run sets them in that order.
        Dim result = Run(tool, {input, Folder})

        Assert.Empty(Errors(result.Execute))
        ' Each geometry type goes to its own shapefile, named after the Document name "Trails":
        ' the point to Trails, the line to Trails1 and the polygon to Trails2, each holding its
        ' one placemark.
        Dim point = Shapefile.ReadAllFeatures(Path.Combine(Folder, "Trails.shp")).Single()
        ' The third coordinate 120 comes through as Z, so the point is not flattened to two
        ' dimensions.
        Assert.Equal({10.5, 45.25, 120.0}, {point.Geometry.Coordinate.X, point.Geometry.Coordinate.Y, point.Geometry.Coordinate.Z})
        ' The description lands in DESCRIPT, and the ExtendedData field keeps its own name "depth"
        ' with its value as the text "3".
        Assert.Equal({"Spring", "water", "3"}, {point.Attributes("NAME"), point.Attributes("DESCRIPT"), point.Attributes("depth")})
        Dim line = Shapefile.ReadAllFeatures(Path.Combine(Folder, "Trails1.shp")).Single()
        Assert.Equal("Ridge", line.Attributes("NAME"))
        ' The LineString's three coordinate tuples come through as three vertices.
        Assert.Equal(3, line.Geometry.NumPoints)
        Dim lake = Shapefile.ReadAllFeatures(Path.Combine(Folder, "Trails2.shp")).Single()
        Assert.Equal("Lake", lake.Attributes("NAME"))
        ' The ring 0,0 0,2 2,2 2,0 0,0 encloses a 2 by 2 square, so the area is 4.
        Assert.Equal(4.0, lake.Geometry.Area)
    End Sub

    ' The KML file and the folder exist: Validate reports neither as missing.
    <Fact>
    Public Sub Validate_FindsTheExistingFileAndFolder()
        Dim input = Path.Combine(Folder, "trails.kml")
        File.WriteAllText(input, Kml)

        Dim result = Run(New RaldeLia.LORBEVANImportFromGoogle, {input, Folder})

        ' Only messages ending in "does not exist." are checked, so other Validate errors would
        ' not fail this test.
        Assert.DoesNotContain(Errors(result.Validate), Function(e) e.EndsWith("does not exist."))
    End Sub
End Class
End Namespace
