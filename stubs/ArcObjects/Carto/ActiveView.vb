' Stand-in for the host's ESRI.ArcGIS.Carto.IActiveView: a map's view, redrawn on Refresh (MapClass
' tells its listeners through its Refreshed event); the view shows the whole map, so its extent is
' the extent of the map's feature layers together.
Namespace ESRI.ArcGIS.Carto
    Public Interface IActiveView
        Sub Refresh()
        ReadOnly Property Extent() As ESRI.ArcGIS.Geometry.IEnvelope
    End Interface

    Partial Public Class MapClass
        Implements IActiveView

        ''' <summary>Raised when the map's view is asked to redraw.</summary>
        Public Event Refreshed As EventHandler

        Public Sub Refresh() Implements IActiveView.Refresh
            RaiseEvent Refreshed(Me, EventArgs.Empty)
        End Sub

        Public ReadOnly Property Extent() As ESRI.ArcGIS.Geometry.IEnvelope Implements IActiveView.Extent
            Get
                Dim box As New ESRI.ArcGIS.Geometry.Envelope(New NetTopologySuite.Geometries.Envelope())
                For Each dataset In m_layers.OfType(Of ESRI.ArcGIS.Geodatabase.IGeoDataset)()
                    box.Union(dataset.Extent)
                Next
                Return box
            End Get
        End Property
    End Class
End Namespace
