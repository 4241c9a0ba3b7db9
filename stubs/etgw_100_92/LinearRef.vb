' Working replacement for the core component etgw_100_92: linear referencing. ETLinearRef (and
' ETLinearRefClass, the name under which the wizards also create it) with the runs of the route and
' event wizards (ET_CalibrateRoutes, ET_RunDissolveEvents, ET_LocatePointsRun, ET_LocatePolygonsRun,
' ET_RunOverlayEvents), and ETGW_Core's CreateRoutesDistance, CreateRoutesSingleField and
' CreateRoutesTwoFields. A route is a polyline whose vertices carry M values (its measures); a route's
' id is the value of its class's first attribute field (the id field that CreateRoutes writes), or its
' feature id where the class has none. Events name their route and measures in the fields RID, MEAS
' (a point event) or FMEAS and TMEAS (a line event), as the Locate runs write them; the outputs are
' shapefiles (an overlay of event tables: a .dbf table), written with NetTopologySuite.
Imports System.IO
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports NetTopologySuite.IO.Esri.Dbf
Imports NetTopologySuite.IO.Esri.Dbf.Fields
Imports Nts = NetTopologySuite.Geometries

Namespace etgw_100_92
    Public Class ETLinearRef
        Public Const RouteIdName As String = "RID", MeasureName As String = "MEAS", FromName As String = "FMEAS", ToName As String = "TMEAS"

        ''' <summary>Where a place lies on a route: its distance from the route, the nearest point of the route, its measure there and its length along the route.</summary>
        Friend Structure RouteLocation
            Public Distance As Double
            Public Point As Nts.Coordinate
            Public Measure As Double
            Public Along As Double
        End Structure

        ''' <summary>A line event: its route, its measures from and to, and its row's values by field name.</summary>
        Friend Class RouteEvent
            Public Route As String
            Public FromM As Double
            Public ToM As Double
            Public Values As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
            Public Shape As Nts.Geometry
        End Class

