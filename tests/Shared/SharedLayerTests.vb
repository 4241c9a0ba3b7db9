Imports ESRI.ArcGIS.Geometry
Imports NetTopologySuite.Geometries
Imports NetTopologySuite.IO.Esri
Imports Nts = NetTopologySuite.Features
Imports RaldeLia

Namespace SharedLayerTests
' The focus map comes from the application global that the host's commands set: one collection
' with the host's tests.
<Collection("Host")>
Public Class SharedLayerTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit builds a new instance for each test, so every test gets its own empty folder; Dispose
    ''' deletes it with everything the test wrote.
    ''' </summary>
    Private ReadOnly m_folder As String = Path.Combine(Path.GetTempPath(), "shared_" & Guid.NewGuid().ToString("N"))
    Private Shared ReadOnly Factory As New GeometryFactory

    Public Sub New()
        Directory.CreateDirectory(m_folder)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(m_folder, True)
    End Sub

    ''' <summary>
    ''' Writes a one-feature shapefile whose NAME attribute is the dataset name and returns the .shp
    ''' path; the writer also puts the .shx and .dbf beside it.
    ''' </summary>
    Private Function MakeShapefile(ByVal name As String, ByVal geometry As Geometry) As String
        Dim file = Path.Combine(m_folder, name & ".shp")
        Shapefile.WriteAllFeatures({New Nts.Feature(geometry, New Nts.AttributesTable From {{"NAME", name}})}, file)
        Return file
    End Function

    <Fact>
    Public Sub OutputRecord_TakesItsPartsFromTheChosenPath_AndKnowsWhetherItReplaces()
        Dim record As New OutputDataset
        ' Given without an extension, the path still yields result.shp as full name, result as
        ' base name and the folder as location; nothing exists there yet, so classReplace is
        ' False.
        record.SetPath(Path.Combine(m_folder, "result"))

        Assert.Equal(Path.Combine(m_folder, "result.shp"), record.fullName)
        Assert.Equal("result", record.baseName)
        Assert.Equal(m_folder, record.locationPath)
        Assert.Equal(OutputDataset.ShapefileCategory, record.locationCategory)
        Assert.False(record.classReplace)

        ' Once the file exists, SetPath is called again, this time with the extension, and the
        ' record now reports that it would replace a class.
        MakeShapefile("result", Factory.CreatePoint(New Coordinate(1, 1)))
        record.SetPath(Path.Combine(m_folder, "result.shp"))
        Assert.True(record.classReplace)
    End Sub

    <Fact>
    Public Sub Delete_RemovesEveryFileOfTheDatasetAndNoOther()
        MakeShapefile("old", Factory.CreatePoint(New Coordinate(1, 1)))
        ' The .prj is a file the writer does not make, and older shares the prefix old, so Delete
        ' must take every old.* file yet leave older.shp.
        File.WriteAllText(Path.Combine(m_folder, "old.prj"), "GEOGCS[""GCS_WGS_1984""]")
        Dim other = MakeShapefile("older", Factory.CreatePoint(New Coordinate(2, 2)))

        Assert.True(OutputDataset.Exists(m_folder, "old", OutputDataset.ShapefileCategory))
        Assert.True(OutputDataset.Delete(m_folder, "old", OutputDataset.ShapefileCategory))

        Assert.False(OutputDataset.Exists(m_folder, "old", OutputDataset.ShapefileCategory))
        Assert.Empty(Directory.GetFiles(m_folder, "old.*"))
        Assert.True(File.Exists(other))
    End Sub

    <Fact>
    Public Sub KeyFilter_PassesOnlyKeysThatKeepTheBoxANumber()
        Dim box As New TextBox With {.Text = "12"}
        box.SelectionStart = 2
        ' The separator comes from the current culture so the checks hold whatever it is; the
        ' caret at 2 sits after the last digit of 12.
        Dim separator = Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator(0)

        Assert.False(KeyFilter.Reject(box, "7"c))
        Assert.False(KeyFilter.Reject(box, 8))              ' backspace, as a key code
        Assert.True(KeyFilter.Reject(box, "x"c))
        Assert.False(KeyFilter.Reject(box, separator))
        ' With False and True as third and fourth arguments the separator is refused even though
        ' the text has none yet.
        Assert.True(KeyFilter.Reject(box, separator, False, True))
        box.Text = "1" & separator & "5"
        ' A second separator is refused once the text already has one.
        Assert.True(KeyFilter.Reject(box, separator))

        box.SelectionStart = 0
        ' A minus is refused by default, allowed at the start when the third argument is True, and
        ' refused after the first character even then.
        Assert.True(KeyFilter.Reject(box, "-"c))
        Assert.False(KeyFilter.Reject(box, "-"c, True))
        box.SelectionStart = 1
        Assert.True(KeyFilter.Reject(box, "-"c, True))
    End Sub

    <Fact>
    Public Sub ShapeTypes_ReadsTypeNumbersAndGeometryWords()
        Assert.Equal({esriGeometryType.esriGeometryPoint, esriGeometryType.esriGeometryPolyline, esriGeometryType.esriGeometryPolygon},
                     MapLayers.ShapeTypes("1,3,4").ToArray())
        ' The types come back as polyline then polygon, not in the order the words appear in the
        ' text.
        Assert.Equal({esriGeometryType.esriGeometryPolyline, esriGeometryType.esriGeometryPolygon},
                     MapLayers.ShapeTypes("PolygonPolyline").ToArray())
        Assert.Equal({esriGeometryType.esriGeometryMultipoint}, MapLayers.ShapeTypes("esriGeometryMultipoint").ToArray())
        Assert.Equal({esriGeometryType.esriGeometryPolygon}, MapLayers.ShapeTypes(esriGeometryType.esriGeometryPolygon).ToArray())
        Assert.Empty(MapLayers.ShapeTypes(""))
    End Sub

    <Fact>
    Public Sub Names_ListsTheFocusMapsLayersOfTheNamedTypes_AndFindGivesALayerByName()
        Dim h As New ArcMap.Host
        h.AddShapefile(MakeShapefile("wells", Factory.CreatePoint(New Coordinate(1, 1))))
        h.AddShapefile(MakeShapefile("roads", Factory.CreateLineString({New Coordinate(0, 0), New Coordinate(5, 5)})))
        h.AddShapefile(MakeShapefile("parcels", Factory.CreatePolygon({New Coordinate(0, 0), New Coordinate(4, 0), New Coordinate(0, 4), New Coordinate(0, 0)})))
        ' Registering the assembly lets its commands set the focus map on Load; the Finally
        ' unregisters it so the process-wide categories do not reach the next test.
        h.Register(GetType(ETGWCommand).Assembly)
        Try
            h.Load()

            ' Names come sorted, parcels before wells though wells was added first, and the
            ' semicolon list keeps only point and polygon layers.
            Assert.Equal({"parcels", "wells"}, MapLayers.Names("point;polygon").Cast(Of String)().ToArray())
            Assert.Equal({"parcels", "roads", "wells"}, MapLayers.Names("").Cast(Of String)().ToArray())
            Assert.Equal("roads", MapLayers.Find("roads").Name)
            Assert.Null(MapLayers.Find("rivers"))
        Finally
            h.Unregister(GetType(ETGWCommand).Assembly)
        End Try
    End Sub
End Class
End Namespace
