' Working replacement for the core component etgw_100_92: the runs of WGTEGeneralFR that the polygon
' wizards call (ET_AggregatePolygonsRun, ET_BuildPolygonRun, ET_CenterlinesRun, ET_DissolvePolygonsRun,
' ET_EliminateRun2 with the statistics and selections that choose the polygons to eliminate,
' ET_EliminationRun (small polygons of one layer absorbed into another's),
' ET_PartitionWithPolylineRun, ET_SmoothPolygonsRun, ET_PolygonGlobalSnap, ET_TransferAttributesRun,
' ET_TriangulatePolygonRun, ET_AdvancedMergeRun), with the core's constants and operator codes these
' wizards name. Each finds its layers by name in the map it is given (LayerClass, ConversionRuns.vb;
' InputFor, GeneralizeRuns.vb, which deletes the output the user confirmed to replace) and hands on to
' the matching operations of ETGW_Core (Polygons.vb, PolygonEdits.vb, Builders.vb, Batch.vb,
' Smooth.vb, Conversions.vb); where a run takes more than one operation, the ones before the last
' write to scratch shapefiles beside the output, deleted afterwards (Chained). Each returns True when
' the output was written, else False with the reason in its message.
Imports System.IO
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

Namespace etgw_100_92
    ''' <summary>The core's constants: the layer filter of every vector layer (point, multipoint, polyline and polygon layers).</summary>
    Public NotInheritable Class ET_100_92_Constants
        Public Const c_wLayAllvectorFeature As String = "point,multipoint,polyline,polygon"
    End Class

    ''' <summary>The operator of the advanced merge: which layer keeps the areas where the two overlap (ETGW_Core.AdvancedMerge's strictness).</summary>
    Public Enum etgwGENERALfrOperatorEnum As Short
        mgOperatorNoChange = -1
        mgOperatorLow = 0
        mgOperatorSame = 1
        mgOperatorHigh = 2
    End Enum

    Partial Public Class WGTEGeneralFR
        ''' <summary>The reason of a failed step, which the step's operation writes.</summary>
        Private NotInheritable Class Reason
            Public Text As String = ""
        End Class

        ''' <summary>An operation of ETGW_Core on a class, writing to outPath, with the reason of a failure in reason.Text.</summary>
        Private Delegate Function CoreStep(ByVal input As IFeatureClass, ByVal outPath As String, ByVal reason As Reason) As IFeatureClass

        ''' <summary>The step when the condition holds, else Nothing (a step Chained skips).</summary>
        Private Shared Function StepIf(ByVal condition As Boolean, ByVal [step] As CoreStep) As CoreStep
            Return If(condition, [step], Nothing)
        End Function

        ''' <summary>
        ''' Runs the steps in turn on the class of the map's layer (InputFor): each gets the class the
        ''' step before wrote and writes to a scratch shapefile beside outPath, the last to outPath; a
        ''' step given as Nothing is skipped. The scratch files are deleted. True when the last step
        ''' wrote its output, else False with the reason in message.
        ''' </summary>
        Private Shared Function Chained(ByVal map As IMap, ByVal layerName As String, ByVal outPath As String, ByRef message As String, ByVal ParamArray steps As CoreStep()) As Boolean
            Dim current = InputFor(map, layerName, outPath, message)
            Dim scratches As New List(Of String)
            Try
                Dim todo = steps.Where(Function(s) s IsNot Nothing).ToList()
                For i = 0 To todo.Count - 1
                    If current Is Nothing Then Exit For
                    Dim target = outPath
                    If i < todo.Count - 1 Then
                        target = Path.Combine(Path.GetDirectoryName(Path.GetFullPath(outPath)), "_" & Guid.NewGuid().ToString("N").Substring(0, 8) & ".shp")
                        scratches.Add(target)
                    End If
                    Dim why As New Reason
                    current = todo(i)(current, target, why)
                    If current Is Nothing Then message = why.Text
                Next
                Return current IsNot Nothing
            Finally
                For Each scratch In scratches
                    ConversionOutput.DeleteShapefile(scratch)
                Next
            End Try
        End Function

        ''' <summary>
        ''' Writes the layer's polygons closer together than tolerance as one (ETGW_Core.AggregatePolygons),
        ''' then, where maxArea is above 0, with their holes of at most maxArea filled
        ''' (ETGW_Core.FillPolygonHoles). buildStats, when not empty, adds COUNT, the number of the
        ''' layer's polygons each aggregate holds (ETGW_Core.CountContained); the wizard's option is a
        ''' hidden text (""), so none is added.
        ''' </summary>
        Public Function ET_AggregatePolygonsRun(ByVal layerName As String, ByVal outPath As String, ByVal tolerance As Double, ByVal buildStats As String, ByVal map As IMap, ByRef message As String, ByVal maxArea As Double) As Boolean
            Dim core As New ETGW_CoreClass
            Dim input = LayerClass(map, layerName, message)
            Return Chained(map, layerName, outPath, message,
                Function(fc, target, m) core.AggregatePolygons(fc, target, tolerance, 0, m.Text),
                StepIf(maxArea > 0, Function(fc, target, m) core.FillPolygonHoles(fc, target, maxArea, m.Text)),
                StepIf(Not String.IsNullOrEmpty(buildStats), Function(fc, target, m) core.CountContained(fc, input, target, "COUNT", m.Text)))
        End Function

        ''' <summary>
        ''' Writes the polygons that the layer's lines enclose (ETGW_Core.BuildPolygons); a polygon
        ''' layer gives its outlines as the lines (ETGW_Core.PolygonToPolyline), so overlapping polygons
        ''' give the faces they cut each other into. With clean, line ends within fuzzy of another line
        ''' are moved onto it first. toolName is the log's name of the tool.
        ''' </summary>
        Public Function ET_BuildPolygonRun(ByVal layerName As String, ByVal outPath As String, ByVal toolName As String, ByVal clean As Boolean, ByVal fuzzy As Double, ByVal map As IMap, ByRef message As String) As Boolean
            Dim core As New ETGW_CoreClass
            Return Chained(map, layerName, outPath, message,
                Function(fc, target, m) If(fc.ShapeType = esriGeometryType.esriGeometryPolygon, core.PolygonToPolyline(fc, target, m.Text), fc),
                Function(fc, target, m) core.BuildPolygons(fc, target, clean, fuzzy, m.Text))
        End Function

        ''' <summary>
        ''' Writes the centerline of each of the layer's polygons (ETGW_Core.CreateCenterlines):
        ''' holeOption "OUT" leaves the holes out (filled first, ETGW_Core.PreparedPolygons), "IN"
        ''' keeps them; with densify each outline is first densified to maxDistance; branches shorter
        ''' than minDistance are dropped; with smooth the lines are smoothed (ETGW_Core.SmoothPolylines3,
        ''' degree 3, five vertices a span, the smoothing wizard's defaults). statusText is the
        ''' progress line's text.
        ''' </summary>
        Public Function ET_CenterlinesRun(ByVal layerName As String, ByVal outPath As String, ByVal maxDistance As Double, ByVal minDistance As Double, ByVal densify As Boolean, ByVal holeOption As String, ByVal smooth As Boolean, ByVal statusText As String, ByVal map As IMap, ByRef message As String) As Boolean
            Dim core As New ETGW_CoreClass
            Return Chained(map, layerName, outPath, message,
                StepIf(holeOption = "OUT", Function(fc, target, m) core.PreparedPolygons(fc, target, True, 0, False, m.Text)),
                Function(fc, target, m) core.CreateCenterlines(fc, target, If(densify, maxDistance, 0), minDistance, holeOption, False, m.Text),
                StepIf(smooth, Function(fc, target, m) core.SmoothPolylines3(fc, target, "", 3, 5, False, 0, 0, m.Text)))
        End Function

        ''' <summary>
        ''' Writes the layer's polygons dissolved by the values of dissolveFields, with the summary
        ''' fields (a dictionary of field and rule) (ETGW_Core.DissolvePolygons). workspace names the
        ''' kind of the output's workspace: "file", a shapefile, the only kind written here.
        ''' </summary>
        Public Function ET_DissolvePolygonsRun(ByVal layerName As String, ByVal outPath As String, ByVal dissolveFields As String(), ByVal summaryFields As Object, ByVal workspace As String, ByVal map As IMap, ByRef message As String) As Boolean
            Dim input = InputFor(map, layerName, outPath, message)
            Return input IsNot Nothing AndAlso New ETGW_CoreClass().DissolvePolygons(input, outPath, dissolveFields, summaryFields, message) IsNot Nothing
        End Function

        ''' <summary>
        ''' Writes the layer's polygons with some eliminated (ETGW_Core.EliminatePolygons): orderedBy
        ''' "Selection" those the query filter finds (a where clause), "Thickness" or "Circularity"
        ''' those whose measure is below threshold; mergeRule says where they go, mergeField is the
        ''' field of "Field_Value"; reportFolder is the folder of the report of those that could not be
        ''' eliminated (a hidden text here, "": no report). The reason of a failure goes to message.
        ''' </summary>
        Public Function ET_EliminateRun2(ByVal layerName As String, ByVal outPath As String, ByVal orderedBy As String, ByVal threshold As Double, ByVal mergeRule As String, ByVal queryFilter As IQueryFilter, ByVal reportFolder As String, ByVal mergeField As String, ByVal map As IMap, ByRef message As String) As Boolean
            Dim input = InputFor(map, layerName, outPath, message)
            If input Is Nothing Then Return False
            Dim chosen As Func(Of IFeature, NetTopologySuite.Geometries.Geometry, Boolean)
            Select Case orderedBy
                Case "Thickness" : chosen = Function(f, shape) ETGW_Core.Thickness(shape) < threshold
                Case "Circularity" : chosen = Function(f, shape) ETGW_Core.Circularity(shape) < threshold
                Case Else
                    Dim filter = TryCast(queryFilter, QueryFilter)
                    If filter Is Nothing OrElse String.IsNullOrWhiteSpace(filter.WhereClause) Then
                        message = "no polygons selected to eliminate"
                        Return False
                    End If
                    Dim selected As New HashSet(Of IFeature)(Found(input, filter))
                    chosen = Function(f, shape) selected.Contains(f)
            End Select
            Return New ETGW_CoreClass().EliminatePolygons(input, outPath, chosen, mergeRule, mergeField, reportFolder, message) IsNot Nothing
        End Function

        ''' <summary>
        ''' Absorbs the polygons of layerName whose area is under threshold into the polygons of
        ''' targetName (the elimination of the dialog a.BufferOrEliminationWizard): the layer's other polygons left out
        ''' (ETGW_Core.EliminatePolygons, "Delete"), the rest put after the target's polygons with the
        ''' target's fields (ETGW_Core.Merge), then each joined to the target's polygon with which it
        ''' shares the longest stretch (ETGW_Core.EliminatePolygons); one that touches none stays as it
        ''' is. Adds the output to the map.
        ''' </summary>
        Public Function ET_EliminationRun(ByVal layerName As String, ByVal targetName As String, ByVal outPath As String, ByVal threshold As Double, ByVal map As IMap, ByRef message As String) As Boolean
            Dim core As New ETGW_CoreClass
            Dim target = LayerClass(map, targetName, message)
            If target Is Nothing Then Return False
            Dim targetCount = ETGW_Core.FeaturesOf(target).Count
            If Not Chained(map, layerName, outPath, message,
                Function(fc, out, m) core.EliminatePolygons(fc, out, Function(f, shape) shape.Area >= threshold, "Delete", "", "", m.Text),
                Function(fc, out, m) core.Merge(target, fc, out, m.Text),
                Function(fc, out, m)
                    ' The target's polygons come first in the merged class; each of the others is absorbed.
                    Dim absorbing As New HashSet(Of IFeature)(ETGW_Core.FeaturesOf(fc).Take(targetCount))
                    Return core.EliminatePolygons(fc, out, Function(f, shape) Not absorbing.Contains(f), "longestweed", "", "", m.Text)
                End Function) Then Return False
            AddShapefileLayer(map, outPath)
            Return True
        End Function

        ''' <summary>The least, greatest and mean value ("min;max;mean") of a measure over the polygons of the map's layer; "" when there is none.</summary>
        Private Shared Function MeasureStats(ByVal layerName As String, ByVal map As IMap, ByVal measure As Func(Of NetTopologySuite.Geometries.Geometry, Double)) As String
            Dim message As String = ""
            Dim input = LayerClass(map, layerName, message)
            If input Is Nothing Then Return ""
            Dim values = Shapes(input).Select(Function(s) measure(s.Value)).ToList()
            If values.Count = 0 Then Return ""
            Return String.Join(";", {values.Min(), values.Max(), values.Average()}.Select(Function(v) v.ToString("R")))
        End Function

        ''' <summary>The features of a class that a filter finds (all when it is Nothing), in turn.</summary>
        Private Shared Iterator Function Found(ByVal fc As IFeatureClass, ByVal filter As IQueryFilter) As IEnumerable(Of IFeature)
            Dim cursor = fc.Search(filter, False)
            Do
                Dim feature = cursor.NextFeature()
                If feature Is Nothing Then Exit Do
                Yield feature
            Loop
        End Function

        ''' <summary>The object id and shape of each feature of a class that has a shape.</summary>
        Private Shared Function Shapes(ByVal fc As IFeatureClass) As List(Of KeyValuePair(Of Integer, NetTopologySuite.Geometries.Geometry))
            Dim oid = Enumerable.Range(0, fc.Fields.FieldCount).First(Function(i) fc.Fields.Field(i).Type = esriFieldType.esriFieldTypeOID)
            Return Found(fc, Nothing).Where(Function(f) f.Shape IsNot Nothing).Select(Function(f) New KeyValuePair(Of Integer, NetTopologySuite.Geometries.Geometry)(CInt(f.Value(oid)), DirectCast(f.Shape, GeometryBase).Nts)).ToList()
        End Function

        ''' <summary>Selects in the layer (its selection replaced) the polygons whose measure is below ratio; returns how many.</summary>
        Private Shared Function SelectBelow(ByVal layer As IFeatureLayer, ByVal ratio As Double, ByVal measure As Func(Of NetTopologySuite.Geometries.Geometry, Double)) As Integer
            Dim selection = CType(layer, IFeatureSelection)
            selection.Clear()
            For Each s In Shapes(layer.FeatureClass).Where(Function(x) measure(x.Value) < ratio)
                selection.SelectionSet.Add(s.Key)
            Next
            Return selection.SelectionSet.Count
        End Function

        ''' <summary>The thickness (ETGW_Core.Thickness) of the layer's polygons: "min;max;mean".</summary>
        Public Function ET_EliminateThicknessStats(ByVal layerName As String, ByVal map As IMap) As String
            Return MeasureStats(layerName, map, AddressOf ETGW_Core.Thickness)
        End Function

        ''' <summary>The circularity (ETGW_Core.Circularity) of the layer's polygons: "min;max;mean".</summary>
        Public Function ET_EliminateCircularityStats(ByVal layerName As String, ByVal map As IMap) As String
            Return MeasureStats(layerName, map, AddressOf ETGW_Core.Circularity)
        End Function

        ''' <summary>Selects in the layer the polygons thinner than ratio (ETGW_Core.Thickness); returns how many.</summary>
        Public Function ET_EliminateThicknessSelect(ByVal layer As IFeatureLayer, ByVal ratio As Double) As Integer
            Return SelectBelow(layer, ratio, AddressOf ETGW_Core.Thickness)
        End Function

        ''' <summary>Selects in the layer the polygons less circular than ratio (ETGW_Core.Circularity); returns how many.</summary>
        Public Function ET_EliminateCircularitySelect(ByVal layer As IFeatureLayer, ByVal ratio As Double) As Integer
            Return SelectBelow(layer, ratio, AddressOf ETGW_Core.Circularity)
        End Function

        ''' <summary>
        ''' Writes the polygons of one of the two layers cut by the polylines of the other
        ''' (ETGW_Core.PartitionPolygonsWithPolylines), whichever order the two are given in.
        ''' statusText is the log's label of the run.
        ''' </summary>
        Public Function ET_PartitionWithPolylineRun(ByVal layerName1 As String, ByVal layerName2 As String, ByVal outPath As String, ByVal statusText As String, ByVal map As IMap, ByRef message As String) As Boolean
            Dim first, second As IFeatureClass
            If Not InputsFor(map, layerName1, layerName2, outPath, first, second, message) Then Return False
            If first.ShapeType <> esriGeometryType.esriGeometryPolygon Then
                Dim swap = first
                first = second
                second = swap
            End If
            If first.ShapeType <> esriGeometryType.esriGeometryPolygon OrElse second.ShapeType <> esriGeometryType.esriGeometryPolyline Then
                message = "one layer of polygons and one of polylines are needed"
                Return False
            End If
            Return New ETGW_CoreClass().PartitionPolygonsWithPolylines(first, second, outPath, message) IsNot Nothing
        End Function

        ''' <summary>
        ''' Writes the layer's polygons smoothed (ETGW_Core.SmoothPolygons), their outlines first
        ''' densified to densify and, unless passedCheck says the shapes are checked already, repaired
        ''' (ETGW_Core.PreparedPolygons), then generalized within generalize: algorithm "B-String" the
        ''' closed B-spline of degree secondParameter, "Bezier" the closed curve of the highest degree
        ''' the ring allows (one curve) with secondParameter (the factor) times pointsPerSpan vertices a
        ''' span, any other (the "TAndrea" ones, whose second parameter the wizard hides) degree 2;
        ''' pointsPerSpan vertices along each knot span. comments is the log's text of the run.
        ''' </summary>
        Public Function ET_SmoothPolygonsRun(ByVal layerName As String, ByVal outPath As String, ByVal algorithm As String, ByVal pointsPerSpan As Short, ByVal secondParameter As Short, ByVal passedCheck As Boolean, ByVal comments As String, ByVal map As IMap, ByRef message As String, ByVal densify As Double, ByVal generalize As Double) As Boolean
            Dim degree As Short = 2
            Dim perSpan = pointsPerSpan
            Select Case algorithm
                Case "B-String" : degree = secondParameter
                Case "Bezier"
                    degree = Short.MaxValue
                    perSpan = pointsPerSpan * secondParameter
            End Select
            Dim core As New ETGW_CoreClass
            Return Chained(map, layerName, outPath, message,
                Function(fc, target, m) core.PreparedPolygons(fc, target, False, densify, Not passedCheck, m.Text),
                Function(fc, target, m) core.SmoothPolygons(fc, target, "", degree, perSpan, generalize, 0, m.Text))
        End Function

        ''' <summary>
        ''' Writes the polygons of the layer with their vertices within tolerance of the target
        ''' layer's features snapped to them (ETGW_Core.SnapPolygons): toVertices onto their vertices,
        ''' toEdges onto their outlines or lines; with selectedOnly only the layer's selected polygons
        ''' are snapped. Without overwrite an existing output is not replaced (the run fails). edit
        ''' and currentDS name the host's edit session and its dataset, which a shapefile output has not.
        ''' </summary>
        Public Function ET_PolygonGlobalSnap(ByVal layerName As String, ByVal targetLayer As String, ByVal outPath As String, ByVal edit As String, ByVal tolerance As Double, ByVal toVertices As Boolean, ByVal toEdges As Boolean, ByVal selectedOnly As Boolean, ByVal overwrite As Boolean, ByVal currentDS As String, ByVal map As IMap, ByRef message As String) As Boolean
            If Not overwrite AndAlso File.Exists(Path.ChangeExtension(outPath, ".shp")) Then
                message = outPath & " exists"
                Return False
            End If
            Dim input, target As IFeatureClass
            If Not InputsFor(map, layerName, targetLayer, outPath, input, target, message) Then Return False
            Dim onlyIds As ICollection(Of Integer) = Nothing
            If selectedOnly Then
                onlyIds = New List(Of Integer)
                For i = 0 To map.LayerCount - 1
                    If map.Layer(i).Name <> layerName OrElse Not TypeOf map.Layer(i) Is IFeatureSelection Then Continue For
                    Dim ids = CType(map.Layer(i), IFeatureSelection).SelectionSet.IDs
                    Dim id = ids.Next()
                    While id >= 0
                        onlyIds.Add(id)
                        id = ids.Next()
                    End While
                Next
            End If
            Return New ETGW_CoreClass().SnapPolygons(input, target, outPath, tolerance, toVertices, toEdges, onlyIds, message) IsNot Nothing
        End Function

        ''' <summary>
        ''' Writes the polygons of the layer with the fields of the source layer's polygon that
        ''' overlaps each most (ETGW_Core.TransferPolygonAttributes): the keys of matchFields (a
        ''' dictionary of field and rule; one rule, the most overlapping polygon's value, serves for
        ''' each). fieldSelection is the log's text of the choice.
        ''' </summary>
        Public Function ET_TransferAttributesRun(ByVal layerName As String, ByVal sourceLayer As String, ByVal outPath As String, ByVal matchFields As Object, ByVal fieldSelection As String, ByVal map As IMap, ByRef message As String) As Boolean
            Dim target, source As IFeatureClass
            Return InputsFor(map, layerName, sourceLayer, outPath, target, source, message) AndAlso New ETGW_CoreClass().TransferPolygonAttributes(target, source, outPath, matchFields, message) IsNot Nothing
        End Function

        ''' <summary>
        ''' Writes the triangles of the layer's polygons (ETGW_Core.TriangulatePolygons), each with its
        ''' polygon's id and the fields given a role in roles (a dictionary of field and role).
        ''' statusText is the progress line's text.
        ''' </summary>
        Public Function ET_TriangulatePolygonRun(ByVal layerName As String, ByVal outPath As String, ByVal roles As Object, ByVal statusText As String, ByVal map As IMap, ByRef message As String) As Boolean
            Dim input = InputFor(map, layerName, outPath, message)
            Return input IsNot Nothing AndAlso New ETGW_CoreClass().TriangulatePolygons(input, outPath, roles, message) IsNot Nothing
        End Function

        ''' <summary>
        ''' Merges the polygons of two layers without overlaps, snapped within fuzzy
        ''' (ETGW_Core.AdvancedMerge): operator (etgwGENERALfrOperatorEnum) says which layer keeps the
        ''' areas where they overlap. moduleType is the log's name of the run.
        ''' </summary>
        Public Function ET_AdvancedMergeRun(ByVal layerName1 As String, ByVal layerName2 As String, ByVal outPath As String, ByVal moduleType As String, ByVal fuzzy As Double, ByVal [operator] As Short, ByVal map As IMap, ByRef message As String) As Boolean
            Dim first, second As IFeatureClass
            Return InputsFor(map, layerName1, layerName2, outPath, first, second, message) AndAlso New ETGW_CoreClass().AdvancedMerge(first, second, outPath, fuzzy, [operator], message) IsNot Nothing
        End Function
    End Class
End Namespace