#Region "Runs"
        ''' <summary>
        ''' Calibrates the routes' measures at points of known measure: a point belongs to the route
        ''' whose routeIdField value equals its pointIdField value and counts when it lies within
        ''' distance of it; its measure is the value of mField, or, with fromShapeM, the M value of its
        ''' shape. Between two neighbouring points a vertex's M is interpolated by length along the route
        ''' when interpolate holds 1, else in proportion to the route's own M values; before the first
        ''' point (interpolate holds 2) and after the last (4) the measures are extrapolated by length at
        ''' the rate of the nearest stretch; otherwise the route's own M values there are shifted to meet
        ''' the calibrated value when offset is True, or kept. A route with fewer than two points keeps
        ''' its measures. Writes the routes with their attributes to outPath (spatial reference sr, the
        ''' routes' own when Nothing) and, beside it, the log logName (each route's id and the number of
        ''' points used). selectedOnly takes the whole class (the layers hold no selection). Returns the
        ''' new class, Nothing when it cannot be written.
        ''' </summary>
        Public Function ET_CalibrateRoutes(ByVal routes As IFeatureClass, ByVal points As IFeatureClass, ByVal outPath As String, ByVal routeIdField As String, ByVal pointIdField As String, ByVal logName As String, ByVal fromShapeM As Boolean, ByVal mField As String, ByVal sr As ISpatialReference, ByVal offset As Boolean, ByVal interpolate As Integer, ByVal selectedOnly As Boolean, ByVal distance As Double) As IFeatureClass
            Dim ri = routes.FindField(routeIdField), pi = points.FindField(pointIdField), mi = points.FindField(mField)
            If ri < 0 OrElse pi < 0 OrElse (Not fromShapeM AndAlso mi < 0) Then Return Nothing
            Dim known As New List(Of Tuple(Of String, Nts.Coordinate, Double))
            For Each p In FeaturesOf(points)
                Dim m = If(fromShapeM, ShapeOf(p).Coordinate.M, ToDouble(p.Value(mi)))
                If Not Double.IsNaN(m) AndAlso Not IsDBNull(p.Value(pi)) Then known.Add(Tuple.Create(CStr(p.Value(pi)), ShapeOf(p).Coordinate, m))
            Next
            Dim log As New List(Of String)
            Dim output = CopyClass(routes, outPath, sr, True)
            If output Is Nothing Then Return Nothing
            Dim cursor = output.Insert(True)
            For Each route In FeaturesOf(routes)
                Dim id = CStr(If(route.Value(ri), ""))
                Dim shape = ShapeOf(route)
                Dim marks = known.Where(Function(k) k.Item1 = id).Select(Function(k) Tuple.Create(Locate(shape, k.Item2), k.Item3)).
                    Where(Function(k) k.Item1.Distance <= distance).OrderBy(Function(k) k.Item1.Along).ToList()
                marks = marks.Where(Function(k, i) i = 0 OrElse k.Item1.Along > marks(i - 1).Item1.Along).ToList()
                log.Add(id & ": " & marks.Count)
                If marks.Count >= 2 Then shape = Calibrated(shape, marks, interpolate, offset)
                AddCopy(output, cursor, routes, route, shape)
            Next
            cursor.Flush()
            File.WriteAllLines(Path.Combine(Path.GetDirectoryName(Path.GetFullPath(outPath)), Path.GetFileName(logName)), log)
            Return output
        End Function

        ''' <summary>
        ''' Dissolves the line events of the map's layer layerName (polylines with M values) that share
        ''' a route (their RID, one route when the class has no RID field) and a value of field: their
        ''' measure ranges (FMEAS to TMEAS, else the M values of their shapes) make one event where they
        ''' overlap or touch ("UNION", and any other outputType), one event from the least to the
        ''' greatest measure ("MERGE"), or one event where two or more of them overlap ("INTERSECT").
        ''' Each output event's shape is the stretch of its events' shapes within its range; it holds
        ''' RID (when the input has it) and field, and, with extents, its range as FMEAS and TMEAS.
        ''' Writes outPath; False with the reason in message when the layer, the field or the output
        ''' is missing.
        ''' </summary>
        Public Function ET_RunDissolveEvents(ByVal layerName As String, ByVal outPath As String, ByVal field As String, ByVal extents As Boolean, ByVal outputType As String, ByVal map As IMap, ByRef message As String) As Boolean
            Dim input = LayerClass(map, layerName, message)
            If input Is Nothing Then Return False
            Dim fi = input.FindField(field)
            If fi < 0 Then
                message = field & ": no such field"
                Return False
            End If
            Dim events = LineEvents(input)
            Dim hasRoute = input.FindField(RouteIdName) >= 0
            Dim fields As New List(Of IField)
            If hasRoute Then fields.Add(NewField(RouteIdName, esriFieldType.esriFieldTypeString))
            fields.Add(CopyField(input.Fields.Field(fi)))
            If extents Then fields.AddRange({NewField(FromName, esriFieldType.esriFieldTypeDouble), NewField(ToName, esriFieldType.esriFieldTypeDouble)})
            Dim output = NewClass(outPath, esriGeometryType.esriGeometryPolyline, True, CType(input, IGeoDataset).SpatialReference, fields, message)
            If output Is Nothing Then Return False
            Dim cursor = output.Insert(True)
            For Each group In events.GroupBy(Function(e) Tuple.Create(e.Route, CStr(If(e.Values(field), ""))))
                Dim members = group.ToList()
                For Each range In DissolvedRanges(members, outputType)
                    Dim values As New Dictionary(Of String, Object) From {{field, members(0).Values(field)}}
                    If hasRoute Then values(RouteIdName) = group.Key.Item1
                    If extents Then
                        values(FromName) = range.Item1
                        values(ToName) = range.Item2
                    End If
                    AddFeature(output, cursor, StretchOf(members, range.Item1, range.Item2), values)
                Next
            Next
            cursor.Flush()
            Return True
        End Function

        ''' <summary>
        ''' Locates the points of the map's layer pointLayer on the routes of routeLayer: each point
        ''' within distance of a route gives a point event on it, at the route's nearest point, with the
        ''' point's pointIdField value, RID, MEAS (the route's measure there) and DISTANCE (from the
        ''' point). operation "" gives each point its nearest route only; any other code, every route
        ''' within distance. Writes outPath (defaultName in it where outPath names a folder); False with
        ''' the reason in message when a layer, the field or the output is missing.
        ''' </summary>
        Public Function ET_LocatePointsRun(ByVal pointLayer As String, ByVal routeLayer As String, ByVal pointIdField As String, ByVal outPath As String, ByVal defaultName As String, ByVal distance As Double, ByVal operation As String, ByVal map As IMap, ByRef message As String) As Boolean
            Dim points = LayerClass(map, pointLayer, message), routes = LayerClass(map, routeLayer, message)
            If points Is Nothing OrElse routes Is Nothing Then Return False
            Dim pi = points.FindField(pointIdField)
            If pi < 0 Then
                message = pointIdField & ": no such field"
                Return False
            End If
            outPath = OutputPath(outPath, defaultName)
            Dim fields As New List(Of IField) From {CopyField(points.Fields.Field(pi)), NewField(RouteIdName, esriFieldType.esriFieldTypeString),
                NewField(MeasureName, esriFieldType.esriFieldTypeDouble), NewField("DISTANCE", esriFieldType.esriFieldTypeDouble)}
            Dim output = NewClass(outPath, esriGeometryType.esriGeometryPoint, True, CType(points, IGeoDataset).SpatialReference, fields, message)
            If output Is Nothing Then Return False
            Dim cursor = output.Insert(True)
            Dim routeList = FeaturesOf(routes)
            For Each p In FeaturesOf(points)
                Dim place = ShapeOf(p).Coordinate
                Dim found = routeList.Select(Function(r) Tuple.Create(r, Locate(ShapeOf(r), place))).Where(Function(t) t.Item2.Distance <= distance).OrderBy(Function(t) t.Item2.Distance).ToList()
                If operation = "" Then found = found.Take(1).ToList()
                For Each hit In found
                    Dim at = hit.Item2
                    AddFeature(output, cursor, Factory.CreatePoint(New Nts.CoordinateM(at.Point.X, at.Point.Y, at.Measure)),
                        New Dictionary(Of String, Object) From {{pointIdField, p.Value(pi)}, {RouteIdName, RouteId(routes, hit.Item1)}, {MeasureName, at.Measure}, {"DISTANCE", at.Distance}})
                Next
            Next
            cursor.Flush()
            Return True
        End Function

        ''' <summary>
        ''' Locates the polygons of the map's layer polygonLayer on the routes of routeLayer: each
        ''' stretch of a route inside a polygon gives a line event with the polygon's idField value,
        ''' RID (the route's routeIdField value; its id where routeIdField is ""), FMEAS and TMEAS (the
        ''' measures where the stretch begins and ends) and MEAS, the measure that measureAt names: "I"
        ''' where it begins, "M" half way, any other ("F") where it ends. Writes outPath; False with the
        ''' reason in message when a layer, a field or the output is missing.
        ''' </summary>
        Public Function ET_LocatePolygonsRun(ByVal routeLayer As String, ByVal polygonLayer As String, ByVal idField As String, ByVal outPath As String, ByVal measureAt As String, ByRef message As String, ByVal map As IMap, ByVal routeIdField As String) As Boolean
            Dim routes = LayerClass(map, routeLayer, message), polygons = LayerClass(map, polygonLayer, message)
            If routes Is Nothing OrElse polygons Is Nothing Then Return False
            Dim pi = polygons.FindField(idField), ri = If(routeIdField = "", -1, routes.FindField(routeIdField))
            If pi < 0 OrElse (routeIdField <> "" AndAlso ri < 0) Then
                message = If(pi < 0, idField, routeIdField) & ": no such field"
                Return False
            End If
            Dim fields As New List(Of IField) From {CopyField(polygons.Fields.Field(pi)), NewField(RouteIdName, esriFieldType.esriFieldTypeString),
                NewField(FromName, esriFieldType.esriFieldTypeDouble), NewField(ToName, esriFieldType.esriFieldTypeDouble), NewField(MeasureName, esriFieldType.esriFieldTypeDouble)}
            Dim output = NewClass(outPath, esriGeometryType.esriGeometryPolyline, True, CType(routes, IGeoDataset).SpatialReference, fields, message)
            If output Is Nothing Then Return False
            Dim cursor = output.Insert(True)
            Dim routeList = FeaturesOf(routes)
            For Each polygon In FeaturesOf(polygons)
                For Each route In routeList
                    Dim line = ShapeOf(route)
                    Dim inside = line.Intersection(ShapeOf(polygon))
                    For Each part In LineParts(inside).Where(Function(l) l.Length > 0)
                        Dim a = Locate(line, part.StartPoint.Coordinate).Measure, b = Locate(line, part.EndPoint.Coordinate).Measure
                        Dim f = Math.Min(a, b), t = Math.Max(a, b)
                        Dim m = If(measureAt = "I", f, If(measureAt = "M", (f + t) / 2, t))
                        AddFeature(output, cursor, Multi(ExtractByM(line, f, t)), New Dictionary(Of String, Object) From {
                            {idField, polygon.Value(pi)}, {RouteIdName, If(ri < 0, RouteId(routes, route), CStr(route.Value(ri)))}, {FromName, f}, {ToName, t}, {MeasureName, m}})
                    Next
                Next
            Next
            cursor.Flush()
            Return True
        End Function

        ''' <summary>
        ''' Overlays two event tables of the map (tables, or layers whose attributes hold events): on
        ''' each route the measures of both are cut where any event begins or ends, and each piece gives
        ''' a row with RID, FMEAS, TMEAS and the other values of the base event and the overlay event
        ''' covering it. operation "Intersection" keeps the pieces both cover, "Partition" the pieces
        ''' of the base events (with the overlay's values where one covers them), any other ("") the
        ''' pieces either covers. With dynamicSegmentation, neighbouring pieces of a route whose values
        ''' are the same are joined into one. A point event (MEAS) is a piece of no length. Writes the
        ''' .dbf table of outPath; False with the reason in message when a table is missing or holds no
        ''' events.
        ''' </summary>
        Public Function ET_RunOverlayEvents(ByVal baseTable As String, ByVal overlayTable As String, ByVal outPath As String, ByVal dynamicSegmentation As Boolean, ByVal operation As String, ByVal map As IMap, ByRef message As String) As Boolean
            Dim baseFields As List(Of IField) = Nothing, overlayFields As List(Of IField) = Nothing
            Dim base = TableEvents(map, baseTable, baseFields, message), overlay = TableEvents(map, overlayTable, overlayFields, message)
            If base Is Nothing OrElse overlay Is Nothing Then Return False
            ' The output's columns: RID, FMEAS, TMEAS, then the base's and the overlay's own fields
            ' (an overlay field whose name the base has already gets "_1").
            Dim columns As New List(Of Tuple(Of String, String, IField)) ' output name, event key, field
            For Each f In baseFields
                columns.Add(Tuple.Create(f.Name, "B" & f.Name, f))
            Next
            For Each f In overlayFields
                Dim name = f.Name
                If columns.Any(Function(c) String.Equals(c.Item1, name, StringComparison.OrdinalIgnoreCase)) Then name = Left(name, 8) & "_1"
                columns.Add(Tuple.Create(name, "O" & f.Name, f))
            Next
            Dim rows As New List(Of RouteEvent)
            For Each route In base.Select(Function(e) e.Route).Concat(overlay.Select(Function(e) e.Route)).Distinct()
                Dim b = base.Where(Function(e) e.Route = route).ToList(), o = overlay.Where(Function(e) e.Route = route).ToList()
                Dim cuts = b.Concat(o).SelectMany(Function(e) {e.FromM, e.ToM}).Distinct().OrderBy(Function(m) m).ToList()
                Dim pieces = cuts.Zip(cuts.Skip(1), Function(lo, hi) Tuple.Create(lo, hi)).Concat(b.Concat(o).Where(Function(e) e.FromM = e.ToM).Select(Function(e) Tuple.Create(e.FromM, e.ToM)).Distinct()).OrderBy(Function(p) p.Item1).ThenBy(Function(p) p.Item2)
                For Each piece In pieces
                    Dim lo = piece.Item1, hi = piece.Item2
                    Dim covers As Func(Of RouteEvent, Boolean) = Function(e) e.FromM <= lo AndAlso e.ToM >= hi AndAlso (lo < hi OrElse e.FromM = e.ToM OrElse (e.FromM < lo AndAlso e.ToM > hi))
                    Dim bs = b.Where(covers).Cast(Of RouteEvent)().ToList(), os = o.Where(covers).Cast(Of RouteEvent)().ToList()
                    If operation = "Intersection" AndAlso (bs.Count = 0 OrElse os.Count = 0) Then Continue For
                    If operation = "Partition" AndAlso bs.Count = 0 Then Continue For
                    If bs.Count = 0 AndAlso os.Count = 0 Then Continue For
                    For Each be In If(bs.Count = 0, New List(Of RouteEvent) From {Nothing}, bs)
                        For Each oe In If(os.Count = 0, New List(Of RouteEvent) From {Nothing}, os)
                            Dim row As New RouteEvent With {.Route = route, .FromM = lo, .ToM = hi}
                            For Each c In columns
                                Dim source = If(c.Item2.StartsWith("B"), be, oe)
                                row.Values(c.Item1) = If(source Is Nothing, Nothing, source.Values(c.Item2.Substring(1)))
                            Next
                            rows.Add(row)
                        Next
                    Next
                Next
            Next
            If dynamicSegmentation Then rows = Joined(rows, columns.Select(Function(c) c.Item1).ToList())
            Try
                WriteEventTable(Path.ChangeExtension(Path.GetFullPath(outPath), ".dbf"), columns, rows)
            Catch ex As IOException
                message = ex.Message
                Return False
            End Try
            Return True
        End Function
