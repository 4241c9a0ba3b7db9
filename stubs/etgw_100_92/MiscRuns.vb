' Working replacement for the core component etgw_100_92: the runs of WGTEGeneralFR that the misc
' wizards call (ET_PolygonCharacteristicsRun, ET_DispersePointsRun, ET_ShapeToShapeZRun,
' ET_DefineAdjacencyRun, ET_InterpolateContoursRun, ET_PolygonToPolylineAdvancedRun,
' ET_PointToPolylineZMRun): each finds its layer by name in the map it is given (LayerClass,
' ConversionRuns.vb; InputFor, GeneralizeRuns.vb, which deletes the output the user confirmed to
' replace) and hands on to the matching operation of ETGW_Core (Attributes.vb, Polygons.vb, Batch.vb).
' Each returns True when the output was written, else False with the reason in its ByRef message.
Imports ESRI.ArcGIS.Carto

Namespace etgw_100_92
    Partial Public Class WGTEGeneralFR
        ''' <summary>
        ''' Adds the polygon characteristics (ETGW_Core.PolygonCharacteristicsSameFC: area, greatest
        ''' length, perimeter, vertex count, two decimals as the tool's default) to the layer's polygons:
        ''' sameFC writes them into the layer's own class, else into a copy of it at outPath
        ''' (ETGW_Core.ExportToShapefile).
        ''' </summary>
        Public Function ET_PolygonCharacteristicsRun(ByVal layerName As String, ByVal outPath As String, ByVal sameFC As Boolean, ByVal map As IMap, ByRef message As String) As Boolean
            Dim core As New ETGW_CoreClass
            Dim target = If(sameFC, LayerClass(map, layerName, message), InputFor(map, layerName, outPath, message))
            If target IsNot Nothing AndAlso Not sameFC Then target = core.ExportToShapefile(target, outPath, "")
            Return target IsNot Nothing AndAlso core.PolygonCharacteristicsSameFC(target, 2, message)
        End Function

        ''' <summary>
        ''' Writes the layer's points with those closer than distance to one another spread on a circle
        ''' (ETGW_Core.DispersePoints). outputLabel is a label the run needs not.
        ''' </summary>
        Public Function ET_DispersePointsRun(ByVal layerName As String, ByVal outPath As String, ByVal distance As Double, ByVal outputLabel As String, ByVal map As IMap, ByRef message As String) As Boolean
            Dim input = InputFor(map, layerName, outPath, message)
            Return input IsNot Nothing AndAlso New ETGW_CoreClass().DispersePoints(input, outPath, distance, message) IsNot Nothing
        End Function

        ''' <summary>
        ''' Writes the layer's features with Z values, each vertex's Z the value of heightField
        ''' (ETGW_Core.ShapeToShapeZ). colour is the display colour the wizard names; the run needs it not.
        ''' </summary>
        Public Function ET_ShapeToShapeZRun(ByVal layerName As String, ByVal outPath As String, ByVal heightField As String, ByVal colour As String, ByVal map As IMap, ByRef message As String) As Boolean
            Dim input = InputFor(map, layerName, outPath, message)
            Return input IsNot Nothing AndAlso New ETGW_CoreClass().ShapeToShapeZ(input, outPath, heightField, message) IsNot Nothing
        End Function

        ''' <summary>
        ''' Writes the layer's polygons each with the ids (values of idField) of the polygons sharing a
        ''' stretch of its outline (ETGW_Core.PolygonAdjacency). statusText is a label the run needs not.
        ''' </summary>
        Public Function ET_DefineAdjacencyRun(ByVal layerName As String, ByVal outPath As String, ByVal idField As String, ByVal statusText As String, ByVal map As IMap, ByRef message As String) As Boolean
            Dim input = InputFor(map, layerName, outPath, message)
            Return input IsNot Nothing AndAlso New ETGW_CoreClass().PolygonAdjacency(input, outPath, idField, message) IsNot Nothing
        End Function

        ''' <summary>
        ''' Writes the contours of the layer's polygons with Z values (TIN triangles) at the heights
        ''' base, base + interval, ... (ETGW_Core.InterpolateContours). modeText is a label the run needs not.
        ''' </summary>
        Public Function ET_InterpolateContoursRun(ByVal layerName As String, ByVal outPath As String, ByVal modeText As String, ByVal base As Double, ByVal interval As Double, ByVal map As IMap, ByRef message As String) As Boolean
            Dim input = InputFor(map, layerName, outPath, message)
            Return input IsNot Nothing AndAlso New ETGW_CoreClass().InterpolateContours(input, outPath, base, interval, message) IsNot Nothing
        End Function

        ''' <summary>
        ''' Writes the outlines of the layer's polygons cut where they meet, each stretch once
        ''' (ETGW_Core.PolygonToPolylineAdvanced), coordinates within fuzzy taken as one; a stretch
        ''' between polygons of one value of field is left out. With addOverlaps, the areas where
        ''' polygons overlap go to overlapsPath.
        ''' </summary>
        Public Function ET_PolygonToPolylineAdvancedRun(ByVal layerName As String, ByVal outPath As String, ByVal fuzzy As Double, ByVal field As String, ByVal map As IMap, ByRef message As String, ByVal addOverlaps As Boolean, ByVal overlapsPath As String) As Boolean
            Dim input = InputFor(map, layerName, outPath, message)
            If input Is Nothing Then Return False
            If addOverlaps Then ConversionOutput.DeleteShapefile(overlapsPath)
            Return New ETGW_CoreClass().PolygonToPolylineAdvanced(input, outPath, fuzzy, field, addOverlaps, overlapsPath, Nothing, message) IsNot Nothing
        End Function

        ''' <summary>
        ''' Writes a line with Z values through the layer's points of each value of idField
        ''' (ETGW_Core.PointToPolylineZM), in orderField's order when useOrder; outputKind "0" makes
        ''' polylines, any other closes each group into a polygon (PointToPolygonZM). zFields names the
        ''' Z field first (a second field after "," or "/" is the M field); zmText the kind of values
        ''' asked for (Z, M or both); statusText and linkField are texts the run needs not.
        ''' </summary>
        Public Function ET_PointToPolylineZMRun(ByVal layerName As String, ByVal outPath As String, ByVal idField As String, ByVal useOrder As Boolean, ByVal orderField As String, ByVal outputKind As String, ByVal statusText As String, ByVal zFields As String, ByVal zmText As String, ByVal linkField As String, ByVal map As IMap, ByRef message As String) As Boolean
            Dim input = InputFor(map, layerName, outPath, message)
            If input Is Nothing Then Return False
            Dim zField = zFields.Replace(","c, ":"c).Replace("/"c, ":"c)
            Dim core As New ETGW_CoreClass
            If outputKind = "0" Then Return core.PointToPolylineZM(input, outPath, idField, useOrder, orderField, zField, zmText, message) IsNot Nothing
            Return core.PointToPolygonZM(input, outPath, idField, useOrder, orderField, zField, zmText, message) IsNot Nothing
        End Function
    End Class
End Namespace
