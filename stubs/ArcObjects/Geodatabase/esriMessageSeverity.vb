' Stand-in for the host's ESRI.ArcGIS.Geodatabase.esriMessageSeverity: the severity a tool gives an
' error it reports (the error code of IGPMessages.ReplaceError).
Namespace ESRI.ArcGIS.Geodatabase
    Public Enum esriMessageSeverity
        esriMessageSeverityInfo = 0
        esriMessageSeverityWarning = 1
        esriMessageSeverityError = 2
    End Enum
End Namespace
