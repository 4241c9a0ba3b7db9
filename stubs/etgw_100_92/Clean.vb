' Working replacement for the core component etgw_100_92: the cleaning family of ETGW_Core: polygons
' cleaned of overlaps (CleanPolygon2), lines noded and cleaned of overlaps (CleanPolyline2, Renode),
' dangles (CleanDangles2), pseudo nodes (DissolvePolylines), gaps between polygons (CleanGaps), small
' polygons (Eliminate2), snapping (SnapPoints, SnapPolylines) and contour gaps (CleanContourGaps),
' each written as a new shapefile with the input's attributes (WriteReshaped).
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports NetTopologySuite.Geometries.Utilities
Imports NetTopologySuite.Operation.Distance
Imports NetTopologySuite.Operation.Linemerge
Imports NetTopologySuite.Operation.Overlay.Snap
Imports Nts = NetTopologySuite.Geometries

Namespace etgw_100_92
    Partial Public Class ETGW_Core
        ''' <summary>
        ''' Writes the polygons of a class to outPath cleaned, in stored order: each made valid, its
        ''' vertices within tolerance of an earlier polygon's snapped to them, and the area it shares
        ''' with earlier polygons taken out of it (the earlier one keeps it). When writeOverlaps, the
        ''' areas taken out are written to overlapsPath (with the attributes of the polygon they were
        ''' taken from). Returns the cleaned class, or Nothing with the reason in message.
        ''' </summary>
        Public Function CleanPolygon2(ByVal input As IFeatureClass, ByVal outPath As String, ByVal tolerance As Double, ByVal writeOverlaps As Boolean, ByVal overlapsPath As String, ByRef overlaps As IFeatureClass, ByRef message As String) As IFeatureClass
            Try
                Dim cleaned As New Dictionary(Of IFeature, Nts.Geometry)
                Dim taken As New Dictionary(Of IFeature, Nts.Geometry)
                Dim before As Nts.Geometry = Nothing
                For Each f In FeaturesOf(input)
                    Dim shape = GeometryFixer.Fix(ShapeOf(f))
                    If before IsNot Nothing Then
                        If tolerance > 0 Then shape = GeometryFixer.Fix(New GeometrySnapper(shape).SnapTo(before, tolerance))
                        taken(f) = shape.Intersection(before)
                        Dim rest = shape.Difference(before)
                        before = before.Union(shape)
                        shape = rest
                    Else
                        before = shape
                    End If
                    cleaned(f) = shape
                Next
                Dim def = ShapeDef(input)
                Dim result = WriteReshaped(input, outPath, esriGeometryType.esriGeometryPolygon, def.HasZ, def.HasM, Nothing, Function(f) AreaOf(cleaned(f)))
                If writeOverlaps AndAlso Not String.IsNullOrWhiteSpace(overlapsPath) Then
                    overlaps = WriteReshaped(input, overlapsPath, esriGeometryType.esriGeometryPolygon, def.HasZ, def.HasM, Nothing,
                        Function(f) If(taken.ContainsKey(f), AreaOf(taken(f)), New Nts.Geometry() {}))
                End If
                Return result
            Catch ex As Exception
                message = ex.Message
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Writes the lines of a class to outPath cleaned, in stored order: each snapped within
        ''' tolerance to the earlier lines, the stretches it shares with them taken out, and the rest
        ''' cut where it meets another line (Renode). When writeErrors, the stretches taken out are
        ''' written to errorsPath. Returns the cleaned class, or Nothing with the reason in message.
        ''' </summary>
        Public Function CleanPolyline2(ByVal input As IFeatureClass, ByVal outPath As String, ByVal tolerance As Double, ByVal writeErrors As Boolean, ByVal errorsPath As String, ByRef errors As IFeatureClass, ByRef message As String) As IFeatureClass
            Try
                Dim cleaned As New Dictionary(Of IFeature, Nts.Geometry)
                Dim taken As New Dictionary(Of IFeature, Nts.Geometry)
                Dim before As Nts.Geometry = Nothing
                For Each f In FeaturesOf(input)
                    Dim shape = ShapeOf(f)
                    If before IsNot Nothing Then
                        If tolerance > 0 Then shape = New GeometrySnapper(shape).SnapTo(before, tolerance)
                        taken(f) = LinearPart(shape.Intersection(before))
                        Dim rest = LinearPart(shape.Difference(before))
                        before = before.Union(shape)
                        shape = rest
                    Else
                        before = shape
                    End If
                    cleaned(f) = shape
                Next
                Dim def = ShapeDef(input)
                Dim result = WriteReshaped(input, outPath, esriGeometryType.esriGeometryPolyline, def.HasZ, def.HasM, Nothing,
                    Function(f) Noded(cleaned(f), cleaned.Where(Function(o) o.Key IsNot f).Select(Function(o) o.Value)))
                If writeErrors AndAlso Not String.IsNullOrWhiteSpace(errorsPath) Then
                    errors = WriteReshaped(input, errorsPath, esriGeometryType.esriGeometryPolyline, def.HasZ, def.HasM, Nothing,
                        Function(f) If(taken.ContainsKey(f) AndAlso Not taken(f).IsEmpty, {taken(f)}, New Nts.Geometry() {}))
                End If
                Return result
            Catch ex As Exception
                message = ex.Message
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Writes the lines of a class to outPath cut at every place where a line meets another (a
        ''' crossing, a touch, the ends of a shared stretch): one output line a piece, with its
        ''' source's attributes. Returns the new class, or Nothing with the reason in message.
        ''' </summary>
        Public Function Renode(ByVal input As IFeatureClass, ByVal outPath As String, ByRef message As String) As IFeatureClass
            Try
                Dim all = FeaturesOf(input)
                Dim def = ShapeDef(input)
                Return WriteReshaped(input, outPath, esriGeometryType.esriGeometryPolyline, def.HasZ, def.HasM, Nothing,
                    Function(f) Noded(ShapeOf(f), all.Where(Function(o) o IsNot f).Select(AddressOf ShapeOf)))
            Catch ex As Exception
                message = ex.Message
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Writes the lines of a class to outPath cleaned of dangles. An end of a line is free when no
        ''' other line touches it. A free end within searchDistance of another line, one that the line
        ''' does not already meet, is first moved onto the nearest point of that line (an undershoot
        ''' closed; it is then no longer free; a spur is not folded onto the line it stands on). A line
        ''' shorter than diameter with a free end is then left out; one with both ends free only when
        ''' not excludePipe. When repeat, that is done again until no line is left out. Returns the new
        ''' class, or Nothing with the reason in message.
        ''' </summary>
        Public Function CleanDangles2(ByVal input As IFeatureClass, ByVal outPath As String, ByVal diameter As Double, ByVal searchDistance As Double, ByVal excludePipe As Boolean, ByVal repeat As Boolean, ByRef message As String) As IFeatureClass
            Try
                Dim shapes = FeaturesOf(input).ToDictionary(Function(f) f, Function(f) ShapeOf(f))
                For Each f In shapes.Keys.ToList()
                    shapes(f) = MovedEnds(shapes(f), shapes.Where(Function(o) o.Key IsNot f AndAlso o.Value.Distance(shapes(f)) > 0).Select(Function(o) o.Value).ToList(), searchDistance, False, False)
                Next
                Dim removed As New HashSet(Of IFeature)
                Do
                    Dim before = removed.Count
                    For Each f In shapes.Keys
                        If removed.Contains(f) OrElse shapes(f).Length >= diameter Then Continue For
                        Dim others = shapes.Where(Function(o) o.Key IsNot f AndAlso Not removed.Contains(o.Key)).Select(Function(o) o.Value).ToList()
                        Dim free = EndsOf(shapes(f)).Count(Function(c) Not others.Any(Function(o) o.Distance(PointAt(c)) = 0))
                        If free = 1 OrElse (free = 2 AndAlso Not excludePipe) Then removed.Add(f)
                    Next
                    If Not repeat OrElse removed.Count = before Then Exit Do
                Loop
                Dim def = ShapeDef(input)
                Return WriteReshaped(input, outPath, esriGeometryType.esriGeometryPolyline, def.HasZ, def.HasM, Nothing,
                    Function(f) If(removed.Contains(f), New Nts.Geometry() {}, {shapes(f)}))
            Catch ex As Exception
                message = ex.Message
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Writes the lines of a class to outPath with the lines that meet at a pseudo node (a place
        ''' where the ends of exactly two lines meet) joined into one, when their values in the fields
        ''' named are equal (no field: always). A joined line keeps the attributes of its first line in
        ''' stored order. Returns the new class, or Nothing with the reason in message.
        ''' </summary>
        Public Function DissolvePolylines(ByVal input As IFeatureClass, ByVal outPath As String, ByVal fields As String(), ByRef message As String) As IFeatureClass
            Try
                Dim all = FeaturesOf(input)
                Dim indexes = If(fields, New String() {}).Select(Function(n) input.FindField(n)).ToList()
                If indexes.Contains(-1) Then Throw New ArgumentException("no field " & String.Join(", ", fields))
                Dim group = all.ToDictionary(Function(f) f, Function(f) f)
                Dim find As Func(Of IFeature, IFeature) = Function(f)
                                                              While group(f) IsNot f
                                                                  f = group(f)
                                                              End While
                                                              Return f
                                                          End Function
                Dim ends = all.SelectMany(Function(f) EndsOf(ShapeOf(f)).Select(Function(c) New With {.Feature = f, .At = c})).GroupBy(Function(e) e.At)
                For Each node In ends.Where(Function(n) n.Count() = 2)
                    Dim a = node.First().Feature, b = node.Last().Feature
                    If a Is b OrElse Not indexes.All(Function(i) Equals(a.Value(i), b.Value(i))) Then Continue For
                    Dim ra = find(a), rb = find(b)
                    If ra IsNot rb Then group(If(all.IndexOf(ra) > all.IndexOf(rb), ra, rb)) = If(all.IndexOf(ra) > all.IndexOf(rb), rb, ra)
                Next
                Dim def = ShapeDef(input)
                Return WriteReshaped(input, outPath, esriGeometryType.esriGeometryPolyline, def.HasZ, def.HasM, Nothing,
                    Function(f)
                        If find(f) IsNot f Then Return New Nts.Geometry() {}
                        Return {Merged(all.Where(Function(o) find(o) Is f).Select(AddressOf ShapeOf))}
                    End Function)
            Catch ex As Exception
                message = ex.Message
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Writes the polygons of a class to outPath with the gaps between them filled: each area
        ''' that the polygons enclose but none covers, bordered by two polygons or more, joins the
        ''' polygon with which it shares the longest border (the first in stored order on a tie).
        ''' Returns the new class, or Nothing with the reason in message.
        ''' </summary>
        Public Function CleanGaps(ByVal input As IFeatureClass, ByVal outPath As String, ByRef message As String) As IFeatureClass
            Try
                Dim shapes = FeaturesOf(input).ToDictionary(Function(f) f, Function(f) ShapeOf(f))
                Dim union = Nts.Geometry.DefaultFactory.BuildGeometry(shapes.Values).Union()
                For Each part In Enumerable.Range(0, union.NumGeometries).Select(Function(i) DirectCast(union.GetGeometryN(i), Nts.Polygon))
                    For Each hole In part.Holes
                        Dim gap = union.Factory.CreatePolygon(hole)
                        Dim borders = shapes.Keys.Where(Function(f) SharedBorder(gap, shapes(f)) > 0).ToList()
                        If borders.Count < 2 Then Continue For
                        Dim into = borders.OrderByDescending(Function(f) SharedBorder(gap, shapes(f))).First()
                        shapes(into) = shapes(into).Union(gap)
                    Next
                Next
                Dim def = ShapeDef(input)
                Return WriteReshaped(input, outPath, esriGeometryType.esriGeometryPolygon, def.HasZ, def.HasM, Nothing, Function(f) {shapes(f)})
            Catch ex As Exception
                message = ex.Message
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Writes the polygons of a class to outPath with some eliminated: those the where clause
        ''' selects (none when it is empty), and, when limit is above 0, those whose area is below
        ''' limit times the largest polygon's area. Each, smallest first, joins the neighbouring
        ''' polygon (one that is kept) with which it shares the longest border; when a field is
        ''' named, a neighbour of the same value in it comes first. option and method are the tool's
        ''' choice codes (hidden texts here); the one rule above serves for each. Returns the new
        ''' class, or Nothing with the reason in message.
        ''' </summary>
        Public Function Eliminate2(ByVal input As IFeatureClass, ByVal outPath As String, ByVal [option] As String, ByVal limit As Double, ByVal method As String, ByVal whereClause As String, ByVal fieldName As String, ByRef message As String) As IFeatureClass
            Try
                Dim shapes = FeaturesOf(input).ToDictionary(Function(f) f, Function(f) ShapeOf(f))
                Dim chosen As New HashSet(Of IFeature)
                If Not String.IsNullOrWhiteSpace(whereClause) Then
                    Dim cursor = input.Search(New QueryFilter With {.WhereClause = whereClause}, False)
                    Dim feature = cursor.NextFeature()
                    While feature IsNot Nothing
                        chosen.Add(feature)
                        feature = cursor.NextFeature()
                    End While
                End If
                If limit > 0 AndAlso shapes.Count > 0 Then
                    Dim largest = shapes.Values.Max(Function(s) s.Area)
                    chosen.UnionWith(shapes.Keys.Where(Function(f) shapes(f).Area < limit * largest))
                End If
                Dim field = If(String.IsNullOrEmpty(fieldName), -1, input.FindField(fieldName))
                For Each f In chosen.OrderBy(Function(c) shapes(c).Area).ToList()
                    Dim into = shapes.Keys.Where(Function(o) Not chosen.Contains(o) AndAlso SharedBorder(shapes(f), shapes(o)) > 0).
                        OrderByDescending(Function(o) field >= 0 AndAlso Equals(o.Value(field), f.Value(field))).
                        ThenByDescending(Function(o) SharedBorder(shapes(f), shapes(o))).FirstOrDefault()
                    If into Is Nothing Then Continue For
                    shapes(into) = shapes(into).Union(shapes(f))
                    shapes.Remove(f)
                Next
                Dim def = ShapeDef(input)
                Return WriteReshaped(input, outPath, esriGeometryType.esriGeometryPolygon, def.HasZ, def.HasM, Nothing,
                    Function(f) If(shapes.ContainsKey(f), {shapes(f)}, New Nts.Geometry() {}))
            Catch ex As Exception
                message = ex.Message
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Writes the points of a class to outPath, each within distance of a feature of target moved
        ''' to the nearest point of the nearest such feature (the others as they are). Distances are
        ''' planar, and shapefile shapes hold no curves, so planar and curves change nothing here.
        ''' Returns the new class, or Nothing with the reason in message.
        ''' </summary>
        Public Function SnapPoints(ByVal input As IFeatureClass, ByVal target As IFeatureClass, ByVal outPath As String, ByVal distance As Double, ByVal planar As Boolean, ByVal curves As Boolean, ByRef message As String) As IFeatureClass
            Try
                Dim targets = FeaturesOf(target).Select(AddressOf ShapeOf).ToList()
                Dim def = ShapeDef(input)
                Return WriteReshaped(input, outPath, input.ShapeType, def.HasZ, def.HasM, Nothing,
                    Function(f)
                        Dim p = ShapeOf(f)
                        Dim nearest = targets.Where(Function(t) t.Distance(p) <= distance).OrderBy(Function(t) t.Distance(p)).FirstOrDefault()
                        If nearest Is Nothing Then Return {p}
                        Return {p.Factory.CreatePoint(DistanceOp.NearestPoints(nearest, p)(0))}
                    End Function)
            Catch ex As Exception
                message = ex.Message
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Writes the lines of a class to outPath with each end within distance of a line of target
        ''' (another line, when target is the same class) moved onto it: to the nearest end of a
        ''' target line when junctions, else to its nearest vertex when reuseVertices, else to the
        ''' nearest point on it. deleteOption is the tool's choice code (a hidden text here); no line is
        ''' deleted. Returns the new class, or Nothing with the reason in message.
        ''' </summary>
        Public Function SnapPolylines(ByVal input As IFeatureClass, ByVal target As IFeatureClass, ByVal outPath As String, ByVal distance As Double, ByVal junctions As Boolean, ByVal reuseVertices As Boolean, ByVal deleteOption As String, ByRef message As String) As IFeatureClass
            Try
                Dim targets = FeaturesOf(target)
                Dim def = ShapeDef(input)
                Return WriteReshaped(input, outPath, esriGeometryType.esriGeometryPolyline, def.HasZ, def.HasM, Nothing,
                    Function(f) {MovedEnds(ShapeOf(f), targets.Where(Function(t) t IsNot f).Select(AddressOf ShapeOf).ToList(), distance, junctions, reuseVertices)})
            Catch ex As Exception
                message = ex.Message
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Writes the contour lines of a class to outPath with their gaps closed: two free ends of lines
        ''' of the same value in heightField within tolerance of each other (nearest pairs first, each
        ''' end once; the two ends of one line too) are joined by a straight segment, and the lines so
        ''' joined become one, with the attributes of the first in stored order. Returns the new class,
        ''' or Nothing with the reason in message.
        ''' </summary>
        Public Function CleanContourGaps(ByVal input As IFeatureClass, ByVal outPath As String, ByVal heightField As String, ByVal tolerance As Double, ByRef message As String) As IFeatureClass
            Try
                Dim height = input.FindField(If(heightField, ""))
                If height < 0 Then Throw New ArgumentException("no field " & heightField)
                Dim all = FeaturesOf(input)
                Dim owner = all.ToDictionary(Function(f) f, Function(f) f)
                Dim joins As New List(Of KeyValuePair(Of IFeature, Nts.Geometry))
                For Each level In all.GroupBy(Function(f) f.Value(height))
                    Dim ends = level.SelectMany(Function(f) EndsOf(ShapeOf(f)).Select(Function(c) New With {.Feature = f, .At = c})).ToList()
                    Dim pairs = From a In ends From b In ends Where ends.IndexOf(a) < ends.IndexOf(b) AndAlso a.At.Distance(b.At) <= tolerance AndAlso a.At.Distance(b.At) > 0
                                Order By a.At.Distance(b.At) Select a, b
                    Dim used As New HashSet(Of Object)
                    For Each pair In pairs.ToList()
                        If used.Contains(pair.a) OrElse used.Contains(pair.b) Then Continue For
                        used.Add(pair.a)
                        used.Add(pair.b)
                        Dim ra = owner(pair.a.Feature), rb = owner(pair.b.Feature)
                        Dim keep = If(all.IndexOf(ra) <= all.IndexOf(rb), ra, rb)
                        For Each f In all.Where(Function(o) owner(o) Is ra OrElse owner(o) Is rb).ToList()
                            owner(f) = keep
                        Next
                        joins.Add(New KeyValuePair(Of IFeature, Nts.Geometry)(keep, Nts.Geometry.DefaultFactory.CreateLineString({pair.a.At, pair.b.At})))
                    Next
                Next
                Dim def = ShapeDef(input)
                Return WriteReshaped(input, outPath, esriGeometryType.esriGeometryPolyline, def.HasZ, def.HasM, Nothing,
                    Function(f)
                        If owner(f) IsNot f Then Return New Nts.Geometry() {}
                        Dim parts = all.Where(Function(o) owner(o) Is f).Select(AddressOf ShapeOf).ToList()
                        parts.AddRange(joins.Where(Function(j) owner(j.Key) Is f).Select(Function(j) j.Value))
                        Return {Merged(parts)}
                    End Function)
            Catch ex As Exception
                message = ex.Message
                Return Nothing
            End Try
        End Function

        ''' <summary>The polygons of a shape that span an area, as one shape (none when none).</summary>
        Private Shared Function AreaOf(ByVal shape As Nts.Geometry) As Nts.Geometry()
            Dim parts = Enumerable.Range(0, shape.NumGeometries).Select(Function(i) shape.GetGeometryN(i)).OfType(Of Nts.Polygon)().Where(Function(p) p.Area > 0).ToArray()
            If parts.Length = 0 Then Return New Nts.Geometry() {}
            If parts.Length = 1 Then Return {parts(0)}
            Return {shape.Factory.CreateMultiPolygon(parts)}
        End Function

        ''' <summary>The lines of a shape, merged where they join, as one shape (empty when none).</summary>
        Private Shared Function LinearPart(ByVal shape As Nts.Geometry) As Nts.Geometry
            Dim lines = Enumerable.Range(0, shape.NumGeometries).Select(Function(i) shape.GetGeometryN(i)).OfType(Of Nts.LineString)().Where(Function(l) l.Length > 0).ToList()
            If lines.Count = 0 Then Return shape.Factory.CreateLineString()
            Return Merged(lines)
        End Function

        ''' <summary>The lines merged where their ends join: a line, or a multi-line when they don't make one.</summary>
        Private Shared Function Merged(ByVal lines As IEnumerable(Of Nts.Geometry)) As Nts.Geometry
            Dim merger As New LineMerger
            merger.Add(lines)
            Dim result = merger.GetMergedLineStrings().OfType(Of Nts.LineString)().ToArray()
            If result.Length = 1 Then Return result(0)
            Return Nts.Geometry.DefaultFactory.CreateMultiLineString(result)
        End Function

        ''' <summary>The pieces of a linear shape cut where it meets any of the other shapes.</summary>
        Private Shared Function Noded(ByVal shape As Nts.Geometry, ByVal others As IEnumerable(Of Nts.Geometry)) As IEnumerable(Of Nts.Geometry)
            If shape.IsEmpty Then Return New Nts.Geometry() {}
            Dim cuts = others.Where(Function(o) Not o.IsEmpty AndAlso o.Intersects(shape)).SelectMany(Function(o) shape.Intersection(o).Coordinates).ToList()
            Return LinesOf(shape).SelectMany(Function(l) SplitAt(l, cuts)).Where(Function(p) p.Length > 0).ToList()
        End Function

        ''' <summary>The end points of each line of a linear shape.</summary>
        Private Shared Function EndsOf(ByVal shape As Nts.Geometry) As IEnumerable(Of Nts.Coordinate)
            Return LinesOf(shape).Where(Function(l) Not l.IsEmpty).SelectMany(Function(l) {l.StartPoint.Coordinate, l.EndPoint.Coordinate})
        End Function

        Private Shared Function PointAt(ByVal c As Nts.Coordinate) As Nts.Point
            Return Nts.Geometry.DefaultFactory.CreatePoint(c)
        End Function

        ''' <summary>The length of the border that two polygons share.</summary>
        Private Shared Function SharedBorder(ByVal a As Nts.Geometry, ByVal b As Nts.Geometry) As Double
            Return a.Boundary.Intersection(b.Boundary).Length
        End Function

        ''' <summary>
        ''' A linear shape with each end that lies within distance of one of the targets (but not on
        ''' one) moved onto the nearest: to its nearest end (junctions), else its nearest vertex
        ''' (vertices), else the nearest point on it.
        ''' </summary>
        Private Shared Function MovedEnds(ByVal shape As Nts.Geometry, ByVal targets As List(Of Nts.Geometry), ByVal distance As Double, ByVal junctions As Boolean, ByVal vertices As Boolean) As Nts.Geometry
            Dim moved = LinesOf(shape).Select(Function(l)
                                                  Dim points = l.Coordinates.Select(Function(c) c.Copy()).ToArray()
                                                  For Each k In {0, points.Length - 1}
                                                      Dim p = PointAt(points(k))
                                                      Dim near = targets.Where(Function(t) t.Distance(p) > 0 AndAlso t.Distance(p) <= distance).OrderBy(Function(t) t.Distance(p)).FirstOrDefault()
                                                      If near Is Nothing Then Continue For
                                                      Dim candidates = If(junctions, EndsOf(near), If(vertices, near.Coordinates, Nothing))
                                                      Dim spot = If(candidates Is Nothing, DistanceOp.NearestPoints(near, p)(0), candidates.OrderBy(Function(c) c.Distance(points(k))).First())
                                                      If spot.Distance(points(k)) > distance Then Continue For
                                                      points(k).X = spot.X
                                                      points(k).Y = spot.Y
                                                  Next
                                                  Return l.Factory.CreateLineString(points)
                                              End Function)
            Return LinearOf(shape, moved)
        End Function
    End Class
End Namespace
