' Stand-in for the host's ESRI.ArcGIS.Geoprocessing.IGPParameterEdit3: the editable parameter, as
' IGPParameterEdit (GPParameter implements it).
Namespace ESRI.ArcGIS.Geoprocessing
    Public Interface IGPParameterEdit3
        Inherits IGPParameterEdit
    End Interface
End Namespace
