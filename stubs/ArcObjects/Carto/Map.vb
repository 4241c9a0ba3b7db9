' Stand-in for the host's map, ESRI.ArcGIS.Carto.IMap and its class MapClass: a named map that keeps
' its layers in drawing order (the newest layer on top, at index 0, as the host adds them); ClearSelection
' empties the selection of each of its feature layers.
Namespace ESRI.ArcGIS.Carto
    Public Interface IMap
        Property Name() As String
        ReadOnly Property LayerCount() As Integer
        ReadOnly Property Layer(ByVal index As Integer) As ILayer
        Sub AddLayer(ByVal layer As ILayer)
        Sub ClearSelection()
        ReadOnly Property SpatialReference() As ESRI.ArcGIS.Geometry.ISpatialReference
    End Interface

    Partial Public Class MapClass
        Implements IMap

        Private ReadOnly m_layers As New List(Of ILayer)

        Public Property Name() As String = "Layers" Implements IMap.Name

        Public ReadOnly Property LayerCount() As Integer Implements IMap.LayerCount
            Get
                Return m_layers.Count
            End Get
        End Property

        Public ReadOnly Property Layer(ByVal index As Integer) As ILayer Implements IMap.Layer
            Get
                Return m_layers(index)
            End Get
        End Property

        Public Sub AddLayer(ByVal layer As ILayer) Implements IMap.AddLayer
            m_layers.Insert(0, layer)
        End Sub

        Public Sub ClearSelection() Implements IMap.ClearSelection
            For Each selection In m_layers.OfType(Of IFeatureSelection)()
                selection.Clear()
            Next
        End Sub

        ''' <summary>The map's spatial reference: that of the first feature layer added to it, as the host takes it.</summary>
        Public ReadOnly Property SpatialReference() As ESRI.ArcGIS.Geometry.ISpatialReference Implements IMap.SpatialReference
            Get
                Dim first = m_layers.OfType(Of IFeatureLayer)().LastOrDefault(Function(l) l.FeatureClass IsNot Nothing)
                Return If(first Is Nothing, Nothing, CType(first.FeatureClass, ESRI.ArcGIS.Geodatabase.IGeoDataset).SpatialReference)
            End Get
        End Property
    End Class
End Namespace
