' Working replacement for the core component etgw_100_92: ETGW_Core's operations on the attributes
' of a feature class that the attribute tools call (RenameField, PolygonCharacteristicsSameFC,
' ExportToShapefile).
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

Namespace etgw_100_92
    Partial Public Class ETGW_Core
        ''' <summary>
        ''' Renames a field of a feature class, its values kept, and writes the class back to its
        ''' shapefile. False, with the reason in errorMessage, when the field does not exist, is the
        ''' object id or shape field, or the new name is empty, taken or not one a shapefile can hold.
        ''' </summary>
        Public Function RenameField(ByVal featureClass As IFeatureClass, ByVal oldName As String, ByVal newName As String, ByRef errorMessage As String) As Boolean
            Try
                CType(featureClass, IClassSchemaEdit).AlterFieldName(oldName, newName)
                Return True
            Catch ex As Exception
                errorMessage = ex.Message
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Adds to a polygon feature class (where missing) and fills, for each polygon, in its own
        ''' shapefile: Area_Hectare (area in hectares), Length_Kilometer (the greatest distance across
        ''' the polygon, between two of its vertices, in kilometers), Perimeter_Kilometer (length of all
        ''' its rings in kilometers) and Coordinates (the number of its vertices, each ring's closing
        ''' vertex counted), rounded to precision decimals. The coordinates' unit is the projected
        ''' coordinate system's linear unit (meters where the class has no coordinate system). False,
        ''' with the reason in errorMessage, for coordinates in degrees or a class that cannot be written.
        ''' </summary>
        Public Function PolygonCharacteristicsSameFC(ByVal featureClass As IFeatureClass, ByVal precision As Short, ByRef errorMessage As String) As Boolean
            Try
                Dim sr = CType(featureClass, IGeoDataset).SpatialReference
                If sr IsNot Nothing AndAlso Not TypeOf sr Is IProjectedCoordinateSystem Then
                    errorMessage = "The coordinates of " & sr.Name & " are not in a linear unit"
                    Return False
                End If
                Dim meters = If(sr Is Nothing, 1.0, CType(sr, IProjectedCoordinateSystem).CoordinateUnit.MetersPerUnit)
                Dim names = {"Area_Hectare", "Length_Kilometer", "Perimeter_Kilometer", "Coordinates"}
                For Each name In names
                    If featureClass.FindField(name) >= 0 Then Continue For
                    Dim field As IFieldEdit = New Field
                    field.Name = name
                    field.Type = esriFieldType.esriFieldTypeDouble
                    featureClass.AddField(field)
                Next
                Dim indexes = names.Select(Function(n) featureClass.FindField(n)).ToArray()
                Dim cursor = featureClass.Search(Nothing, False)
                Dim feature = cursor.NextFeature()
                While feature IsNot Nothing
                    If feature.Shape IsNot Nothing Then
                        Dim polygon = DirectCast(feature.Shape, GeometryBase).Nts
                        Dim values = {polygon.Area * meters * meters / 10000, GreatestDistance(polygon) * meters / 1000, polygon.Length * meters / 1000, polygon.NumPoints}
                        For i = 0 To values.Length - 1
                            feature.Value(indexes(i)) = Math.Round(values(i), precision)
                        Next
                        feature.Store()
                    End If
                    feature = cursor.NextFeature()
                End While
                Return True
            Catch ex As Exception
                errorMessage = ex.Message
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Writes every feature of a feature class, its shape and its attribute values, to a new
        ''' shapefile at outPath of the same shape type, fields and coordinate system. name is set to
        ''' the output's name. Returns the new feature class, or Nothing when there is no input or the
        ''' output cannot be written.
        ''' </summary>
        Public Function ExportToShapefile(ByVal featureClass As IFeatureClass, ByVal outPath As String, ByRef name As String) As IFeatureClass
            name = IO.Path.GetFileNameWithoutExtension(outPath)
            If featureClass Is Nothing Then Return Nothing
            Try
                Dim fields = DirectCast(DirectCast(featureClass.Fields, ESRI.ArcGIS.esriSystem.IClone).Clone(), IFields)
                Dim workspace As IFeatureWorkspace = New ESRI.ArcGIS.DataSourcesFile.ShapefileWorkspaceFactory().OpenFromFile(IO.Path.GetDirectoryName(IO.Path.GetFullPath(outPath)), 0)
                Dim output = workspace.CreateFeatureClass(IO.Path.GetFileName(outPath), fields, Nothing, Nothing, esriFeatureType.esriFTSimple, featureClass.ShapeFieldName, "")
                Dim cursor = featureClass.Search(Nothing, False)
                Dim feature = cursor.NextFeature()
                While feature IsNot Nothing
                    Dim copy = output.CreateFeature()
                    copy.Shape = feature.Shape
                    For i = 0 To fields.FieldCount - 1
                        If fields.Field(i).Editable Then copy.Value(i) = feature.Value(i)
                    Next
                    copy.Store()
                    feature = cursor.NextFeature()
                End While
                Return output
            Catch
                Return Nothing
            End Try
        End Function

        ''' <summary>The greatest distance between two vertices of a geometry (they lie on its convex hull).</summary>
        Private Shared Function GreatestDistance(ByVal geometry As NetTopologySuite.Geometries.Geometry) As Double
            Dim points = geometry.ConvexHull().Coordinates
            Dim greatest = 0.0
            For i = 0 To points.Length - 1
                For j = i + 1 To points.Length - 1
                    greatest = Math.Max(greatest, points(i).Distance(points(j)))
                Next
            Next
            Return greatest
        End Function
    End Class
End Namespace
