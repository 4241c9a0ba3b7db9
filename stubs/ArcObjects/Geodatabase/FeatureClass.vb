' Stand-in for the host's ESRI.ArcGIS.Geodatabase feature classes: IFeatureClass with IGeoDataset,
' IFeature, IFeatureCursor and IQueryFilter. A feature class keeps its fields and its features in
' memory; one that belongs to a workspace has the workspace write it out when a feature is stored.
Imports ESRI.ArcGIS.Geometry

Namespace ESRI.ArcGIS.Geodatabase
    Public Interface IFeatureClass
        ReadOnly Property ShapeType() As esriGeometryType
        ReadOnly Property ShapeFieldName() As String
        ReadOnly Property Fields() As IFields
        Function Search(ByVal filter As IQueryFilter, ByVal recycling As Boolean) As IFeatureCursor
        Function CreateFeature() As IFeature
    End Interface

    Public Interface IGeoDataset
        ReadOnly Property SpatialReference() As ISpatialReference
    End Interface

    Public Interface IFeature
        Property Shape() As IGeometry
        Sub Store()
    End Interface

    Public Interface IFeatureCursor
        Function NextFeature() As IFeature
    End Interface

    ''' <summary>A filter on the features of a class; an empty one passes every feature.</summary>
    Public Interface IQueryFilter
    End Interface

    Public Class FeatureClass
        Implements IFeatureClass, IGeoDataset

        Private ReadOnly m_fields As IFields
        Private ReadOnly m_store As Action(Of FeatureClass)

        ''' <summary>A feature class with these fields; store (if any) writes it out.</summary>
        Friend Sub New(ByVal fields As IFields, ByVal store As Action(Of FeatureClass))
            m_fields = fields
            m_store = store
        End Sub

        Friend ReadOnly Property Features() As New List(Of Feature)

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

        Public Function Search(ByVal filter As IQueryFilter, ByVal recycling As Boolean) As IFeatureCursor Implements IFeatureClass.Search
            Return New FeatureCursor(Features.ToList())
        End Function

        Public Function CreateFeature() As IFeature Implements IFeatureClass.CreateFeature
            Return New Feature(Me)
        End Function

        ''' <summary>Keeps a stored feature and has the workspace write the class out.</summary>
        Friend Sub StoreFeature(ByVal feature As Feature)
            If Not Features.Contains(feature) Then Features.Add(feature)
            If m_store IsNot Nothing Then m_store(Me)
        End Sub
    End Class

    Public Class Feature
        Implements IFeature

        Private ReadOnly m_class As FeatureClass

        Friend Sub New(ByVal owner As FeatureClass)
            m_class = owner
            Values = New Object(owner.Fields.FieldCount - 1) {}
        End Sub

        ''' <summary>The value of each field of the class, by field index (DBNull where empty).</summary>
        Friend ReadOnly Property Values() As Object()

        Public Property Shape() As IGeometry Implements IFeature.Shape

        Public Sub Store() Implements IFeature.Store
            m_class.StoreFeature(Me)
        End Sub
    End Class

    Friend Class FeatureCursor
        Implements IFeatureCursor

        Private ReadOnly m_features As List(Of Feature)
        Private m_next As Integer

        Public Sub New(ByVal features As List(Of Feature))
            m_features = features
        End Sub

        Public Function NextFeature() As IFeature Implements IFeatureCursor.NextFeature
            If m_next >= m_features.Count Then Return Nothing
            m_next += 1
            Return m_features(m_next - 1)
        End Function
    End Class
End Namespace
