' Stand-in for the host's string value ESRI.ArcGIS.Geoprocessing.GPString (GPStringClass) and its data
' type GPStringType (GPStringTypeClass): the value is its text (also its Value, IGPString).
Imports ESRI.ArcGIS.Geodatabase

Namespace ESRI.ArcGIS.Geoprocessing
    Public Class GPString
        Implements IGPValue, ESRI.ArcGIS.esriSystem.IClone, IGPString

        Private m_text As String = ""

        ''' <summary>The text (IGPString).</summary>
        Public Property Value() As String Implements IGPString.Value
            Get
                Return m_text
            End Get
            Set(ByVal text As String)
                m_text = If(text, "")
            End Set
        End Property

        Public Function GetAsText() As String Implements IGPValue.GetAsText
            Return m_text
        End Function

        Public Function SetAsText(ByVal text As String) As IGPMessage Implements IGPValue.SetAsText
            m_text = If(text, "")
            Return New GPMessage
        End Function

        Public Function IsEmpty() As Boolean Implements IGPValue.IsEmpty
            Return m_text = ""
        End Function

        Public Function Clone() As ESRI.ArcGIS.esriSystem.IClone Implements ESRI.ArcGIS.esriSystem.IClone.Clone
            Return DirectCast(MemberwiseClone(), GPString)
        End Function
    End Class

    Public Class GPStringClass
        Inherits GPString
    End Class

    ''' <summary>
    ''' Has no members in this stub, unlike the ArcObjects class, whose IGPDataType members such as
    ''' CreateValue and ValidateValue make and check values of this type.
    ''' </summary>
    Public Class GPStringType
        Implements IGPDataType
    End Class

    Public Class GPStringTypeClass
        Inherits GPStringType
    End Class
End Namespace
