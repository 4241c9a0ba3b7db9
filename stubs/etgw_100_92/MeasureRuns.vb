' Working replacement for the core component etgw_100_92: the measure runs of WGTEGeneralFR that the
' measure wizards call (ET_PointDistanceRun, ET_PointAngleAndPositionRun, ET_MeasurePointsRun,
' ET_RandomPointsOnPolylinesRun, ET_RandomPointsInPolygonsRun, ET_PerpendicularsRun, ET_CogoInverseRun,
' ET_StationLinesRun, ET_StationPointsRun, ET_FeatureDistanceSame, ET_PointOnPolylineRun): each
' finds its layers by name in the map it is given (InputsFor, OverlayRuns.vb, which deletes the output
' the wizard has had the user confirm to replace) and hands on to the matching operation of ETGW_Core
' (Measures.vb), with the first layer's spatial reference. ET_PointAngleAndPositionRun returns as an
' HRESULT (its wizard shows success on False); the others True when the output was written, else False
' with the reason in their message.
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase

Namespace etgw_100_92
    Partial Public Class WGTEGeneralFR
        Private Shared Function SpatialReferenceOf(ByVal fc As IFeatureClass) As ESRI.ArcGIS.Geometry.ISpatialReference
            Return DirectCast(fc, IGeoDataset).SpatialReference
        End Function

        ''' <summary>Pairs each point of the first layer with each point of the second within tolerance (ETGW_Core.PointDistance).</summary>
        Public Function ET_PointDistanceRun(ByVal fromLayer As String, ByVal nearLayer As String, ByVal outPath As String, ByRef message As String, ByVal tolerance As Double, ByVal map As IMap) As Boolean
            Dim input, near As IFeatureClass
            Return InputsFor(map, fromLayer, nearLayer, outPath, input, near, message) AndAlso New ETGW_CoreClass().PointDistance(input, near, outPath, tolerance, SpatialReferenceOf(input), message) IsNot Nothing
        End Function

        ''' <summary>
        ''' The angle and side of the nearest line of the line layer within tolerance for each point of
        ''' the point layer (ETGW_Core.PointAngleAndPosition). statusText is the progress line's text.
        ''' False when the output was written, True on an error with its reason in message.
        ''' </summary>
        Public Function ET_PointAngleAndPositionRun(ByVal pointLayer As String, ByVal lineLayer As String, ByVal outPath As String, ByVal statusText As String, ByVal tolerance As Double, ByVal map As IMap, ByRef message As String) As Boolean
            Dim input, lines As IFeatureClass
            Return Not (InputsFor(map, pointLayer, lineLayer, outPath, input, lines, message) AndAlso New ETGW_CoreClass().PointAngleAndPosition(input, lines, outPath, tolerance, SpatialReferenceOf(input), message) IsNot Nothing)
        End Function

        ''' <summary>The measure along the nearest line of the line layer within tolerance for each point of the point layer (ETGW_Core.MeasurePoints). category names the output's kind of location.</summary>
        Public Function ET_MeasurePointsRun(ByVal pointLayer As String, ByVal lineLayer As String, ByVal outPath As String, ByVal category As String, ByVal tolerance As Double, ByVal map As IMap, ByRef message As String) As Boolean
            Dim input, lines As IFeatureClass
            Return InputsFor(map, pointLayer, lineLayer, outPath, input, lines, message) AndAlso New ETGW_CoreClass().MeasurePoints(input, lines, outPath, tolerance, SpatialReferenceOf(input), message) IsNot Nothing
        End Function

        ''' <summary>The name when it is a field of the class, else "" (the wizards pass a word such as "NUMERIC" for a fixed count).</summary>
        Private Shared Function FieldOrNone(ByVal fc As IFeatureClass, ByVal name As String) As String
            Return If(Not String.IsNullOrEmpty(name) AndAlso fc.FindField(name) >= 0, name, "")
        End Function

        ''' <summary>
        ''' Random points on each line of the layer (ETGW_Core.RandomPointsOnPolyline): as many as its
        ''' field countField says when that names a field, else count, no two neighbours along the line
        ''' more than maxShift apart.
        ''' </summary>
        Public Function ET_RandomPointsOnPolylinesRun(ByVal layerName As String, ByVal outPath As String, ByVal countField As String, ByVal count As Integer, ByVal map As IMap, ByRef message As String, ByVal maxShift As Integer) As Boolean
            Dim input = InputFor(map, layerName, outPath, message)
            Return input IsNot Nothing AndAlso New ETGW_CoreClass().RandomPointsOnPolyline(input, outPath, FieldOrNone(input, countField), count, message, maxShift) IsNot Nothing
        End Function

        ''' <summary>
        ''' Random points in each polygon of the layer (ETGW_Core.RandomPointsInPolygon): as many as its
        ''' field countField says when that names a field, else count; no more than maxObjectId in all
        ''' (the wizard's maximum number of points).
        ''' </summary>
        Public Function ET_RandomPointsInPolygonsRun(ByVal layerName As String, ByVal outPath As String, ByVal countField As String, ByVal count As Integer, ByVal map As IMap, ByRef message As String, ByVal maxObjectId As Integer) As Boolean
            Dim input = InputFor(map, layerName, outPath, message)
            Return input IsNot Nothing AndAlso New ETGW_CoreClass().RandomPointsInPolygon(input, outPath, FieldOrNone(input, countField), 0, message, count, maxObjectId) IsNot Nothing
        End Function

        ''' <summary>The perpendicular from each point of the point layer to the nearest line of the line layer within tolerance (ETGW_Core.Perpendiculars_PointsToPolylines). style names the kind of line drawn.</summary>
        Public Function ET_PerpendicularsRun(ByVal pointLayer As String, ByVal lineLayer As String, ByVal outPath As String, ByVal style As String, ByVal tolerance As Double, ByVal map As IMap, ByRef message As String) As Boolean
            Dim input, lines As IFeatureClass
            Return InputsFor(map, pointLayer, lineLayer, outPath, input, lines, message) AndAlso New ETGW_CoreClass().Perpendiculars_PointsToPolylines(input, lines, outPath, tolerance, message) IsNot Nothing
        End Function

        ''' <summary>
        ''' COGO inverse of the class's lines or polygon rings, written to outPath, replacing a dataset
        ''' there (ETGW_Core.CogoInverse): distances in map units with distanceDecimals decimals,
        ''' directions counted as system names them ("Azimuth", "Angle", "Quadrant Bearing", "Compass
        ''' Points"; any other: azimuth) with directionDecimals decimals, Z values used when useZM is
        ''' "true". useXY, angleUnits and execute ask nothing of the core: directions are decimal degrees.
        ''' True when the output was written, else False with the reason in message.
        ''' </summary>
        Public Function ET_CogoInverseRun(ByVal input As IFeatureClass, ByVal outPath As String, ByVal useXY As String, ByVal useZM As String, ByVal system As String, ByVal angleUnits As String, ByVal distanceDecimals As Integer, ByVal directionDecimals As Integer, ByVal execute As String, ByVal map As IMap, ByRef message As String) As Boolean
            ConversionOutput.DeleteShapefile(outPath)
            Return New ETGW_CoreClass().CogoInverse(input, outPath, Not String.Equals(useZM, "true", StringComparison.OrdinalIgnoreCase), False, "", system, distanceDecimals, directionDecimals, message) IsNot Nothing
        End Function

        ''' <summary>
        ''' Station lines across the layer's lines every stationDistance (ETGW_Core.StationLines), to the
        ''' side "Both", "Left" or "Right". style "DIRECTED" draws them length long on each side; the
        ''' other styles (which the wizard gives no length) as long as stationDistance.
        ''' </summary>
        Public Function ET_StationLinesRun(ByVal layerName As String, ByVal outPath As String, ByVal stationDistance As Double, ByVal side As String, ByVal style As String, ByVal length As Double, ByVal map As IMap, ByRef message As String) As Boolean
            Dim input = InputFor(map, layerName, outPath, message)
            Return input IsNot Nothing AndAlso New ETGW_CoreClass().StationLines(input, outPath, stationDistance, side.ToUpperInvariant(), "M", 0, message, If(style = "DIRECTED", length, 0)) IsNot Nothing
        End Function

        ''' <summary>A point every interval along each line of the layer, and at its end (ETGW_Core.StationPoints), in the spatial reference given.</summary>
        Public Function ET_StationPointsRun(ByVal layerName As String, ByVal outPath As String, ByVal interval As Double, ByVal spatialReference As ESRI.ArcGIS.Geometry.ISpatialReference, ByVal map As IMap, ByRef message As String) As Boolean
            Dim input = InputFor(map, layerName, outPath, message)
            Return input IsNot Nothing AndAlso New ETGW_CoreClass().StationPoints(input, outPath, interval, True, spatialReference, message) IsNot Nothing
        End Function

        ''' <summary>
        ''' Pairs each feature of the layer with each other feature of it within distance
        ''' (ETGW_Core.PointDistance of the layer with itself; the core measures point layers and
        ''' refuses others). statusText is the progress line's text. True when the output was written.
        ''' </summary>
        Public Function ET_FeatureDistanceSame(ByVal layerName As String, ByVal outPath As String, ByVal statusText As String, ByVal distance As Double, ByVal map As IMap) As Boolean
            Dim message As String = ""
            Return ET_PointDistanceRun(layerName, layerName, outPath, message, distance, map)
        End Function

        ''' <summary>
        ''' Points along each line of the layer (ETGW_Core.PointsAlong): at its start and every
        ''' stationDistance (a share of the line's length, 0 to 1) of its length after it, and at its end
        ''' unless that lies within the snapping tolerance (in map units) of the last point. side names
        ''' the lines' side the wizard asks for; the points lie on the lines.
        ''' </summary>
        Public Function ET_PointOnPolylineRun(ByVal layerName As String, ByVal outPath As String, ByVal stationDistance As Double, ByVal side As String, ByVal tolerance As Double, ByVal map As IMap, ByRef message As String) As Boolean
            Dim input = InputFor(map, layerName, outPath, message)
            Return input IsNot Nothing AndAlso ETGW_Core.PointsAlong(input, outPath,
                Function(length)
                    If stationDistance <= 0 Then Throw New ArgumentException("the station distance must be greater than 0")
                    Return Enumerable.Range(0, CInt(Math.Floor(1 / stationDistance + 0.000000001)) + 1).Select(Function(k) Math.Min(k * stationDistance, 1) * length).ToList()
                End Function, tolerance, message) IsNot Nothing
        End Function
    End Class
End Namespace
