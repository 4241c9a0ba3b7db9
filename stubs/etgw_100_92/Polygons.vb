' Working replacement for the core component etgw_100_92: the polygon family of ETGW_Core, each
' computed with NetTopologySuite from the features of the input classes and written as a new shapefile
' at the path the caller gives (ConversionOutput): AggregatePolygons, PartitionPolygonsWithPolylines,
' CreateCenterlines, PolygonAdjacency, PolygonToPolylineAdvanced, SmoothPolygons,
' TransferPolygonAttributes, DispersePoints, PointsToPieSegments. Each returns the new feature class,
' or Nothing with the reason in its last (ByRef) argument.
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports NetTopologySuite.Densify
Imports NetTopologySuite.Operation.Linemerge
Imports NetTopologySuite.Operation.Polygonize
Imports NetTopologySuite.Operation.Union
Imports NetTopologySuite.Simplify
Imports NetTopologySuite.Triangulate
Imports Nts = NetTopologySuite.Geometries

Namespace etgw_100_92
    Partial Public Class ETGW_Core
        Private Shared ReadOnly PolyTypes As esriGeometryType() = {esriGeometryType.esriGeometryPolygon}

        ''' <summary>The polygons of a geometry (itself or the parts of a multi-polygon).</summary>
        Private Shared Function PartsOf(ByVal g As Nts.Geometry) As IEnumerable(Of Nts.Polygon)
            Return Enumerable.Range(0, g.NumGeometries).Select(Function(i) g.GetGeometryN(i)).OfType(Of Nts.Polygon)().Where(Function(p) Not p.IsEmpty)
        End Function

        ''' <summary>A feature's value of the named field, or its object id when the name is "" or not a field.</summary>
        Private Shared Function IdOf(ByVal fc As IFeatureClass, ByVal feature As IFeature, ByVal field As String) As Object
            Dim index = If(String.IsNullOrEmpty(field), -1, fc.Fields.FindField(field))
            Return feature.Value(If(index < 0, OidIndex(fc), index))
        End Function

        ''' <summary>
        ''' Polygons closer together than gap become one: the union of the input closed by gap / 2
        ''' (grown, then shrunk by as much), with the input itself added back. Where tolerance is above
        ''' 0, the vertices within it of the outline are dropped (Douglas-Peucker). Each aggregate is
        ''' written with the attributes of the first input polygon it holds.
        ''' </summary>
        Public Function AggregatePolygons(ByVal inputFeatureClass As IFeatureClass, ByVal outPath As String, ByVal gap As Double, ByVal tolerance As Double, ByRef message As String) As IFeatureClass
            Dim sources As New List(Of KeyValuePair(Of IFeature, Nts.Geometry))
            Return ConversionOutput.Run(inputFeatureClass, outPath, esriGeometryType.esriGeometryPolygon, PolyTypes, message,
                Sub(output, feature, shape) sources.Add(New KeyValuePair(Of IFeature, Nts.Geometry)(feature, shape)),
                Sub(output)
                    If sources.Count = 0 Then Return
                    Dim union = UnaryUnionOp.Union(sources.Select(Function(s) s.Value).ToList())
                    Dim closed = If(gap > 0, union.Buffer(gap / 2).Buffer(-gap / 2).Union(union), union)
                    If tolerance > 0 Then closed = DouglasPeuckerSimplifier.Simplify(closed, tolerance)
                    For Each part In PartsOf(closed)
                        output.Add(sources.First(Function(s) s.Value.Intersects(part)).Key, part)
                    Next
                End Sub)
        End Function

        ''' <summary>
        ''' Each polygon cut by the polylines that cross it: the pieces that its outline and the lines
        ''' inside it enclose, each written with the polygon's attributes.
        ''' </summary>
        Public Function PartitionPolygonsWithPolylines(ByVal polygonFeatureClass As IFeatureClass, ByVal polylineFeatureClass As IFeatureClass, ByVal outPath As String, ByRef message As String) As IFeatureClass
            If polylineFeatureClass Is Nothing Then
                message = "no polyline feature class"
                Return Nothing
            End If
            Dim lines = UnaryUnionOp.Union(FeaturesOf(polylineFeatureClass).Select(Function(f) ShapeOf(f)).ToList())
            Return ConversionOutput.Run(polygonFeatureClass, outPath, esriGeometryType.esriGeometryPolygon, PolyTypes, message,
                Sub(output, feature, shape)
                    Dim polygonizer As New Polygonizer()
                    polygonizer.Add(If(lines Is Nothing, shape.Boundary, shape.Boundary.Union(lines.Intersection(shape))))
                    For Each piece In polygonizer.GetPolygons()
                        If shape.Contains(piece.InteriorPoint) Then output.AddArea(feature, piece)
                    Next
                End Sub)
        End Function

        ''' <summary>
        ''' The centerline of each polygon, its medial axis: the edges of the Voronoi diagram of its
        ''' outline's vertices (the outline first densified to distance, where above 0) that lie wholly
        ''' inside it, joined into lines; branches shorter than minDistance are dropped. cornerOption
        ''' "CLOSE" carries each loose end of the lines on, straight ahead, to the outline; "OPEN" (or
        ''' any other) leaves the ends inside. With preserveOrientation each line runs from its end
        ''' nearer the outline's first vertex (the polygon's digitized start), else from its lower-left
        ''' end. Written as one polyline a polygon with its attributes.
        ''' </summary>
        Public Function CreateCenterlines(ByVal inputFeatureClass As IFeatureClass, ByVal outPath As String, ByVal distance As Double, ByVal minDistance As Double, ByVal cornerOption As String, ByVal preserveOrientation As Boolean, ByRef message As String) As IFeatureClass
            Return ConversionOutput.Run(inputFeatureClass, outPath, esriGeometryType.esriGeometryPolyline, PolyTypes, message,
                Sub(output, feature, shape)
                    Dim outline = If(distance > 0, Densifier.Densify(shape.Boundary, distance), shape.Boundary)
                    Dim builder As New VoronoiDiagramBuilder()
                    builder.SetSites(outline)
                    Dim cells = builder.GetDiagram(shape.Factory)
                    Dim edges = UnaryUnionOp.Union(Enumerable.Range(0, cells.NumGeometries).Select(Function(i) cells.GetGeometryN(i).Boundary).ToList())
                    Dim inside = Enumerable.Range(0, edges.NumGeometries).Select(Function(i) edges.GetGeometryN(i)).Where(Function(e) shape.Contains(e) AndAlso Not e.Intersects(shape.Boundary)).ToList()
                    Dim branches = JoinedLines(inside).Where(Function(l) l.Length >= minDistance).ToList()
                    branches = JoinedLines(branches)
                    If cornerOption = "CLOSE" Then
                        Dim loose = branches.SelectMany(Function(l) {l.Coordinates, l.Coordinates.Reverse().ToArray()}).GroupBy(Function(c) c(0)).Where(Function(g) g.Count() = 1).Select(Function(g) g.First())
                        Dim reach = shape.EnvelopeInternal.Diameter
                        branches = JoinedLines(branches.Cast(Of Nts.Geometry)().Concat(loose.Select(Function(c)
                            Dim d = c(0).Distance(c(1))
                            Dim ray = shape.Factory.CreateLineString({c(0), New Nts.Coordinate(c(0).X + (c(0).X - c(1).X) / d * reach, c(0).Y + (c(0).Y - c(1).Y) / d * reach)})
                            Return CType(shape.Factory.CreateLineString({c(0), ray.Intersection(shape.Boundary).Coordinates.OrderBy(Function(h) h.Distance(c(0))).First()}), Nts.Geometry)
                        End Function)))
                    End If
                    Dim first = shape.Coordinates(0)
                    branches = branches.Select(Function(l) If(If(preserveOrientation, l.EndPoint.Coordinate.Distance(first) < l.StartPoint.Coordinate.Distance(first), l.EndPoint.Coordinate.CompareTo(l.StartPoint.Coordinate) < 0), CType(l.Reverse(), Nts.LineString), l)).ToList()
                    If branches.Count > 0 Then output.Add(feature, shape.Factory.CreateMultiLineString(branches.ToArray()))
                End Sub)
        End Function
        ''' <summary>The lines joined end to end where no third line meets them.</summary>
        Private Shared Function JoinedLines(ByVal lines As IEnumerable(Of Nts.Geometry)) As List(Of Nts.LineString)
            Dim merger As New LineMerger()
            For Each l In lines
                merger.Add(l)
            Next
            Return merger.GetMergedLineStrings().Cast(Of Nts.LineString)().ToList()
        End Function

        ''' <summary>
        ''' Each polygon with the field PolygonID listing (separated by ",") the ids of the polygons
        ''' that share a stretch of its outline: their values of idField, or object ids when it is "".
        ''' </summary>
        Public Function PolygonAdjacency(ByVal inputFeatureClass As IFeatureClass, ByVal outPath As String, ByVal idField As String, ByRef message As String) As IFeatureClass
            Dim oid = OidIndex(inputFeatureClass)
            Dim all = FeaturesOf(inputFeatureClass)
            Return ConversionOutput.Run(inputFeatureClass, outPath, esriGeometryType.esriGeometryPolygon, PolyTypes, message,
                Sub(output, feature, shape)
                    Dim neighbours = all.Where(Function(o) o.Value(oid) <> feature.Value(oid) AndAlso ShapeOf(o).Boundary.Intersection(shape.Boundary).Length > 0)
                    output.Add(feature, shape, String.Join(",", neighbours.Select(Function(o) CStr(IdOf(inputFeatureClass, o, idField)))))
                End Sub, extra:={ConversionOutput.NewField("PolygonID", esriFieldType.esriFieldTypeString)})
        End Function

        ''' <summary>
        ''' The outlines of the polygons cut at the places where they meet (coordinates within
        ''' tolerance taken as one), each stretch once, with the attributes of the first polygon it
        ''' bounds and its object id in ORIG_FID. With a field given, a stretch between two polygons
        ''' of the same value of it is left out. When withSelected, the areas where polygons overlap
        ''' are written to selectedPath as polygons with the first one's attributes and ORIG_FID.
        ''' </summary>
        Public Function PolygonToPolylineAdvanced(ByVal inputFeatureClass As IFeatureClass, ByVal outPath As String, ByVal tolerance As Double, ByVal field As String, ByVal withSelected As Boolean, ByVal selectedPath As String, ByVal progress As Object, ByRef message As String) As IFeatureClass
            Dim oid = OidIndex(inputFeatureClass)
            Dim all = FeaturesOf(inputFeatureClass)
            Dim origFid = {ConversionOutput.NewField("ORIG_FID", esriFieldType.esriFieldTypeInteger)}
            Dim fieldIndex = If(String.IsNullOrEmpty(field), -1, inputFeatureClass.Fields.FindField(field))
            Dim result = ConversionOutput.Run(inputFeatureClass, outPath, esriGeometryType.esriGeometryPolyline, PolyTypes, message,
                Sub(output, feature, shape)
                End Sub,
                Sub(output)
                    Dim snapped = all.Select(Function(f) If(tolerance > 0, DouglasPeuckerSimplifier.Simplify(ShapeOf(f), tolerance), ShapeOf(f))).ToList()
                    Dim arcs = UnaryUnionOp.Union(snapped.Select(Function(s) s.Boundary).ToList())
                    For Each arc In JoinedLines(Enumerable.Range(0, arcs.NumGeometries).Select(Function(i) arcs.GetGeometryN(i)))
                        Dim mid = arc.Factory.CreatePoint(MidPoint(arc))
                        Dim owners = Enumerable.Range(0, all.Count).Where(Function(i) snapped(i).Boundary.Distance(mid) <= Math.Max(tolerance, 0.000000001)).ToList()
                        If owners.Count = 0 Then Continue For
                        If fieldIndex >= 0 AndAlso owners.Count > 1 AndAlso Object.Equals(all(owners(0)).Value(fieldIndex), all(owners(1)).Value(fieldIndex)) Then Continue For
                        output.Add(all(owners(0)), arc, all(owners(0)).Value(oid))
                    Next
                End Sub, extra:=origFid)
            If result IsNot Nothing AndAlso withSelected AndAlso Not String.IsNullOrEmpty(selectedPath) Then
                Dim overlapMessage As String = ""
                ConversionOutput.Run(inputFeatureClass, selectedPath, esriGeometryType.esriGeometryPolygon, PolyTypes, overlapMessage,
                    Sub(output, feature, shape)
                        For Each other In all.Where(Function(o) o.Value(oid) > feature.Value(oid))
                            For Each part In PartsOf(shape.Intersection(ShapeOf(other)))
                                output.AddArea(feature, part)
                            Next
                        Next
                    End Sub, extra:=origFid)
            End If
            Return result
        End Function

        ''' <summary>The point halfway along a line.</summary>
        Private Shared Function MidPoint(ByVal line As Nts.LineString) As Nts.Coordinate
            Return New NetTopologySuite.LinearReferencing.LengthIndexedLine(line).ExtractPoint(line.Length / 2)
        End Function

        ''' <summary>
        ''' Each ring of each polygon replaced by the closed uniform B-spline of the degree (at most
        ''' the ring's vertex count less one) whose control points are its vertices, pointsPerSpan
        ''' vertices along each knot span (the ring first generalized within xyTolerance where above
        ''' 0, and its vertices where it turns by less than minAngle degrees dropped). When idField is a
        ''' name, an integer field of that name holds the source object id.
        ''' </summary>
        Public Function SmoothPolygons(ByVal inputFeatureClass As IFeatureClass, ByVal outPath As String, ByVal idField As String, ByVal degree As Short, ByVal pointsPerSpan As Short, ByVal xyTolerance As Double, ByVal minAngle As Double, ByRef message As String) As IFeatureClass
            Dim oid = OidIndex(inputFeatureClass)
            Dim extra = If(String.IsNullOrEmpty(idField), New IField() {}, {ConversionOutput.NewField(idField, esriFieldType.esriFieldTypeInteger)})
            Return ConversionOutput.Run(inputFeatureClass, outPath, esriGeometryType.esriGeometryPolygon, PolyTypes, message,
                Sub(output, feature, shape)
                    If xyTolerance > 0 Then shape = DouglasPeuckerSimplifier.Simplify(shape, xyTolerance)
                    Dim turning = Function(r As Nts.Coordinate()) As Nts.Coordinate()
                                      Dim n = r.Length - 1
                                      Dim kept = Enumerable.Range(0, n).Where(Function(i) 180 - NetTopologySuite.Algorithm.AngleUtility.AngleBetween(r((i + n - 1) Mod n), r(i), r(i + 1)) * 180 / Math.PI >= minAngle).Select(Function(i) r(i)).ToList()
                                      Return If(kept.Count < 3, r, kept.Concat({kept(0)}).ToArray())
                                  End Function
                    For Each part In PartsOf(shape)
                        Dim f = part.Factory
                        Dim smoothed = f.CreatePolygon(f.CreateLinearRing(ClosedSpline(turning(part.Shell.Coordinates), degree, pointsPerSpan)),
                                                       part.Holes.Select(Function(h) f.CreateLinearRing(ClosedSpline(turning(h.Coordinates), degree, pointsPerSpan))).ToArray())
                        If extra.Length = 0 Then output.AddArea(feature, smoothed) Else output.Add(feature, smoothed, feature.Value(oid))
                    Next
                End Sub, extra:=extra)
        End Function

        ''' <summary>The closed uniform B-spline of a ring (its vertices, the last repeating the first), as a closed ring.</summary>
        Private Shared Function ClosedSpline(ByVal ring As Nts.Coordinate(), ByVal degree As Integer, ByVal perSpan As Integer) As Nts.Coordinate()
            Dim n = ring.Length - 1
            Dim p = Math.Min(degree, n - 1)
            If p < 1 OrElse perSpan < 1 Then Return ring
            ' The control points wrap around: the first p again after the last.
            Dim points = Enumerable.Range(0, n + p).Select(Function(i) ring(i Mod n)).ToArray()
            Dim knots = Enumerable.Range(0, n + 2 * p + 1).Select(Function(i) CDbl(i)).ToArray()
            Dim result As New List(Of Nts.Coordinate)
            For s = 0 To n - 1
                For k = 0 To perSpan - 1
                    result.Add(DeBoor(points, knots, p, s + p, s + p + k / perSpan))
                Next
            Next
            result.Add(result(0).Copy())
            Return result.ToArray()
        End Function

        ''' <summary>
        ''' Each target polygon (the first class, whose fields the tool's output keeps) with its
        ''' attributes and the given fields (the keys of fieldList, where it is a dictionary; else every
        ''' attribute field) of the source polygon (the second class, whose fields the tool lists) that
        ''' overlaps it most (none: the fields stay empty). A field the target already has is not added again.
        ''' </summary>
        Public Function TransferPolygonAttributes(ByVal targetFeatureClass As IFeatureClass, ByVal sourceFeatureClass As IFeatureClass, ByVal outPath As String, ByVal fieldList As Object, ByRef message As String) As IFeatureClass
            If sourceFeatureClass Is Nothing Then
                message = "no source feature class"
                Return Nothing
            End If
            Dim names As IEnumerable(Of String)
            If TypeOf fieldList Is IDictionary Then
                names = DirectCast(fieldList, IDictionary).Keys.Cast(Of Object)().Select(Function(k) CStr(k))
            Else
                names = Enumerable.Range(0, sourceFeatureClass.Fields.FieldCount).Select(Function(i) sourceFeatureClass.Fields.Field(i)).Where(Function(f) f.Type < esriFieldType.esriFieldTypeOID).Select(Function(f) f.Name)
            End If
            Dim indexes = names.Select(Function(n) sourceFeatureClass.Fields.FindField(n)).Where(Function(i) i >= 0 AndAlso (targetFeatureClass Is Nothing OrElse targetFeatureClass.Fields.FindField(sourceFeatureClass.Fields.Field(i).Name) < 0)).ToArray()
            Dim extra = indexes.Select(Function(i) CType(ConversionOutput.NewField(sourceFeatureClass.Fields.Field(i).Name, sourceFeatureClass.Fields.Field(i).Type), IField)).ToArray()
            Dim sources = FeaturesOf(sourceFeatureClass)
            Return ConversionOutput.Run(targetFeatureClass, outPath, esriGeometryType.esriGeometryPolygon, PolyTypes, message,
                Sub(output, feature, shape)
                    Dim best = sources.Select(Function(s) New With {.Source = s, .Area = ShapeOf(s).Intersection(shape).Area}).Where(Function(c) c.Area > 0).OrderByDescending(Function(c) c.Area).FirstOrDefault()
                    output.Add(feature, shape, indexes.Select(Function(i) If(best Is Nothing, Nothing, best.Source.Value(i))).ToArray())
                End Sub, extra:=extra)
        End Function

        ''' <summary>
        ''' Points closer than minDistance to one another (in chains) are spread evenly on a circle
        ''' around their centre, neighbours minDistance apart, the first due north and on clockwise;
        ''' each point written with its attributes and its source object id in InputID.
        ''' </summary>
        Public Function DispersePoints(ByVal inputFeatureClass As IFeatureClass, ByVal outPath As String, ByVal minDistance As Double, ByRef message As String) As IFeatureClass
            Dim oid = OidIndex(inputFeatureClass)
            Dim points = FeaturesOf(inputFeatureClass)
            Dim group = Enumerable.Range(0, points.Count).ToArray()
            For i = 0 To points.Count - 1
                For j = i + 1 To points.Count - 1
                    If ShapeOf(points(i)).Distance(ShapeOf(points(j))) < minDistance Then
                        Dim from = group(j), into = group(i)
                        For k = 0 To group.Length - 1
                            If group(k) = from Then group(k) = into
                        Next
                    End If
                Next
            Next
            Return ConversionOutput.Run(inputFeatureClass, outPath, esriGeometryType.esriGeometryPoint, {esriGeometryType.esriGeometryPoint}, message,
                Sub(output, feature, shape)
                    Dim index = points.FindIndex(Function(p) p.Value(oid) = feature.Value(oid))
                    Dim members = Enumerable.Range(0, points.Count).Where(Function(k) group(k) = group(index)).ToList()
                    Dim at = shape.Coordinate
                    If members.Count > 1 Then
                        Dim cx = members.Average(Function(k) ShapeOf(points(k)).Coordinate.X)
                        Dim cy = members.Average(Function(k) ShapeOf(points(k)).Coordinate.Y)
                        Dim radius = minDistance / (2 * Math.Sin(Math.PI / members.Count))
                        Dim angle = 2 * Math.PI * members.IndexOf(index) / members.Count
                        at = New Nts.Coordinate(cx + radius * Math.Sin(angle), cy + radius * Math.Cos(angle))
                    End If
                    output.Add(feature, shape.Factory.CreatePoint(at), feature.Value(oid))
                End Sub, extra:={ConversionOutput.NewField("InputID", esriFieldType.esriFieldTypeInteger)})
        End Function

        ''' <summary>
        ''' Pies from points: the points of one value of idField make one pie; taken by their bearing
        ''' (degrees clockwise from north, bearingField), each point gives the segment around its own
        ''' location from its bearing to the next point's (the last to the first; a lone point the
        ''' whole circle), of the radius in distanceField, a vertex at least every degree, with the
        ''' point's attributes. sortType and sortField leave the order as it is.
        ''' </summary>
        Public Function PointsToPieSegments(ByVal inputFeatureClass As IFeatureClass, ByVal outPath As String, ByVal idField As String, ByVal bearingField As String, ByVal distanceField As String, ByVal sortType As String, ByVal sortField As String, ByRef message As String) As IFeatureClass
            Dim oid = OidIndex(inputFeatureClass)
            Dim points = FeaturesOf(inputFeatureClass)
            Dim bearingIndex = inputFeatureClass.Fields.FindField(bearingField)
            Dim bearing As Func(Of IFeature, Double) = Function(f As IFeature) CDbl(f.Value(bearingIndex)) Mod 360
            Return ConversionOutput.Run(inputFeatureClass, outPath, esriGeometryType.esriGeometryPolygon, {esriGeometryType.esriGeometryPoint}, message,
                Sub(output, feature, shape)
                    Dim pie = points.Where(Function(p) Object.Equals(IdOf(inputFeatureClass, p, idField), IdOf(inputFeatureClass, feature, idField))).OrderBy(bearing).ToList()
                    Dim k = pie.FindIndex(Function(p) p.Value(oid) = feature.Value(oid))
                    Dim start = bearing(feature)
                    Dim sweep = If(pie.Count = 1, 360.0, (bearing(pie((k + 1) Mod pie.Count)) - start + 360) Mod 360)
                    If sweep = 0 Then Return
                    Dim radius = CDbl(feature.Value(inputFeatureClass.Fields.FindField(distanceField)))
                    Dim c = shape.Coordinate
                    Dim steps = CInt(Math.Ceiling(sweep))
                    Dim ring As New List(Of Nts.Coordinate) From {c.Copy()}
                    For s = 0 To steps
                        Dim a = (start + sweep * s / steps) * Math.PI / 180
                        ring.Add(New Nts.Coordinate(c.X + radius * Math.Sin(a), c.Y + radius * Math.Cos(a)))
                    Next
                    If sweep >= 360 Then ring.RemoveAt(0)
                    ring.Add(ring(0).Copy())
                    Dim polygon = shape.Factory.CreatePolygon(ring.ToArray())
                    output.AddArea(feature, If(polygon.Shell.IsCCW, polygon.Reverse(), polygon))
                End Sub)
        End Function
    End Class
End Namespace
