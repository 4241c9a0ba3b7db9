' Stand-in for the host's whole-number value ESRI.ArcGIS.Geoprocessing.GPLong (GPLongClass) and its
' data type GPLongType (GPLongTypeClass): the value is the number's text; a text that is no whole
' number leaves the value empty and gives an error message.
Imports System.Globalization
Imports ESRI.ArcGIS.Geodatabase

Namespace ESRI.ArcGIS.Geoprocessing
    Public Class GPLong
        Implements IGPValue, ESRI.ArcGIS.esriSystem.IClone

        Private m_text As String = ""

        Public Function GetAsText() As String Implements IGPValue.GetAsText
            Return m_text
        End Function

        Public Function SetAsText(ByVal text As String) As IGPMessage Implements IGPValue.SetAsText
            Dim number As Integer
            text = If(text, "").Trim()
            If text = "" OrElse Integer.TryParse(text, NumberStyles.Integer, CultureInfo.InvariantCulture, number) Then
                m_text = text
                Return New GPMessage
            End If
            m_text = ""
            Return New GPMessage With {.Type = esriGPMessageType.esriGPMessageTypeError, .Description = text & " is not a whole number"}
        End Function

        Public Function IsEmpty() As Boolean Implements IGPValue.IsEmpty
            Return m_text = ""
        End Function

        Public Function Clone() As ESRI.ArcGIS.esriSystem.IClone Implements ESRI.ArcGIS.esriSystem.IClone.Clone
            Return DirectCast(MemberwiseClone(), GPLong)
        End Function
    End Class

    Public Class GPLongClass
        Inherits GPLong
    End Class

    Public Class GPLongType
        Implements IGPDataType
    End Class

    Public Class GPLongTypeClass
        Inherits GPLongType
    End Class
End Namespace
