' Stand-in for the host's layers, ESRI.ArcGIS.Carto.ILayer, IFeatureLayer and FeatureLayerClass: a
' named layer over a feature class, with its selection (IFeatureSelection, FeatureSelection.vb); as an
' IGeoDataset it gives its class's spatial reference and extent.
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
        Implements IFeatureLayer, IFeatureSelection, IGeoDataset

        Public Property Name() As String = "" Implements ILayer.Name
        Public Property FeatureClass() As IFeatureClass Implements IFeatureLayer.FeatureClass
        Public ReadOnly Property SelectionSet() As ISelectionSet = New SelectionSet Implements IFeatureSelection.SelectionSet

        Public Sub Clear() Implements IFeatureSelection.Clear
            DirectCast(SelectionSet, SelectionSet).Ids.Clear()
        End Sub

        Public ReadOnly Property SpatialReference() As ESRI.ArcGIS.Geometry.ISpatialReference Implements IGeoDataset.SpatialReference
            Get
                Return DirectCast(FeatureClass, IGeoDataset).SpatialReference
            End Get
        End Property

        Public ReadOnly Property Extent() As ESRI.ArcGIS.Geometry.IEnvelope Implements IGeoDataset.Extent
            Get
                Return DirectCast(FeatureClass, IGeoDataset).Extent
            End Get
        End Property
    End Class
End Namespace
