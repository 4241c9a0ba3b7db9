' Working replacement for the core component etgw_100_92: the builder runs of WGTEGeneralFR that the
' builder wizards call (ET_PointToPolylineRun, ET_PointToPolygonRun, ET_ConnectPointsRun,
' ET_PolylineToPolygonRun, ET_PointToMultipointRun): each finds
' its layer by name in the map it is given (InputFor, GeneralizeRuns.vb, which deletes an output the
' user confirmed to replace) and hands on to the matching operation of ETGW_Core (Builders.vb). Each
' returns True when the output was written, else False with the reason in its message.
Imports ESRI.ArcGIS.Carto

Namespace etgw_100_92
    Partial Public Class WGTEGeneralFR
        ''' <summary>
        ''' Writes one polyline for each value of idField through the layer's points holding it
        ''' (ETGW_Core.PointToPolyline), in orderField's order when useOrder is set. Each line carries
        ''' the fields of its first point, linkField among them; toolName and statusText (the log's
        ''' tool name, the progress line) are not kept.
        ''' </summary>
        Public Function ET_PointToPolylineRun(ByVal layerName As String, ByVal outPath As String, ByVal idField As String, ByVal useOrder As Boolean, ByVal orderField As String, ByVal toolName As String, ByVal linkField As String, ByVal statusText As String, ByVal map As IMap, ByRef message As String) As Boolean
            Dim input = InputFor(map, layerName, outPath, message)
            Return input IsNot Nothing AndAlso New ETGW_CoreClass().PointToPolyline(input, outPath, idField, useOrder, orderField, message) IsNot Nothing
        End Function

        ''' <summary>
        ''' Writes one polygon for each value of idField, its ring through the layer's points holding
        ''' it (ETGW_Core.PointToPolygon), taken as ET_PointToPolylineRun takes them.
        ''' </summary>
        Public Function ET_PointToPolygonRun(ByVal layerName As String, ByVal outPath As String, ByVal idField As String, ByVal useOrder As Boolean, ByVal orderField As String, ByVal toolName As String, ByVal linkField As String, ByVal statusText As String, ByVal map As IMap, ByRef message As String) As Boolean
            Dim input = InputFor(map, layerName, outPath, message)
            Return input IsNot Nothing AndAlso New ETGW_CoreClass().PointToPolygon(input, outPath, idField, useOrder, orderField, message) IsNot Nothing
        End Function

        ''' <summary>Joins the layer's points into chains of nearest neighbours no farther apart than cutOff (any distance when 0) (ETGW_Core.ConnectPoints).</summary>
        Public Function ET_ConnectPointsRun(ByVal layerName As String, ByVal outPath As String, ByVal map As IMap, ByRef message As String, ByVal cutOff As Double) As Boolean
            Dim input = InputFor(map, layerName, outPath, message)
            Return input IsNot Nothing AndAlso New ETGW_CoreClass().ConnectPoints(input, outPath, cutOff, message) IsNot Nothing
        End Function

        ''' <summary>
        ''' Writes polygons of the layer's polylines. With chain set, the lines of all features are
        ''' taken together and every face they enclose is a polygon (ETGW_Core.BuildPolygons; with
        ''' close set, line ends within tolerance of another line are moved onto it first); else each
        ''' polyline gives the polygon of its closed parts (ETGW_Core.PolylineToPolygon; with close
        ''' set, a part whose ends lie within tolerance is closed). outFolder (a hidden text, empty
        ''' here) is not needed beside the output's full path.
        ''' </summary>
        Public Function ET_PolylineToPolygonRun(ByVal layerName As String, ByVal outPath As String, ByVal outFolder As String, ByVal chain As Boolean, ByVal close As Boolean, ByVal tolerance As Double, ByVal map As IMap) As Boolean
            Dim message As String = Nothing
            Dim input = InputFor(map, layerName, outPath, message)
            If input Is Nothing Then Return False
            Dim core As New ETGW_CoreClass
            If chain Then Return core.BuildPolygons(input, outPath, close, tolerance, message) IsNot Nothing
            Return core.PolylineToPolygon(input, outPath, close, tolerance, message) IsNot Nothing
        End Function

        ''' <summary>Writes one multipoint for each value of idField, of the layer's points holding it (ETGW_Core.PointToMultipoint). label (a hidden text) is not kept.</summary>
        Public Function ET_PointToMultipointRun(ByVal layerName As String, ByVal outPath As String, ByVal idField As String, ByVal label As String, ByVal map As IMap, ByRef message As String) As Boolean
            Dim input = InputFor(map, layerName, outPath, message)
            Return input IsNot Nothing AndAlso New ETGW_CoreClass().PointToMultipoint(input, outPath, idField, message) IsNot Nothing
        End Function
    End Class
End Namespace
