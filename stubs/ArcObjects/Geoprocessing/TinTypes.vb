' Stand-in for the host's TIN (triangulated irregular network) datasets as a tool parameter sees them:
' ESRI.ArcGIS.Geodatabase.ITin (a TIN dataset), DETin (a TIN dataset value, held as its path text) and
' DETinType, ESRI.ArcGIS.Geoprocessing.GPTinLayerType, ESRI.ArcGIS.Carto.ITinLayer (a map layer
' showing a TIN; TinLayerClass, Carto/TinLayer.vb). A TIN dataset here is a shapefile of points with Z
' values (TinClass, Geodatabase/Tin.vb); a DETin value names one by its path or a TIN layer by its name.
Namespace ESRI.ArcGIS.Geodatabase
    Public Interface ITin
    End Interface

    Public Class DETin
        Implements IGPValue

        Private m_text As String = ""

        Public Function GetAsText() As String Implements IGPValue.GetAsText
            Return m_text
        End Function

        Public Function SetAsText(ByVal text As String) As IGPMessage Implements IGPValue.SetAsText
            m_text = If(text, "")
            Return New GPMessage
        End Function

        Public Function IsEmpty() As Boolean Implements IGPValue.IsEmpty
            Return m_text = ""
        End Function
    End Class

    Public Class DETinType
        Implements IGPDataType
    End Class
End Namespace

Namespace ESRI.ArcGIS.Geoprocessing
    Public Class GPTinLayerType
        Implements ESRI.ArcGIS.Geodatabase.IGPDataType
    End Class
End Namespace

Namespace ESRI.ArcGIS.Carto
    Public Interface ITinLayer
        Inherits ILayer
        ReadOnly Property Dataset() As ESRI.ArcGIS.Geodatabase.ITin
    End Interface
End Namespace
