' Stand-in for the host's ESRI.ArcGIS.Geodatabase feature classes: IFeatureClass with IGeoDataset,
' IFeature, IFeatureCursor and IQueryFilter (a search applies a QueryFilter's where clause). A feature class keeps its fields and its features in
' memory; one that belongs to a workspace has the workspace write it out when a feature is stored
' or its fields change (IClassSchemaEdit), or, for features inserted through an insert cursor
' (Insert, InsertFeature), once when the cursor is flushed.
Imports ESRI.ArcGIS.Geometry

Namespace ESRI.ArcGIS.Geodatabase
    Public Interface IFeatureClass
        ReadOnly Property ShapeType() As esriGeometryType
        ReadOnly Property ShapeFieldName() As String
        ReadOnly Property Fields() As IFields
        Function Search(ByVal filter As IQueryFilter, ByVal recycling As Boolean) As IFeatureCursor
        Function CreateFeature() As IFeature
        Function FindField(ByVal name As String) As Integer
        Sub AddField(ByVal field As IField)
        Function CreateFeatureBuffer() As IFeatureBuffer
        Function Insert(ByVal useBuffering As Boolean) As IFeatureCursor
        Function FeatureCount(ByVal filter As IQueryFilter) As Integer
        ReadOnly Property AliasName() As String
    End Interface

    Public Interface IGeoDataset
        ReadOnly Property SpatialReference() As ISpatialReference
        ReadOnly Property Extent() As IEnvelope
    End Interface

    Public Interface IFeature
        Property Shape() As IGeometry
        Property Value(ByVal index As Integer) As Object
        Sub Store()
    End Interface

    Public Interface IFeatureCursor
        Function NextFeature() As IFeature
        Function InsertFeature(ByVal buffer As IFeatureBuffer) As Object
        Sub Flush()
    End Interface

    ''' <summary>A filter on the features of a class; an empty one passes every feature.</summary>
    Public Interface IQueryFilter
        Property WhereClause() As String
    End Interface

    Public Class FeatureClass
        Implements IFeatureClass, IGeoDataset, IClassSchemaEdit, IDataset

        Private ReadOnly m_fields As IFields
        Private ReadOnly m_store As Action(Of FeatureClass)

        ''' <summary>A feature class with these fields; store (if any) writes it out.</summary>
        Friend Sub New(ByVal fields As IFields, ByVal store As Action(Of FeatureClass))
            m_fields = fields
            m_store = store
        End Sub

        Friend ReadOnly Property Features() As New List(Of Feature)
        Friend Property DatasetName() As String = ""
        Friend Property DatasetWorkspace() As IWorkspace

        Public ReadOnly Property Name() As String Implements IDataset.Name
            Get
                Return DatasetName
            End Get
        End Property

        Public ReadOnly Property Workspace() As IWorkspace Implements IDataset.Workspace
            Get
                Return DatasetWorkspace
            End Get
        End Property

        Public ReadOnly Property Fields() As IFields Implements IFeatureClass.Fields
            Get
                Return m_fields
            End Get
        End Property

        Private ReadOnly Property ShapeField() As IField
            Get
                For i = 0 To m_fields.FieldCount - 1
                    If m_fields.Field(i).Type = esriFieldType.esriFieldTypeGeometry Then Return m_fields.Field(i)
                Next
                Return Nothing
            End Get
        End Property

        Public ReadOnly Property ShapeFieldName() As String Implements IFeatureClass.ShapeFieldName
            Get
                Return ShapeField.Name
            End Get
        End Property

        Public ReadOnly Property ShapeType() As esriGeometryType Implements IFeatureClass.ShapeType
            Get
                Return ShapeField.GeometryDef.GeometryType
            End Get
        End Property

        Public ReadOnly Property SpatialReference() As ISpatialReference Implements IGeoDataset.SpatialReference
            Get
                Return ShapeField.GeometryDef.SpatialReference
            End Get
        End Property

        ''' <summary>The rectangle that holds the shapes of all the features (empty when none has a shape).</summary>
        Public ReadOnly Property Extent() As IEnvelope Implements IGeoDataset.Extent
            Get
                Dim box As New NetTopologySuite.Geometries.Envelope()
                For Each f In Features.Where(Function(x) x.Shape IsNot Nothing)
                    box.ExpandToInclude(DirectCast(f.Shape, GeometryBase).Nts.EnvelopeInternal)
                Next
                Return New Envelope(box)
            End Get
        End Property

        Public Function Search(ByVal filter As IQueryFilter, ByVal recycling As Boolean) As IFeatureCursor Implements IFeatureClass.Search
            If TypeOf filter Is QueryFilter Then Return New FeatureCursor(DirectCast(filter, QueryFilter).Filter(m_fields, Features))
            Return New FeatureCursor(Features.ToList())
        End Function

        Public Function CreateFeature() As IFeature Implements IFeatureClass.CreateFeature
            Return New Feature(Me)
        End Function

        Public Function CreateFeatureBuffer() As IFeatureBuffer Implements IFeatureClass.CreateFeatureBuffer
            Return New Feature(Me)
        End Function

        ''' <summary>A cursor that adds features to the class, written out when it is flushed.</summary>
        Public Function Insert(ByVal useBuffering As Boolean) As IFeatureCursor Implements IFeatureClass.Insert
            Return New FeatureCursor(Me)
        End Function

        ''' <summary>Keeps a copy of a buffer as a new feature; the workspace writes it out on Flush.</summary>
        Friend Function InsertFeature(ByVal buffer As Feature) As Integer
            Dim copy As New Feature(Me) With {.Shape = buffer.Shape, .Values = DirectCast(buffer.Values.Clone(), Object())}
            Features.Add(copy)
            Return Features.Count - 1
        End Function

        Friend Sub Flush()
            If m_store IsNot Nothing Then m_store(Me)
        End Sub

        ''' <summary>The number of features that the filter passes (all of them where it is empty).</summary>
        Public Function FeatureCount(ByVal filter As IQueryFilter) As Integer Implements IFeatureClass.FeatureCount
            If TypeOf filter Is QueryFilter Then Return DirectCast(filter, QueryFilter).Filter(m_fields, Features).Count
            Return Features.Count
        End Function

        ''' <summary>The class's alias: its dataset name.</summary>
        Public ReadOnly Property AliasName() As String Implements IFeatureClass.AliasName
            Get
                Return DatasetName
            End Get
        End Property

        Public Function FindField(ByVal name As String) As Integer Implements IFeatureClass.FindField
            Return m_fields.FindField(name)
        End Function

        ''' <summary>Adds a field, empty (DBNull) in every feature, and has the workspace write the class out.</summary>
        Public Sub AddField(ByVal field As IField) Implements IFeatureClass.AddField
            If m_fields.FindField(field.Name) >= 0 Then Throw New ArgumentException("A field " & field.Name & " exists already")
            DirectCast(m_fields, IFieldsEdit).AddField(field)
            For Each feature In Features
                Dim values = feature.Values
                ReDim Preserve values(m_fields.FieldCount - 1)
                values(m_fields.FieldCount - 1) = DBNull.Value
                feature.Values = values
            Next
            If m_store IsNot Nothing Then m_store(Me)
        End Sub

        ''' <summary>Renames a field (other than the object id and shape) and has the workspace write the class out.</summary>
        Public Sub AlterFieldName(ByVal oldFieldName As String, ByVal newFieldName As String) Implements IClassSchemaEdit.AlterFieldName
            Dim index = m_fields.FindField(oldFieldName)
            If index < 0 Then Throw New ArgumentException("No field " & oldFieldName)
            If Not m_fields.Field(index).Editable Then Throw New ArgumentException("The field " & oldFieldName & " cannot be renamed")
            If String.IsNullOrEmpty(newFieldName) OrElse m_fields.FindField(newFieldName) >= 0 Then Throw New ArgumentException("A field " & newFieldName & " exists already or the name is empty")
            Dim field = DirectCast(m_fields.Field(index), IFieldEdit)
            field.Name = newFieldName
            Try
                If m_store IsNot Nothing Then m_store(Me)
            Catch
                field.Name = oldFieldName
                Throw
            End Try
        End Sub

        ''' <summary>Keeps a stored feature and has the workspace write the class out.</summary>
        Friend Sub StoreFeature(ByVal feature As Feature)
            If Not Features.Contains(feature) Then Features.Add(feature)
            If m_store IsNot Nothing Then m_store(Me)
        End Sub
    End Class

    Public Class Feature
        Implements IFeature, IFeatureBuffer

        Private ReadOnly m_class As FeatureClass

        Friend Sub New(ByVal owner As FeatureClass)
            m_class = owner
            Values = New Object(owner.Fields.FieldCount - 1) {}
        End Sub

        ''' <summary>The value of each field of the class, by field index (DBNull where empty).</summary>
        Friend Property Values() As Object()

        Public Property Shape() As IGeometry Implements IFeature.Shape, IFeatureBuffer.Shape

        ''' <summary>The value of the field at an index of the class's fields.</summary>
        Public Property Value(ByVal index As Integer) As Object Implements IFeature.Value, IFeatureBuffer.Value
            Get
                Return Values(index)
            End Get
            Set(ByVal v As Object)
                Values(index) = v
            End Set
        End Property

        Public Sub Store() Implements IFeature.Store
            m_class.StoreFeature(Me)
        End Sub
    End Class

    Friend Class FeatureCursor
        Implements IFeatureCursor

        Private ReadOnly m_features As List(Of Feature)
        Private ReadOnly m_insertInto As FeatureClass
        Private m_next As Integer

        ''' <summary>A search cursor over these features.</summary>
        Public Sub New(ByVal features As List(Of Feature))
            m_features = features
        End Sub

        ''' <summary>An insert cursor of the class.</summary>
        Public Sub New(ByVal owner As FeatureClass)
            m_features = New List(Of Feature)
            m_insertInto = owner
        End Sub

        ''' <summary>Inserts a copy of the buffer as a new feature; returns its object id.</summary>
        Public Function InsertFeature(ByVal buffer As IFeatureBuffer) As Object Implements IFeatureCursor.InsertFeature
            If m_insertInto Is Nothing Then Throw New InvalidOperationException("A search cursor inserts no features")
            Return m_insertInto.InsertFeature(DirectCast(buffer, Feature))
        End Function

        Public Sub Flush() Implements IFeatureCursor.Flush
            If m_insertInto IsNot Nothing Then m_insertInto.Flush()
        End Sub

        Public Function NextFeature() As IFeature Implements IFeatureCursor.NextFeature
            If m_next >= m_features.Count Then Return Nothing
            m_next += 1
            Return m_features(m_next - 1)
        End Function
    End Class
End Namespace
