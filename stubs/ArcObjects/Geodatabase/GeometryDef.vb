' Stand-in for the host's ESRI.ArcGIS.Geodatabase.IGeometryDef, IGeometryDefEdit and the class
' GeometryDef (GeometryDefClass): the geometry type and spatial reference of a shape field, and
' whether its shapes carry Z values and M values.
Imports ESRI.ArcGIS.Geometry

Namespace ESRI.ArcGIS.Geodatabase
    Public Interface IGeometryDef
        ReadOnly Property GeometryType() As esriGeometryType
        ReadOnly Property SpatialReference() As ISpatialReference
        ReadOnly Property HasZ() As Boolean
        ReadOnly Property HasM() As Boolean
    End Interface

    ''' <summary>
    ''' Unlike ArcObjects' IGeometryDefEdit, this one has no GridCount_2, GridSize_2 or
    ''' AvgNumPoints_2, so code that sets a spatial index grid for a new shape field does not
    ''' compile against it.
    ''' </summary>
    Public Interface IGeometryDefEdit
        Inherits IGeometryDef
        WriteOnly Property GeometryType_2() As esriGeometryType
        WriteOnly Property SpatialReference_2() As ISpatialReference
        WriteOnly Property HasZ_2() As Boolean
        WriteOnly Property HasM_2() As Boolean
    End Interface

    Public Class GeometryDef
        Implements IGeometryDefEdit

        Private m_geometryType As esriGeometryType
        Private m_spatialReference As ISpatialReference
        Private m_hasZ, m_hasM As Boolean

        Public ReadOnly Property GeometryType() As esriGeometryType Implements IGeometryDef.GeometryType
            Get
                Return m_geometryType
            End Get
        End Property
        Public ReadOnly Property SpatialReference() As ISpatialReference Implements IGeometryDef.SpatialReference
            Get
                Return m_spatialReference
            End Get
        End Property
        Public WriteOnly Property GeometryType_2() As esriGeometryType Implements IGeometryDefEdit.GeometryType_2
            Set(ByVal value As esriGeometryType)
                m_geometryType = value
            End Set
        End Property
        Public WriteOnly Property SpatialReference_2() As ISpatialReference Implements IGeometryDefEdit.SpatialReference_2
            Set(ByVal value As ISpatialReference)
                m_spatialReference = value
            End Set
        End Property
        Public ReadOnly Property HasZ() As Boolean Implements IGeometryDef.HasZ
            Get
                Return m_hasZ
            End Get
        End Property
        Public ReadOnly Property HasM() As Boolean Implements IGeometryDef.HasM
            Get
                Return m_hasM
            End Get
        End Property
        Public WriteOnly Property HasZ_2() As Boolean Implements IGeometryDefEdit.HasZ_2
            Set(ByVal value As Boolean)
                m_hasZ = value
            End Set
        End Property
        Public WriteOnly Property HasM_2() As Boolean Implements IGeometryDefEdit.HasM_2
            Set(ByVal value As Boolean)
                m_hasM = value
            End Set
        End Property
    End Class

    Public Class GeometryDefClass
        Inherits GeometryDef
    End Class
End Namespace
