' Stand-in for the host's TIN dataset, ESRI.ArcGIS.Geodatabase.Tin (TinClass), in its plainest form: a
' shapefile of points with Z values, opened by ITin.Init with the shapefile's path and triangulated
' (Delaunay) with NetTopologySuite; ITinAdvanced gives its nodes (ITinNode: X, Y, Z) and triangles
' (ITinTriangle: its three nodes), each numbered from 1 as the host numbers them. As an IGeoDataset it
' gives the points' spatial reference and extent.
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.Geometry
Imports NetTopologySuite.Triangulate
Imports Nts = NetTopologySuite.Geometries

Namespace ESRI.ArcGIS.Geodatabase
    Partial Public Interface ITin
        Sub Init(ByVal path As String)
    End Interface

    Public Interface ITinAdvanced
        ReadOnly Property NodeCount() As Integer
        ReadOnly Property TriangleCount() As Integer
        Function GetNode(ByVal index As Integer) As ITinNode
        Function GetTriangle(ByVal index As Integer) As ITinTriangle
    End Interface

    Public Interface ITinNode
        ReadOnly Property Index() As Integer
        ReadOnly Property X() As Double
        ReadOnly Property Y() As Double
        ReadOnly Property Z() As Double
    End Interface

    Public Interface ITinTriangle
        ReadOnly Property Index() As Integer
        ''' <summary>The triangle's corner 0, 1 or 2.</summary>
        ReadOnly Property Node(ByVal corner As Integer) As ITinNode
    End Interface

    Public Class TinClass
        Implements ITin, ITinAdvanced, IGeoDataset

        Private ReadOnly m_nodes As New List(Of TinNode)
        Private ReadOnly m_triangles As New List(Of TinTriangle)
        Private m_points As IFeatureClass

        ''' <summary>
        ''' Opens the TIN of a shapefile of points with Z values: one node for each place (the first
        ''' point's Z there), the Delaunay triangles of the nodes. Fails for a shapefile of other shapes
        ''' or a point without a Z value.
        ''' </summary>
        Public Sub Init(ByVal path As String) Implements ITin.Init
            m_points = ShapefileWorkspace.Open(path)
            If m_points.ShapeType <> esriGeometryType.esriGeometryPoint Then Throw New ArgumentException(path & " holds no points")
            m_nodes.Clear()
            m_triangles.Clear()
            Dim places As New Dictionary(Of Nts.Coordinate, TinNode)
            Dim cursor = m_points.Search(Nothing, False)
            Dim feature = cursor.NextFeature()
            While feature IsNot Nothing
                If feature.Shape IsNot Nothing Then
                    Dim c = DirectCast(feature.Shape, GeometryBase).Nts.Coordinate
                    If Double.IsNaN(c.Z) Then Throw New ArgumentException(path & ": a point has no Z value")
                    Dim place As New Nts.Coordinate(c.X, c.Y)
                    If Not places.ContainsKey(place) Then
                        places(place) = New TinNode(m_nodes.Count + 1, c.X, c.Y, c.Z)
                        m_nodes.Add(places(place))
                    End If
                End If
                feature = cursor.NextFeature()
            End While
            Dim builder As New DelaunayTriangulationBuilder
            builder.SetSites(places.Keys.ToList())
            Dim triangles = builder.GetTriangles(New Nts.GeometryFactory())
            For i = 0 To triangles.NumGeometries - 1
                Dim corners = triangles.GetGeometryN(i).Coordinates.Take(3).Select(Function(c) places(New Nts.Coordinate(c.X, c.Y))).ToArray()
                m_triangles.Add(New TinTriangle(m_triangles.Count + 1, corners))
            Next
        End Sub

        Public ReadOnly Property NodeCount() As Integer Implements ITinAdvanced.NodeCount
            Get
                Return m_nodes.Count
            End Get
        End Property

        Public ReadOnly Property TriangleCount() As Integer Implements ITinAdvanced.TriangleCount
            Get
                Return m_triangles.Count
            End Get
        End Property

        Public Function GetNode(ByVal index As Integer) As ITinNode Implements ITinAdvanced.GetNode
            Return m_nodes(index - 1)
        End Function

        Public Function GetTriangle(ByVal index As Integer) As ITinTriangle Implements ITinAdvanced.GetTriangle
            Return m_triangles(index - 1)
        End Function

        Public ReadOnly Property SpatialReference() As ISpatialReference Implements IGeoDataset.SpatialReference
            Get
                Return If(m_points Is Nothing, Nothing, CType(m_points, IGeoDataset).SpatialReference)
            End Get
        End Property

        Public ReadOnly Property Extent() As IEnvelope Implements IGeoDataset.Extent
            Get
                Return New Envelope(New Nts.Envelope(m_nodes.Select(Function(n) New Nts.Coordinate(n.X, n.Y))))
            End Get
        End Property

        ''' <summary>The TIN that a path names (a shapefile of points with Z), opened.</summary>
        Public Shared Function Open(ByVal path As String) As TinClass
            Dim tin As New TinClass
            tin.Init(path)
            Return tin
        End Function
    End Class

    Friend Class TinNode
        Implements ITinNode

        Public Sub New(ByVal index As Integer, ByVal x As Double, ByVal y As Double, ByVal z As Double)
            Me.Index = index
            Me.X = x
            Me.Y = y
            Me.Z = z
        End Sub

        Public ReadOnly Property Index() As Integer Implements ITinNode.Index
        Public ReadOnly Property X() As Double Implements ITinNode.X
        Public ReadOnly Property Y() As Double Implements ITinNode.Y
        Public ReadOnly Property Z() As Double Implements ITinNode.Z
    End Class

    Friend Class TinTriangle
        Implements ITinTriangle

        Private ReadOnly m_corners As TinNode()

        Public Sub New(ByVal index As Integer, ByVal corners As TinNode())
            Me.Index = index
            m_corners = corners
        End Sub

        Public ReadOnly Property Index() As Integer Implements ITinTriangle.Index

        Public ReadOnly Property Node(ByVal corner As Integer) As ITinNode Implements ITinTriangle.Node
            Get
                Return m_corners(corner)
            End Get
        End Property
    End Class
End Namespace
