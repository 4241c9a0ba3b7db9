' Stand-in for the host's ESRI.ArcGIS.Geometry.Envelope: a rectangle over the NetTopologySuite
' envelope it is made from (a feature class's extent).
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
    End Class
End Namespace
