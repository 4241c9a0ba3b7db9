' Working replacement for the core component etgw_100_92: the generalize, smooth, duplicates and ZM runs
' of WGTEGeneralFR that the wizards call (ET_Densify, ET_Generalize, ET_GeneralizePolygonsRun,
' ET_RemoveDuplicatesRun, ET_ThinPointsRun, ET_Smooth, ET_MultiPointZMToPointRun and the ZM runs): each
' finds the input layer by name in the map it is given and hands on to the matching operation of
' ETGW_Core (Generalize.vb, Smooth.vb, Duplicates.vb, ZM.vb, Vertices.vb), which writes the output
' shapefile, replacing one that exists (the wizard has had the user confirm it). Each returns True when
' the output was written. onlySelected (the layer's selected features only) takes the whole class: the
' layers hold no selection (IFeatureSelection), so the wizards never offer it.
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

Namespace etgw_100_92
    Partial Public Class WGTEGeneralFR
        ''' <summary>The class of the map's layer of this name (LayerClass), with any dataset at outPath deleted to be replaced.</summary>
        Private Shared Function InputFor(ByVal map As IMap, ByVal layerName As String, ByVal outPath As String, ByRef message As String) As IFeatureClass
            Dim input = LayerClass(map, layerName, message)
            If input IsNot Nothing Then ConversionOutput.DeleteShapefile(outPath)
            Return input
        End Function

        ''' <summary>
        ''' Densifies the layer's polylines (ETGW_Core.DensifyPolylines): segments longer than
        ''' maxSegment are cut (the wizard asks for it in either method); method "ANGLE" also adds
        ''' vertices where curves stray more than maxDeviation from their chords, "DISTANCE" not.
        ''' units names the distances' unit.
        ''' </summary>
        Public Function ET_Densify(ByVal layerName As String, ByVal outPath As String, ByVal method As String, ByVal maxDeviation As Double, ByVal maxSegment As Double, ByVal units As String, ByVal onlySelected As Boolean, ByVal map As IMap) As Boolean
            Dim message As String = ""
            Dim input = InputFor(map, layerName, outPath, message)
            If input Is Nothing Then Return False
            Return New ETGW_CoreClass().DensifyPolylines(input, outPath, maxSegment, If(method = "ANGLE", maxDeviation, 0), message) IsNot Nothing
        End Function

        ''' <summary>
        ''' Generalizes the layer's polylines or polygons within tolerance (ETGW_Core.GeneralizePolylines
        ''' or GeneralizePolygons, by the layer's shape type). progressText is the text of the progress line.
        ''' </summary>
        Public Function ET_Generalize(ByVal layerName As String, ByVal outPath As String, ByVal tolerance As Double, ByVal progressText As String, ByVal onlySelected As Boolean, ByVal map As IMap) As Boolean
            Dim message As String = ""
            Dim input = InputFor(map, layerName, outPath, message)
            If input Is Nothing Then Return False
            Dim core As New ETGW_CoreClass
            If input.ShapeType = esriGeometryType.esriGeometryPolygon Then Return core.GeneralizePolygons(input, outPath, tolerance, message) IsNot Nothing
            Return core.GeneralizePolylines(input, outPath, tolerance, message) IsNot Nothing
        End Function

        ''' <summary>
        ''' Generalizes the layer's polygons within tolerance (Douglas-Peucker). standAlone: each polygon
        ''' on its own, each ring kept a ring (ETGW_Core.GeneralizePolygons); else the outlines are cut
        ''' where they meet and each stretch between meeting places generalized once, so that a border
        ''' two polygons share stays shared, and each polygon is written as the faces of the new
        ''' outlines that lie in it, with its attributes. units names the tolerance's unit.
        ''' </summary>
        Public Function ET_GeneralizePolygonsRun(ByVal layerName As String, ByVal outPath As String, ByVal tolerance As Double, ByVal standAlone As Boolean, ByVal units As String, ByVal map As IMap, ByRef message As String) As Boolean
            Dim input = InputFor(map, layerName, outPath, message)
            If input Is Nothing OrElse standAlone Then Return input IsNot Nothing AndAlso New ETGW_CoreClass().GeneralizePolygons(input, outPath, tolerance, message) IsNot Nothing
            Dim outlines As New List(Of NetTopologySuite.Geometries.Geometry)
            Dim cursor = input.Search(Nothing, False)
            Dim feature = cursor.NextFeature()
            While feature IsNot Nothing
                If feature.Shape IsNot Nothing Then outlines.Add(DirectCast(feature.Shape, GeometryBase).Nts.Boundary)
                feature = cursor.NextFeature()
            End While
            Dim stretches As New NetTopologySuite.Operation.Linemerge.LineMerger
            stretches.Add(NetTopologySuite.Operation.Union.UnaryUnionOp.Union(outlines))
            Dim faces As New NetTopologySuite.Operation.Polygonize.Polygonizer
            faces.Add(stretches.GetMergedLineStrings().Select(Function(l) NetTopologySuite.Simplify.DouglasPeuckerSimplifier.Simplify(l, tolerance)).ToList())
            Dim all = faces.GetPolygons()
            Return ConversionOutput.Run(input, outPath, esriGeometryType.esriGeometryPolygon, {esriGeometryType.esriGeometryPolygon}, message,
                Sub(output, source, shape)
                    Dim mine = all.Where(Function(f) shape.Contains(f.InteriorPoint)).ToList()
                    If mine.Count > 0 Then output.Add(source, NetTopologySuite.Operation.Union.UnaryUnionOp.Union(mine))
                End Sub) IsNot Nothing
        End Function

        ''' <summary>
        ''' Writes the layer's features less the exact duplicates (ETGW_Core.RemoveExactDuplicates): of
        ''' an earlier feature, or, when referenceLayer names a layer of the map, of its features.
        ''' </summary>
        Public Function ET_RemoveDuplicatesRun(ByVal layerName As String, ByVal referenceLayer As String, ByVal outPath As String, ByVal statusText As String, ByVal map As IMap, ByRef message As String) As Boolean
            Dim input = InputFor(map, layerName, outPath, message)
            If input Is Nothing Then Return False
            Dim reference As IFeatureClass = Nothing
            If referenceLayer <> "" Then
                reference = LayerClass(map, referenceLayer, message)
                If reference Is Nothing Then Return False
            End If
            Return New ETGW_CoreClass().RemoveExactDuplicates(input, outPath, reference, message) IsNot Nothing
        End Function

        ''' <summary>
        ''' Writes the layer's points less those within distance of a point kept before them
        ''' (ETGW_Core.ThinPoints); referenceField, when it names a field, orders them highest first.
        ''' </summary>
        Public Function ET_ThinPointsRun(ByVal layerName As String, ByVal outPath As String, ByVal distance As Double, ByVal referenceField As String, ByVal map As IMap, ByRef message As String) As Boolean
            Dim input = InputFor(map, layerName, outPath, message)
            Return input IsNot Nothing AndAlso New ETGW_CoreClass().ThinPoints(input, outPath, distance, referenceField, message) IsNot Nothing
        End Function

        ''' <summary>
        ''' Smooths the layer's polylines into the clamped B-spline of their vertices
        ''' (ETGW_Core.SmoothPolylines3), first densified to densifyDistance and generalized within
        ''' generalizeDistance where these are above 0. method "BEZIER_INTERPOLATION" (B-spline): the
        ''' degree is overlap, the number of control points one span shares with the next;
        ''' "POINT_REMOVE" (Bezier): one curve through the whole line; any other ("PAEK", 3-point):
        ''' degree 2, each span led by 3 points. windowSize is the number of vertices written along each
        ''' span. A clamped curve keeps each line's ends, so a network stays joined whether or not
        ''' network is set; shapeType names the output's kind ("POLYLINE").
        ''' </summary>
        Public Function ET_Smooth(ByVal layerName As String, ByVal outPath As String, ByVal method As String, ByVal windowSize As Short, ByVal overlap As Short, ByVal shapeType As String, ByVal onlySelected As Boolean, ByVal network As Boolean, ByVal map As IMap, ByRef message As String, ByVal densifyDistance As Double, ByVal generalizeDistance As Double) As Boolean
            Dim input = InputFor(map, layerName, outPath, message)
            If input Is Nothing Then Return False
            Dim degree As Short
            Select Case method
                Case "BEZIER_INTERPOLATION" : degree = overlap
                Case "POINT_REMOVE" : degree = Short.MaxValue
                Case Else : degree = 2
            End Select
            Return New ETGW_CoreClass().SmoothPolylines3(input, outPath, "", degree, windowSize, False, densifyDistance, generalizeDistance, message) IsNot Nothing
        End Function

        ''' <summary>
        ''' Writes each point of the layer's shapes (a multipoint's points, the vertices of lines and
        ''' polygons) as a plain point with its Z and M values in the fields Z and M
        ''' (ETGW_Core.VerticesZMToPoint). statusText is the text of the progress line; a failure's
        ''' reason goes to message.
        ''' </summary>
        Public Function ET_MultiPointZMToPointRun(ByVal layerName As String, ByVal outPath As String, ByVal statusText As String, ByRef returnMessage As String, ByVal map As IMap, ByRef message As String) As Boolean
            Dim input = InputFor(map, layerName, outPath, message)
            Return input IsNot Nothing AndAlso New ETGW_CoreClass().VerticesZMToPoint(input, outPath, message) IsNot Nothing
        End Function

        ''' <summary>Writes the layer's shapes without their Z and M values (ETGW_Core.DropZM); a failure's reason goes to message.</summary>
        Public Function ET_ZMshapeToShapeRun(ByVal layerName As String, ByVal outPath As String, ByVal statusText As String, ByRef errorMessage As String, ByVal map As IMap, ByRef message As String) As Boolean
            Dim input = InputFor(map, layerName, outPath, message)
            Return input IsNot Nothing AndAlso New ETGW_CoreClass().DropZM(input, outPath, message) IsNot Nothing
        End Function

        ''' <summary>Writes each vertex of the layer's polygons as a plain point with its Z and M values in fields (ETGW_Core.VerticesZMToPoint).</summary>
        Public Function ET_PolygonZMToPointRun(ByVal layerName As String, ByVal outPath As String, ByVal statusText As String, ByRef errorMessage As String, ByVal map As IMap, ByRef message As String) As Boolean
            Return ET_MultiPointZMToPointRun(layerName, outPath, statusText, errorMessage, map, message)
        End Function

        ''' <summary>Writes each vertex of the layer's polylines as a plain point with its Z and M values in fields (ETGW_Core.VerticesZMToPoint).</summary>
        Public Function ET_PolylineZMToPointRun(ByVal layerName As String, ByVal outPath As String, ByVal statusText As String, ByRef errorMessage As String, ByVal map As IMap, ByRef message As String) As Boolean
            Return ET_MultiPointZMToPointRun(layerName, outPath, statusText, errorMessage, map, message)
        End Function

        ''' <summary>Writes the layer's points as plain points with their Z and M values in fields (ETGW_Core.PointZMToPoint).</summary>
        Public Function ET_PointZMToPointRun(ByVal layerName As String, ByVal outPath As String, ByVal statusText As String, ByRef errorMessage As String, ByVal map As IMap, ByRef message As String) As Boolean
            Dim input = InputFor(map, layerName, outPath, message)
            Return input IsNot Nothing AndAlso New ETGW_CoreClass().PointZMToPoint(input, outPath, message) IsNot Nothing
        End Function
    End Class
End Namespace