#End Region

#Region "Routes"
        Friend Shared Function ShapeOf(ByVal feature As IFeature) As Nts.Geometry
            Return ETGW_Core.ShapeOf(feature)
        End Function

        Friend Shared Function FeaturesOf(ByVal fc As IFeatureClass) As List(Of IFeature)
            Return ETGW_Core.FeaturesOf(fc)
        End Function

        Friend Shared Function LayerClass(ByVal map As IMap, ByVal layerName As String, ByRef message As String) As IFeatureClass
            Return WGTEGeneralFR.LayerClass(map, layerName, message)
        End Function

        ''' <summary>The id of a route: the value of its class's first attribute field, its feature id where there is none.</summary>
        Friend Shared Function RouteId(ByVal routes As IFeatureClass, ByVal route As IFeature) As String
            Dim oid = -1
            For i = 0 To routes.Fields.FieldCount - 1
                Select Case routes.Fields.Field(i).Type
                    Case esriFieldType.esriFieldTypeOID
                        oid = i
                    Case esriFieldType.esriFieldTypeGeometry
                    Case Else
                        Return CStr(If(route.Value(i), ""))
                End Select
            Next
            Return If(oid < 0, "", CStr(route.Value(oid)))
        End Function

        Friend Shared Function LineParts(ByVal geometry As Nts.Geometry) As IEnumerable(Of Nts.LineString)
            Return Enumerable.Range(0, geometry.NumGeometries).Select(Function(i) geometry.GetGeometryN(i)).OfType(Of Nts.LineString)()
        End Function

        Friend Shared ReadOnly Factory As New Nts.GeometryFactory

        ''' <summary>A line of the lines (a multi-line where there are several, an empty line where none).</summary>
        Friend Shared Function Multi(ByVal lines As IList(Of Nts.LineString)) As Nts.Geometry
            If lines.Count = 1 Then Return lines(0)
            Return Factory.CreateMultiLineString(lines.ToArray())
        End Function

        ''' <summary>The measure of a vertex: its M value, NaN where it has none.</summary>
        Private Shared Function MeasureAt(ByVal line As Nts.LineString, ByVal i As Integer) As Double
            Return line.CoordinateSequence.GetM(i)
        End Function

        ''' <summary>
        ''' Where a place lies on a route: the nearest point of its parts, the distance to it, the
        ''' route's measure there (interpolated between the vertices' M values; its length along the
        ''' route where they have none) and its length along the route.
        ''' </summary>
        Friend Shared Function Locate(ByVal route As Nts.Geometry, ByVal place As Nts.Coordinate) As RouteLocation
            Dim best As New RouteLocation With {.Distance = Double.PositiveInfinity, .Measure = Double.NaN}
            Dim along = 0.0
            For Each part In LineParts(route)
                For i = 0 To part.NumPoints - 2
                    Dim segment As New Nts.LineSegment(part.GetCoordinateN(i), part.GetCoordinateN(i + 1))
                    Dim t = If(segment.Length = 0, 0, Math.Max(0, Math.Min(1, segment.ProjectionFactor(place))))
                    Dim point = segment.PointAlong(t)
                    Dim d = point.Distance(place)
                    If d < best.Distance Then
                        Dim ma = MeasureAt(part, i), mb = MeasureAt(part, i + 1)
                        Dim m = If(Double.IsNaN(ma) OrElse Double.IsNaN(mb), along + t * segment.Length, ma + t * (mb - ma))
                        best = New RouteLocation With {.Distance = d, .Point = point, .Measure = m, .Along = along + t * segment.Length}
                    End If
                    along += segment.Length
                Next
            Next
            Return best
        End Function

        ''' <summary>
        ''' The stretches of a route whose measures lie from lo to hi, with their M values, one line for
        ''' each stretch (a route whose measures run both ways gives a stretch for each way).
        ''' </summary>
        Friend Shared Function ExtractByM(ByVal route As Nts.Geometry, ByVal lo As Double, ByVal hi As Double) As List(Of Nts.LineString)
            Dim result As New List(Of Nts.LineString)
            For Each part In LineParts(route)
                Dim current As New List(Of Nts.Coordinate)
                Dim close = Sub()
                                If current.Select(Function(c) New Nts.Coordinate(c.X, c.Y)).Distinct().Count() >= 2 Then result.Add(Factory.CreateLineString(current.ToArray()))
                                current = New List(Of Nts.Coordinate)
                            End Sub
                For i = 0 To part.NumPoints - 2
                    Dim a = part.GetCoordinateN(i), b = part.GetCoordinateN(i + 1)
                    Dim ma = MeasureAt(part, i), mb = MeasureAt(part, i + 1)
                    Dim t0 = 1.0, t1 = 0.0
                    If Double.IsNaN(ma) OrElse Double.IsNaN(mb) Then
                    ElseIf ma = mb Then
                        If ma >= lo AndAlso ma <= hi Then t0 = 0 : t1 = 1
                    Else
                        Dim u = (lo - ma) / (mb - ma), v = (hi - ma) / (mb - ma)
                        t0 = Math.Max(0, Math.Min(u, v))
                        t1 = Math.Min(1, Math.Max(u, v))
                    End If
                    If t0 > t1 Then
                        close()
                        Continue For
                    End If
                    Dim p0 As New Nts.CoordinateM(a.X + t0 * (b.X - a.X), a.Y + t0 * (b.Y - a.Y), ma + t0 * (mb - ma))
                    Dim p1 As New Nts.CoordinateM(a.X + t1 * (b.X - a.X), a.Y + t1 * (b.Y - a.Y), ma + t1 * (mb - ma))
                    If current.Count > 0 AndAlso Not current.Last().Equals2D(p0) Then close()
                    If current.Count = 0 Then current.Add(p0)
                    If Not current.Last().Equals2D(p1) Then current.Add(p1)
                Next
                close()
            Next
            Return result
        End Function

        ''' <summary>
        ''' A route's shape with new M values at its vertices, calibrated at marks (its places along the
        ''' route with their measures, in order; two or more), as ET_CalibrateRoutes says.
        ''' </summary>
        Private Shared Function Calibrated(ByVal route As Nts.Geometry, ByVal marks As List(Of Tuple(Of RouteLocation, Double)), ByVal interpolate As Integer, ByVal offset As Boolean) As Nts.Geometry
            Dim s = marks.Select(Function(k) k.Item1.Along).ToArray(), c = marks.Select(Function(k) k.Item2).ToArray(), old = marks.Select(Function(k) k.Item1.Measure).ToArray()
            Dim last = s.Length - 1
            Dim rate = Function(k As Integer) (c(k + 1) - c(k)) / (s(k + 1) - s(k))
            Dim along = 0.0
            Dim parts As New List(Of Nts.LineString)
            For Each part In LineParts(route)
                Dim coords As New List(Of Nts.Coordinate)
                For i = 0 To part.NumPoints - 1
                    If i > 0 Then along += part.GetCoordinateN(i).Distance(part.GetCoordinateN(i - 1))
                    Dim m = MeasureAt(part, i)
                    Dim value As Double
                    If along < s(0) Then
                        value = If((interpolate And 2) <> 0 OrElse Double.IsNaN(m), c(0) - (s(0) - along) * rate(0), If(offset, m + c(0) - old(0), m))
                    ElseIf along > s(last) Then
                        value = If((interpolate And 4) <> 0 OrElse Double.IsNaN(m), c(last) + (along - s(last)) * rate(last - 1), If(offset, m + c(last) - old(last), m))
                    Else
                        Dim k = Math.Max(0, Array.FindLastIndex(s, Function(x) x <= along))
                        If k = last Then k = last - 1
                        Dim byLength = (interpolate And 1) <> 0 OrElse Double.IsNaN(m) OrElse old(k + 1) = old(k)
                        value = If(byLength, c(k) + (along - s(k)) * rate(k), c(k) + (m - old(k)) / (old(k + 1) - old(k)) * (c(k + 1) - c(k)))
                    End If
                    Dim p = part.GetCoordinateN(i)
                    coords.Add(New Nts.CoordinateM(p.X, p.Y, value))
                Next
                parts.Add(Factory.CreateLineString(coords.ToArray()))
            Next
            Return Multi(parts)
        End Function
