' Stand-in for the host's geoprocessing environment: ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager
' (given to a tool's Validate and Execute), IGeoProcessorSettings (whether outputs may be
' overwritten) and the environment manager that the host passes, GPEnvironmentManager.
Namespace ESRI.ArcGIS.Geoprocessing
    Public Interface IGPEnvironmentManager
    End Interface

    Public Interface IGeoProcessorSettings
        Property OverwriteOutput() As Boolean
    End Interface

    Public Class GPEnvironmentManager
        Implements IGPEnvironmentManager, IGeoProcessorSettings

        Public Property OverwriteOutput() As Boolean Implements IGeoProcessorSettings.OverwriteOutput
    End Class
End Namespace
