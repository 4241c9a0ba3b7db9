' Stand-in for the host's ESRI.ArcGIS.Geodatabase.IDEDataset: a dataset's data element (DEFeatureClass
' implements it).
Namespace ESRI.ArcGIS.Geodatabase
    Public Interface IDEDataset
    End Interface
End Namespace
