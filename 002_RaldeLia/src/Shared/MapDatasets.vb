Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase

Namespace RaldeLia
    ''' <summary>The datasets that the layers of the focus map show.</summary>
    Public Module MapDatasets
        ''' <summary>True when a feature layer of the focus map shows the dataset baseName at locationPath.</summary>
        Public Function CheckLayerInMap(ByVal locationPath As Object, ByVal baseName As Object, ByVal locationCategory As Object) As Boolean
            Dim map As IMap = MapLayers.FocusMap()
            If map Is Nothing Then Return False
            Dim folder As String = IO.Path.GetFullPath(CStr(locationPath)).TrimEnd(IO.Path.DirectorySeparatorChar)
            For i As Integer = 0 To map.LayerCount - 1
                Dim layer As IFeatureLayer = TryCast(map.Layer(i), IFeatureLayer)
                Dim dataset As IDataset = If(layer Is Nothing, Nothing, TryCast(layer.FeatureClass, IDataset))
                If dataset Is Nothing OrElse dataset.Workspace Is Nothing Then Continue For
                If String.Equals(dataset.Name, CStr(baseName), StringComparison.OrdinalIgnoreCase) AndAlso
                   String.Equals(IO.Path.GetFullPath(dataset.Workspace.PathName).TrimEnd(IO.Path.DirectorySeparatorChar), folder) Then Return True
            Next
            Return False
        End Function
    End Module
End Namespace
