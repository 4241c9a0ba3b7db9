Imports NetTopologySuite.Geometries
Imports NetTopologySuite.IO.Esri

Namespace MiscToolTests
' The miscellaneous tools run as the host runs them (AttributeToolRun), from shapefile to output.
Public Class MiscToolTests
    Inherits AttributeToolTests.AttributeToolRun

    ''' <summary>
    ''' Builds a two-dimensional point from the base class's shared Factory, for the point-input
    ''' tools below.
    ''' </summary>
    Private Shared Function Pt(ByVal x As Double, ByVal y As Double) As Point
        Return Factory.CreatePoint(New Coordinate(x, y))
    End Function

    <Fact>
    Public Sub AttributeIndex_WritesTheFieldsValuesSortedDescendingWithTheirIds()
        ' Squares of side 3, 1 and 2 have the areas 9, 1 and 4 at record ids 0, 1 and 2.
        Dim input = MakeShapefile("parcels", Square(0, 0, 3), Square(5, 0, 1), Square(9, 0, 2))
        ' The first run writes each polygon's area into ETGWarein in the input itself (see the
        ' Calculate test), so that the field exists before it is indexed.
        Run(New RaldeLia.LORBEVANCalculate, {input, Nothing})

        ' The last flag is "false" here, while the next test's "true" makes repeated values an
        ' error.
        Dim result = Run(New RaldeLia.LORBEVANAttributeIndex, {input, "ETGWarein", "true", "false"})

        Assert.Empty(Errors(result.Validate))
        Assert.Empty(Errors(result.Execute))
        Dim lines = File.ReadAllLines(Path.ChangeExtension(input, ".ETGWarein.atx"))
        ' Each line is a value, a tab, and the record id: 9 from id 0, 4 from id 2, 1 from id 1,
        ' so the ids follow the values, largest first, and not the record order.
        Assert.Equal({"9" & ControlChars.Tab & "0", "4" & ControlChars.Tab & "2", "1" & ControlChars.Tab & "1"}, lines)
    End Sub

    <Fact>
    Public Sub AttributeIndex_ReportsAUniqueIndexOnRepeatedValues()
        ' Both squares have side 1, so both areas come out as 1 and ETGWarein holds the same value
        ' twice.
        Dim input = MakeShapefile("parcels", Square(0, 0, 1), Square(5, 0, 1))

        Run(New RaldeLia.LORBEVANCalculate, {input, Nothing})

        Dim repeated = Run(New RaldeLia.LORBEVANAttributeIndex, {input, "ETGWarein", "true", "true"})

        ' A unique index over the repeated value 1 gives exactly one error.
        Assert.Single(Errors(repeated.Execute))
        ' The failing run leaves no index file behind.
        Assert.False(File.Exists(Path.ChangeExtension(input, ".ETGWarein.atx")))
    End Sub

    ' The quadtree index: its header, two shapes, one level; the root's box is the extent and it
    ' holds both record numbers.
    <Fact>
    Public Sub SpatialIndex_WritesTheQuadtreeOfTheShapes()
        ' The squares span 0..1 and 5..7 in x and 0..1 and 2..4 in y, so together they reach from
        ' (0, 0) to (7, 4).
        Dim input = MakeShapefile("parcels", Square(0, 0, 1), Square(5, 2, 2))

        Dim result = Run(New RaldeLia.LORBEVANSpatialIndex, {input})

        Assert.Empty(Errors(result.Validate))
        Assert.Empty(Errors(result.Execute))
        Using reader As New BinaryReader(File.OpenRead(Path.ChangeExtension(input, ".qix")))
            ' The first eight bytes are compared as they stand: the three signature letters and
            ' then the five bytes shown.
            Assert.Equal(New Byte() {AscW("S"c), AscW("Q"c), AscW("T"c), 1, 1, 0, 0, 0}, reader.ReadBytes(8))
            Assert.Equal({2, 1, 0}, {reader.ReadInt32(), reader.ReadInt32(), reader.ReadInt32()})
            ' The root box is read as minimum x, minimum y, maximum x, maximum y; 5 + 2 gives 7
            ' and 2 + 2 gives 4.
            Assert.Equal({0.0, 0.0, 7.0, 4.0}, Enumerable.Range(0, 4).Select(Function(i) reader.ReadDouble()).ToArray())
            ' The 2 matches the two shapes, and 0 and 1 are their record numbers counted from
            ' zero.
            Assert.Equal({2, 0, 1, 0}, Enumerable.Range(0, 4).Select(Function(i) reader.ReadInt32()).ToArray())
        End Using
    End Sub

    ' The operation codes are hidden strings: the empty one is the plainest, the area.
    <Fact>
    Public Sub Calculate_WritesEachPolygonsAreaIntoTheInput()
        ' Squares of side 3 and 2, so the areas expected are 9 and 4.
        Dim input = MakeShapefile("parcels", Square(0, 0, 3), Square(5, 0, 2))

        Dim result = Run(New RaldeLia.LORBEVANCalculate, {input, Nothing})

        Assert.Empty(Errors(result.Execute))
        ' The areas are read back from the input file: the tool writes into it and takes no output
        ' path.
        Assert.Equal({9.0, 4.0}, Shapefile.ReadAllFeatures(input).Select(Function(f) CDbl(f.Attributes("ETGWarein"))))
    End Sub

    ' Area and perimeter of a square of side 4 with a hole of side 1: in the "in" field the whole
    ' shape's (15, 16 + 4), in the "out" field the outer boundary's (16, 16).
    <Fact>
    Public Sub Calculate_AreaAndPerimeter_WriteTheWholeShapeAndItsOuterBoundary()
        ' A shell of side 4 with a hole of side 1: the area is 16 - 1 = 15, and the perimeter
        ' counts both rings, 16 + 4 = 20.
        Dim holed = Factory.CreatePolygon(Factory.CreateLinearRing(Square(0, 0, 4).Coordinates), {Factory.CreateLinearRing(Square(1, 1, 1).Coordinates)})
        Dim input = MakeShapefile("parcels", holed)

        ' Both runs write into the same file, and all four fields are read after the second run,
        ' so the perimeter run keeps the area run's fields.
        Assert.Empty(Errors(Run(New RaldeLia.LORBEVANCalculate, {input, "Area"}).Execute))
        Assert.Empty(Errors(Run(New RaldeLia.LORBEVANCalculate, {input, "Perimeter"}).Execute))

        Dim written = Shapefile.ReadAllFeatures(input).Single().Attributes
        ' The "out" values ignore the hole: 4 × 4 = 16 for the area and 4 × 4 = 16 for the
        ' perimeter.
        Assert.Equal({15.0, 16.0, 20.0, 16.0}, {"ETGWarein", "ETGWareout", "ETGWperin", "ETGWperout"}.Select(Function(n) CDbl(written(n))))
    End Sub

    ' The field order list is made by CreateObject of a hidden ProgID: it cannot run here.
    <Fact>
    Public Sub OrderFields_ReportsThatItsFieldListCannotBeMade()
        Dim input = MakeShapefile("parcels", Square(0, 0, 3))
        Dim output = Path.Combine(Folder, "ordered.shp")

        ' The parameters are the input, the output path and the list of fields, here only NAME.
        Dim result = Run(New RaldeLia.LORBEVANOrderFields, {input, output, "NAME"})

        Assert.NotEmpty(Errors(result.Execute))
        ' A failed Execute writes no output shapefile.
        Assert.False(File.Exists(output))
    End Sub

    ' The coordinate field names are hidden strings: the tool reports that it cannot add them.
    <Fact>
    Public Sub PointCoordinates_ReportsItsUnnamedFields()
        ' A single point at (1, 2) is enough, since the run fails before any value is written.
        Dim input = MakeShapefile("wells", Pt(1, 2))

        Dim result = Run(New RaldeLia.LORBEVANPointCoordinates, {input, Nothing, "2", "false"})

        ' Exactly one error is reported, not one per field or per point.
        Assert.Single(Errors(result.Execute))
    End Sub

    <Fact>
    Public Sub PolygonCoordinates_WritesEachPolygonsCentroid()
        ' Squares of side 3 at (0, 0) and side 2 at (10, 0): their centroids are (1.5, 1.5) and
        ' (11, 1).
        Dim input = MakeShapefile("parcels", Square(0, 0, 3), Square(10, 0, 2))

        Dim result = Run(New RaldeLia.LORBEVANPolygonCoordinates, {input, Nothing, Nothing, "1", "false"})

        Assert.Empty(Errors(result.Execute))
        Dim written = Shapefile.ReadAllFeatures(input)
        ' The centroids are written into the input as X_Centroid and Y_Centroid.
        Assert.Equal({1.5, 11.0}, written.Select(Function(f) CDbl(f.Attributes("X_Centroid"))))
        Assert.Equal({1.5, 1.0}, written.Select(Function(f) CDbl(f.Attributes("Y_Centroid"))))
    End Sub

    ' A square around (500000, 0) of UTM zone 33 in a map in degrees (its first layer): its centroid
    ' in the layer's metres, or with map coordinates at 15 E on the equator.
    <Fact>
    Public Sub PolygonCoordinates_MapCoordinates_WritesTheCentroidInTheMapsSystem()
        ' The towns layer is added before parcels, so the layer in degrees is the map's first.
        Dim towns = MakeShapefile("towns", Pt(0, 0))
        File.WriteAllText(Path.ChangeExtension(towns, ".prj"), "GEOGCS[""GCS_WGS_1984"",DATUM[""D_WGS_1984"",SPHEROID[""WGS_1984"",6378137.0,298.257223563]],PRIMEM[""Greenwich"",0.0],UNIT[""Degree"",0.0174532925199433]]")
        ' The square runs from 499000 to 501000 in x and from -1000 to 1000 in y, so its centroid
        ' is (500000, 0).
        Dim input = MakeShapefile("parcels", Square(499000, -1000, 2000))
        File.WriteAllText(Path.ChangeExtension(input, ".prj"), "PROJCS[""WGS_1984_UTM_Zone_33N"",GEOGCS[""GCS_WGS_1984"",DATUM[""D_WGS_1984"",SPHEROID[""WGS_1984"",6378137.0,298.257223563]],PRIMEM[""Greenwich"",0.0],UNIT[""Degree"",0.0174532925199433]],PROJECTION[""Transverse_Mercator""],PARAMETER[""False_Easting"",500000.0],PARAMETER[""False_Northing"",0.0],PARAMETER[""Central_Meridian"",15.0],PARAMETER[""Scale_Factor"",0.9996],PARAMETER[""Latitude_Of_Origin"",0.0],UNIT[""Meter"",1.0]]")
        Dim h As New ArcMap.Host
        h.AddShapefile(towns)
        h.AddShapefile(input)

        ' The input is given as the layer name "parcels" rather than a path, so the tool takes it
        ' from the map's layers.
        Assert.Empty(Errors(Run(New RaldeLia.LORBEVANPolygonCoordinates, {"parcels", Nothing, Nothing, "3", "false"}).Execute))
        ' With the last flag "false" the centroid stays in the layer's own metres.
        Assert.Equal(500000.0, CDbl(Shapefile.ReadAllFeatures(input).Single().Attributes("X_Centroid")))
        ' With "true" the run overwrites the same fields with map coordinates: (500000, 0) in zone
        ' 33 is 15 E on the equator, giving (15, 0).
        Assert.Empty(Errors(Run(New RaldeLia.LORBEVANPolygonCoordinates, {"parcels", Nothing, Nothing, "3", "true"}).Execute))
        Dim written = Shapefile.ReadAllFeatures(input).Single().Attributes
        Assert.Equal({15.0, 0.0}, {CDbl(written("X_Centroid")), CDbl(written("Y_Centroid"))})
    End Sub

    ' Unlicensed here; the work is tried behind that check.
    <Fact>
    Public Sub Ungenerate_WritesTheLinesInGenerateFormat()
        ' One line with two vertices, (0, 0) and (3, 4).
        Dim input = MakeShapefile("roads", Factory.CreateLineString({New Coordinate(0, 0), New Coordinate(3, 4)}))
        Dim output = Path.Combine(Folder, "roads.txt")

        Dim tool = New RaldeLia.LORBEVANUngenerate
        Assert.False(CType(tool, ESRI.ArcGIS.Geoprocessing.IGPFunction).IsLicensed)
        ' The parameters are the input, the output text file, the mode and the selected-records
        ' flag.
        Dim result = Run(tool, {input, output, "C&COS", "false"})

        Assert.Empty(Errors(result.Validate))
        Assert.Empty(Errors(result.Execute))
        ' Record id 0, each vertex as "x, y", END closing the record, and a last END closing the
        ' file.
        Assert.Equal({"0", "0, 0", "3, 4", "END", "END"}, File.ReadAllLines(output))
    End Sub

    ' Two squares of side 2, the second one selected in the map's layer: C&COS writes the first with
    ' the point inside it, Power_Line its corners as points, and the selected records only the second.
    <Fact>
    Public Sub Ungenerate_ModeAndSelection_WriteTheRecordsChosen()
        ' Squares of side 2 with corners at (0, 0) and (5, 0), record ids 0 and 1.
        Dim input = MakeShapefile("parcels", Square(0, 0, 2), Square(5, 0, 2))
        Dim h As New ArcMap.Host
        h.AddShapefile(input)
        ' Record 1, the second square, is selected in the map's first and only layer.
        CType(h.Application.MxDocument.FocusMap.Layer(0), ESRI.ArcGIS.Carto.IFeatureSelection).SelectionSet.Add(1)
        Dim output = Path.Combine(Folder, "parcels.txt")

        ' The input is the layer name, so the map's selection can be taken into account.
        Run(New RaldeLia.LORBEVANUngenerate, {"parcels", output, "C&COS", "false"})
        ' With C&COS the first record opens with its id and its inside point (1, 1), the centre of
        ' the 0..2 square, followed by the ring's five vertices and END.
        Assert.Equal({"0, 1, 1", "0, 0", "0, 2", "2, 2", "2, 0", "0, 0", "END"}, File.ReadAllLines(output).Take(7))
        Run(New RaldeLia.LORBEVANUngenerate, {"parcels", output, "Power_Line", "false"})
        ' Power_Line writes one line per corner, prefixed by the record id: the four corners of
        ' square 0 without the closing repeat, then square 1 starting at (5, 0).
        Assert.Equal({"0, 0, 0", "0, 0, 2", "0, 2, 2", "0, 2, 0", "1, 5, 0"}, File.ReadAllLines(output).Take(5))
        Run(New RaldeLia.LORBEVANUngenerate, {"parcels", output, "C&COS", "true"})
        ' With the selected-records flag only record 1 is written, and it opens with its inside
        ' point (6, 1).
        Assert.Equal("1, 6, 1", File.ReadAllLines(output).First())
    End Sub

    <Fact>
    Public Sub SpiderDiagram_LinksEachPointToItsNearestCentre()
        ' Nearest depots: (1, 0) is 1 from (0, 0), (9, 0) is 1 from (10, 0), and (10, 3) is 3 from
        ' (10, 0).
        Dim points = MakeShapefile("shops", Pt(1, 0), Pt(9, 0), Pt(10, 3))
        Dim centres = MakeShapefile("depots", Pt(0, 0), Pt(10, 0))
        Dim output = Path.Combine(Folder, "spider.shp")

        ' The parameters are the points, the centres, the output and one more left as Nothing.
        Dim result = Run(New RaldeLia.LORBEVANSpiderDiagram, {points, centres, output, Nothing})

        Assert.Empty(Errors(result.Validate))
        Assert.Empty(Errors(result.Execute))
        Dim lines = Shapefile.ReadAllFeatures(output)
        Assert.Equal({1.0, 1.0, 3.0}, lines.Select(Function(f) CDbl(f.Attributes("LENGTH"))))
        ' The lines keep the points' order and carry the point's NAME, f0 to f2.
        Assert.Equal({"f0", "f1", "f2"}, lines.Select(Function(f) CStr(f.Attributes("NAME"))))
    End Sub

    <Fact>
    Public Sub SpiderLink_LinksEachFeatureToTheGuidePointOfItsId()
        ' Guide f0 at (0, 0) and guide f1 at (11, 100); features are paired with guides through
        ' equal NAME values.
        Dim guides = MakeShapefile("guides", Pt(0, 0), Pt(11, 100))
        Dim survey = MakeShapefile("survey", Square(10, 0, 2), Square(10, 10, 2))
        Dim output = Path.Combine(Folder, "links.shp")

        ' The first "true" turns on feature connections, which the comment below contrasts with
        ' the centre of each square.
        Dim result = Run(New RaldeLia.LORBEVANSpiderLink, {guides, "NAME", survey, "NAME", output, "true", "true", Nothing})

        Assert.Empty(Errors(result.Validate))
        Assert.Empty(Errors(result.Execute))
        Dim lines = Shapefile.ReadAllFeatures(output)
        ' The connection ends on the square's nearest point: (10, 0) is 10 from (0, 0), and (11,
        ' 12) is 88 from (11, 100).
        Assert.Equal({10.0, 88.0}, lines.Select(Function(f) Math.Round(CDbl(f.Attributes("LENGTH")), 6)))
        ' Without feature connections each line ends at the square's centre.
        Dim centres = Path.Combine(Folder, "centres.shp")
        Assert.Empty(Errors(Run(New RaldeLia.LORBEVANSpiderLink, {guides, "NAME", survey, "NAME", centres, "false", "true", Nothing}).Execute))
        ' The centres are (11, 1) and (11, 11): √(11² + 1²) = √122 from (0, 0), and 100 - 11 = 89
        ' from (11, 100).
        Assert.Equal({Math.Round(Math.Sqrt(122), 6), 89.0}, Shapefile.ReadAllFeatures(centres).Select(Function(f) Math.Round(CDbl(f.Attributes("LENGTH")), 6)))
    End Sub

    <Fact>
    Public Sub ExportToGoogleEarth_WritesAPlacemarkForEachPoint()
        Dim input = MakeShapefile("wells", Pt(10.5, 45.25), Pt(-3, 51))
        ' The .prj puts the layer in WGS 1984 degrees, so the coordinates pass through unchanged.
        File.WriteAllText(Path.ChangeExtension(input, ".prj"), "GEOGCS[""GCS_WGS_1984"",DATUM[""D_WGS_1984"",SPHEROID[""WGS_1984"",6378137.0,298.257223563]],PRIMEM[""Greenwich"",0.0],UNIT[""Degree"",0.0174532925199433]]")
        Dim output = Path.Combine(Folder, "wells.kml")

        ' The parameters are the input, the output KML, one left as Nothing, and NAME as the field
        ' whose value names each placemark.
        Dim result = Run(New RaldeLia.LORBEVANExportToGoogleEarth, {input, output, Nothing, "NAME"})

        Assert.Empty(Errors(result.Validate))
        Assert.Empty(Errors(result.Execute))
        Dim kml As New Xml.XmlDocument
        kml.Load(output)
        Dim ns As New Xml.XmlNamespaceManager(kml.NameTable)
        ns.AddNamespace("k", "http://www.opengis.net/kml/2.2")
        Dim placemarks = kml.SelectNodes("//k:Placemark", ns).Cast(Of Xml.XmlNode)()
        Assert.Equal({"f0", "f1"}, placemarks.Select(Function(p) p.SelectSingleNode("k:name", ns).InnerText))
        ' Coordinates are written as longitude, latitude and an altitude of 0 for these
        ' two-dimensional points.
        Assert.Equal({"10.5,45.25,0", "-3,51,0"}, placemarks.Select(Function(p) p.SelectSingleNode("k:Point/k:coordinates", ns).InnerText))
    End Sub

    ' The point (500000, 0) of a UTM zone lies on the zone's central meridian at the equator: in
    ' degrees 15 E in zone 33, 9 E in zone 32.
    <Fact>
    Public Sub ExportToGoogleEarth_ProjectedLayer_WritesTheDegreesOfItsCoordinateSystem()
        ' Each zone's number goes into the file name and the .prj, and its longitude is that
        ' zone's central meridian.
        For Each zone In {(Number:=33, Longitude:=15), (Number:=32, Longitude:=9)}
            Dim input = MakeShapefile("utm" & zone.Number, Pt(500000, 0))
            File.WriteAllText(Path.ChangeExtension(input, ".prj"), "PROJCS[""WGS_1984_UTM_Zone_" & zone.Number & "N"",GEOGCS[""GCS_WGS_1984"",DATUM[""D_WGS_1984"",SPHEROID[""WGS_1984"",6378137.0,298.257223563]],PRIMEM[""Greenwich"",0.0],UNIT[""Degree"",0.0174532925199433]],PROJECTION[""Transverse_Mercator""],PARAMETER[""False_Easting"",500000.0],PARAMETER[""False_Northing"",0.0],PARAMETER[""Central_Meridian""," & zone.Longitude & ".0],PARAMETER[""Scale_Factor"",0.9996],PARAMETER[""Latitude_Of_Origin"",0.0],UNIT[""Meter"",1.0]]")
            Dim output = Path.Combine(Folder, "utm" & zone.Number & ".kml")

            Assert.Empty(Errors(Run(New RaldeLia.LORBEVANExportToGoogleEarth, {input, output, Nothing, "NAME"}).Execute))

            ' The point becomes the zone's longitude, latitude 0 and altitude 0.
            Assert.Contains("<coordinates>" & zone.Longitude & ",0,0</coordinates>", File.ReadAllText(output))
        Next
    End Sub

    ' A layer without a coordinate system cannot be put into degrees: the run says so and writes nothing.
    <Fact>
    Public Sub ExportToGoogleEarth_LayerWithoutCoordinateSystem_ReportsAnErrorAndWritesNothing()
        ' No .prj is written, so the layer has no coordinate system.
        Dim input = MakeShapefile("wells", Pt(10.5, 45.25))
        Dim output = Path.Combine(Folder, "wells.kml")

        ' Exactly one error is reported, and the next assertion shows no KML file was created.
        Assert.Single(Errors(Run(New RaldeLia.LORBEVANExportToGoogleEarth, {input, output, Nothing, "NAME"}).Execute))
        Assert.False(File.Exists(output))
    End Sub

    <Fact>
    Public Sub ReleaseLicense_FailsAsThereIsNoLicence()
        ' The tool takes no parameters, so none are given.
        Dim result = Run(New RaldeLia.LORBEVANReleaseLicense, {})

        Assert.Single(Errors(result.Execute))
    End Sub
End Class
End Namespace
