' Stand-in for the host's layers, ESRI.ArcGIS.Carto.ILayer, IFeatureLayer and FeatureLayerClass: a
' named layer over a feature class, with its selection (IFeatureSelection, FeatureSelection.vb).
Imports ESRI.ArcGIS.Geodatabase

Namespace ESRI.ArcGIS.Carto
    Public Interface ILayer
        Property Name() As String
    End Interface

    Public Interface IFeatureLayer
        Inherits ILayer
        Property FeatureClass() As IFeatureClass
    End Interface

    Public Class FeatureLayerClass
        Implements IFeatureLayer, IFeatureSelection

        Public Property Name() As String = "" Implements ILayer.Name
        Public Property FeatureClass() As IFeatureClass Implements IFeatureLayer.FeatureClass
        Public ReadOnly Property SelectionSet() As ISelectionSet = New SelectionSet Implements IFeatureSelection.SelectionSet
    End Class
End Namespace
