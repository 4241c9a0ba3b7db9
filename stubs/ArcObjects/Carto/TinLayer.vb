' Stand-in for the host's TIN layer, ESRI.ArcGIS.Carto.TinLayer (TinLayerClass): a named map layer
' showing a TIN dataset (ITinLayer.Dataset); as an IGeoDataset it gives its TIN's spatial reference
' and extent. Named finds the TIN layer of a name in the running application's focus map.
Imports ESRI.ArcGIS.Geodatabase

Namespace ESRI.ArcGIS.Carto
    Public Class TinLayerClass
        Implements ITinLayer, IGeoDataset

        Public Property Name() As String = "" Implements ILayer.Name
        Public Property Dataset() As ITin Implements ITinLayer.Dataset

        Public ReadOnly Property SpatialReference() As ESRI.ArcGIS.Geometry.ISpatialReference Implements IGeoDataset.SpatialReference
            Get
                Return CType(Dataset, IGeoDataset).SpatialReference
            End Get
        End Property

        Public ReadOnly Property Extent() As ESRI.ArcGIS.Geometry.IEnvelope Implements IGeoDataset.Extent
            Get
                Return CType(Dataset, IGeoDataset).Extent
            End Get
        End Property

        ''' <summary>The TIN layer of this name in the running application's focus map, or Nothing.</summary>
        Public Shared Function Named(ByVal name As String) As ITinLayer
            If ESRI.ArcGIS.Framework.AppRef.Running Is Nothing Then Return Nothing
            Dim map = CType(ESRI.ArcGIS.Framework.AppRef.Running.Document, ESRI.ArcGIS.ArcMapUI.IMxDocument).FocusMap
            For i = 0 To map.LayerCount - 1
                Dim layer = TryCast(map.Layer(i), ITinLayer)
                If layer IsNot Nothing AndAlso layer.Name = name Then Return layer
            Next
            Return Nothing
        End Function
    End Class
End Namespace
