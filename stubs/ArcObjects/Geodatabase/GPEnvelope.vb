' Stand-in for the host's envelope value ESRI.ArcGIS.Geodatabase.IGPEnvelope, GPEnvelope
' (GPEnvelopeClass) and its data type GPEnvelopeType (GPEnvelopeTypeClass). Its text is the host's
' form of an extent, "xmin ymin xmax ymax"; its extent is that rectangle.
Imports System.Globalization
Imports ESRI.ArcGIS.Geometry

Namespace ESRI.ArcGIS.Geodatabase
    Public Interface IGPEnvelope
        Inherits IGPValue
        Property Extent() As IEnvelope
    End Interface

    Public Class GPEnvelope
        Implements IGPEnvelope, ESRI.ArcGIS.esriSystem.IClone

        Private m_text As String = ""

        ''' <summary>The rectangle that the text gives, or Nothing while empty; setting it sets the text.</summary>
        Public Property Extent() As IEnvelope Implements IGPEnvelope.Extent
            Get
                If m_text = "" Then Return Nothing
                Dim v = m_text.Split({" "c}, StringSplitOptions.RemoveEmptyEntries).Select(Function(t) Double.Parse(t, CultureInfo.InvariantCulture)).ToArray()
                Return New Envelope(New NetTopologySuite.Geometries.Envelope(v(0), v(2), v(1), v(3)))
            End Get
            Set(ByVal value As IEnvelope)
                m_text = If(value Is Nothing OrElse value.IsEmpty, "", String.Join(" ", {value.XMin, value.YMin, value.XMax, value.YMax}.Select(Function(d) d.ToString("R", CultureInfo.InvariantCulture))))
            End Set
        End Property

        Public Function GetAsText() As String Implements IGPValue.GetAsText
            Return m_text
        End Function

        Public Function SetAsText(ByVal text As String) As IGPMessage Implements IGPValue.SetAsText
            m_text = If(text, "").Trim()
            Return New GPMessage
        End Function

        Public Function IsEmpty() As Boolean Implements IGPValue.IsEmpty
            Return m_text = ""
        End Function

        Public Function Clone() As ESRI.ArcGIS.esriSystem.IClone Implements ESRI.ArcGIS.esriSystem.IClone.Clone
            Return DirectCast(MemberwiseClone(), GPEnvelope)
        End Function
    End Class

    Public Class GPEnvelopeClass
        Inherits GPEnvelope
    End Class

    Public Class GPEnvelopeType
        Implements IGPDataType
    End Class

    Public Class GPEnvelopeTypeClass
        Inherits GPEnvelopeType
    End Class
End Namespace
