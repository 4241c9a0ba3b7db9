' Stand-in for the host's number value ESRI.ArcGIS.Geoprocessing.GPDouble (GPDoubleClass) and its data
' type GPDoubleType (GPDoubleTypeClass): the value is the number's text (invariant culture); a text that
' is no number leaves the value empty and gives an error message.
Imports System.Globalization
Imports ESRI.ArcGIS.Geodatabase

Namespace ESRI.ArcGIS.Geoprocessing
    Public Class GPDouble
        Implements IGPValue, ESRI.ArcGIS.esriSystem.IClone

        Private m_text As String = ""

        Public Function GetAsText() As String Implements IGPValue.GetAsText
            Return m_text
        End Function

        Public Function SetAsText(ByVal text As String) As IGPMessage Implements IGPValue.SetAsText
            Dim number As Double
            text = If(text, "").Trim()
            If text = "" OrElse Double.TryParse(text, NumberStyles.Float, CultureInfo.InvariantCulture, number) Then
                m_text = text
                Return New GPMessage
            End If
            m_text = ""
            Return New GPMessage With {.Type = esriGPMessageType.esriGPMessageTypeError, .Description = text & " is not a number"}
        End Function

        Public Function IsEmpty() As Boolean Implements IGPValue.IsEmpty
            Return m_text = ""
        End Function

        Public Function Clone() As ESRI.ArcGIS.esriSystem.IClone Implements ESRI.ArcGIS.esriSystem.IClone.Clone
            Return DirectCast(MemberwiseClone(), GPDouble)
        End Function
    End Class

    Public Class GPDoubleClass
        Inherits GPDouble
    End Class

    Public Class GPDoubleType
        Implements IGPDataType, IGPDoubleType
    End Class

    Public Class GPDoubleTypeClass
        Inherits GPDoubleType
    End Class
End Namespace
