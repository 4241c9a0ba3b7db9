' Working replacement for the core component etgw_100_92: the batch, merge and TIN/ZM family of
' ETGW_Core, computed with NetTopologySuite from the features of the classes given and written as new
' shapefiles where the caller says (with WriteReshaped and AppendByName, Reshape.vb and Overlay.vb, or
' ConversionOutput, Conversions.vb): BatchErase, BatchClip and BatchDropZM (one output a class),
' MergeMulti and AdvancedMerge (many classes into one), AnalyzeTIN (slope, aspect and hillshade of
' triangles with Z values), InterpolateContours (contour lines of such triangles), PointToPolylineZM
' and PointToPolygonZM (lines and polygons with Z values through groups of points), ShapeToShapeZ
' (shapes given Z values) and EsriTIN2TINPolygonZ (the triangles of a TIN dataset); AnalyzeTIN and
' EsriTIN2TINPolygonZ hand on to Tins.vb. Each returns the new class (or True), or Nothing (False) with the
' reason in its last argument.
Imports System.IO
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports NetTopologySuite.Operation.Linemerge
Imports Nts = NetTopologySuite.Geometries

Namespace etgw_100_92
    Partial Public Class ETGW_Core
        ''' <summary>
        ''' Writes, for each class of inputs (Nothing entries skipped), a shapefile in the folder
        ''' workspace named the class's name followed by suffix, holding its features with the parts
        ''' that the polygons of eraseFC cover taken away (as EraseIt, vertices within tolerance of the
        ''' polygons' snapped to them first). False with the reason when an output cannot be written.
        ''' </summary>
        Public Function BatchErase(ByVal inputs As IFeatureClass(), ByVal eraseFC As IFeatureClass, ByVal workspace As String, ByVal tolerance As Double, ByVal suffix As String, ByRef message As String) As Boolean
            Dim eraser = UnionOf(eraseFC)
            Return EachClass(inputs, workspace, suffix, message,
                Function(fc, outPath) WriteReshaped(fc, outPath, fc.ShapeType, ShapeDef(fc).HasZ, ShapeDef(fc).HasM, Nothing,
                    Function(f) Overlaid(ShapeOf(f), eraser, tolerance, Function(a, b) a.Difference(b))))
        End Function

        ''' <summary>
        ''' As BatchErase, each output holding instead the parts of the features inside the polygons of
        ''' clipFC (features wholly outside are left out).
        ''' </summary>
        Public Function BatchClip(ByVal inputs As IFeatureClass(), ByVal clipFC As IFeatureClass, ByVal workspace As String, ByVal tolerance As Double, ByVal suffix As String, ByRef message As String) As Boolean
            Dim clipper = UnionOf(clipFC)
            Return EachClass(inputs, workspace, suffix, message,
                Function(fc, outPath) WriteReshaped(fc, outPath, fc.ShapeType, ShapeDef(fc).HasZ, ShapeDef(fc).HasM, Nothing,
                    Function(f) Overlaid(ShapeOf(f), clipper, tolerance, Function(a, b) a.Intersection(b))))
        End Function

        ''' <summary>As BatchErase, each output holding the class's features without Z and M values (as DropZM).</summary>
        Public Function BatchDropZM(ByVal inputs As IFeatureClass(), ByVal workspace As String, ByVal suffix As String, ByRef message As String) As Boolean
            Return EachClass(inputs, workspace, suffix, message,
                Function(fc, outPath) WriteReshaped(fc, outPath, fc.ShapeType, False, False, Nothing, Function(f) {Flat(ShapeOf(f))}))
        End Function

        ''' <summary>Runs write for each class given, with its output path in the folder; False with the reason on the first failure.</summary>
        Private Shared Function EachClass(ByVal inputs As IFeatureClass(), ByVal workspace As String, ByVal suffix As String, ByRef message As String, ByVal write As Func(Of IFeatureClass, String, IFeatureClass)) As Boolean
            Try
                For Each fc In inputs.Where(Function(c) c IsNot Nothing)
                    Dim outPath = OutputIn(workspace, CType(fc, IDataset).Name & If(suffix, ""))
                    If File.Exists(outPath) Then Throw New IOException(outPath & " exists")
                    write(fc, outPath)
                Next
                Return True
            Catch ex As Exception
                message = ex.Message
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Writes to outPath the features of first, then those of each class of others in order
        ''' (Nothing entries skipped), all with first's fields (the others' values go to the fields
        ''' of the same names) and ET_SOURCE, the name of the class a feature comes from. Nothing with
        ''' the reason when the classes hold different shape types or the output cannot be written.
        ''' </summary>
        Public Function MergeMulti(ByVal first As IFeatureClass, ByVal others As IFeatureClass(), ByVal outPath As String, ByRef message As String) As IFeatureClass
            Try
                Dim all = others.Where(Function(c) c IsNot Nothing).ToList()
                If all.Any(Function(c) c.ShapeType <> first.ShapeType) Then Throw New ArgumentException("the inputs hold different shape types")
                Dim def = ShapeDef(first)
                Dim source As New AddedField With {.Name = "ET_SOURCE", .Type = esriFieldType.esriFieldTypeString, .ValueOf = Function(f) CType(first, IDataset).Name}
                Dim output = WriteReshaped(first, outPath, first.ShapeType, def.HasZ, def.HasM, {source}, Function(f) {ShapeOf(f)})
                For Each fc In all
                    AppendByName(output, fc, Function(f) {ShapeOf(f)}, "ET_SOURCE", CType(fc, IDataset).Name)
                Next
                Return output
            Catch ex As Exception
                message = ex.Message
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Merges two polygon classes into outPath, shapes snapped within clusterDistance first; where
        ''' a polygon of one overlaps a polygon of the other, strictness says who keeps the overlap:
        ''' -1 (erase) neither, both polygons lose it; 0 (low, and any other value) the first class, the
        ''' second's polygon loses it; 1 (same) both, the polygons stay whole; 2 (high) the second. The output has
        ''' the first class's fields (the second's values go to the fields of the same names) and
        ''' ET_SOURCE, 1 or 2: the class a polygon comes from.
        ''' </summary>
        Public Function AdvancedMerge(ByVal first As IFeatureClass, ByVal second As IFeatureClass, ByVal outPath As String, ByVal clusterDistance As Double, ByVal strictness As Short, ByRef message As String) As IFeatureClass
            Try
                Dim union1 = UnionOf(first), union2 = UnionOf(second)
                Dim cut As Func(Of Nts.Geometry, Nts.Geometry, Nts.Geometry) = Function(a, b) a.Difference(b)
                Dim keep As Func(Of Nts.Geometry, Nts.Geometry, Nts.Geometry) = Function(a, b) a
                Dim firstLoses = strictness = -1 OrElse strictness = 2, secondLoses = strictness <> 1 AndAlso strictness <> 2
                Dim source As New AddedField With {.Name = "ET_SOURCE", .Type = esriFieldType.esriFieldTypeInteger, .ValueOf = Function(f) 1}
                Dim def = ShapeDef(first)
                Dim output = WriteReshaped(first, outPath, esriGeometryType.esriGeometryPolygon, def.HasZ, def.HasM, {source},
                    Function(f) Overlaid(ShapeOf(f), union2, clusterDistance, If(firstLoses, cut, keep)))
                AppendByName(output, second, Function(f) Overlaid(ShapeOf(f), union1, clusterDistance, If(secondLoses, cut, keep)), "ET_SOURCE", 2)
                Return output
            Catch ex As Exception
                message = ex.Message
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Each polygon with Z values (a TIN triangle) with its attributes and the plane of its outer
        ''' ring's characteristics: ET_SLOPE (degrees from level), ET_ASPECT (the compass bearing, in
        ''' degrees, that it faces downhill; -1 when level) and ET_HILLSH (its brightness 0 to 255 lit
        ''' from the sun at azimuth and altitude, in degrees), as TinCharacteristics (Tins.vb) gives them.
        ''' </summary>
        Public Function AnalyzeTIN(ByVal input As IFeatureClass, ByVal outPath As String, ByVal azimuth As Double, ByVal altitude As Double, ByRef message As String) As IFeatureClass
            Return TinCharacteristics(input, outPath, False, True, True, True, False, azimuth, altitude, message)
        End Function

        ''' <summary>The upward normal (x, y, z) of the plane of a polygon's outer ring (Newell's method).</summary>
        Private Shared Function Normal(ByVal feature As IFeature) As Double()
            Dim ring = DirectCast(ShapeOf(feature).GetGeometryN(0), Nts.Polygon).Shell.Coordinates
            Dim n(2) As Double
            For i = 0 To ring.Length - 2
                Dim a = ring(i), b = ring(i + 1)
                n(0) += (a.Y - b.Y) * (a.Z + b.Z)
                n(1) += (a.Z - b.Z) * (a.X + b.X)
                n(2) += (a.X - b.X) * (a.Y + b.Y)
            Next
            If n(2) < 0 Then n = n.Select(Function(v) -v).ToArray()
            Return n
        End Function

        ''' <summary>
        ''' The contour lines of polygons with Z values (TIN triangles; a larger polygon is taken as the
        ''' fan of triangles from its first vertex) at the heights zMin, zMin + interval, ...: for each
        ''' height that some triangle spans, one polyline with that Z, its pieces joined where they
        ''' meet, and the field CONTOUR holding the height.
        ''' </summary>
        Public Function InterpolateContours(ByVal input As IFeatureClass, ByVal outPath As String, ByVal zMin As Double, ByVal interval As Double, ByRef message As String) As IFeatureClass
            If interval <= 0 Then
                message = "the contour interval must be greater than 0"
                Return Nothing
            End If
            Dim pieces As New SortedDictionary(Of Double, LineMerger)
            Return ConversionOutput.Run(input, outPath, esriGeometryType.esriGeometryPolyline, {esriGeometryType.esriGeometryPolygon}, message,
                Sub(output, feature, shape)
                    For p = 0 To shape.NumGeometries - 1
                        Dim ring = DirectCast(shape.GetGeometryN(p), Nts.Polygon).Shell.Coordinates
                        For k = 1 To ring.Length - 3
                            Dim corners = {ring(0), ring(k), ring(k + 1)}
                            If corners.Any(Function(c) Double.IsNaN(c.Z)) Then Throw New InvalidOperationException("a vertex has no Z value")
                            Dim level = zMin + Math.Max(0, Math.Ceiling((corners.Min(Function(c) c.Z) - zMin) / interval)) * interval
                            While level <= corners.Max(Function(c) c.Z)
                                Dim cuts As New List(Of Nts.Coordinate)
                                For e = 0 To 2
                                    Dim a = corners(e), b = corners((e + 1) Mod 3)
                                    If (a.Z >= level) <> (b.Z >= level) Then
                                        Dim t = (level - a.Z) / (b.Z - a.Z)
                                        cuts.Add(New Nts.CoordinateZ(a.X + t * (b.X - a.X), a.Y + t * (b.Y - a.Y), level))
                                    End If
                                Next
                                If cuts.Count = 2 AndAlso Not cuts(0).Equals2D(cuts(1)) Then
                                    If Not pieces.ContainsKey(level) Then pieces(level) = New LineMerger
                                    pieces(level).Add(ConvFactory.CreateLineString(cuts.ToArray()))
                                End If
                                level += interval
                            End While
                        Next
                    Next
                End Sub,
                Sub(output)
                    For Each contour In pieces
                        Dim lines = contour.Value.GetMergedLineStrings().Cast(Of Nts.LineString)().ToArray()
                        output.Add(Nothing, ConvFactory.CreateMultiLineString(lines), contour.Key)
                    Next
                End Sub, {ConversionOutput.NewField("CONTOUR", esriFieldType.esriFieldTypeDouble)}, False, True)
        End Function

        ''' <summary>
        ''' One polyline with Z values for each value of idField of a point class, through the points
        ''' holding that value (in orderField's order when useOrder is set, else in stored order), with
        ''' the attributes of its first point. zField names the field of the vertices' Z values, or
        ''' "Z:M" the Z field then the field of their M values; zmType the kind asked for: one ending in
        ''' "M" but not "ZM", or naming the word M but not Z ("Use M from attribute field"), takes
        ''' zField's one field as the M field (the points' own Z kept), one ending in "Z", or naming the
        ''' word Z but not M, leaves M out, any other ("ZM", "Use M and Z from attributre field", or ""
        ''' when the kind is a hidden text) takes both halves. Where no Z field is named a vertex keeps
        ''' the point's own Z. Groups of one point give none.
        ''' </summary>
        Public Function PointToPolylineZM(ByVal input As IFeatureClass, ByVal outPath As String, ByVal idField As String, ByVal useOrder As Boolean, ByVal orderField As String, ByVal zField As String, ByVal zmType As String, ByRef message As String) As IFeatureClass
            Return PointsZMOutput(input, outPath, idField, useOrder, orderField, zField, zmType, esriGeometryType.esriGeometryPolyline, message,
                Sub(output, first, points) If points.Length >= 2 Then output.Add(first, ConvFactory.CreateLineString(points)))
        End Function

        ''' <summary>As PointToPolylineZM, each group's points making a polygon's ring (closed back to the first); groups that span no area give none.</summary>
        Public Function PointToPolygonZM(ByVal input As IFeatureClass, ByVal outPath As String, ByVal idField As String, ByVal useOrder As Boolean, ByVal orderField As String, ByVal zField As String, ByVal zmType As String, ByRef message As String) As IFeatureClass
            Return PointsZMOutput(input, outPath, idField, useOrder, orderField, zField, zmType, esriGeometryType.esriGeometryPolygon, message,
                Sub(output, first, points)
                    Dim ring = points.ToList()
                    If ring.Count >= 3 AndAlso Not ring(0).Equals2D(ring(ring.Count - 1)) Then ring.Add(ring(0))
                    If ring.Count >= 4 Then output.AddArea(first, ConvFactory.CreatePolygon(ring.ToArray()))
                End Sub)
        End Function

        Private Shared Function PointsZMOutput(ByVal input As IFeatureClass, ByVal outPath As String, ByVal idField As String, ByVal useOrder As Boolean, ByVal orderField As String, ByVal zField As String, ByVal zmType As String, ByVal shapeType As esriGeometryType, ByRef message As String, ByVal write As Action(Of ConversionOutput, IFeature, Nts.Coordinate())) As IFeatureClass
            Dim names = If(zField, "").Split(":"c)
            Dim kind = If(zmType, "").ToUpperInvariant()
            Dim words = kind.Split(" "c)
            Dim mOnly = (kind.EndsWith("M") AndAlso Not kind.EndsWith("ZM")) OrElse (words.Contains("M") AndAlso Not words.Contains("Z"))
            Dim zOnly = kind.EndsWith("Z") OrElse (words.Contains("Z") AndAlso Not words.Contains("M"))
            Dim zIndex = If(input Is Nothing OrElse mOnly, -1, input.FindField(names(0)))
            Dim mIndex = If(input Is Nothing OrElse zOnly, -1, input.FindField(If(mOnly, names(0), names.ElementAtOrDefault(1))))
            Return PointGroupsOutput(input, outPath, idField, If(useOrder, orderField, ""), shapeType, message,
                Sub(output, first, points)
                    write(output, first, points.Select(Function(c) If(mIndex < 0, New Nts.CoordinateZ(c.X, c.Y, c.Z), c)).ToArray())
                End Sub, Nothing, True, If(zIndex < 0, Nothing, Function(f As IFeature) Convert.ToDouble(f.Value(zIndex))), If(mIndex < 0, Nothing, Function(f As IFeature) Convert.ToDouble(f.Value(mIndex))))
        End Function

        ''' <summary>
        ''' Each feature of the class with Z values: every vertex's Z the value of heightField of the
        ''' feature (0 where no field is named, or the value is empty), with its attributes.
        ''' </summary>
        Public Function ShapeToShapeZ(ByVal input As IFeatureClass, ByVal outPath As String, ByVal heightField As String, ByRef message As String) As IFeatureClass
            Try
                Dim index = If(String.IsNullOrEmpty(heightField), -1, input.FindField(heightField))
                If index < 0 AndAlso Not String.IsNullOrEmpty(heightField) Then Throw New ArgumentException("the input has no field " & heightField)
                Return WriteReshaped(input, outPath, input.ShapeType, True, False, Nothing,
                    Function(f)
                        Dim z = If(index < 0 OrElse IsDBNull(f.Value(index)), 0.0, Convert.ToDouble(f.Value(index)))
                        Dim factory = ShapeOf(f).Factory
                        Return {New NetTopologySuite.Geometries.Utilities.GeometryEditor(factory).Edit(ShapeOf(f), New NetTopologySuite.Geometries.Utilities.GeometryEditor.CoordinateSequenceOperation(
                            Function(sequence, g) factory.CoordinateSequenceFactory.Create(sequence.ToCoordinateArray().Select(Function(c) CType(New Nts.CoordinateZ(c.X, c.Y, z), Nts.Coordinate)).ToArray())))}
                    End Function)
            Catch ex As Exception
                message = ex.Message
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' The triangles of a TIN dataset as polygons with Z values (TinToPolygonZ, Tins.vb), each with
        ''' ID, ET_SLOPE, ET_ASPECT and ET_HILLSH, lit from the compass direction strike and the height
        ''' angle dip (degrees; the tool's defaults 315 and 45 are the usual light).
        ''' </summary>
        Public Function EsriTIN2TINPolygonZ(ByVal tin As ITin, ByVal outPath As String, ByVal strike As Double, ByVal dip As Double, ByRef message As String) As IFeatureClass
            Return TinToPolygonZ(tin, outPath, False, True, True, True, False, strike, dip, message)
        End Function
    End Class
End Namespace
