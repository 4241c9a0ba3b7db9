' Working replacement for the core component etgw_100_92: the runs of WGTEGeneralFR that the point and
' polyline wizards call (ET_CleanPointRun, ET_DissolvePolylinesRun, ET_FlipBasedOnPoint, ET_PointGrid,
' ET_VectorGrid (the vector grid of the dialog a.VectorGridWizard),
' ET_PointIntersectionRun, ET_Points2LinesDirDistRun, ET_PointsToCircularPieSegmentsRun,
' ET_PointsToRectanglesRun, ET_SpiderAttributesRun, ET_SpiderDiagramRun, ET_SplitPolyline,
' ET_SplitPolylineVertex): each finds its layers by name in the map it is given (InputFor,
' GeneralizeRuns.vb, which deletes the output the wizard has had the user confirm to replace;
' LayerClass, ConversionRuns.vb) and hands on to ETGW_Core (PointLine.vb, Clean.vb, Grids.vb,
' Overlay.vb, Builders.vb). Each returns True when the output was written, else False with the reason
' in its message; ET_FlipBasedOnPoint returns the output class, or Nothing.
Imports System.Collections.Specialized
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

Namespace etgw_100_92
    Partial Public Class WGTEGeneralFR
        ''' <summary>
        ''' Writes the layer's points less those at the place of an earlier point (ETGW_Core.CleanPoints);
        ''' with writeDuplicates, the points left out go to duplicatesPath. A line with the number of
        ''' points left out is added to logFile (none when it is "").
        ''' </summary>
        Public Function ET_CleanPointRun(ByVal layerName As String, ByVal outPath As String, ByVal writeDuplicates As Boolean, ByVal duplicatesPath As String, ByVal logFile As String, ByVal map As IMap, ByRef message As String) As Boolean
            Dim input = InputFor(map, layerName, outPath, message)
            If input Is Nothing Then Return False
            If writeDuplicates Then ConversionOutput.DeleteShapefile(duplicatesPath)
            Dim duplicates As Integer
            If New ETGW_CoreClass().CleanPoints(input, outPath, If(writeDuplicates, duplicatesPath, ""), duplicates, message) Is Nothing Then Return False
            If logFile <> "" Then IO.File.AppendAllText(logFile, layerName & ": " & duplicates & " duplicate points left out of " & outPath & Environment.NewLine)
            Return True
        End Function

        ''' <summary>
        ''' True when every field that fields names (its keys, and a partner field after "|" or "&lt;:&gt;"
        ''' in a value) is a field of the class; else False with the first missing one in message.
        ''' </summary>
        Private Shared Function FieldsExist(ByVal fc As IFeatureClass, ByVal fields As Object, ByRef message As String) As Boolean
            Dim rules = TryCast(fields, IDictionary)
            If rules Is Nothing Then Return True
            For Each entry As DictionaryEntry In rules
                Dim rule = Convert.ToString(entry.Value).Split({"|", "<:>"}, StringSplitOptions.None)
                For Each name In {CStr(entry.Key)}.Concat(rule.Skip(1))
                    If fc.FindField(name) < 0 Then
                        message = name & ": no such field"
                        Return False
                    End If
                Next
            Next
            Return True
        End Function

        ''' <summary>
        ''' Writes the layer's lines with those meeting at a pseudo node joined, where their values of
        ''' transferFields are equal (ETGW_Core.DissolvePolylines). fieldInfo gives the other fields'
        ''' rules of combination (field: rule, or rule|partner field); their codes are hidden texts that
        ''' come back "", so each field takes the plainest, the first line's value, as the core does;
        ''' a field it names must exist. operationText is the text of the progress line.
        ''' </summary>
        Public Function ET_DissolvePolylinesRun(ByVal layerName As String, ByVal outPath As String, ByVal transferFields As String(), ByVal fieldInfo As Object, ByVal operationText As String, ByVal map As IMap, ByRef message As String) As Boolean
            Dim input = InputFor(map, layerName, outPath, message)
            If input Is Nothing OrElse Not FieldsExist(input, fieldInfo, message) Then Return False
            Return New ETGW_CoreClass().DissolvePolylines(input, outPath, transferFields, message) IsNot Nothing
        End Function

        ''' <summary>
        ''' Writes the class's lines each starting at its end toward startAt ("Upper Left", "Top", ...:
        ''' ETGW_Core.FlipPolylines) and returns the new class; Nothing, with message "", when no line
        ''' needed turning (no output is left), or with the reason when the output could not be written.
        ''' </summary>
        Public Function ET_FlipBasedOnPoint(ByVal inputClass As IFeatureClass, ByVal outPath As String, ByVal startAt As String, ByRef message As String) As IFeatureClass
            ConversionOutput.DeleteShapefile(outPath)
            Dim flipped As Integer
            Dim output = New ETGW_CoreClass().FlipPolylines(inputClass, outPath, startAt, flipped, message)
            If output Is Nothing OrElse flipped > 0 Then Return output
            ConversionOutput.DeleteShapefile(outPath)
            message = ""
            Return Nothing
        End Function

        ''' <summary>True when the two spatial references are one coordinate system (the same text).</summary>
        Private Shared Function SameSystem(ByVal a As ISpatialReference, ByVal b As ISpatialReference) As Boolean
            Dim sa = TryCast(a, SpatialReference), sb = TryCast(b, SpatialReference)
            If sa Is Nothing OrElse sb Is Nothing Then Return a Is b
            Return sa.Wkt = sb.Wkt
        End Function

        ''' <summary>
        ''' Writes a grid of points over the extent (ETGW_Core.PointGridExtents) in the target
        ''' spatial reference, cellWidth apart (cellHeight between rows for "Rectangle"; "Square" and
        ''' "Triangle" as the core makes them), and adds it to the map as a layer. The extent and cell
        ''' size are in the source's units when uniformXY, else in the target's: with no projection
        ''' engine here, the two must be one coordinate system.
        ''' </summary>
        Public Function ET_PointGrid(ByVal extent As IEnvelope, ByVal outPath As String, ByVal sourceReference As ISpatialReference, ByVal targetReference As ISpatialReference, ByVal uniformXY As Boolean,
                                     ByVal cellShape As String, ByVal cellWidth As Double, ByVal cellHeight As Double, ByRef message As String, ByVal map As IMap) As Boolean
            If Not SameSystem(sourceReference, targetReference) Then
                message = "The " & If(uniformXY, "extent in " & sourceReference.Name, "grid") & " cannot be projected to " & targetReference.Name & " here"
                Return False
            End If
            ConversionOutput.DeleteShapefile(outPath)
            If New ETGW_CoreClass().PointGridExtents(outPath, extent, targetReference, cellShape, cellWidth, cellHeight, message) Is Nothing Then Return False
            AddShapefileLayer(map, outPath)
            Return True
        End Function

        ''' <summary>
        ''' Writes a grid of polygon or polyline cells (geometryType "POLYGON" or "LINE") of cellWidth by
        ''' cellHeight over the extent (ETGW_Core.VectorGridExtents) in the target spatial reference,
        ''' and adds it to the map as a layer; the target must be the source's coordinate system, as for
        ''' ET_PointGrid.
        ''' </summary>
        Public Function ET_VectorGrid(ByVal extent As IEnvelope, ByVal outPath As String, ByVal sourceReference As ISpatialReference, ByVal targetReference As ISpatialReference,
                                      ByVal geometryType As String, ByVal cellWidth As Double, ByVal cellHeight As Double, ByRef message As String, ByVal map As IMap) As Boolean
            If Not SameSystem(sourceReference, targetReference) Then
                message = "The grid cannot be projected to " & targetReference.Name & " here"
                Return False
            End If
            ConversionOutput.DeleteShapefile(outPath)
            If New ETGW_CoreClass().VectorGridExtents(outPath, extent, targetReference, geometryType, cellWidth, cellHeight, message) Is Nothing Then Return False
            AddShapefileLayer(map, outPath)
            Return True
        End Function

        ''' <summary>
        ''' Writes the points of layerName that intersect, within fuzzy, a feature of otherLayer
        ''' (ETGW_Core.PointsOnFeatures); a polyline layer gives the points where its lines meet the
        ''' other layer's features (ETGW_Core.PointIntersection). operation is "Intersect" (or ""),
        ''' the one there is.
        ''' </summary>
        Public Function ET_PointIntersectionRun(ByVal layerName As String, ByVal otherLayer As String, ByVal outPath As String, ByVal operation As String, ByVal map As IMap, ByRef message As String, ByVal fuzzy As Double) As Boolean
            If operation <> "" AndAlso operation <> "Intersect" Then
                message = operation & ": no such operation"
                Return False
            End If
            Dim input = InputFor(map, layerName, outPath, message)
            Dim other = If(input Is Nothing, Nothing, LayerClass(map, otherLayer, message))
            If other Is Nothing Then Return False
            Dim core As New ETGW_CoreClass
            If input.ShapeType = esriGeometryType.esriGeometryPolyline Then Return core.PointIntersection(input, other, outPath, message) IsNot Nothing
            Return core.PointsOnFeatures(input, other, outPath, fuzzy, message) IsNot Nothing
        End Function

        ''' <summary>
        ''' Writes a line from each of the layer's points, as long as its distanceField value, in the
        ''' direction of its directionField value (ETGW_Core.LinesFromPointsAzimuth): in units
        ''' ("radians", "gons", "mils", "degrees", "DMS") counted as directionType says ("NNE" from
        ''' north toward east, "SSE", "SSW", "NNW").
        ''' </summary>
        Public Function ET_Points2LinesDirDistRun(ByVal layerName As String, ByVal outPath As String, ByVal distanceField As String, ByVal directionField As String, ByVal directionType As String, ByVal units As String, ByVal map As IMap, ByRef message As String) As Boolean
            Dim input = InputFor(map, layerName, outPath, message)
            Return input IsNot Nothing AndAlso New ETGW_CoreClass().LinesFromPointsAzimuth(input, outPath, distanceField, directionField, directionType, units, message) IsNot Nothing
        End Function

        ''' <summary>
        ''' Writes a pie segment around each of the layer's points (ETGW_Core.PieSegments): radius
        ''' distanceField, centred on directionField, as wide as angleField, angles in unit ("d"
        ''' degrees, "r" radians, "dms" DMS, "dm" degrees and minutes, "g" gons). orientation
        ''' counts the direction as the lines wizard's four choices in the same order: "Valid" from
        ''' north toward east, "Stretch" from south toward east, "Interrupted" from south toward west,
        ''' "Invalid" from north toward west.
        ''' </summary>
        Public Function ET_PointsToCircularPieSegmentsRun(ByVal layerName As String, ByVal outPath As String, ByVal distanceField As String, ByVal directionField As String, ByVal angleField As String, ByVal orientation As String, ByVal unit As String, ByVal map As IMap, ByRef message As String) As Boolean
            Dim input = InputFor(map, layerName, outPath, message)
            Dim zero = {"NNE", "SSE", "SSW", "NNW"}(Math.Max(0, Array.IndexOf({"Valid", "Stretch", "Interrupted", "Invalid"}, orientation)))
            Return input IsNot Nothing AndAlso New ETGW_CoreClass().PieSegments(input, outPath, distanceField, directionField, angleField, zero, unit, message) IsNot Nothing
        End Function

        ''' <summary>
        ''' Writes a rectangle at each of the layer's points (ETGW_Core.RectanglesAtPoints): width,
        ''' height and angle (degrees counterclockwise) as given, or, where ...ByField, each point's value of
        ''' the field named; anchor ("Top", "Left", "Rigth", "Center", ...) is where the point lies on it.
        ''' </summary>
        Public Function ET_PointsToRectanglesRun(ByVal layerName As String, ByVal outPath As String, ByVal width As Double, ByVal widthByField As Boolean, ByVal widthField As String,
                                                 ByVal height As Double, ByVal heightByField As Boolean, ByVal heightField As String, ByVal angle As Double, ByVal angleByField As Boolean, ByVal angleField As String,
                                                 ByVal anchor As String, ByVal map As IMap, ByRef message As String) As Boolean
            Dim input = InputFor(map, layerName, outPath, message)
            Return input IsNot Nothing AndAlso New ETGW_CoreClass().RectanglesAtPoints(input, outPath, width, If(widthByField, widthField, ""), height, If(heightByField, heightField, ""),
                                                                                      angle, If(angleByField, angleField, ""), anchor, message) IsNot Nothing
        End Function

        ''' <summary>
        ''' Writes the polygons of polygonLayer with the count and mean length of the links from the
        ''' features of attractorLayer whose attractorField value equals their polygonField value
        ''' (ETGW_Core.SpiderAttributes): within tolerance (0: any length), to the closest polygon only
        ''' when closestOnly, measured to the attractor's middle point when middlePoint, else to its
        ''' nearest part.
        ''' </summary>
        Public Function ET_SpiderAttributesRun(ByVal polygonLayer As String, ByVal polygonField As String, ByVal attractorLayer As String, ByVal attractorField As String, ByVal outPath As String,
                                               ByVal closestOnly As Boolean, ByVal middlePoint As Boolean, ByVal map As IMap, ByRef message As String, ByVal tolerance As Double) As Boolean
            Dim polygons = InputFor(map, polygonLayer, outPath, message)
            Dim attractors = If(polygons Is Nothing, Nothing, LayerClass(map, attractorLayer, message))
            Return attractors IsNot Nothing AndAlso New ETGW_CoreClass().SpiderAttributes(polygons, polygonField, attractors, attractorField, outPath, closestOnly, middlePoint, tolerance, message) IsNot Nothing
        End Function

        ''' <summary>
        ''' Writes a line from the centre of the nearest polygon of codingLayer to each point of
        ''' pointsLayer, those shorter than minDistance left out (ETGW_Core.SpiderToCentres), in the
        ''' spatial reference given (which, with no projection engine here, must be the points'); with
        ''' historyPath not "", a line of the run is added to that file.
        ''' </summary>
        Public Function ET_SpiderDiagramRun(ByVal codingLayer As String, ByVal pointsLayer As String, ByVal outPath As String, ByVal historyPath As String, ByVal minDistance As Double, ByVal spatialReference As ISpatialReference, ByVal map As IMap, ByRef message As String) As Boolean
            Dim coding = InputFor(map, codingLayer, outPath, message)
            Dim points = If(coding Is Nothing, Nothing, LayerClass(map, pointsLayer, message))
            If points Is Nothing Then Return False
            If spatialReference IsNot Nothing AndAlso Not SameSystem(CType(points, IGeoDataset).SpatialReference, spatialReference) Then
                message = pointsLayer & " cannot be projected to " & spatialReference.Name & " here"
                Return False
            End If
            If New ETGW_CoreClass().SpiderToCentres(coding, points, outPath, minDistance, message) Is Nothing Then Return False
            If historyPath <> "" Then IO.File.AppendAllText(historyPath, codingLayer & " / " & pointsLayer & " -> " & outPath & Environment.NewLine)
            Return True
        End Function

        ''' <summary>
        ''' Writes the lines of layerName split where the features of targetLayer meet them: its
        ''' points within tolerance, its lines where they cross (ETGW_Core.SplitPolylineLayer).
        ''' attributes gives each field's method of transfer (field: method, or method&lt;:&gt;partner,
        ''' the partners also in pairedFields); the methods' codes are hidden texts that come back "",
        ''' so each piece keeps its line's values, the plainest; a field named must exist. resultText is
        ''' the wizard's text of the result.
        ''' </summary>
        Public Function ET_SplitPolyline(ByVal layerName As String, ByVal targetLayer As String, ByVal outPath As String, ByVal attributes As Object, ByVal pairedFields As Object, ByVal resultText As String, ByVal tolerance As Double, ByVal map As IMap, ByRef message As String) As Boolean
            Dim input = InputFor(map, layerName, outPath, message)
            Dim target = If(input Is Nothing, Nothing, LayerClass(map, targetLayer, message))
            If target Is Nothing OrElse Not FieldsExist(input, attributes, message) OrElse Not FieldsExist(input, pairedFields, message) Then Return False
            Return New ETGW_CoreClass().SplitPolylineLayer(input, target, outPath, tolerance, message) IsNot Nothing
        End Function

        ''' <summary>
        ''' Writes the lines of layerName split as splitOption says (ETGW_Core.SplitPolylineVertex:
        ''' "EQUALLY" at each vertex, "VERTICES" every distance vertices, "SEGMENTS" into distance
        ''' parts, "LENGTH" into pieces distance long). fromFields and toFields give the fields'
        ''' methods and partners as ET_SplitPolyline's; each piece keeps its line's values.
        ''' processTitle is the text of the progress line; selectedOnly takes the whole class (the
        ''' layers hold no selection).
        ''' </summary>
        Public Function ET_SplitPolylineVertex(ByVal layerName As String, ByVal outPath As String, ByVal fromFields As Object, ByVal toFields As Object, ByVal processTitle As String, ByVal selectedOnly As Boolean, ByVal splitOption As String, ByVal distance As Double, ByVal map As IMap, ByRef message As String) As Boolean
            Dim input = InputFor(map, layerName, outPath, message)
            If input Is Nothing OrElse Not FieldsExist(input, fromFields, message) OrElse Not FieldsExist(input, toFields, message) Then Return False
            Return New ETGW_CoreClass().SplitPolylineVertex(input, outPath, splitOption, distance, message) IsNot Nothing
        End Function
    End Class
End Namespace
