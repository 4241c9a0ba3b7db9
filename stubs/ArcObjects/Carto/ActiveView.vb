' Stand-in for the host's ESRI.ArcGIS.Carto.IActiveView: a map's view, redrawn on Refresh (MapClass
' tells its listeners through its Refreshed event).
Namespace ESRI.ArcGIS.Carto
    Public Interface IActiveView
        Sub Refresh()
    End Interface

    Partial Public Class MapClass
        Implements IActiveView

        ''' <summary>Raised when the map's view is asked to redraw.</summary>
        Public Event Refreshed As EventHandler

        Public Sub Refresh() Implements IActiveView.Refresh
            RaiseEvent Refreshed(Me, EventArgs.Empty)
        End Sub
    End Class
End Namespace
