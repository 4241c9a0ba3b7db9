' Stand-in for the host's geoprocessing value interfaces ESRI.ArcGIS.Geodatabase.IGPValue (a value
' held as text), IGPVariable (a model variable that wraps a value) and IGPDataType (a parameter's
' data type).
Namespace ESRI.ArcGIS.Geodatabase
    Public Interface IGPValue
        Function GetAsText() As String
        Function SetAsText(ByVal text As String) As IGPMessage
        Function IsEmpty() As Boolean
    End Interface

    Public Interface IGPVariable
        ReadOnly Property Value() As IGPValue
    End Interface

    Public Interface IGPDataType
    End Interface
End Namespace
