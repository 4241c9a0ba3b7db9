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
        Implements IPoint, IConstructPoint
        Public Property X() As Double Implements IPoint.X
            Get
                Return If(Nts Is Nothing, 0, Nts.Coordinate.X)
            End Get
            Set(ByVal value As Double)
                ' Here setting X, and likewise Y below, builds a new point from a plain
                ' two-dimensional coordinate, so a Z set earlier is lost in this stub, whereas the
                ' host keeps the point's Z when X or Y changes.
                Nts = New NetTopologySuite.Geometries.GeometryFactory().CreatePoint(New NetTopologySuite.Geometries.Coordinate(value, Y))
            End Set
        End Property
        Public Property Y() As Double Implements IPoint.Y
            Get
                Return If(Nts Is Nothing, 0, Nts.Coordinate.Y)
            End Get
            Set(ByVal value As Double)
                Nts = New NetTopologySuite.Geometries.GeometryFactory().CreatePoint(New NetTopologySuite.Geometries.Coordinate(X, value))
            End Set
        End Property
        Public Property Z() As Double Implements IPoint.Z
            Get
                Return If(Nts Is Nothing, Double.NaN, Nts.Coordinate.Z)
            End Get
            Set(ByVal value As Double)
                Nts = New NetTopologySuite.Geometries.GeometryFactory().CreatePoint(New NetTopologySuite.Geometries.CoordinateZ(X, Y, value))
            End Set
        End Property
        Public Sub PutCoords(ByVal x As Double, ByVal y As Double) Implements IPoint.PutCoords
            Nts = New NetTopologySuite.Geometries.GeometryFactory().CreatePoint(New NetTopologySuite.Geometries.CoordinateZ(x, y, Z))
        End Sub
        Public ReadOnly Property IsEmpty() As Boolean Implements IPoint.IsEmpty
            Get
                Return Nts Is Nothing OrElse Nts.IsEmpty
            End Get
        End Property
        Public Sub ConstructAlong(ByVal curve As ICurve, ByVal extension As esriSegmentExtension, ByVal distance As Double, ByVal asRatio As Boolean) Implements IConstructPoint.ConstructAlong
            ConstructOffset(curve, extension, distance, asRatio, 0)
        End Sub
        Public Sub ConstructOffset(ByVal curve As ICurve, ByVal extension As esriSegmentExtension, ByVal distance As Double, ByVal asRatio As Boolean, ByVal offset As Double) Implements IConstructPoint.ConstructOffset
            Dim line = DirectCast(curve, GeometryBase).Nts
            If TypeOf line Is NetTopologySuite.Geometries.IPolygonal Then line = line.Boundary
            Dim along = If(asRatio, distance * line.Length, distance)
            Dim c As NetTopologySuite.Geometries.Coordinate
            If along > line.Length AndAlso extension = esriSegmentExtension.esriExtendTangentAtTo Then
                ' On the last segment's line, past its end; then to the right of that line.
                Dim coords = line.Coordinates
                Dim a = coords(coords.Length - 2), b = coords(coords.Length - 1)
                Dim dx = (b.X - a.X) / a.Distance(b), dy = (b.Y - a.Y) / a.Distance(b)
                Dim past = along - line.Length
                c = New NetTopologySuite.Geometries.Coordinate(b.X + dx * past + dy * offset, b.Y + dy * past - dx * offset)
            Else
                ' NetTopologySuite puts a positive offset to the left.
                c = New NetTopologySuite.LinearReferencing.LengthIndexedLine(line).ExtractPoint(Math.Min(along, line.Length), -offset)
            End If
            Nts = line.Factory.CreatePoint(c)
        End Sub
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
        Public ReadOnly Property FromPoint() As IPoint Implements ICurve.FromPoint
            Get
                Return DirectCast(FromNts(Nts.Factory.CreatePoint(Nts.Coordinates(0))), IPoint)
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
        Public ReadOnly Property FromPoint() As IPoint Implements ICurve.FromPoint
            Get
                Return DirectCast(FromNts(Nts.Factory.CreatePoint(Nts.Coordinates(0))), IPoint)
            End Get
        End Property
        Public Overrides ReadOnly Property GeometryType() As esriGeometryType
            Get
                Return esriGeometryType.esriGeometryPolygon
            End Get
        End Property
    End Class
End Namespace
