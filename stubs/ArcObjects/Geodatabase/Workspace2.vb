' Stand-in for the host's ESRI.ArcGIS.Geodatabase.IWorkspace2 (whether a dataset of a kind and name
' is in a workspace) and its dataset kinds esriDatasetType.
Namespace ESRI.ArcGIS.Geodatabase
    Public Enum esriDatasetType
        esriDTFeatureClass = 5
    End Enum

    Public Interface IWorkspace2
        Function NameExists(ByVal type As esriDatasetType, ByVal name As String) As Boolean
    End Interface
End Namespace
