' Stand-in for the host's ESRI.ArcGIS.Geodatabase.IDataset: a dataset's name and the workspace that
' holds it (FeatureClass implements it for the shapefiles a ShapefileWorkspace opens or creates).
Namespace ESRI.ArcGIS.Geodatabase
    Public Interface IDataset
        ReadOnly Property Name() As String
        ReadOnly Property Workspace() As IWorkspace
    End Interface
End Namespace
