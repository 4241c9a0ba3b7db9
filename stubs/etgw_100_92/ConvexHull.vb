' Working replacement for the core component etgw_100_92: ETGW_Core.ConvexHull, the convex hull of a
' feature class, computed with NetTopologySuite and written as a polygon shapefile.
Imports System.IO
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports Nts = NetTopologySuite.Geometries

Namespace etgw_100_92
    Partial Public Class ETGW_Core
        ''' <summary>
        ''' Writes the convex hull of all the features of a point, polyline or polygon class as the
        ''' one feature of a new polygon shapefile at outPath, with the input's attribute fields
        ''' (left empty: the hull stands for no single input feature). name is set to the output's
        ''' name. Returns the new feature class, or Nothing when there is no input, the features do not
        ''' span an area, or the output cannot be written.
        ''' </summary>
        Public Function ConvexHull(ByVal inputFeatureClass As IFeatureClass, ByVal outPath As String, ByRef name As String) As IFeatureClass
            name = Path.GetFileNameWithoutExtension(outPath)
            If inputFeatureClass Is Nothing Then Return Nothing
            Try
                Dim shapes As New List(Of Nts.Geometry)
                Dim cursor = inputFeatureClass.Search(Nothing, False)
                Dim feature = cursor.NextFeature()
                While feature IsNot Nothing
                    If feature.Shape IsNot Nothing Then shapes.Add(DirectCast(feature.Shape, GeometryBase).Nts)
                    feature = cursor.NextFeature()
                End While
                Dim hull = New Nts.GeometryFactory().BuildGeometry(shapes).ConvexHull()
                If Not TypeOf hull Is Nts.Polygon Then Return Nothing

                Dim workspace As IFeatureWorkspace = New ShapefileWorkspaceFactory().OpenFromFile(Path.GetDirectoryName(Path.GetFullPath(outPath)), 0)
                Dim output = workspace.CreateFeatureClass(Path.GetFileName(outPath), PolygonFields(inputFeatureClass), Nothing, Nothing, esriFeatureType.esriFTSimple, "Shape", "")
                Dim hullFeature = output.CreateFeature()
                hullFeature.Shape = GeometryBase.FromNts(hull)
                hullFeature.Store()
                Return output
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        ''' <summary>The fields of a class with its shape field made a polygon field.</summary>
        Private Shared Function PolygonFields(ByVal fc As IFeatureClass) As IFields
            Dim result As New Fields
            For i = 0 To fc.Fields.FieldCount - 1
                Dim field = fc.Fields.Field(i)
                If field.Type = esriFieldType.esriFieldTypeGeometry Then
                    Dim def As New GeometryDef
                    def.GeometryType_2 = esriGeometryType.esriGeometryPolygon
                    def.SpatialReference_2 = CType(fc, IGeoDataset).SpatialReference
                    Dim shapeField As New Field
                    shapeField.Name_2 = field.Name
                    shapeField.Type_2 = esriFieldType.esriFieldTypeGeometry
                    shapeField.GeometryDef_2 = def
                    field = shapeField
                End If
                result.AddField(field)
            Next
            Return result
        End Function
    End Class
End Namespace
