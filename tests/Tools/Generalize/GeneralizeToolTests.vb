Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geoprocessing
Imports NetTopologySuite.Geometries
Imports NetTopologySuite.IO.Esri
Imports NetTopologySuite.IO.Esri.Dbf.Fields
Imports NetTopologySuite.IO.Esri.Shapefiles.Writers

Namespace GeneralizeTests
' The generalize, densify, smooth and Z/M tools, each run as the host runs a tool: its parameters
' given text values, Validate, then Execute (called here behind the tool's licence check).
Public Class GeneralizeToolTests
    Implements IDisposable

    ''' <summary>
    ''' Each test gets its own class instance, so each gets a fresh temporary folder under a new
    ''' GUID. The constructor creates it and Dispose deletes it with everything written, so tests
    ''' that reuse names such as roads.shp never see each other's files.
    ''' </summary>
    Private ReadOnly m_folder As String = Path.Combine(Path.GetTempPath(), "generalize_" & Guid.NewGuid().ToString("N"))
    ''' <summary>
    ''' One default factory serves all tests, and only to build inputs and expected shapes.
    ''' </summary>
    Private Shared ReadOnly Factory As New GeometryFactory

    Public Sub New()
        Directory.CreateDirectory(m_folder)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(m_folder, True)
    End Sub

    ' Writes a shapefile of this shape type holding the geometries, each with a NAME attribute.
    Private Function MakeShapefile(ByVal name As String, ByVal type As ShapeType, ByVal ParamArray geometries As Geometry()) As String
        Dim file = Path.Combine(m_folder, name & ".shp")
        ' The writer is disposed at End Using before the path is returned, so the shapefile is
        ' complete on disk before any tool opens it. The NAME values f0, f1, … follow the geometry
        ' order, which lets tests check that attributes travel with their feature and that output
        ' keeps input order.
        Using writer = Shapefile.OpenWrite(file, New ShapefileWriterOptions(type, New DbfCharacterField("NAME", 10)))
            For i = 0 To geometries.Length - 1
                writer.Geometry = geometries(i)
                writer.Fields(0).Value = "f" & i
                writer.Write()
            Next
        End Using
        Return file
    End Function

    Private Shared Function Line(ByVal ParamArray xy As Double()) As LineString
        ' Takes the values as x then y in turn, so Line(0, 0, 10, 0) gives (0,0)-(10,0); the
        ' integer division drops a trailing odd value.
        Return Factory.CreateLineString(Enumerable.Range(0, xy.Length \ 2).Select(Function(i) New Coordinate(xy(2 * i), xy(2 * i + 1))).ToArray())
    End Function

    ' Sets the tool's parameters from the values in order, validates them and, when execute says so,
    ' executes the tool. Returns Validate's messages, or Execute's.
    Private Shared Function RunTool(ByVal tool As IGPFunction, ByVal execute As Boolean, ByVal ParamArray values As String()) As IGPMessages
        Dim params = tool.ParameterInfo
        ' Values are set by position, so their order must match the tool's parameter list;
        ' parameters past the last value keep the tool's defaults.
        For i = 0 To values.Length - 1
            DirectCast(params.Element(i), IGPParameter).Value.SetAsText(values(i))
        Next
        Dim env As New GPEnvironmentManager
        ' The tests read these messages by parameter position, for example index 2 for the third
        ' value.
        Dim validation = tool.Validate(params, True, env)
        ' Validation-only runs stop here, so Execute never runs and no output is written.
        If Not execute Then Return validation
        Dim messages As New GPMessages
        ' No cancel tracker is passed, and Validate's messages are dropped, so an executing test
        ' sees only what Execute reported.
        tool.Execute(params, Nothing, env, messages)
        Return messages
    End Function

    Private Shared Function IsErrorAt(ByVal messages As IGPMessages, ByVal index As Integer) As Boolean
        Return messages.GetMessage(index).IsError
    End Function

    Private Shared Function Errors(ByVal messages As IGPMessages) As Integer
        ' Counts error messages only; warnings and informative messages do not fail a test.
        Return Enumerable.Range(0, messages.Count).Count(Function(i) messages.GetMessage(i).IsError)
    End Function

    Private Shared Function XY(ByVal g As Geometry) As String
        ' Keeps only X and Y, so Z and M never affect the comparison: (0,0),(2.5,0) reads "0,0
        ' 2.5,0".
        Return String.Join(" ", g.Coordinates.Select(Function(c) c.X & "," & c.Y))
    End Function

    <Fact>
    Public Sub Densify_CutsEachSegmentLongerThanTheMaximumDistanceIntoEqualPartsAlongItsZ()
        ' The first line is 10 long with Z rising from 0 to 10; the second is only 2 long, under
        ' the distance 3, so it should come through with just its two vertices.
        Dim input = MakeShapefile("roads", ShapeType.PolyLineZM,
            Factory.CreateLineString({New CoordinateZ(0, 0, 0), New CoordinateZ(10, 0, 10)}),
            Factory.CreateLineString({New CoordinateZ(0, 0, 1), New CoordinateZ(0, 2, 1)}))
        Dim output = Path.Combine(m_folder, "dense.shp")

        Dim messages = RunTool(New RaldeLia.LORBEVANDensify, True, input, output, "3", "0")

        Assert.Equal(0, Errors(messages))
        Dim written = Shapefile.ReadAllFeatures(output)
        ' 10 / 3 rounds up to 4 parts, each 10 / 4 = 2.5 long, which adds three vertices.
        Assert.Equal("0,0 2.5,0 5,0 7.5,0 10,0", XY(written(0).Geometry))
        ' Z is interpolated along the segment: a quarter of the way from 0 to 10 is 2.5.
        Assert.Equal(2.5, written(0).Geometry.Coordinates(1).Z)
        Assert.Equal("0,0 0,2", XY(written(1).Geometry))
        Assert.Equal("f1", written(1).Attributes("NAME"))
    End Sub

    <Fact>
    Public Sub Densify_ValidateRejectsANegativeDistance()
        Dim input = MakeShapefile("roads", ShapeType.PolyLine, Line(0, 0, 10, 0))

        Dim messages = RunTool(New RaldeLia.LORBEVANDensify, False, input, Path.Combine(m_folder, "dense.shp"), "-1", "0")

        ' The error sits on the distance's message alone; the fourth parameter's message stays
        ' clear.
        Assert.True(IsErrorAt(messages, 2))
        Assert.False(IsErrorAt(messages, 3))
    End Sub

    <Fact>
    Public Sub Generalize_KeepsTheVerticesFartherThanTheDistanceAndTheSourceId()
        ' FMEditor_ID, cut to the 10 characters a dbf column name takes.
        Dim input = MakeShapefile("roads", ShapeType.PolyLine, Line(0, 0, 5, 0.5, 10, 0, 15, 4, 20, 0), Line(0, 10, 3, 10.2, 6, 10))
        Dim output = Path.Combine(m_folder, "general.shp")

        Dim messages = RunTool(New RaldeLia.LORBEVANGeneralize, True, input, output, "1")

        Assert.Equal(0, Errors(messages))
        Dim written = Shapefile.ReadAllFeatures(output)
        ' (5,0.5) lies 0.5 from the segment (0,0)-(10,0), within 1, so it goes; (10,0) lies about
        ' 2.58 from (0,0)-(15,4) and (15,4) lies 4 from (0,0)-(20,0), so both stay.
        Assert.Equal("0,0 10,0 15,4 20,0", XY(written(0).Geometry))
        ' (3,10.2) is only 0.2 off the straight line between the ends.
        Assert.Equal("0,10 6,10", XY(written(1).Geometry))
        ' The second input feature's record number, counted from 0.
        Assert.Equal(1, Convert.ToInt32(written(1).Attributes("FMEditor_I")))
    End Sub

    <Fact>
    Public Sub SmoothBezier_WritesTheBezierCurveWhoseControlPointsAreTheVertices()
        Dim input = MakeShapefile("roads", ShapeType.PolyLine, Line(0, 0, 1, 2, 2, 0))
        Dim output = Path.Combine(m_folder, "smooth.shp")

        Dim messages = RunTool(New RaldeLia.LORBEVANSmoothBezier, True, input, output, "2", "No")

        Assert.Equal(0, Errors(messages))
        Dim written = Shapefile.ReadAllFeatures(output).Single()
        ' The middle vertex is the quadratic Bézier at t = 0.5: 0.25·(0,0) + 0.5·(1,2) +
        ' 0.25·(2,0) = (1,1); the ends are the first and last control points.
        Assert.Equal("0,0 1,1 2,0", XY(written.Geometry))
        Assert.Equal("f0", written.Attributes("NAME"))
    End Sub

    <Fact>
    Public Sub SmoothBSpline_WritesTheUniformBSplineOfTheDegreeWithTheVerticesAsControlPoints()
        Dim input = MakeShapefile("roads", ShapeType.PolyLine, Line(0, 0, 1, 2, 3, 2, 4, 0))
        Dim output = Path.Combine(m_folder, "smooth.shp")

        Dim messages = RunTool(New RaldeLia.LORBEVANSmoothBSpline, True, input, output, "2", "3", "NO")

        Assert.Equal(0, Errors(messages))
        ' Degree 2 over 4 control points: two knot spans of 3 vertices each, and the end. At the
        ' inner knot the curve is midway between the middle control points.
        Dim points = Shapefile.ReadAllFeatures(output).Single().Geometry.Coordinates
        Assert.Equal(7, points.Length)
        ' The first and last points equal the end control points, so the curve stays pinned to the
        ' line's ends.
        Assert.Equal(New Coordinate(0, 0), points(0))
        Assert.Equal(New Coordinate(2, 2), points(3))
        Assert.Equal(New Coordinate(4, 0), points(6))
    End Sub

    <Fact>
    Public Sub GeneralizePolygons_DropsTheVerticesWithinTheDistanceOfTheRing()
        ' Five distinct vertices; (5,0.2) lies 0.2 from the edge (0,0)-(10,0), within the distance
        ' 1.
        Dim square = Factory.CreatePolygon({New Coordinate(0, 0), New Coordinate(5, 0.2), New Coordinate(10, 0), New Coordinate(10, 10), New Coordinate(0, 10), New Coordinate(0, 0)})
        Dim input = MakeShapefile("parcels", ShapeType.Polygon, square)
        Dim output = Path.Combine(m_folder, "general.shp")

        Dim messages = RunTool(New RaldeLia.LORBEVANGeneralizePolygons, True, input, output, "1")

        Assert.Equal(0, Errors(messages))
        Dim written = Shapefile.ReadAllFeatures(output).Single()
        ' The four corners plus the repeated closing vertex.
        Assert.Equal(5, written.Geometry.NumPoints)
        Assert.True(written.Geometry.EqualsTopologically(Factory.ToGeometry(New Envelope(0, 10, 0, 10))))
        Assert.Equal("f0", written.Attributes("NAME"))
    End Sub

    <Fact>
    Public Sub RemoveDuplicates_LeavesOutRepeatedShapesAndThoseOfTheReferenceLayer()
        ' f0 stays; f1 matches the reference line and f2 repeats f0, so both go; f3 differs from
        ' f0 in one vertex and stays.
        Dim input = MakeShapefile("roads", ShapeType.PolyLine, Line(0, 0, 1, 1), Line(2, 2, 3, 3), Line(0, 0, 1, 1), Line(0, 0, 1, 2))
        Dim reference = MakeShapefile("known", ShapeType.PolyLine, Line(2, 2, 3, 3))
        Dim output = Path.Combine(m_folder, "unique.shp")

        Dim messages = RunTool(New RaldeLia.LORBEVANRemoveDuplicates, True, input, reference, output)

        Assert.Equal(0, Errors(messages))
        Dim written = Shapefile.ReadAllFeatures(output)
        Assert.Equal({"f0", "f3"}, written.Select(Function(f) CStr(f.Attributes("NAME"))))
    End Sub

    <Fact>
    Public Sub ThinPoints_KeepsOfPointsWithinTheToleranceTheOneWithTheHighestReferenceValue()
        Dim input = Path.Combine(m_folder, "wells.shp")
        ' Points at x 0 and 0.5 lie within tolerance 1 of each other, as do 3 and 3.2; the two
        ' groups are 2.5 apart.
        Dim values = {1, 5, 2, 1}
        Dim xs = {0, 0.5, 3, 3.2}
        Using writer = Shapefile.OpenWrite(input, New ShapefileWriterOptions(ShapeType.Point, New DbfCharacterField("NAME", 10), New DbfNumericInt32Field("V")))
            For i = 0 To 3
                writer.Geometry = Factory.CreatePoint(New Coordinate(xs(i), 0))
                writer.Fields(0).Value = "f" & i
                writer.Fields(1).Value = values(i)
                writer.Write()
            Next
        End Using
        Dim output = Path.Combine(m_folder, "thin.shp")

        Dim messages = RunTool(New RaldeLia.LORBEVANThinPoints, True, input, output, "1", "V")

        Assert.Equal(0, Errors(messages))
        ' From each group the highest V survives: 5 (f1) over 1, and 2 (f2) over 1.
        Assert.Equal({"f1", "f2"}, Shapefile.ReadAllFeatures(output).Select(Function(f) CStr(f.Attributes("NAME"))))
    End Sub

    <Fact>
    Public Sub RemoveDuplicates_ValidateRejectsAReferenceLayerInAnotherCoordinateSystem()
        Dim input = MakeShapefile("roads", ShapeType.PolyLine, Line(0, 0, 1, 1))
        Dim reference = MakeShapefile("known", ShapeType.PolyLine, Line(0, 0, 1, 1))
        ' The input has no .prj while the reference now names a geographic system, so the two
        ' differ.
        File.WriteAllText(Path.ChangeExtension(reference, ".prj"), "GEOGCS[""GCS_WGS_1984"",DATUM[""D_WGS_1984"",SPHEROID[""WGS_1984"",6378137.0,298.257223563]],PRIMEM[""Greenwich"",0.0],UNIT[""Degree"",0.0174532925199433]]")

        Dim messages = RunTool(New RaldeLia.LORBEVANRemoveDuplicates, False, input, reference, Path.Combine(m_folder, "unique.shp"))

        ' Only the reference (second parameter) is flagged, not the output.
        Assert.True(IsErrorAt(messages, 1))
        Assert.False(IsErrorAt(messages, 2))
    End Sub

    <Fact>
    Public Sub DropZM_WritesTheShapesWithoutZAndM()
        Dim z = Factory.CreateLineString({New CoordinateZ(0, 0, 5), New CoordinateZ(3, 4, 7)})
        Dim input = MakeShapefile("pipes", ShapeType.PolyLineZM, z)
        Dim output = Path.Combine(m_folder, "flat.shp")

        Dim messages = RunTool(New RaldeLia.LORBEVANDropZM, True, input, output)

        Assert.Equal(0, Errors(messages))
        Using reader = Shapefile.OpenRead(output)
            ' The output's shape type itself drops Z and M, not just its coordinates.
            Assert.Equal(ShapeType.PolyLine, reader.ShapeType)
        End Using
        Dim written = Shapefile.ReadAllFeatures(output).Single()
        Assert.Equal("0,0 3,4", XY(written.Geometry))
        Assert.Equal("f0", written.Attributes("NAME"))
    End Sub

    <Fact>
    Public Sub DropZM_ValidateRejectsAnInputWithoutZOrM()
        Dim input = MakeShapefile("pipes", ShapeType.PolyLine, Line(0, 0, 3, 4))

        Dim messages = RunTool(New RaldeLia.LORBEVANDropZM, False, input, Path.Combine(m_folder, "flat.shp"))

        Assert.True(IsErrorAt(messages, 0))
    End Sub

    <Fact>
    Public Sub PointZMToPoint_WritesPlainPointsWithTheirZAndMAsAttributes()
        Dim input = MakeShapefile("wells", ShapeType.PointZM, Factory.CreatePoint(New CoordinateZM(1, 2, 30, 4)), Factory.CreatePoint(New CoordinateZM(5, 6, 70, 8)))
        Dim output = Path.Combine(m_folder, "plain.shp")

        Dim messages = RunTool(New RaldeLia.LORBEVANPointZMToPoint, True, input, output)

        Assert.Equal(0, Errors(messages))
        Using reader = Shapefile.OpenRead(output)
            Assert.Equal(ShapeType.Point, reader.ShapeType)
        End Using
        Dim written = Shapefile.ReadAllFeatures(output)
        ' The second point's Z 70 and M 8 become attributes, while X and Y stay the geometry.
        Assert.Equal("5,6", XY(written(1).Geometry))
        Assert.Equal(70.0, Convert.ToDouble(written(1).Attributes("Z")))
        Assert.Equal(8.0, Convert.ToDouble(written(1).Attributes("M")))
        Assert.Equal("f1", written(1).Attributes("NAME"))
    End Sub

    ' A PointZ shapefile whose M is the shapefile's no-data value (any below -1e38): the Z is
    ' written, the M empty.
    <Fact>
    Public Sub PointZMToPoint_PointZ_WritesTheZAndAnEmptyM()
        Dim input = MakeShapefile("wells", ShapeType.PointZM, Factory.CreatePoint(New CoordinateZM(1, 2, 30, -1.0E+39)))
        Dim output = Path.Combine(m_folder, "plain.shp")

        Dim messages = RunTool(New RaldeLia.LORBEVANPointZMToPoint, True, input, output)

        Assert.Equal(0, Errors(messages))
        Dim written = Shapefile.ReadAllFeatures(output).Single()
        Assert.Equal(30.0, Convert.ToDouble(written.Attributes("Z")))
        ' M below the no-data limit is written as an empty dbf value, read back as Nothing.
        Assert.Null(written.Attributes("M"))
    End Sub
End Class
End Namespace
