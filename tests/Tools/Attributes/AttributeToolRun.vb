Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geoprocessing
Imports NetTopologySuite.Geometries
Imports NetTopologySuite.IO.Esri
Imports Nts = NetTopologySuite.Features

Namespace AttributeToolTests
' A folder of shapefiles for one test, and a tool run as the host runs it.
Public MustInherit Class AttributeToolRun
    Implements IDisposable

    Protected ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "attributes_" & Guid.NewGuid().ToString("N"))
    Protected Shared ReadOnly Factory As New GeometryFactory

    Protected Sub New()
        Directory.CreateDirectory(Folder)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(Folder, True)
    End Sub

    ' Writes a shapefile of the geometries, each with a NAME attribute "f0", "f1", ..., and returns its path.
    Protected Function MakeShapefile(ByVal name As String, ByVal ParamArray geometries As Geometry()) As String
        Dim file = Path.Combine(Folder, name & ".shp")
        Shapefile.WriteAllFeatures(geometries.Select(Function(g, i) New Nts.Feature(g, New Nts.AttributesTable From {{"NAME", "f" & i}})), file)
        Return file
    End Function

    Protected Shared Function Square(ByVal x As Double, ByVal y As Double, ByVal side As Double) As Polygon
        Return Factory.CreatePolygon({New Coordinate(x, y), New Coordinate(x, y + side), New Coordinate(x + side, y + side), New Coordinate(x + side, y), New Coordinate(x, y)})
    End Function

    ' Runs the tool as the host does: its parameters given these texts (Nothing leaves one as it
    ' is), Validate, then Execute. Returns Validate's and Execute's messages.
    Protected Shared Function Run(ByVal tool As IGPFunction, ByVal values As String(), Optional ByVal overwrite As Boolean = False) As (Validate As IGPMessages, Execute As IGPMessages)
        Dim params = tool.ParameterInfo
        For i = 0 To values.Length - 1
            If values(i) IsNot Nothing Then DirectCast(params.Element(i), IGPParameter).Value.SetAsText(values(i))
        Next
        Dim env As New GPEnvironmentManager With {.OverwriteOutput = overwrite}
        Dim validation = tool.Validate(params, True, env)
        Dim messages As New GPMessages
        tool.Execute(params, Nothing, env, messages)
        Return (validation, messages)
    End Function

    Protected Shared Function Errors(ByVal messages As IGPMessages) As String()
        Return Enumerable.Range(0, messages.Count).Select(Function(i) messages.GetMessage(i)).Where(Function(m) m.IsError).Select(Function(m) m.Description).ToArray()
    End Function
End Class
End Namespace
