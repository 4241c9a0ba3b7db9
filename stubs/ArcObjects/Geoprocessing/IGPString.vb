' Stand-in for the host's ESRI.ArcGIS.Geoprocessing.IGPString: a string value's text as its Value.
Namespace ESRI.ArcGIS.Geoprocessing
    Public Interface IGPString
        Property Value() As String
    End Interface
End Namespace
