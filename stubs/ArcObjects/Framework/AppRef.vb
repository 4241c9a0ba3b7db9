' Stand-in for the host's ESRI.ArcGIS.Framework.AppRef: the running application, which the host sets
' when it starts, so that the geoprocessing types find the layers of its focus map.
Namespace ESRI.ArcGIS.Framework
    Public NotInheritable Class AppRef
        Public Shared Property Running() As IApplication
    End Class
End Namespace
