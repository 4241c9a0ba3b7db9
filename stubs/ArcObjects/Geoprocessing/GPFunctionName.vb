' Stand-in for the host's name of a geoprocessing tool, ESRI.ArcGIS.Geoprocessing.IGPName and the
' class GPFunctionName (GPFunctionNameClass): it keeps the name by which the tool's factory creates it.
Imports ESRI.ArcGIS.esriSystem

Namespace ESRI.ArcGIS.Geoprocessing
    Public Interface IGPName
        Property Name() As String
    End Interface

    Public Class GPFunctionName
        Implements IGPName, IName, IGPFunctionName, IFunctionName

        Public Property Name() As String = "" Implements IGPName.Name
    End Class

    Public Class GPFunctionNameClass
        Inherits GPFunctionName
    End Class
End Namespace
