' Stand-in for the host's ESRI.ArcGIS.Carto.IFeatureSelection, the selection of a feature layer: its
' set of selected features, emptied by Clear (FeatureLayerClass implements it; the host stand-in
' selects nothing).
Imports ESRI.ArcGIS.Geodatabase

Namespace ESRI.ArcGIS.Carto
    Public Interface IFeatureSelection
        ReadOnly Property SelectionSet() As ISelectionSet
        Sub Clear()
    End Interface
End Namespace
