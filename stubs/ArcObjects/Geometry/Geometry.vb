' Stand-in for the host's ESRI.ArcGIS.Geometry.IGeometry and the geometry classes Point, Multipoint,
' Polyline and Polygon. Each holds a NetTopologySuite geometry, which does the geometry work.
Imports NtsGeometry = NetTopologySuite.Geometries.Geometry

Namespace ESRI.ArcGIS.Geometry
    Public Interface IGeometry
        ReadOnly Property GeometryType() As esriGeometryType
    End Interface

    ''' <summary>A geometry of the host over the NetTopologySuite geometry that it hands its work on to.</summary>
    Public MustInherit Class GeometryBase
        Implements IGeometry

        ''' <summary>The NetTopologySuite geometry.</summary>
        Public Property Nts() As NtsGeometry

        Public MustOverride ReadOnly Property GeometryType() As esriGeometryType Implements IGeometry.GeometryType

        ''' <summary>The host geometry of the kind that a NetTopologySuite geometry is.</summary>
        Public Shared Function FromNts(ByVal geometry As NtsGeometry) As GeometryBase
            Dim result As GeometryBase
            Select Case geometry.OgcGeometryType
                Case NetTopologySuite.Geometries.OgcGeometryType.Point
                    result = New Point
                Case NetTopologySuite.Geometries.OgcGeometryType.MultiPoint
                    result = New Multipoint
                Case NetTopologySuite.Geometries.OgcGeometryType.LineString, NetTopologySuite.Geometries.OgcGeometryType.MultiLineString
                    result = New Polyline
                Case NetTopologySuite.Geometries.OgcGeometryType.Polygon, NetTopologySuite.Geometries.OgcGeometryType.MultiPolygon
                    result = New Polygon
                Case Else
                    Throw New ArgumentException("No host geometry for " & geometry.GeometryType)
            End Select
            result.Nts = geometry
            Return result
        End Function
    End Class

    Public Class Point
        Inherits GeometryBase
        Public Overrides ReadOnly Property GeometryType() As esriGeometryType
            Get
                Return esriGeometryType.esriGeometryPoint
            End Get
        End Property
    End Class

    Public Class Multipoint
        Inherits GeometryBase
        Public Overrides ReadOnly Property GeometryType() As esriGeometryType
            Get
                Return esriGeometryType.esriGeometryMultipoint
            End Get
        End Property
    End Class

    Public Class Polyline
        Inherits GeometryBase
        Implements ICurve
        Public ReadOnly Property Length() As Double Implements ICurve.Length
            Get
                Return Nts.Length
            End Get
        End Property
        Public Overrides ReadOnly Property GeometryType() As esriGeometryType
            Get
                Return esriGeometryType.esriGeometryPolyline
            End Get
        End Property
    End Class

    Public Class Polygon
        Inherits GeometryBase
        Implements IArea, ICurve
        Public ReadOnly Property Area() As Double Implements IArea.Area
            Get
                Return Nts.Area
            End Get
        End Property
        Public ReadOnly Property Length() As Double Implements ICurve.Length
            Get
                Return Nts.Length
            End Get
        End Property
        Public Overrides ReadOnly Property GeometryType() As esriGeometryType
            Get
                Return esriGeometryType.esriGeometryPolygon
            End Get
        End Property
    End Class
End Namespace
