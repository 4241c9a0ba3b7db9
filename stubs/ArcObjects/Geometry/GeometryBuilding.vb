' Stand-in for the host's ESRI.ArcGIS.Geometry interfaces and classes that build geometries part by
' part: IZAware, IPointCollection, IGeometryCollection, ISegment, ILine (LineClass),
' ISegmentCollection, IPolyline, IPolygon, ITopologicalOperator2 and the classes PointClass,
' MultipointClass, PolylineClass, RingClass, PolygonClass and GeometryBagClass. Each keeps its points
' or parts and hands them on to the NetTopologySuite geometry it holds (GeometryBase.Nts).
Imports NetTopologySuite.Geometries

Namespace ESRI.ArcGIS.Geometry
    Public Interface IZAware
        Property ZAware() As Boolean
    End Interface

    Public Interface IPointCollection
        ReadOnly Property PointCount() As Integer
        ReadOnly Property Point(ByVal index As Integer) As IPoint
        Sub AddPoint(ByVal point As IPoint)
    End Interface

    Public Interface IGeometryCollection
        ReadOnly Property GeometryCount() As Integer
        ReadOnly Property Geometry(ByVal index As Integer) As IGeometry
        Sub AddGeometry(ByVal geometry As IGeometry)
        Sub AddGeometries(ByVal count As Integer, ByRef geometry As IGeometry)
    End Interface

    Public Interface ISegment
        Inherits IGeometry
    End Interface

    Public Interface ILine
        Inherits ISegment
        Sub PutCoords(ByVal fromPoint As IPoint, ByVal toPoint As IPoint)
    End Interface

    Public Interface ISegmentCollection
        Sub AddSegment(ByVal segment As ISegment)
    End Interface

    Public Interface IPolyline
        Inherits IGeometry
    End Interface

    Public Interface IPolygon
        Inherits IGeometry
    End Interface

    Public Interface ITopologicalOperator2
        WriteOnly Property IsKnownSimple_2() As Boolean
        Sub Simplify()
    End Interface

    Friend Module PointLists
        Public ReadOnly Factory As New GeometryFactory()

        Public Function Coordinates(ByVal points As IEnumerable(Of IPoint)) As Coordinate()
            Return points.Select(Function(p) CType(New CoordinateZ(p.X, p.Y, p.Z), Coordinate)).ToArray()
        End Function
    End Module

    Public Class PointClass
        Inherits Point
        Implements IZAware
        Public Property ZAware() As Boolean Implements IZAware.ZAware
    End Class

    ''' <summary>Points in order; each is also one geometry of the collection.</summary>
    Public Class MultipointClass
        Inherits Multipoint
        Implements IPointCollection, IGeometryCollection, IZAware

        Private ReadOnly m_points As New List(Of IPoint)

        Public Property ZAware() As Boolean Implements IZAware.ZAware
        Public ReadOnly Property PointCount() As Integer Implements IPointCollection.PointCount, IGeometryCollection.GeometryCount
            Get
                Return m_points.Count
            End Get
        End Property
        Public ReadOnly Property Point(ByVal index As Integer) As IPoint Implements IPointCollection.Point
            Get
                Return m_points(index)
            End Get
        End Property
        Public ReadOnly Property Geometry(ByVal index As Integer) As IGeometry Implements IGeometryCollection.Geometry
            Get
                Return m_points(index)
            End Get
        End Property
        Public Sub AddPoint(ByVal point As IPoint) Implements IPointCollection.AddPoint
            m_points.Add(point)
            Nts = Factory.CreateMultiPointFromCoords(Coordinates(m_points))
        End Sub
        Public Sub AddGeometry(ByVal geometry As IGeometry) Implements IGeometryCollection.AddGeometry
            AddPoint(CType(geometry, IPoint))
        End Sub
        ''' <summary>
        ''' This stub ignores count and adds only the one geometry passed, whereas the host adds
        ''' count geometries taken in turn from that first one.
        ''' </summary>
        Public Sub AddGeometries(ByVal count As Integer, ByRef geometry As IGeometry) Implements IGeometryCollection.AddGeometries
            AddPoint(CType(geometry, IPoint))
        End Sub
    End Class

    ''' <summary>One path through its points in order.</summary>
    Public Class PolylineClass
        Inherits Polyline
        Implements IPolyline, IPointCollection, IZAware

        Private ReadOnly m_points As New List(Of IPoint)

        Public Property ZAware() As Boolean Implements IZAware.ZAware
        Public ReadOnly Property PointCount() As Integer Implements IPointCollection.PointCount
            Get
                Return m_points.Count
            End Get
        End Property
        Public ReadOnly Property Point(ByVal index As Integer) As IPoint Implements IPointCollection.Point
            Get
                Return m_points(index)
            End Get
        End Property
        Public Sub AddPoint(ByVal point As IPoint) Implements IPointCollection.AddPoint
            m_points.Add(point)
            Nts = Factory.CreateLineString(If(m_points.Count > 1, Coordinates(m_points), New Coordinate() {}))
        End Sub
    End Class

    Public Class LineClass
        Inherits GeometryBase
        Implements ILine
        Public Sub PutCoords(ByVal fromPoint As IPoint, ByVal toPoint As IPoint) Implements ILine.PutCoords
            Nts = Factory.CreateLineString(Coordinates({fromPoint, toPoint}))
        End Sub
        Public Overrides ReadOnly Property GeometryType() As esriGeometryType
            Get
                Return esriGeometryType.esriGeometryLine
            End Get
        End Property
    End Class

    ''' <summary>A closed path: the segments joined end to end.</summary>
    Public Class RingClass
        Inherits GeometryBase
        Implements ISegmentCollection, IZAware

        Private ReadOnly m_coords As New List(Of Coordinate)

        Public Property ZAware() As Boolean Implements IZAware.ZAware
        Public Sub AddSegment(ByVal segment As ISegment) Implements ISegmentCollection.AddSegment
            Dim ends = DirectCast(segment, GeometryBase).Nts.Coordinates
            If m_coords.Count = 0 Then m_coords.Add(ends(0))
            m_coords.Add(ends(ends.Length - 1))
            Nts = Factory.CreateLineString(m_coords.ToArray())
        End Sub
        ''' <summary>The ring's coordinates, closed.</summary>
        Public ReadOnly Property Coordinates() As Coordinate()
            Get
                If m_coords.Count > 0 AndAlso Not m_coords(0).Equals2D(m_coords(m_coords.Count - 1)) Then Return m_coords.Concat({m_coords(0)}).ToArray()
                Return m_coords.ToArray()
            End Get
        End Property
        Public Overrides ReadOnly Property GeometryType() As esriGeometryType
            Get
                Return esriGeometryType.esriGeometryRing
            End Get
        End Property
    End Class

    ''' <summary>Rings in order: the first the outer boundary, the others its holes.</summary>
    Public Class PolygonClass
        Inherits Polygon
        Implements IPolygon, IGeometryCollection, IZAware, ITopologicalOperator2

        Private ReadOnly m_rings As New List(Of IGeometry)

        Public Property ZAware() As Boolean Implements IZAware.ZAware
        Public ReadOnly Property GeometryCount() As Integer Implements IGeometryCollection.GeometryCount
            Get
                Return m_rings.Count
            End Get
        End Property
        Public ReadOnly Property Geometry(ByVal index As Integer) As IGeometry Implements IGeometryCollection.Geometry
            Get
                Return m_rings(index)
            End Get
        End Property
        Public Sub AddGeometry(ByVal geometry As IGeometry) Implements IGeometryCollection.AddGeometry
            m_rings.Add(geometry)
            Dim rings = m_rings.Select(Function(r) Factory.CreateLinearRing(DirectCast(r, RingClass).Coordinates)).ToArray()
            Nts = Factory.CreatePolygon(rings(0), rings.Skip(1).ToArray())
        End Sub
        ''' <summary>
        ''' This stub ignores count here too and adds one ring, whereas the host adds count of them.
        ''' </summary>
        Public Sub AddGeometries(ByVal count As Integer, ByRef geometry As IGeometry) Implements IGeometryCollection.AddGeometries
            AddGeometry(geometry)
        End Sub
        ''' <summary>
        ''' This stub drops the value, whereas the host records it as the geometry's known-simple
        ''' flag.
        ''' </summary>
        Public WriteOnly Property IsKnownSimple_2() As Boolean Implements ITopologicalOperator2.IsKnownSimple_2
            Set(ByVal value As Boolean)
            End Set
        End Property
        ''' <summary>Outer boundary clockwise and holes counter-clockwise; an invalid polygon mended.</summary>
        Public Sub Simplify() Implements ITopologicalOperator2.Simplify
            If Nts Is Nothing Then Exit Sub
            If Not Nts.IsValid Then Nts = NetTopologySuite.Geometries.Utilities.GeometryFixer.Fix(Nts)
            Nts = Nts.Normalized()
        End Sub
    End Class

    ''' <summary>Geometries of any kind, in order.</summary>
    Public Class GeometryBagClass
        Inherits GeometryBase
        Implements IGeometryCollection

        Private ReadOnly m_parts As New List(Of IGeometry)

        Public ReadOnly Property GeometryCount() As Integer Implements IGeometryCollection.GeometryCount
            Get
                Return m_parts.Count
            End Get
        End Property
        Public ReadOnly Property Geometry(ByVal index As Integer) As IGeometry Implements IGeometryCollection.Geometry
            Get
                Return m_parts(index)
            End Get
        End Property
        Public Sub AddGeometry(ByVal geometry As IGeometry) Implements IGeometryCollection.AddGeometry
            m_parts.Add(geometry)
            Nts = Factory.CreateGeometryCollection(m_parts.Select(Function(g) DirectCast(g, GeometryBase).Nts).ToArray())
        End Sub
        ''' <summary>
        ''' This stub ignores count and adds only the one geometry passed, whereas the host adds
        ''' count of them.
        ''' </summary>
        Public Sub AddGeometries(ByVal count As Integer, ByRef geometry As IGeometry) Implements IGeometryCollection.AddGeometries
            AddGeometry(geometry)
        End Sub
        Public Overrides ReadOnly Property GeometryType() As esriGeometryType
            Get
                Return esriGeometryType.esriGeometryBag
            End Get
        End Property
    End Class
End Namespace
