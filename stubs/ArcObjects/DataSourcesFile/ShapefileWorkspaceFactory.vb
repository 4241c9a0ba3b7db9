' Stand-in for the host's ESRI.ArcGIS.DataSourcesFile.ShapefileWorkspaceFactory and its shapefile
' workspace: a folder of shapefiles. A feature class opened from it is read into memory from its
' .shp/.dbf/.prj (NetTopologySuite.IO.Esri.Shapefile); one created in it is written out; either is
' written again each time a feature is stored or its fields change. Shapes with Z values and M values are read and written with the
' shapefile's Z and M shape types.
Imports System.IO
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.esriSystem
Imports NetTopologySuite.IO.Esri
Imports NetTopologySuite.IO.Esri.Dbf
Imports NetTopologySuite.IO.Esri.Dbf.Fields
Imports NetTopologySuite.IO.Esri.Shapefiles.Writers

Namespace ESRI.ArcGIS.DataSourcesFile
    Public Class ShapefileWorkspaceFactory
        Implements IWorkspaceFactory

        ''' <summary>The workspace of a folder that exists.</summary>
        Public Function OpenFromFile(ByVal fileName As String, ByVal hWnd As Integer) As IWorkspace Implements IWorkspaceFactory.OpenFromFile
            If Not Directory.Exists(fileName) Then Throw New DirectoryNotFoundException(fileName)
            Return New ShapefileWorkspace(fileName)
        End Function
    End Class

    Friend Class ShapefileWorkspace
        Implements IWorkspace, IFeatureWorkspace

        Private ReadOnly m_folder As String

        Public Sub New(ByVal folder As String)
            m_folder = folder
        End Sub

        Public ReadOnly Property PathName() As String Implements IWorkspace.PathName
            Get
                Return m_folder
            End Get
        End Property

        ''' <summary>The path of a shapefile: the text with ".shp" added when it has no extension.</summary>
        Public Shared Function ShapefilePath(ByVal text As String) As String
            Return If(Path.HasExtension(text), text, text & ".shp")
        End Function

        Public Shared Function Exists(ByVal text As String) As Boolean
            Return File.Exists(ShapefilePath(text))
        End Function

        ''' <summary>Deletes the files of a shapefile (the .shp and its side files).</summary>
        Public Shared Sub Delete(ByVal text As String)
            Dim shp = ShapefilePath(text)
            Dim baseName = Path.GetFileNameWithoutExtension(shp)
            For Each f In Directory.GetFiles(Path.GetDirectoryName(Path.GetFullPath(shp)), baseName & ".*")
                If String.Equals(Path.GetFileNameWithoutExtension(f), baseName, StringComparison.OrdinalIgnoreCase) Then File.Delete(f)
            Next
        End Sub

        ''' <summary>The feature class that a shapefile path names.</summary>
        Public Shared Function Open(ByVal text As String) As IFeatureClass
            Dim shp = ShapefilePath(text)
            Return New ShapefileWorkspace(Path.GetDirectoryName(Path.GetFullPath(shp))).OpenFeatureClass(Path.GetFileName(shp))
        End Function

        Public Function OpenFeatureClass(ByVal name As String) As IFeatureClass Implements IFeatureWorkspace.OpenFeatureClass
            Dim shp = ShapefilePath(Path.Combine(m_folder, name))
            Using reader = Shapefile.OpenRead(shp)
                Dim fields As New Fields
                fields.AddField(NewField("FID", esriFieldType.esriFieldTypeOID, 4, 0))
                Dim shapeField = NewField("Shape", esriFieldType.esriFieldTypeGeometry, 0, 0)
                Dim def As New GeometryDef
                def.GeometryType_2 = GeometryTypeOf(reader.ShapeType)
                def.HasZ_2 = reader.ShapeType.HasZ()
                def.HasM_2 = reader.ShapeType.HasM()
                ' A shapefile without a .prj leaves the spatial reference unset here, so
                ' SpatialReference gives Nothing. ArcObjects gives such a class an unknown
                ' coordinate system object instead.
                If Not String.IsNullOrEmpty(reader.Projection) Then def.SpatialReference_2 = SpatialReference.FromWkt(reader.Projection)
                shapeField.GeometryDef_2 = def
                fields.AddField(shapeField)
                For i = 0 To reader.Fields.Count - 1
                    fields.AddField(FieldOf(reader.Fields(i)))
                Next
                Dim result As New FeatureClass(fields, Sub(fc) Write(fc, shp)) With {.DatasetName = Path.GetFileNameWithoutExtension(shp), .DatasetWorkspace = Me}
                Dim oid = 0
                While reader.Read()
                    Dim feature As New Feature(result)
                    feature.Values(0) = oid
                    If reader.Geometry IsNot Nothing AndAlso Not reader.Geometry.IsEmpty Then feature.Shape = GeometryBase.FromNts(reader.Geometry)
                    For i = 0 To reader.Fields.Count - 1
                        feature.Values(i + 2) = If(reader.Fields(i).Value, DBNull.Value)
                    Next
                    result.Features.Add(feature)
                    oid += 1
                End While
                Return result
            End Using
        End Function

        ''' <summary>
        ''' Only name and fields are used here, and the other arguments are ignored. ArcObjects
        ''' instead takes shapeFieldName as the name of the geometry field within fields and
        ''' featureType as the kind of feature to create.
        ''' </summary>
        Public Function CreateFeatureClass(ByVal name As String, ByVal fields As IFields, ByVal CLSID As UID, ByVal EXTCLSID As UID, ByVal featureType As esriFeatureType, ByVal shapeFieldName As String, ByVal configKeyword As String) As IFeatureClass Implements IFeatureWorkspace.CreateFeatureClass
            Dim shp = ShapefilePath(Path.Combine(m_folder, name))
            If File.Exists(shp) Then Throw New IOException(shp & " already exists")
            Dim result As New FeatureClass(fields, Sub(fc) Write(fc, shp)) With {.DatasetName = Path.GetFileNameWithoutExtension(shp), .DatasetWorkspace = Me}
            Write(result, shp)
            Return result
        End Function

        ''' <summary>Writes the features of a class to a shapefile: shape, attributes and .prj.</summary>
        Private Shared Sub Write(ByVal fc As FeatureClass, ByVal shp As String)
            Dim columns As New List(Of Integer)
            Dim dbfFields As New List(Of DbfField)
            For i = 0 To fc.Fields.FieldCount - 1
                Dim f = fc.Fields.Field(i)
                If f.Type = esriFieldType.esriFieldTypeOID OrElse f.Type = esriFieldType.esriFieldTypeGeometry Then Continue For
                columns.Add(i)
                dbfFields.Add(DbfFieldOf(f, DbfName(f.Name, dbfFields)))
            Next
            Dim def = fc.Fields.Field(fc.Fields.FindField(fc.ShapeFieldName)).GeometryDef
            Dim options As New ShapefileWriterOptions(ShapeTypeOf(fc.ShapeType, def.HasZ, def.HasM), dbfFields.ToArray())
            Dim sr = TryCast(fc.SpatialReference, SpatialReference)
            If sr IsNot Nothing Then options.Projection = sr.Wkt
            Using writer = Shapefile.OpenWrite(shp, options)
                For Each feature In fc.Features
                    writer.Geometry = If(feature.Shape Is Nothing, Nothing, DirectCast(feature.Shape, GeometryBase).Nts)
                    For c = 0 To columns.Count - 1
                        Dim v = feature.Values(columns(c))
                        writer.Fields(c).Value = If(v Is Nothing OrElse IsDBNull(v), Nothing, v)
                    Next
                    writer.Write()
                Next
            End Using
        End Sub

        Private Shared Function NewField(ByVal name As String, ByVal type As esriFieldType, ByVal length As Integer, ByVal scale As Integer) As Field
            Dim f As New Field
            f.Name_2 = name
            f.Type_2 = type
            f.Length_2 = length
            f.Precision_2 = If(type = esriFieldType.esriFieldTypeString, 0, length)
            f.Scale_2 = scale
            Return f
        End Function

        ' A dbf column as the host shows it: text, whole numbers up to 9 digits, other numbers, dates.
        Friend Shared Function FieldOf(ByVal column As DbfField) As Field
            Select Case column.FieldType
                Case DbfType.Character, DbfType.Logical
                    Return NewField(column.Name, esriFieldType.esriFieldTypeString, column.Length, 0)
                Case DbfType.Date
                    Return NewField(column.Name, esriFieldType.esriFieldTypeDate, 8, 0)
                Case Else
                    If column.FieldType = DbfType.Numeric AndAlso column.NumericScale = 0 AndAlso column.Length <= 9 Then
                        Return NewField(column.Name, esriFieldType.esriFieldTypeInteger, column.Length, 0)
                    End If
                    Return NewField(column.Name, esriFieldType.esriFieldTypeDouble, column.Length, column.NumericScale)
            End Select
        End Function

        ' A field's name as a .dbf holds it: its first 10 letters, the end made a number (_1, _2, ...)
        ' where those letters name a column before it.
        Private Shared Function DbfName(ByVal fieldName As String, ByVal before As List(Of DbfField)) As String
            Dim name = Left(fieldName, 10)
            Dim n = 0
            While before.Any(Function(c) String.Equals(c.Name, name, StringComparison.OrdinalIgnoreCase))
                n += 1
                name = Left(fieldName, 10 - ("_" & n).Length) & "_" & n
            End While
            Return name
        End Function

        ' A dbf column of a field, under the name it has in the .dbf.
        Private Shared Function DbfFieldOf(ByVal f As IField, ByVal name As String) As DbfField
            Select Case f.Type
                Case esriFieldType.esriFieldTypeSmallInteger, esriFieldType.esriFieldTypeInteger
                    Return New DbfNumericInt32Field(name, If(f.Precision > 0, f.Precision, 9))
                Case esriFieldType.esriFieldTypeSingle, esriFieldType.esriFieldTypeDouble
                    Return If(f.Precision > 0, New DbfNumericDoubleField(name, f.Precision, f.Scale), New DbfNumericDoubleField(name))
                Case esriFieldType.esriFieldTypeDate
                    Return DbfField.Create(name, GetType(DateTime))
                Case Else
                    Return New DbfCharacterField(name, If(f.Length > 0, Math.Min(f.Length, 254), 50))
            End Select
        End Function

        Private Shared Function GeometryTypeOf(ByVal shapeType As ShapeType) As esriGeometryType
            If shapeType.IsPoint() Then Return esriGeometryType.esriGeometryPoint
            If shapeType.IsMultiPoint() Then Return esriGeometryType.esriGeometryMultipoint
            Select Case shapeType
                Case ShapeType.PolyLine, ShapeType.PolyLineM, ShapeType.PolyLineZM
                    Return esriGeometryType.esriGeometryPolyline
                Case ShapeType.Polygon, ShapeType.PolygonM, ShapeType.PolygonZM
                    Return esriGeometryType.esriGeometryPolygon
                Case ShapeType.MultiPatch
                    Return esriGeometryType.esriGeometryMultiPatch
            End Select
            Return esriGeometryType.esriGeometryNull
        End Function

        ' The shape type of a geometry type: with Z (and M) the Z type, with M only the M type.
        Private Shared Function ShapeTypeOf(ByVal geometryType As esriGeometryType, ByVal hasZ As Boolean, ByVal hasM As Boolean) As ShapeType
            Select Case geometryType
                Case esriGeometryType.esriGeometryPoint
                    Return If(hasZ, ShapeType.PointZM, If(hasM, ShapeType.PointM, ShapeType.Point))
                Case esriGeometryType.esriGeometryMultipoint
                    Return If(hasZ, ShapeType.MultiPointZM, If(hasM, ShapeType.MultiPointM, ShapeType.MultiPoint))
                Case esriGeometryType.esriGeometryPolyline
                    Return If(hasZ, ShapeType.PolyLineZM, If(hasM, ShapeType.PolyLineM, ShapeType.PolyLine))
                Case esriGeometryType.esriGeometryPolygon
                    Return If(hasZ, ShapeType.PolygonZM, If(hasM, ShapeType.PolygonM, ShapeType.Polygon))
            End Select
            ' A multipatch shapefile opens here (GeometryTypeOf maps it) but can never be written
            ' back, because every store or field change ends in this exception. ArcObjects
            ' shapefiles do hold multipatches.
            Throw New NotSupportedException("A shapefile holds no " & geometryType.ToString())
        End Function
    End Class
End Namespace
