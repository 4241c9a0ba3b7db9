' Stand-in for the host's data type interfaces ESRI.ArcGIS.Geoprocessing.IGPFeatureLayerType,
' IGPFeatureClassType, IGPDoubleType and IGPBooleanType: what a tool declares a parameter's data type as
' (GPFeatureLayerType, DEFeatureClassType, GPDoubleType and GPBooleanType implement them).
Imports ESRI.ArcGIS.Geodatabase

Namespace ESRI.ArcGIS.Geoprocessing
    Public Interface IGPFeatureLayerType
        Inherits IGPDataType
    End Interface

    Public Interface IGPFeatureClassType
        Inherits IGPDataType
    End Interface

    Public Interface IGPDoubleType
        Inherits IGPDataType
    End Interface

    Public Interface IGPBooleanType
        Inherits IGPDataType
    End Interface
End Namespace