#End Region

#Region "Events"
        ''' <summary>The line events of a class: route (RID, "" without it), range (FMEAS to TMEAS, else the shape's least and greatest M) and values.</summary>
        Private Shared Function LineEvents(ByVal fc As IFeatureClass) As List(Of RouteEvent)
            Dim ri = fc.FindField(RouteIdName), fi = fc.FindField(FromName), ti = fc.FindField(ToName)
            Dim result As New List(Of RouteEvent)
            For Each feature In FeaturesOf(fc)
                Dim shape = ShapeOf(feature)
                Dim ms = LineParts(shape).SelectMany(Function(l) Enumerable.Range(0, l.NumPoints).Select(Function(i) MeasureAt(l, i))).Where(Function(m) Not Double.IsNaN(m)).ToList()
                Dim e As New RouteEvent With {.Route = If(ri < 0, "", CStr(If(feature.Value(ri), ""))), .Shape = shape}
                If fi >= 0 AndAlso ti >= 0 Then
                    e.FromM = Math.Min(ToDouble(feature.Value(fi)), ToDouble(feature.Value(ti)))
                    e.ToM = Math.Max(ToDouble(feature.Value(fi)), ToDouble(feature.Value(ti)))
                ElseIf ms.Count > 0 Then
                    e.FromM = ms.Min()
                    e.ToM = ms.Max()
                Else
                    Continue For
                End If
                For i = 0 To fc.Fields.FieldCount - 1
                    e.Values(fc.Fields.Field(i).Name) = feature.Value(i)
                Next
                result.Add(e)
            Next
            Return result
        End Function

        ''' <summary>The ranges of a group of events as ET_RunDissolveEvents's outputType says.</summary>
        Private Shared Function DissolvedRanges(ByVal members As List(Of RouteEvent), ByVal outputType As String) As List(Of Tuple(Of Double, Double))
            Dim sorted = members.OrderBy(Function(e) e.FromM).ToList()
            Dim result As New List(Of Tuple(Of Double, Double))
            If outputType = "MERGE" Then
                result.Add(Tuple.Create(sorted.Min(Function(e) e.FromM), sorted.Max(Function(e) e.ToM)))
            ElseIf outputType = "INTERSECT" Then
                Dim cuts = sorted.SelectMany(Function(e) {e.FromM, e.ToM}).Distinct().OrderBy(Function(m) m).ToList()
                For i = 0 To cuts.Count - 2
                    Dim lo = cuts(i), hi = cuts(i + 1)
                    If sorted.Where(Function(e) e.FromM <= lo AndAlso e.ToM >= hi).Count() < 2 Then Continue For
                    If result.Count > 0 AndAlso result.Last().Item2 = lo Then result(result.Count - 1) = Tuple.Create(result.Last().Item1, hi) Else result.Add(Tuple.Create(lo, hi))
                Next
            Else
                For Each e In sorted
                    If result.Count > 0 AndAlso e.FromM <= result.Last().Item2 Then
                        result(result.Count - 1) = Tuple.Create(result.Last().Item1, Math.Max(result.Last().Item2, e.ToM))
                    Else
                        result.Add(Tuple.Create(e.FromM, e.ToM))
                    End If
                Next
            End If
            Return result
        End Function

        ''' <summary>The stretches of the events' shapes from lo to hi, each measure taken once (from the event that reaches it first).</summary>
        Private Shared Function StretchOf(ByVal members As List(Of RouteEvent), ByVal lo As Double, ByVal hi As Double) As Nts.Geometry
            Dim lines As New List(Of Nts.LineString)
            Dim covered = lo
            For Each e In members.OrderBy(Function(x) x.FromM)
                Dim a = Math.Max(covered, e.FromM), b = Math.Min(hi, e.ToM)
                If b <= a AndAlso Not (lo = hi AndAlso a = b) Then Continue For
                lines.AddRange(ExtractByM(e.Shape, a, b))
                covered = Math.Max(covered, b)
            Next
            Return Multi(lines)
        End Function

        ''' <summary>
        ''' The events of a table of the map (a table, or a layer's attributes) of this name: RID and
        ''' FMEAS, TMEAS (or MEAS, a point event); fields gets its other fields. Nothing, with the
        ''' reason in message, when there is no such table or it holds no events.
        ''' </summary>
        Private Shared Function TableEvents(ByVal map As IMap, ByVal name As String, ByRef fields As List(Of IField), ByRef message As String) As List(Of RouteEvent)
            Dim tableFields As IFields = Nothing
            Dim rows As New List(Of Object())
            Dim tables = TryCast(map, IStandaloneTableCollection)
            For i = 0 To If(tables Is Nothing, 0, tables.StandaloneTableCount) - 1
                If tables.StandaloneTable(i).Name <> name Then Continue For
                Dim table = tables.StandaloneTable(i).Table
                tableFields = table.Fields
                Dim cursor = table.Search(Nothing, False)
                Dim row = cursor.NextRow()
                While row IsNot Nothing
                    rows.Add(Enumerable.Range(0, tableFields.FieldCount).Select(Function(k) row.Value(k)).ToArray())
                    row = cursor.NextRow()
                End While
                Exit For
            Next
            If tableFields Is Nothing Then
                Dim fc = LayerClass(map, name, message)
                If fc Is Nothing Then Return Nothing
                tableFields = fc.Fields
                For Each feature In FeaturesOf(fc)
                    rows.Add(Enumerable.Range(0, tableFields.FieldCount).Select(Function(k) feature.Value(k)).ToArray())
                Next
            End If
            Dim ri = tableFields.FindField(RouteIdName), fi = tableFields.FindField(FromName), ti = tableFields.FindField(ToName), mi = tableFields.FindField(MeasureName)
            If ri < 0 OrElse ((fi < 0 OrElse ti < 0) AndAlso mi < 0) Then
                message = name & ": no events (" & RouteIdName & " and " & FromName & ", " & ToName & " or " & MeasureName & ")"
                Return Nothing
            End If
            fields = New List(Of IField)
            For k = 0 To tableFields.FieldCount - 1
                Dim f = tableFields.Field(k)
                If k <> ri AndAlso k <> fi AndAlso k <> ti AndAlso k <> mi AndAlso f.Type <> esriFieldType.esriFieldTypeOID AndAlso f.Type <> esriFieldType.esriFieldTypeGeometry Then fields.Add(f)
            Next
            Dim result As New List(Of RouteEvent)
            For Each row In rows
                Dim a = ToDouble(row(If(fi >= 0 AndAlso ti >= 0, fi, mi))), b = ToDouble(row(If(fi >= 0 AndAlso ti >= 0, ti, mi)))
                If Double.IsNaN(a) OrElse Double.IsNaN(b) Then Continue For
                Dim e As New RouteEvent With {.Route = CStr(If(IsDBNull(row(ri)), "", row(ri))), .FromM = Math.Min(a, b), .ToM = Math.Max(a, b)}
                For Each f In fields
                    e.Values(f.Name) = row(tableFields.FindField(f.Name))
                Next
                result.Add(e)
            Next
            Return result
        End Function

        ''' <summary>The rows with neighbouring rows of a route whose values are the same joined into one.</summary>
        Private Shared Function Joined(ByVal rows As List(Of RouteEvent), ByVal names As List(Of String)) As List(Of RouteEvent)
            Dim result As New List(Of RouteEvent)
            For Each row In rows
                Dim previous = If(result.Count = 0, Nothing, result.Last())
                If previous IsNot Nothing AndAlso previous.Route = row.Route AndAlso previous.ToM = row.FromM AndAlso
                   names.All(Function(n) Object.Equals(previous.Values(n), row.Values(n))) Then
                    previous.ToM = row.ToM
                Else
                    result.Add(row)
                End If
            Next
            Return result
        End Function

        ''' <summary>Writes an event table (.dbf): RID, FMEAS, TMEAS and the columns, numbers as numbers and other values as text.</summary>
        Private Shared Sub WriteEventTable(ByVal path As String, ByVal columns As List(Of Tuple(Of String, String, IField)), ByVal rows As List(Of RouteEvent))
            Dim numeric = Function(f As IField) f.Type = esriFieldType.esriFieldTypeDouble OrElse f.Type = esriFieldType.esriFieldTypeSingle OrElse
                                                f.Type = esriFieldType.esriFieldTypeInteger OrElse f.Type = esriFieldType.esriFieldTypeSmallInteger
            Dim dbfFields As New List(Of DbfField) From {New DbfCharacterField(RouteIdName, 50), New DbfNumericDoubleField(FromName), New DbfNumericDoubleField(ToName)}
            For Each c In columns
                dbfFields.Add(If(numeric(c.Item3), CType(New DbfNumericDoubleField(c.Item1), DbfField), New DbfCharacterField(c.Item1, 254)))
            Next
            Using writer As New DbfWriter(path, dbfFields, Text.Encoding.UTF8)
                For Each row In rows
                    writer.Fields(0).Value = row.Route
                    writer.Fields(1).Value = row.FromM
                    writer.Fields(2).Value = row.ToM
                    For k = 0 To columns.Count - 1
                        Dim v = row.Values(columns(k).Item1)
                        writer.Fields(k + 3).Value = If(v Is Nothing OrElse IsDBNull(v), Nothing, If(numeric(columns(k).Item3), CObj(CDbl(v)), CObj(CStr(v))))
                    Next
                    writer.Write()
                Next
            End Using
        End Sub
