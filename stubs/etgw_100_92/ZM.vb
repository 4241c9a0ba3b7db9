' Working replacement for the core component etgw_100_92: the Z and M family of ETGW_Core: DropZM (any
' shapes made plain x,y shapes) and PointZMToPoint (points made plain, their Z and M values kept as
' attributes), each written as a new shapefile with the input's attributes.
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports NetTopologySuite.Geometries.Utilities
Imports Nts = NetTopologySuite.Geometries

Namespace etgw_100_92
    Partial Public Class ETGW_Core
        ''' <summary>
        ''' Writes the features of a class to outPath with the same kind of shapes, without Z and M
        ''' values. Returns the new class, or Nothing with the reason in errorText.
        ''' </summary>
        Public Function DropZM(ByVal inputFeatureClass As IFeatureClass, ByVal outPath As String, ByRef errorText As String) As IFeatureClass
            Try
                Return WriteReshaped(inputFeatureClass, outPath, inputFeatureClass.ShapeType, False, False, Nothing, Function(f) {Flat(ShapeOf(f))})
            Catch ex As Exception
                errorText = ex.Message
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Writes the points of a point class to outPath as plain x,y points, each with the double
        ''' fields Z and M holding the point's Z and M values (empty where it has none). Returns the new
        ''' class, or Nothing with the reason in errorText.
        ''' </summary>
        Public Function PointZMToPoint(ByVal inputFeatureClass As IFeatureClass, ByVal outPath As String, ByRef errorText As String) As IFeatureClass
            Try
                Return WriteReshaped(inputFeatureClass, outPath, esriGeometryType.esriGeometryPoint, False, False,
                    {New AddedField With {.Name = "Z", .Type = esriFieldType.esriFieldTypeDouble, .ValueOf = Function(f) Measure(ShapeOf(f).Coordinate.Z)},
                     New AddedField With {.Name = "M", .Type = esriFieldType.esriFieldTypeDouble, .ValueOf = Function(f) Measure(ShapeOf(f).Coordinate.M)}},
                    Function(f) {Flat(ShapeOf(f))})
            Catch ex As Exception
                errorText = ex.Message
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' A Z or M value as a field holds it: empty where there is none (NaN, or the shapefile's
        ''' no-data value, any below -1e38).
        ''' </summary>
        Private Shared Function Measure(ByVal value As Double) As Object
            Return If(Double.IsNaN(value) OrElse value < -1.0E+38, CObj(DBNull.Value), value)
        End Function

        ''' <summary>The geometry with x,y coordinates only.</summary>
        Private Shared Function Flat(ByVal shape As Nts.Geometry) As Nts.Geometry
            Dim factory As New Nts.GeometryFactory(shape.PrecisionModel, shape.SRID)
            Return New GeometryEditor(factory).Edit(shape, New GeometryEditor.CoordinateSequenceOperation(
                Function(sequence, g) factory.CoordinateSequenceFactory.Create(sequence.ToCoordinateArray().Select(Function(c) New Nts.Coordinate(c.X, c.Y)).ToArray())))
        End Function
    End Class
End Namespace
