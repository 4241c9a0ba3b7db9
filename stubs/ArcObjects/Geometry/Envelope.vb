' Stand-in for the host's ESRI.ArcGIS.Geometry.Envelope: a rectangle over the NetTopologySuite
' envelope it is made from (a feature class's extent), widened in place by Union; its bounds can be set.
Namespace ESRI.ArcGIS.Geometry
    Public Class Envelope
        Implements IEnvelope

        Private ReadOnly m_box As NetTopologySuite.Geometries.Envelope

        Friend Sub New(ByVal box As NetTopologySuite.Geometries.Envelope)
            m_box = box
        End Sub

        Public ReadOnly Property Width() As Double Implements IEnvelope.Width
            Get
                Return If(m_box.IsNull, 0, m_box.Width)
            End Get
        End Property

        Public ReadOnly Property Height() As Double Implements IEnvelope.Height
            Get
                Return If(m_box.IsNull, 0, m_box.Height)
            End Get
        End Property

        Public ReadOnly Property IsEmpty() As Boolean Implements IEnvelope.IsEmpty
            Get
                Return m_box.IsNull
            End Get
        End Property

        Public Property XMin() As Double Implements IEnvelope.XMin
            Get
                Return m_box.MinX
            End Get
            Set(ByVal value As Double)
                SetBound(0, value)
            End Set
        End Property

        Public Property YMin() As Double Implements IEnvelope.YMin
            Get
                Return m_box.MinY
            End Get
            Set(ByVal value As Double)
                SetBound(2, value)
            End Set
        End Property

        Public Property XMax() As Double Implements IEnvelope.XMax
            Get
                Return m_box.MaxX
            End Get
            Set(ByVal value As Double)
                SetBound(1, value)
            End Set
        End Property

        Public Property YMax() As Double Implements IEnvelope.YMax
            Get
                Return m_box.MaxY
            End Get
            Set(ByVal value As Double)
                SetBound(3, value)
            End Set
        End Property

        Public Sub Union(ByVal other As IEnvelope) Implements IEnvelope.Union
            If Not other.IsEmpty Then m_box.ExpandToInclude(New NetTopologySuite.Geometries.Envelope(other.XMin, other.XMax, other.YMin, other.YMax))
        End Sub

        ' The bounds as set one by one (XMin, XMax, YMin, YMax): an empty envelope takes them once all four are set.
        Private m_bounds As Double() = {Double.NaN, Double.NaN, Double.NaN, Double.NaN}

        Private Sub SetBound(ByVal index As Integer, ByVal value As Double)
            If Not m_box.IsNull Then m_bounds = {m_box.MinX, m_box.MaxX, m_box.MinY, m_box.MaxY}
            m_bounds(index) = value
            If Not m_bounds.Any(AddressOf Double.IsNaN) Then m_box.Init(m_bounds(0), m_bounds(1), m_bounds(2), m_bounds(3))
        End Sub

        ''' <summary>
        ''' This stub has an empty body, so the envelope keeps its coordinates as they are; the
        ''' host's Project reprojects the envelope into the given spatial reference.
        ''' </summary>
        Public Sub Project(ByVal spatialReference As ISpatialReference) Implements IEnvelope.Project
        End Sub
    End Class
End Namespace
