' Stand-in for the host's ESRI.ArcGIS.Geoprocessing.IGPFunctionName: the name of a geoprocessing tool
' as its factory gives it (GPFunctionName implements it).
Namespace ESRI.ArcGIS.Geoprocessing
    Public Interface IGPFunctionName
        Inherits IGPName
    End Interface
End Namespace
