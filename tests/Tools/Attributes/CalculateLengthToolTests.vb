Imports NetTopologySuite.Geometries
Imports NetTopologySuite.IO.Esri

Namespace AttributeToolTests
Public Class CalculateLengthToolTests
    Inherits AttributeToolRun

    <Fact>
    Public Sub Execute_WritesEachPolylinesLengthIntoANewFieldOfTheInputShapefile()
        ' The first line is a 3-4-5 triangle's hypotenuse, length 5; the second runs 2 up then 5
        ' across, length 7.
        Dim input = MakeShapefile("roads", Factory.CreateLineString({New Coordinate(0, 0), New Coordinate(3, 4)}),
                                  Factory.CreateLineString({New Coordinate(0, 0), New Coordinate(0, 2), New Coordinate(5, 2)}))

        ' Parameters 1 and 2 keep the tool's own values; LEN names the new field.
        Dim result = Run(New RaldeLia.LORBEVANCalculateLength, {input, Nothing, Nothing, "LEN"})

        Assert.Empty(Errors(result.Validate))
        Assert.Empty(Errors(result.Execute))
        Assert.Equal({5.0, 7.0}, Shapefile.ReadAllFeatures(input).Select(Function(f) CDbl(f.Attributes("LEN"))))
    End Sub
End Class
End Namespace
