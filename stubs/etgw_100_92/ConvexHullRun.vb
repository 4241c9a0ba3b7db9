' Working replacement for the core component etgw_100_92: WGTEGeneralFR.ET_ConvexHullRun, the convex
' hull of a layer of the map, buffered on request, written as a polygon shapefile.
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geometry

Namespace etgw_100_92
    Partial Public Class WGTEGeneralFR
        ''' <summary>
        ''' Writes the convex hull of the feature layer named layerName in map to outPath, grown by
        ''' bufferDistance when buffer is set. False when the map holds no such layer or no hull
        ''' could be written.
        ''' </summary>
        Public Function ET_ConvexHullRun(ByVal layerName As String, ByVal outPath As String, ByVal buffer As Boolean, ByVal bufferDistance As Double, ByVal progressMessage As String, ByVal map As IMap) As Boolean
            For i = 0 To map.LayerCount - 1
                Dim layer = TryCast(map.Layer(i), IFeatureLayer)
                If layer Is Nothing OrElse layer.Name <> layerName Then Continue For
                Dim name As String = ""
                Dim output = New ETGW_CoreClass().ConvexHull(layer.FeatureClass, outPath, name)
                If output Is Nothing Then Return False
                If buffer Then
                    Dim hull = output.Search(Nothing, False).NextFeature()
                    hull.Shape = GeometryBase.FromNts(DirectCast(hull.Shape, GeometryBase).Nts.Buffer(bufferDistance))
                    hull.Store()
                End If
                Return True
            Next
            Return False
        End Function
    End Class
End Namespace
