Imports NetTopologySuite.IO.Esri

Namespace AttributeToolTests
Public Class CalculateAreaToolTests
    Inherits AttributeToolRun

    <Fact>
    Public Sub Execute_WritesEachPolygonsAreaIntoANewFieldOfTheInputShapefile()
        ' A 4 by 4 square with a 1 by 1 hole, so its area is 16 - 1 = 15; the plain 3 by 3 square
        ' gives 9.
        Dim holed = Factory.CreatePolygon(Square(10, 0, 4).Shell, {Square(11, 1, 1).Shell})
        Dim input = MakeShapefile("parcels", Square(0, 0, 3), holed)

        ' Parameters 1 and 2 are left as the tool sets them; AREA names the field at index 3.
        Dim result = Run(New RaldeLia.LORBEVANCalculateArea, {input, Nothing, Nothing, "AREA"})

        Assert.Empty(Errors(result.Validate))
        Assert.Empty(Errors(result.Execute))
        Dim written = Shapefile.ReadAllFeatures(input)
        Assert.Equal({9.0, 15.0}, written.Select(Function(f) CDbl(f.Attributes("AREA"))))
        ' NAME keeps its values in order, so the area is added beside the existing attributes.
        Assert.Equal({"f0", "f1"}, written.Select(Function(f) CStr(f.Attributes("NAME"))))
    End Sub

    <Fact>
    Public Sub ValidateAndExecute_ReportATextFieldAndLeaveTheShapefile()
        Dim input = MakeShapefile("parcels", Square(0, 0, 3))
        Dim before = File.ReadAllBytes(Path.ChangeExtension(input, ".dbf"))

        Dim result = Run(New RaldeLia.LORBEVANCalculateArea, {input, Nothing, Nothing, "NAME"})

        ' NAME is a text field, so Validate flags parameter 3 and Execute reports one error
        ' without touching the .dbf.
        Assert.True(result.Validate.GetMessage(3).IsError)
        Assert.Single(Errors(result.Execute))
        Assert.Equal(before, File.ReadAllBytes(Path.ChangeExtension(input, ".dbf")))
    End Sub
End Class
End Namespace
