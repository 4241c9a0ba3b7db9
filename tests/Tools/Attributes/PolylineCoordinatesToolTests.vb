Imports NetTopologySuite.Geometries
Imports NetTopologySuite.IO.Esri

Namespace AttributeToolTests
Public Class PolylineCoordinatesToolTests
    Inherits AttributeToolRun

    <Fact>
    Public Sub Execute_WritesThePointOffsetToTheRightOfEachLinesMiddleIntoTheInput()
        ' First line: length 10, middle (5, 0), right of an eastward line is -y, so (5, -2).
        ' Second: length 10, halfway is 1 along the top, (1, 4), heading east, so (1, 2).
        Dim input = MakeShapefile("roads", Factory.CreateLineString({New Coordinate(0, 0), New Coordinate(10, 0)}),
                                  Factory.CreateLineString({New Coordinate(0, 0), New Coordinate(0, 4), New Coordinate(6, 4)}))

        ' The texts give the fraction along the line, the side, the offset and the last flag in
        ' parameter order.
        Dim result = Run(New RaldeLia.LORBEVANPolylineCoordinates, {input, "0.5", "RIGHT", "2", "true"})

        Assert.Empty(Errors(result.Validate))
        Assert.Empty(Errors(result.Execute))
        ' Vertex50_Right_X and _Y, as a shapefile's 10 letters keep them apart.
        Dim written = Shapefile.ReadAllFeatures(input)
        Assert.Equal({5.0, 1.0}, written.Select(Function(f) CDbl(f.Attributes("Vertex50_R"))))
        Assert.Equal({-2.0, 2.0}, written.Select(Function(f) CDbl(f.Attributes("Vertex50_1"))))
    End Sub
End Class
End Namespace
