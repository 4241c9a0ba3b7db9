' Stand-in for the host's ESRI.ArcGIS.Geometry.Envelope: a rectangle over the NetTopologySuite
' envelope it is made from (a feature class's extent), widened in place by Union.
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

        Public ReadOnly Property XMin() As Double Implements IEnvelope.XMin
            Get
                Return m_box.MinX
            End Get
        End Property

        Public ReadOnly Property YMin() As Double Implements IEnvelope.YMin
            Get
                Return m_box.MinY
            End Get
        End Property

        Public ReadOnly Property XMax() As Double Implements IEnvelope.XMax
            Get
                Return m_box.MaxX
            End Get
        End Property

        Public ReadOnly Property YMax() As Double Implements IEnvelope.YMax
            Get
                Return m_box.MaxY
            End Get
        End Property

        Public Sub Union(ByVal other As IEnvelope) Implements IEnvelope.Union
            If Not other.IsEmpty Then m_box.ExpandToInclude(New NetTopologySuite.Geometries.Envelope(other.XMin, other.XMax, other.YMin, other.YMax))
        End Sub

        Public Sub Project(ByVal spatialReference As ISpatialReference) Implements IEnvelope.Project
        End Sub
    End Class
End Namespace
