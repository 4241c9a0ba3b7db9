' Working replacement for the core component etgw_100_92: VerticesZMToPoint of ETGW_Core, the vertices
' of any shapes (the points of a multipoint, the vertices of lines and rings) written as plain points
' that keep their Z and M values as attributes: the vertices as Z and M points (WriteReshaped), then
' made plain by PointZMToPoint (ZM.vb).
Imports System.IO
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports Nts = NetTopologySuite.Geometries

Namespace etgw_100_92
    Partial Public Class ETGW_Core
        ''' <summary>
        ''' Writes to outPath a plain point for each vertex of each shape of the class (a ring's closing
        ''' vertex once), with its feature's attributes and the double fields Z and M holding the
        ''' vertex's Z and M values (empty where it has none). Returns the new class, or Nothing with
        ''' the reason in errorText.
        ''' </summary>
        Public Function VerticesZMToPoint(ByVal inputFeatureClass As IFeatureClass, ByVal outPath As String, ByRef errorText As String) As IFeatureClass
            Dim folder = Path.Combine(Path.GetTempPath(), "vertices_" & Guid.NewGuid().ToString("N"))
            Directory.CreateDirectory(folder)
            Try
                Dim def = ShapeDef(inputFeatureClass)
                Dim vertices = WriteReshaped(inputFeatureClass, Path.Combine(folder, "vertices.shp"), esriGeometryType.esriGeometryPoint, def.HasZ, def.HasM, Nothing,
                    Function(f) VerticesOf(ShapeOf(f)).Select(Function(c) CType(ShapeOf(f).Factory.CreatePoint(c), Nts.Geometry)))
                Return PointZMToPoint(vertices, outPath, errorText)
            Catch ex As Exception
                errorText = ex.Message
                Return Nothing
            Finally
                Directory.Delete(folder, True)
            End Try
        End Function

        ''' <summary>The vertices of a shape, each ring's closing vertex left out.</summary>
        Private Shared Function VerticesOf(ByVal shape As Nts.Geometry) As IEnumerable(Of Nts.Coordinate)
            If TypeOf shape Is Nts.GeometryCollection Then Return Enumerable.Range(0, shape.NumGeometries).SelectMany(Function(i) VerticesOf(shape.GetGeometryN(i)))
            Dim polygon = TryCast(shape, Nts.Polygon)
            If polygon Is Nothing Then Return shape.Coordinates
            Return New Nts.LineString() {polygon.Shell}.Concat(polygon.Holes).SelectMany(Function(r) r.Coordinates.Take(r.NumPoints - 1))
        End Function
    End Class
End Namespace
