' Working replacement for the core component etgw_100_92: what the feature-by-feature operations of
' ETGW_Core (Generalize.vb, ZM.vb, Smooth.vb, ...) share: writing a new shapefile that holds one feature
' for each input feature, with the input's attribute fields and values and the shape the operation
' makes of the input's shape.
Imports System.IO
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports Nts = NetTopologySuite.Geometries

Namespace etgw_100_92
    Partial Public Class ETGW_Core
        ''' <summary>The shape field's geometry definition of a feature class.</summary>
        Private Shared Function ShapeDef(ByVal fc As IFeatureClass) As IGeometryDef
            Return fc.Fields.Field(fc.Fields.FindField(fc.ShapeFieldName)).GeometryDef
        End Function

        ''' <summary>A field that an output adds to the input's: its name, type and value for a source feature.</summary>
        Private Class AddedField
            Public Name As String
            Public Type As esriFieldType
            Public ValueOf As Func(Of IFeature, Object)
        End Class

        ''' <summary>An integer field of this name holding the source feature's object id.</summary>
        Private Shared Function SourceId(ByVal input As IFeatureClass, ByVal name As String) As AddedField
            Dim oid = Enumerable.Range(0, input.Fields.FieldCount).First(Function(i) input.Fields.Field(i).Type = esriFieldType.esriFieldTypeOID)
            Return New AddedField With {.Name = name, .Type = esriFieldType.esriFieldTypeInteger, .ValueOf = Function(f) f.Value(oid)}
        End Function

        ''' <summary>
        ''' Writes a new shapefile at outPath with the input's fields and the added ones (if any), its
        ''' shapes of shapeType with Z and M values as hasZ and hasM say. For each input feature in
        ''' order, reshape gives the shapes to write (each one an output feature with the input
        ''' feature's attributes and the added fields' values; none: the feature is left out).
        ''' Features without a shape are left out. Returns the new feature class.
        ''' </summary>
        Private Shared Function WriteReshaped(ByVal input As IFeatureClass, ByVal outPath As String, ByVal shapeType As esriGeometryType, ByVal hasZ As Boolean, ByVal hasM As Boolean, ByVal added As IEnumerable(Of AddedField), ByVal reshape As Func(Of IFeature, IEnumerable(Of Nts.Geometry))) As IFeatureClass
            added = If(added, {})
            Dim fields As New Fields
            For i = 0 To input.Fields.FieldCount - 1
                Dim field = input.Fields.Field(i)
                If field.Type = esriFieldType.esriFieldTypeGeometry Then
                    Dim def As New GeometryDef
                    def.GeometryType_2 = shapeType
                    def.SpatialReference_2 = CType(input, IGeoDataset).SpatialReference
                    def.HasZ_2 = hasZ
                    def.HasM_2 = hasM
                    Dim shapeField As New Field
                    shapeField.Name_2 = field.Name
                    shapeField.Type_2 = esriFieldType.esriFieldTypeGeometry
                    shapeField.GeometryDef_2 = def
                    field = shapeField
                End If
                fields.AddField(field)
            Next
            For Each extra In added.Where(Function(a) fields.FindField(a.Name) < 0)
                Dim field As New Field
                field.Name_2 = extra.Name
                field.Type_2 = extra.Type
                fields.AddField(field)
            Next

            Dim workspace As IFeatureWorkspace = New ShapefileWorkspaceFactory().OpenFromFile(Path.GetDirectoryName(Path.GetFullPath(outPath)), 0)
            Dim output = workspace.CreateFeatureClass(Path.GetFileName(outPath), fields, Nothing, Nothing, esriFeatureType.esriFTSimple, "Shape", "")
            Dim inserter = output.Insert(True)
            For Each feature In FeaturesOf(input)
                For Each shape In reshape(feature)
                    Dim made = output.CreateFeatureBuffer()
                    made.Shape = GeometryBase.FromNts(shape)
                    For i = 0 To input.Fields.FieldCount - 1
                        If Not input.Fields.Field(i).Editable Then Continue For
                        made.Value(output.Fields.FindField(input.Fields.Field(i).Name)) = feature.Value(i)
                    Next
                    For Each extra In added
                        made.Value(output.Fields.FindField(extra.Name)) = extra.ValueOf(feature)
                    Next
                    inserter.InsertFeature(made)
                Next
            Next
            inserter.Flush()
            Return output
        End Function

        ''' <summary>The NetTopologySuite geometry of a feature's shape.</summary>
        Friend Shared Function ShapeOf(ByVal feature As IFeature) As Nts.Geometry
            Return DirectCast(feature.Shape, GeometryBase).Nts
        End Function

        ''' <summary>The features of a class that have a shape, in order.</summary>
        Friend Shared Function FeaturesOf(ByVal fc As IFeatureClass) As List(Of IFeature)
            Dim result As New List(Of IFeature)
            Dim cursor = fc.Search(Nothing, False)
            Dim feature = cursor.NextFeature()
            While feature IsNot Nothing
                If feature.Shape IsNot Nothing Then result.Add(feature)
                feature = cursor.NextFeature()
            End While
            Return result
        End Function

        ''' <summary>The lines of a linear geometry: the line itself or each line of a multi-line.</summary>
        Private Shared Function LinesOf(ByVal geometry As Nts.Geometry) As IEnumerable(Of Nts.LineString)
            Return Enumerable.Range(0, geometry.NumGeometries).Select(Function(i) DirectCast(geometry.GetGeometryN(i), Nts.LineString))
        End Function

        ''' <summary>A line or multi-line, as the input was, of these lines.</summary>
        Private Shared Function LinearOf(ByVal input As Nts.Geometry, ByVal lines As IEnumerable(Of Nts.LineString)) As Nts.Geometry
            Dim all = lines.ToArray()
            If all.Length = 1 AndAlso TypeOf input Is Nts.LineString Then Return all(0)
            Return input.Factory.CreateMultiLineString(all)
        End Function
    End Class
End Namespace
