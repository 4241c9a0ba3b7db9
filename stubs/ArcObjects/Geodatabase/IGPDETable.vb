' Stand-in for the host's IGPDETable, the data element of a table as a geoprocessing value, under which
' LORBEVANPerpendicularsToPolylines holds what GPUtilities.DecodeDETable gives; DEFeatureClass implements it.
Namespace ESRI.ArcGIS.Geodatabase
    Public Interface IGPDETable
        Inherits IDETable
    End Interface
End Namespace
