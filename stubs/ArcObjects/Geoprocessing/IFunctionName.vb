' Stand-in for the host's IFunctionName under which some tools (LORBEVANRandomPointsOnPolylines,
' LORBEVANReleaseLicense) hold their name object: ESRI.ArcGIS.Geoprocessing.IFunctionName, a tool's
' name as a function name (GPFunctionName implements it).
Namespace ESRI.ArcGIS.Geoprocessing
    Public Interface IFunctionName
        Inherits IGPName
    End Interface
End Namespace
