' Stand-in for the host's ESRI.ArcGIS.Geodatabase.IGPDomain: the domain of a tool parameter, the
' values or kinds of data that the parameter takes.
Namespace ESRI.ArcGIS.Geodatabase
    Public Interface IGPDomain
    End Interface
End Namespace