#End Region

#Region "Output"
        Friend Shared Function ToDouble(ByVal value As Object) As Double
            If value Is Nothing OrElse IsDBNull(value) OrElse Not IsNumeric(value) Then Return Double.NaN
            Return CDbl(value)
        End Function

        Friend Shared Function NewField(ByVal name As String, ByVal type As esriFieldType) As IField
            Return ConversionOutput.NewField(name, type)
        End Function

        ''' <summary>A field of the same name and type as another (its length for text).</summary>
        Friend Shared Function CopyField(ByVal source As IField) As IField
            Dim field As New Field
            field.Name_2 = source.Name
            field.Type_2 = If(source.Type = esriFieldType.esriFieldTypeOID, esriFieldType.esriFieldTypeInteger, source.Type)
            field.Length_2 = source.Length
            Return field
        End Function

        ''' <summary>The output's path: outPath, or defaultName (a shapefile) in it where outPath names a folder.</summary>
        Friend Shared Function OutputPath(ByVal outPath As String, ByVal defaultName As String) As String
            If Directory.Exists(outPath) Then Return Path.Combine(outPath, If(defaultName = "", "output", defaultName))
            Return outPath
        End Function

        ''' <summary>
        ''' A new shapefile at outPath (one there is replaced) with an object id, the shape (of shapeType,
        ''' with M values when hasM, spatial reference sr) and the fields. Nothing, with the reason in
        ''' message, when it cannot be written.
        ''' </summary>
        Friend Shared Function NewClass(ByVal outPath As String, ByVal shapeType As esriGeometryType, ByVal hasM As Boolean, ByVal sr As ISpatialReference, ByVal fields As IEnumerable(Of IField), ByRef message As String) As IFeatureClass
            Try
                Dim all As New Fields
                all.AddField(NewField("FID", esriFieldType.esriFieldTypeOID))
                Dim def As New GeometryDef
                def.GeometryType_2 = shapeType
                def.HasM_2 = hasM
                def.SpatialReference_2 = sr
                Dim shape As New Field
                shape.Name_2 = "Shape"
                shape.Type_2 = esriFieldType.esriFieldTypeGeometry
                shape.GeometryDef_2 = def
                all.AddField(shape)
                For Each f In fields
                    all.AddField(f)
                Next
                ConversionOutput.DeleteShapefile(outPath)
                Dim workspace As IFeatureWorkspace = New ShapefileWorkspaceFactory().OpenFromFile(Path.GetDirectoryName(Path.GetFullPath(outPath)), 0)
                Return workspace.CreateFeatureClass(Path.GetFileName(outPath), all, Nothing, Nothing, esriFeatureType.esriFTSimple, "Shape", "")
            Catch ex As Exception When TypeOf ex Is IOException OrElse TypeOf ex Is UnauthorizedAccessException OrElse TypeOf ex Is ArgumentException
                message = ex.Message
                Return Nothing
            End Try
        End Function

        ''' <summary>A new shapefile with the fields of a class (its shapes with M values when withM).</summary>
        Friend Shared Function CopyClass(ByVal source As IFeatureClass, ByVal outPath As String, ByVal sr As ISpatialReference, ByVal withM As Boolean) As IFeatureClass
            Dim fields As New List(Of IField)
            For i = 0 To source.Fields.FieldCount - 1
                Dim f = source.Fields.Field(i)
                If f.Type <> esriFieldType.esriFieldTypeOID AndAlso f.Type <> esriFieldType.esriFieldTypeGeometry Then fields.Add(CopyField(f))
            Next
            Return NewClass(outPath, source.ShapeType, withM, If(sr, CType(source, IGeoDataset).SpatialReference), fields, "")
        End Function

        ''' <summary>Adds a feature of the shape with the values by field name (none where the shape is empty).</summary>
        Friend Shared Sub AddFeature(ByVal output As IFeatureClass, ByVal cursor As IFeatureCursor, ByVal shape As Nts.Geometry, ByVal values As IDictionary(Of String, Object))
            If shape.IsEmpty Then Return
            Dim buffer = output.CreateFeatureBuffer()
            buffer.Shape = GeometryBase.FromNts(shape)
            For Each pair In values
                buffer.Value(output.FindField(pair.Key)) = If(pair.Value, DBNull.Value)
            Next
            cursor.InsertFeature(buffer)
        End Sub

        ''' <summary>Adds a feature of the shape with the values of the source feature (of the class source) by field name.</summary>
        Private Shared Sub AddCopy(ByVal output As IFeatureClass, ByVal cursor As IFeatureCursor, ByVal source As IFeatureClass, ByVal feature As IFeature, ByVal shape As Nts.Geometry)
            Dim values As New Dictionary(Of String, Object)
            For i = 0 To source.Fields.FieldCount - 1
                Dim f = source.Fields.Field(i)
                If f.Type <> esriFieldType.esriFieldTypeOID AndAlso f.Type <> esriFieldType.esriFieldTypeGeometry Then values(f.Name) = feature.Value(i)
            Next
            AddFeature(output, cursor, shape, values)
        End Sub
#End Region
    End Class

    Public Class ETLinearRefClass
        Inherits ETLinearRef
    End Class

    Partial Public Class ETGW_Core
        ''' <summary>
        ''' Routes measured by length: the lines of each value of idField joined into one route (lines
        ''' meeting end to end in turn; a gap starts a new part), its M values the length along it from
        ''' its start, the end nearest the corner of the route's extent that startMode names
        ''' ("UPPER_LEFT", "UPPER_RIGHT", "LOWER_RIGHT"; "" and any other: lower left). Writes outPath
        ''' (spatial reference sr, the lines' own when Nothing) with idField. selectedOnly takes the
        ''' whole class (the layers hold no selection). Nothing, with the reason in message, when the
        ''' field or the output is missing.
        ''' </summary>
        Public Function CreateRoutesDistance(ByVal lines As IFeatureClass, ByVal outPath As String, ByVal idField As String, ByVal startMode As String, ByVal selectedOnly As Boolean, ByVal sr As ISpatialReference, ByRef message As String) As IFeatureClass
            Return CreateRoutes(lines, outPath, idField, sr, message, Function(group) ChainMeasures(group, startMode, Function(f, line) line.Length))
        End Function

        ''' <summary>
        ''' Routes as CreateRoutesDistance makes them, each line's stretch of measure the value of
        ''' lengthField (spread along the line in proportion to length) instead of its length.
        ''' </summary>
        Public Function CreateRoutesSingleField(ByVal lines As IFeatureClass, ByVal outPath As String, ByVal idField As String, ByVal startMode As String, ByVal selectedOnly As Boolean, ByVal lengthField As String, ByVal sr As ISpatialReference, ByRef message As String) As IFeatureClass
            Dim li = lines.FindField(lengthField)
            If li < 0 Then
                message = lengthField & ": no such field"
                Return Nothing
            End If
            Return CreateRoutes(lines, outPath, idField, sr, message, Function(group) ChainMeasures(group, startMode, Function(f, line) ETLinearRef.ToDouble(f.Value(li)) * line.Length / ETLinearRef.ShapeOf(f).Length))
        End Function

        ''' <summary>
        ''' Routes whose lines carry their own measures: each line's M values run from its fromField
        ''' value at its start to its toField value at its end, in proportion to length; a route's
        ''' lines are in the order of their measures.
        ''' </summary>
        Public Function CreateRoutesTwoFields(ByVal lines As IFeatureClass, ByVal outPath As String, ByVal idField As String, ByVal fromField As String, ByVal toField As String, ByVal sr As ISpatialReference, ByRef message As String) As IFeatureClass
            Dim fi = lines.FindField(fromField), ti = lines.FindField(toField)
            If fi < 0 OrElse ti < 0 Then
                message = If(fi < 0, fromField, toField) & ": no such field"
                Return Nothing
            End If
            Return CreateRoutes(lines, outPath, idField, sr, message,
                Function(group) group.SelectMany(Function(f) ETLinearRef.LineParts(ETLinearRef.ShapeOf(f)).Select(Function(l) Tuple.Create(l, ETLinearRef.ToDouble(f.Value(fi)), ETLinearRef.ToDouble(f.Value(ti))))).
                    OrderBy(Function(t) Math.Min(t.Item2, t.Item3)).Select(Function(t) Measured(t.Item1, t.Item2, t.Item3)).ToList())
        End Function

        ''' <summary>Writes a route for each value of idField, its parts the lines that measure makes of the value's features.</summary>
        Private Shared Function CreateRoutes(ByVal lines As IFeatureClass, ByVal outPath As String, ByVal idField As String, ByVal sr As ISpatialReference, ByRef message As String, ByVal measure As Func(Of List(Of IFeature), List(Of Nts.LineString))) As IFeatureClass
            Dim ii = lines.FindField(idField)
            If ii < 0 Then
                message = idField & ": no such field"
                Return Nothing
            End If
            Dim output = ETLinearRef.NewClass(outPath, esriGeometryType.esriGeometryPolyline, True, If(sr, CType(lines, IGeoDataset).SpatialReference), {ETLinearRef.CopyField(lines.Fields.Field(ii))}, message)
            If output Is Nothing Then Return Nothing
            Dim cursor = output.Insert(True)
            For Each group In ETLinearRef.FeaturesOf(lines).GroupBy(Function(f) CStr(If(f.Value(ii), "")))
                Dim members = group.ToList()
                ETLinearRef.AddFeature(output, cursor, ETLinearRef.Multi(JoinedParts(measure(members))), New Dictionary(Of String, Object) From {{idField, members(0).Value(ii)}})
            Next
            cursor.Flush()
            Return output
        End Function

        ''' <summary>A line with M values from mFrom at its start to mTo at its end, in proportion to length.</summary>
        Private Shared Function Measured(ByVal line As Nts.LineString, ByVal mFrom As Double, ByVal mTo As Double) As Nts.LineString
            Dim along = 0.0
            Dim coords As New List(Of Nts.Coordinate)
            For i = 0 To line.NumPoints - 1
                If i > 0 Then along += line.GetCoordinateN(i).Distance(line.GetCoordinateN(i - 1))
                Dim p = line.GetCoordinateN(i)
                coords.Add(New Nts.CoordinateM(p.X, p.Y, mFrom + If(line.Length = 0, 0, along / line.Length) * (mTo - mFrom)))
            Next
            Return ETLinearRef.Factory.CreateLineString(coords.ToArray())
        End Function

        ''' <summary>
        ''' The lines of a route's features in chain order from the start that startMode names, each
        ''' turned to run on from the one before and measured on from where it ends, each line's stretch
        ''' of measure as stretch gives it.
        ''' </summary>
        Private Shared Function ChainMeasures(ByVal group As List(Of IFeature), ByVal startMode As String, ByVal stretch As Func(Of IFeature, Nts.LineString, Double)) As List(Of Nts.LineString)
            Dim pieces = group.SelectMany(Function(f) ETLinearRef.LineParts(ETLinearRef.ShapeOf(f)).Select(Function(l) Tuple.Create(f, l))).ToList()
            Dim ends = pieces.SelectMany(Function(p) {p.Item2.StartPoint.Coordinate, p.Item2.EndPoint.Coordinate}).ToList()
            Dim free = ends.Where(Function(e) ends.Where(Function(x) x.Equals2D(e)).Count() = 1).ToList()
            If free.Count = 0 Then free = ends
            Dim box As New Nts.Envelope(ends)
            Dim corner As New Nts.Coordinate(If(startMode.EndsWith("RIGHT"), box.MaxX, box.MinX), If(startMode.StartsWith("UPPER"), box.MaxY, box.MinY))
            Dim at = free.OrderBy(Function(e) e.Distance(corner)).First()
            Dim result As New List(Of Nts.LineString)
            Dim m = 0.0
            While pieces.Count > 0
                Dim nextPiece = pieces.OrderBy(Function(p) Math.Min(p.Item2.StartPoint.Coordinate.Distance(at), p.Item2.EndPoint.Coordinate.Distance(at))).First()
                pieces.Remove(nextPiece)
                Dim line = nextPiece.Item2
                If line.EndPoint.Coordinate.Distance(at) < line.StartPoint.Coordinate.Distance(at) Then line = DirectCast(line.Reverse(), Nts.LineString)
                Dim length = stretch(nextPiece.Item1, line)
                result.Add(Measured(line, m, m + length))
                m += length
                at = line.EndPoint.Coordinate
            End While
            Return result
        End Function

        ''' <summary>The lines with each one that begins where the one before ends joined to it.</summary>
        Private Shared Function JoinedParts(ByVal lines As List(Of Nts.LineString)) As List(Of Nts.LineString)
            Dim result As New List(Of Nts.LineString)
            For Each line In lines
                If result.Count > 0 AndAlso result.Last().EndPoint.Coordinate.Equals2D(line.StartPoint.Coordinate) Then
                    Dim joined = result.Last().Coordinates.Concat(line.Coordinates.Skip(1)).ToArray()
                    result(result.Count - 1) = ETLinearRef.Factory.CreateLineString(joined)
                Else
                    result.Add(line)
                End If
            Next
            Return result
        End Function
    End Class
End Namespace
