' Stand-in for the host's document interface ESRI.ArcGIS.ArcMapUI.IMxDocument: the map in focus.
Namespace ESRI.ArcGIS.ArcMapUI
    Public Interface IMxDocument
        ReadOnly Property FocusMap() As ESRI.ArcGIS.Carto.IMap
    End Interface
End Namespace
