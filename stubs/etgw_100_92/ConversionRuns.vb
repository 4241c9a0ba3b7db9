' Working replacement for the core component etgw_100_92: the conversion runs of WGTEGeneralFR that the
' wizards call (ET_PolygonToPolylineRun, ET_PolylineToPointRun, ET_PolygonToPointRun, ET_ExportNodesRun,
' ET_FillHolesRun, ET_FeaturesToEHPolygonRun, ET_FixGeometryRun): each finds the input layer by name in
' the map it is given and hands on to the matching conversion of ETGW_Core (Conversions.vb), which
' writes the output shapefile. Each returns True when the output was written, else False with the
' reason in its last (ByRef) argument; only ET_FeaturesToEHPolygonRun answers the other way round,
' True when it failed, as its wizard reads it.
Imports System.IO
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase

Namespace etgw_100_92
    Partial Public Class WGTEGeneralFR
        Implements _WGTEGeneralFR

        ''' <summary>The feature class of the map's feature layer of this name, Nothing (with the reason in message) when there is none.</summary>
        Friend Shared Function LayerClass(ByVal map As IMap, ByVal layerName As String, ByRef message As String) As IFeatureClass
            For i = 0 To map.LayerCount - 1
                Dim layer = TryCast(map.Layer(i), IFeatureLayer)
                If layer IsNot Nothing AndAlso layer.Name = layerName Then Return layer.FeatureClass
            Next
            message = layerName & ": no such layer in the map"
            Return Nothing
        End Function

        ''' <summary>Writes each polygon of the layer as a polyline of its rings (ETGW_Core.PolygonToPolyline).</summary>
        Public Function ET_PolygonToPolylineRun(ByVal layerName As String, ByVal outPath As String, ByVal map As IMap, ByRef message As String) As Boolean
            Dim input = LayerClass(map, layerName, message)
            Return input IsNot Nothing AndAlso New ETGW_CoreClass().PolygonToPolyline(input, outPath, message) IsNot Nothing
        End Function

        ''' <summary>
        ''' Writes points of the layer's polylines (ETGW_Core.PolylineToPoint2): pointType "START_END",
        ''' "Nodes" or "ALL"; atBends adds a point at each bend (inner vertex, where the line changes
        ''' its angle); removeDuplicates keeps one point for each place. onlyOneText (the text of the
        ''' choice shown beside the angle option) and outIdText (a label) are texts the run needs not.
        ''' </summary>
        Public Function ET_PolylineToPointRun(ByVal layerName As String, ByVal outPath As String, ByVal pointType As String, ByVal atBends As Boolean, ByVal onlyOneText As String, ByVal removeDuplicates As Boolean, ByVal outIdText As String, ByVal map As IMap, ByRef message As String) As Boolean
            Dim input = LayerClass(map, layerName, message)
            Return input IsNot Nothing AndAlso New ETGW_CoreClass().PolylineToPoint2(input, outPath, pointType, removeDuplicates, False, atBends, message) IsNot Nothing
        End Function

        ''' <summary>
        ''' Writes points of the layer's polygons (ETGW_Core.PolygonToPoint with pointType "CENTROID",
        ''' "LABEL", "INSIDE" or "ALL"). Without preserveDuplicates, a point whose place repeats an
        ''' earlier one is left out (ETGW_Core.RemoveExactDuplicates). outIdText is a label the run needs not.
        ''' </summary>
        Public Function ET_PolygonToPointRun(ByVal layerName As String, ByVal outPath As String, ByVal pointType As String, ByVal preserveDuplicates As Boolean, ByVal outIdText As String, ByVal map As IMap, ByRef message As String) As Boolean
            Dim input = LayerClass(map, layerName, message)
            If input Is Nothing Then Return False
            Dim core As New ETGW_CoreClass
            If preserveDuplicates Then Return core.PolygonToPoint(input, outPath, pointType, False, message) IsNot Nothing
            ' All the points go first to a scratch shapefile beside the output, which the duplicates
            ' pass reads and which is deleted afterwards.
            Dim scratch = Path.Combine(Path.GetDirectoryName(Path.GetFullPath(outPath)), "_" & Guid.NewGuid().ToString("N").Substring(0, 8) & ".shp")
            Try
                Dim points = core.PolygonToPoint(input, scratch, pointType, False, message)
                Return points IsNot Nothing AndAlso core.RemoveExactDuplicates(points, outPath, Nothing, message) IsNot Nothing
            Finally
                ConversionOutput.DeleteShapefile(scratch)
            End Try
        End Function

        ''' <summary>
        ''' Writes the nodes of the layer's polylines (ETGW_Core.ExportNodes) of the kinds asked for:
        ''' allNodes every node, danglers the dead ends (one line end), pseudo the pseudo nodes (two line
        ''' ends); idField names the field of the lines that each node carries. The output replaces a
        ''' dataset of its name (the user agreed to that in the save dialog). statusText is a label the
        ''' run needs not.
        ''' </summary>
        Public Function ET_ExportNodesRun(ByVal layerName As String, ByVal outPath As String, ByVal allNodes As Boolean, ByVal danglers As Boolean, ByVal pseudo As Boolean, ByVal statusText As String, ByVal idField As String, ByVal map As IMap, ByRef message As String) As Boolean Implements _WGTEGeneralFR.ET_ExportNodesRun
            Dim input = LayerClass(map, layerName, message)
            If input Is Nothing Then Return False
            ConversionOutput.DeleteShapefile(outPath)
            Return New ETGW_CoreClass().ExportNodes(input, outPath, allNodes OrElse pseudo, allNodes, allNodes OrElse danglers, idField, message) IsNot Nothing
        End Function

        ''' <summary>
        ''' Writes the layer's polygons with every hole filled (ETGW_Core.FillPolygonHoles) and a log of
        ''' the holes filled beside the output (its name with "_log.txt"), whose path comes back in
        ''' result; on failure result holds the reason. xyTolerance (the tolerance the wizard offers, for
        ''' coordinates that count as one) and progressText change nothing in filling a hole.
        ''' </summary>
        Public Function ET_FillHolesRun(ByVal layerName As String, ByVal outPath As String, ByVal xyTolerance As Double, ByVal progressText As String, ByVal map As IMap, ByRef result As String) As Boolean
            Dim input = LayerClass(map, layerName, result)
            If input Is Nothing Then Return False
            Dim output = New ETGW_CoreClass().FillPolygonHoles(input, outPath, 0, result)
            If output Is Nothing Then Return False
            Dim filled = 0
            Dim polygons = 0
            Dim counted = output.FindField("ET_Exp")
            Dim cursor = output.Search(Nothing, False)
            Dim feature = cursor.NextFeature()
            While feature IsNot Nothing
                filled += CInt(feature.Value(counted))
                polygons += If(CInt(feature.Value(counted)) > 0, 1, 0)
                feature = cursor.NextFeature()
            End While
            result = Path.ChangeExtension(Path.GetFullPath(outPath), Nothing) & "_log.txt"
            File.WriteAllText(result, layerName & ": " & filled & " holes filled in " & polygons & " polygons, written to " & outPath & Environment.NewLine)
            Return True
        End Function

        ''' <summary>
        ''' Writes a polygon around each feature of the layer, of the kind the wizard's operation key
        ''' names: "banding" the rectangle of its extent (ETGW_Core.FeaturesToEnvelopes), "heatming" its
        ''' convex hull (FeaturesToConvexPolygons), "bufflines" its smallest enclosing circle
        ''' (FeaturesToBoundingCircles); any other key fails. The output replaces a dataset of its
        ''' name. True when the run failed (the reason in result), False when the output was written;
        ''' progressText and errorText are labels the run needs not.
        ''' </summary>
        Public Function ET_FeaturesToEHPolygonRun(ByVal layerName As String, ByVal outPath As String, ByVal progressText As String, ByVal kind As String, ByVal errorText As String, ByVal map As IMap, ByRef result As String) As Boolean
            Dim input = LayerClass(map, layerName, result)
            If input Is Nothing Then Return True
            Dim core As New ETGW_CoreClass
            If Not {"banding", "heatming", "bufflines"}.Contains(kind) Then
                result = kind & ": no such operation"
                Return True
            End If
            ConversionOutput.DeleteShapefile(outPath)
            Dim output As IFeatureClass
            Select Case kind
                Case "banding" : output = core.FeaturesToEnvelopes(input, outPath, result)
                Case "heatming" : output = core.FeaturesToConvexPolygons(input, outPath, result)
                Case Else : output = core.FeaturesToBoundingCircles(input, outPath, result)
            End Select
            Return output Is Nothing
        End Function

        ''' <summary>
        ''' Writes each part of each feature of the layer as a feature of its own (ETGW_Core.Explode),
        ''' replacing a dataset of its name. errorText is a label the run needs not.
        ''' </summary>
        Public Function ET_FixGeometryRun(ByVal layerName As String, ByVal outPath As String, ByVal errorText As String, ByVal map As IMap, ByRef result As String) As Boolean
            Dim input = LayerClass(map, layerName, result)
            If input Is Nothing Then Return False
            ConversionOutput.DeleteShapefile(outPath)
            Return New ETGW_CoreClass().Explode(input, outPath, result) IsNot Nothing
        End Function
    End Class
End Namespace
