' Stand-in for the host's ESRI.ArcGIS.Geodatabase.IDataElement: a dataset's catalog path (DEWorkspace
' gives its path).
Namespace ESRI.ArcGIS.Geodatabase
    Public Interface IDataElement
        ReadOnly Property CatalogPath() As String
    End Interface
End Namespace
