Imports NetTopologySuite.Geometries
Imports NetTopologySuite.IO.Esri

Namespace AttributeToolTests
Public Class RenameFieldToolTests
    Inherits AttributeToolRun

    <Fact>
    Public Sub Execute_RenamesTheFieldOfTheInputShapefileAndKeepsItsValues()
        Dim input = MakeShapefile("towns", Factory.CreatePoint(New Coordinate(0, 0)), Factory.CreatePoint(New Coordinate(1, 1)))

        ' Only the field's name changes; f0 and f1 must read back under TITLE and NAME must be
        ' gone.
        Dim result = Run(New RaldeLia.LORBEVANRenameField, {input, "NAME", "TITLE"})

        Assert.Empty(Errors(result.Validate))
        Assert.Empty(Errors(result.Execute))
        Dim written = Shapefile.ReadAllFeatures(input)
        Assert.Equal({"f0", "f1"}, written.Select(Function(f) CStr(f.Attributes("TITLE"))))
        Assert.DoesNotContain("NAME", written(0).Attributes.GetNames())
    End Sub

    <Fact>
    Public Sub ValidateAndExecute_ReportANewNameThatIsTakenAndLeaveTheShapefile()
        Dim input = MakeShapefile("towns", Factory.CreatePoint(New Coordinate(0, 0)))
        Dim before = File.ReadAllBytes(Path.ChangeExtension(input, ".dbf"))

        ' The new name differs from NAME only in case, and the tool counts it as taken: Validate
        ' flags parameter 2, Execute reports one error, and the .dbf bytes stay the same.
        Dim result = Run(New RaldeLia.LORBEVANRenameField, {input, "NAME", "name"})

        Assert.True(result.Validate.GetMessage(2).IsError)
        Assert.Single(Errors(result.Execute))
        Assert.Equal(before, File.ReadAllBytes(Path.ChangeExtension(input, ".dbf")))
    End Sub
End Class
End Namespace
