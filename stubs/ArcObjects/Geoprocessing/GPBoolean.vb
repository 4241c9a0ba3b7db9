' Stand-in for the host's boolean value ESRI.ArcGIS.Geoprocessing.IGPBoolean, GPBoolean (GPBooleanClass)
' and its data type GPBooleanType (GPBooleanTypeClass). Its text is "true" or "false" (case does not
' matter); it is never empty.
Imports ESRI.ArcGIS.Geodatabase

Namespace ESRI.ArcGIS.Geoprocessing
    Public Interface IGPBoolean
        Inherits IGPValue
        Property Value() As Boolean
    End Interface

    Public Class GPBoolean
        Implements IGPBoolean, ESRI.ArcGIS.esriSystem.IClone

        Public Property Value() As Boolean Implements IGPBoolean.Value

        Public Function GetAsText() As String Implements IGPValue.GetAsText
            Return If(Value, "true", "false")
        End Function

        Public Function SetAsText(ByVal text As String) As IGPMessage Implements IGPValue.SetAsText
            Value = String.Equals(If(text, "").Trim(), "true", StringComparison.OrdinalIgnoreCase)
            Return New GPMessage
        End Function

        Public Function IsEmpty() As Boolean Implements IGPValue.IsEmpty
            Return False
        End Function

        Public Function Clone() As ESRI.ArcGIS.esriSystem.IClone Implements ESRI.ArcGIS.esriSystem.IClone.Clone
            Return DirectCast(MemberwiseClone(), GPBoolean)
        End Function
    End Class

    Public Class GPBooleanClass
        Inherits GPBoolean
    End Class

    Public Class GPBooleanType
        Implements IGPDataType, IGPBooleanType
    End Class

    Public Class GPBooleanTypeClass
        Inherits GPBooleanType
    End Class
End Namespace
