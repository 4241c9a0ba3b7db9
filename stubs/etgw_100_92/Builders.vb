' Working replacement for the core component etgw_100_92: the family of ETGW_Core that builds features
' from points and lines, each computed with NetTopologySuite from the features of the input class and
' written as a new shapefile at the path the caller gives (through ConversionOutput, Conversions.vb):
' PointToPolyline, PointToPolygon, PointToMultipoint, PointsToRectangles, ConnectPoints,
' PolylineToPolygon, BuildPolygons, FeaturesToBoundingRectangles2, SplitPolylineLayer and
' SplitPolylineBasic. Each returns the new feature class, or Nothing with the reason in its last
' (ByRef) argument.
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports NetTopologySuite.Geometries.Utilities
Imports NetTopologySuite.LinearReferencing
Imports Nts = NetTopologySuite.Geometries

Namespace etgw_100_92
    Partial Public Class ETGW_Core
        ''' <summary>
        ''' One polyline for each value of idField, through the points holding that value: in the order
        ''' of orderField's values when useOrder is set and an order field is named, else in stored
        ''' order. A line takes the attributes of its first point and PointCount, its number of points;
        ''' values with a single point give no line.
        ''' </summary>
        Public Function PointToPolyline(ByVal inputFeatureClass As IFeatureClass, ByVal outPath As String, ByVal idField As String, ByVal useOrder As Boolean, ByVal orderField As String, ByRef message As String) As IFeatureClass
            Return PointGroupsOutput(inputFeatureClass, outPath, idField, If(useOrder, orderField, ""), esriGeometryType.esriGeometryPolyline, message,
                Sub(output, first, points)
                    If points.Length >= 2 Then output.Add(first, ConvFactory.CreateLineString(points), points.Length)
                End Sub, {ConversionOutput.NewField("PointCount", esriFieldType.esriFieldTypeInteger)})
        End Function

        ''' <summary>
        ''' One polygon for each value of nameField, its ring through the points holding that value (in
        ''' orderField's order when useOrder is set, else in stored order) and closed back to the first.
        ''' A polygon takes the attributes of its first point; values whose points span no area give none.
        ''' </summary>
        Public Function PointToPolygon(ByVal inputFeatureClass As IFeatureClass, ByVal outPath As String, ByVal nameField As String, ByVal useOrder As Boolean, ByVal orderField As String, ByRef message As String) As IFeatureClass
            Return PointGroupsOutput(inputFeatureClass, outPath, nameField, If(useOrder, orderField, ""), esriGeometryType.esriGeometryPolygon, message,
                Sub(output, first, points)
                    If points.Length < 3 Then Return
                    Dim ring = points.ToList()
                    If Not ring(0).Equals2D(ring(ring.Count - 1)) Then ring.Add(ring(0))
                    If ring.Count >= 4 Then output.AddArea(first, ConvFactory.CreatePolygon(ring.ToArray()))
                End Sub)
        End Function

        ''' <summary>
        ''' One multipoint for each value of idField, of all the points holding that value, with the
        ''' attributes of its first point and ADD_ID, the multipoints numbered 1, 2, ... in the order in
        ''' which their values first occur.
        ''' </summary>
        Public Function PointToMultipoint(ByVal inputFeatureClass As IFeatureClass, ByVal outPath As String, ByVal idField As String, ByRef message As String) As IFeatureClass
            Return PointGroupsOutput(inputFeatureClass, outPath, idField, "", esriGeometryType.esriGeometryMultipoint, message,
                Sub(output, first, points) output.Add(first, ConvFactory.CreateMultiPointFromCoords(points), output.Count + 1),
                {ConversionOutput.NewField("ADD_ID", esriFieldType.esriFieldTypeInteger)})
        End Function

        ''' <summary>
        ''' The points joined into chains: from the first point not yet joined, each step goes to the
        ''' nearest point not yet joined, no farther than maxDistance (any distance when it is 0); where
        ''' none is in reach the chain ends and the next starts. Each chain of two or more points is a
        ''' polyline with the attributes of its first point.
        ''' </summary>
        Public Function ConnectPoints(ByVal inputFeatureClass As IFeatureClass, ByVal outPath As String, ByVal maxDistance As Double, ByRef message As String) As IFeatureClass
            Dim points As New List(Of KeyValuePair(Of IFeature, Nts.Coordinate))
            Return ConversionOutput.Run(inputFeatureClass, outPath, esriGeometryType.esriGeometryPolyline, {esriGeometryType.esriGeometryPoint}, message,
                Sub(output, feature, shape) points.Add(New KeyValuePair(Of IFeature, Nts.Coordinate)(feature, shape.Coordinate)),
                Sub(output)
                    Dim left As New List(Of KeyValuePair(Of IFeature, Nts.Coordinate))(points)
                    While left.Count > 0
                        Dim chain As New List(Of Nts.Coordinate) From {left(0).Value}
                        Dim first = left(0).Key
                        left.RemoveAt(0)
                        Do While left.Count > 0
                            Dim here = chain(chain.Count - 1)
                            Dim nearest = Enumerable.Range(0, left.Count).OrderBy(Function(i) left(i).Value.Distance(here)).First()
                            If maxDistance > 0 AndAlso left(nearest).Value.Distance(here) > maxDistance Then Exit Do
                            chain.Add(left(nearest).Value)
                            left.RemoveAt(nearest)
                        Loop
                        If chain.Count >= 2 Then output.Add(first, ConvFactory.CreateLineString(chain.ToArray()))
                    End While
                End Sub)
        End Function

        ''' <summary>
        ''' Each polyline as a polygon of its closed parts, with its attributes and POLYID, the object id
        ''' of the polyline. With adjust set, a part whose ends lie no farther apart than extension is
        ''' closed by joining its end to its start. A closed part inside another makes a hole in it.
        ''' Polylines with no closed part give no polygon.
        ''' </summary>
        Public Function PolylineToPolygon(ByVal inputFeatureClass As IFeatureClass, ByVal outPath As String, ByVal adjust As Boolean, ByVal extension As Double, ByRef message As String) As IFeatureClass
            Dim oid = OidIndex(inputFeatureClass)
            Return ConversionOutput.Run(inputFeatureClass, outPath, esriGeometryType.esriGeometryPolygon, {esriGeometryType.esriGeometryPolyline}, message,
                Sub(output, feature, shape)
                    Dim area As Nts.Geometry = Nothing
                    For i = 0 To shape.NumGeometries - 1
                        Dim ring = shape.GetGeometryN(i).Coordinates.ToList()
                        If ring.Count < 3 Then Continue For
                        If Not ring(0).Equals2D(ring(ring.Count - 1)) Then
                            If Not adjust OrElse ring(0).Distance(ring(ring.Count - 1)) > extension Then Continue For
                            ring.Add(ring(0).Copy())
                        End If
                        Dim part = GeometryFixer.Fix(ConvFactory.CreatePolygon(ring.ToArray()))
                        area = If(area Is Nothing, part, area.SymmetricDifference(part))
                    Next
                    If area IsNot Nothing AndAlso area.Area > 0 Then output.Add(feature, area, feature.Value(oid))
                End Sub, Nothing, {ConversionOutput.NewField("POLYID", esriFieldType.esriFieldTypeInteger)})
        End Function

        ''' <summary>
        ''' The polygons that the polylines enclose: the lines are split where they cross and every
        ''' closed face they form is a polygon (numbered in POLYID, 1, 2, ...). With clean set, each
        ''' line end that lies within tolerance of another line (without touching it) is first moved
        ''' onto the nearest place of that line, so lines that stop a little short still close their
        ''' faces.
        ''' </summary>
        Public Function BuildPolygons(ByVal inputFeatureClass As IFeatureClass, ByVal outPath As String, ByVal clean As Boolean, ByVal tolerance As Double, ByRef message As String) As IFeatureClass
            Dim lines As New List(Of List(Of Nts.Coordinate))
            Return ConversionOutput.Run(inputFeatureClass, outPath, esriGeometryType.esriGeometryPolygon, {esriGeometryType.esriGeometryPolyline}, message,
                Sub(output, feature, shape)
                    For i = 0 To shape.NumGeometries - 1
                        lines.Add(shape.GetGeometryN(i).Coordinates.ToList())
                    Next
                End Sub,
                Sub(output)
                    If clean AndAlso tolerance > 0 Then SnapEnds(lines, tolerance)
                    Dim all = ConvFactory.CreateMultiLineString(lines.Select(Function(l) ConvFactory.CreateLineString(l.ToArray())).ToArray())
                    Dim polygonizer As New NetTopologySuite.Operation.Polygonize.Polygonizer()
                    polygonizer.Add(all.Union())
                    For Each face In polygonizer.GetPolygons()
                        If face.Area > 0 Then output.Add(Nothing, face, output.Count + 1)
                    Next
                End Sub, {ConversionOutput.NewField("POLYID", esriFieldType.esriFieldTypeInteger)}, False)
        End Function

        ''' <summary>
        ''' Each feature as its smallest-area enclosing rectangle (of any orientation), with its
        ''' attributes. Only one kind of rectangle is made, whatever kind is given; features whose
        ''' rectangle spans no area are left out.
        ''' </summary>
        Public Function FeaturesToBoundingRectangles2(ByVal inputFeatureClass As IFeatureClass, ByVal outPath As String, ByVal kind As String, ByRef message As String) As IFeatureClass
            Return ConversionOutput.Run(inputFeatureClass, outPath, esriGeometryType.esriGeometryPolygon, Nothing, message,
                Sub(output, feature, shape) output.AddArea(feature, NetTopologySuite.Algorithm.MinimumAreaRectangle.GetMinimumRectangle(shape)))
        End Function

        ''' <summary>
        ''' Each point as a rectangle of the width and height given by widthField and heightField (by
        ''' width and height where no field is named), standing on the point (the point at the middle
        ''' of its base) and pointing in the direction given: "N" (also for ""), "NE", "E", "SE" or "S".
        ''' The rectangles keep the points' attributes and are written in the order of idField's values
        ''' (by idStart onwards, in stored order, where no field is named). Points without a width or
        ''' height greater than 0 give none.
        ''' </summary>
        Public Function PointsToRectangles(ByVal inputFeatureClass As IFeatureClass, ByVal outPath As String, ByVal idField As String, ByVal idStart As Double,
                                           ByVal heightField As String, ByVal height As Double, ByVal widthField As String, ByVal width As Double,
                                           ByVal direction As String, ByRef message As String) As IFeatureClass
            Dim indexes = {idField, heightField, widthField}.Select(Function(f) If(String.IsNullOrEmpty(f) OrElse inputFeatureClass Is Nothing, -1, inputFeatureClass.FindField(f))).ToArray()
            Dim angle = Array.IndexOf({"N", "NE", "E", "SE", "S"}, If(direction = "", "N", direction)) * Math.PI / 4
            Dim points As New List(Of KeyValuePair(Of Double, IFeature))
            Return ConversionOutput.Run(inputFeatureClass, outPath, esriGeometryType.esriGeometryPolygon, {esriGeometryType.esriGeometryPoint}, message,
                Sub(output, feature, shape) points.Add(New KeyValuePair(Of Double, IFeature)(If(indexes(0) < 0, idStart + points.Count, Convert.ToDouble(feature.Value(indexes(0)))), feature)),
                Sub(output)
                    If angle < 0 Then Throw New ArgumentException("no direction " & direction)
                    For Each p In points.OrderBy(Function(x) x.Key)
                        Dim h = If(indexes(1) < 0, height, Convert.ToDouble(p.Value.Value(indexes(1))))
                        Dim w = If(indexes(2) < 0, width, Convert.ToDouble(p.Value.Value(indexes(2))))
                        If h <= 0 OrElse w <= 0 Then Continue For
                        Dim c = DirectCast(p.Value.Shape, GeometryBase).Nts.Coordinate
                        ' Corners of the rectangle standing on the origin and pointing north, turned clockwise by the angle.
                        Dim corners = {New Nts.Coordinate(-w / 2, 0), New Nts.Coordinate(w / 2, 0), New Nts.Coordinate(w / 2, h), New Nts.Coordinate(-w / 2, h), New Nts.Coordinate(-w / 2, 0)}
                        output.Add(p.Value, ConvFactory.CreatePolygon(corners.Select(Function(k) New Nts.Coordinate(
                            c.X + k.X * Math.Cos(angle) + k.Y * Math.Sin(angle), c.Y - k.X * Math.Sin(angle) + k.Y * Math.Cos(angle))).ToArray()))
                    Next
                End Sub)
        End Function

        ''' <summary>
        ''' The polylines split at the features of a second layer: at its points that lie within snap
        ''' of a line (on the line when snap is 0), or where its polylines cross a line. Each piece keeps
        ''' the attributes of its line and GUID_Text, the line's object id.
        ''' </summary>
        Public Function SplitPolylineLayer(ByVal inputFeatureClass As IFeatureClass, ByVal splitFeatureClass As IFeatureClass, ByVal outPath As String, ByVal snap As Double, ByRef message As String) As IFeatureClass
            Dim splitters As New List(Of Nts.Geometry)
            If splitFeatureClass IsNot Nothing Then
                Dim cursor = splitFeatureClass.Search(Nothing, False)
                Dim f = cursor.NextFeature()
                While f IsNot Nothing
                    If f.Shape IsNot Nothing Then splitters.Add(DirectCast(f.Shape, GeometryBase).Nts)
                    f = cursor.NextFeature()
                End While
            End If
            Dim splitter = ConvFactory.BuildGeometry(splitters)
            Dim reach = Math.Max(snap, 0.000000001)
            Dim oid = OidIndex(inputFeatureClass)
            Return ConversionOutput.Run(inputFeatureClass, outPath, esriGeometryType.esriGeometryPolyline, {esriGeometryType.esriGeometryPolyline}, message,
                Sub(output, feature, shape)
                    For i = 0 To shape.NumGeometries - 1
                        Dim line = shape.GetGeometryN(i)
                        Dim cuts = If(TypeOf splitter Is Nts.IPuntal, splitter, line.Intersection(splitter)).Coordinates.Where(Function(c) line.Distance(ConvFactory.CreatePoint(c)) <= reach)
                        For Each piece In SplitAt(line, cuts)
                            output.Add(feature, piece, feature.Value(oid))
                        Next
                    Next
                End Sub, Nothing, {ConversionOutput.NewField("GUID_Text", esriFieldType.esriFieldTypeInteger)})
        End Function

        ''' <summary>
        ''' Each polyline split into pieces with its attributes: at each of its vertices (each segment a
        ''' piece) when splitOption is "" (the option that takes no length), else into pieces of the given
        ''' length (the last one shorter).
        ''' </summary>
        Public Function SplitPolylineBasic(ByVal inputFeatureClass As IFeatureClass, ByVal outPath As String, ByVal splitOption As String, ByVal length As Double, ByRef message As String) As IFeatureClass
            If splitOption <> "" AndAlso Not length > 0 Then
                message = "the length must be greater than 0"
                Return Nothing
            End If
            Return ConversionOutput.Run(inputFeatureClass, outPath, esriGeometryType.esriGeometryPolyline, {esriGeometryType.esriGeometryPolyline}, message,
                Sub(output, feature, shape)
                    For i = 0 To shape.NumGeometries - 1
                        Dim line = DirectCast(shape.GetGeometryN(i), Nts.LineString)
                        If splitOption = "" Then
                            For v = 1 To line.NumPoints - 1
                                output.Add(feature, ConvFactory.CreateLineString({line.GetCoordinateN(v - 1), line.GetCoordinateN(v)}))
                            Next
                        Else
                            Dim indexed As New LengthIndexedLine(line)
                            Dim at = 0.0
                            While at < line.Length
                                output.Add(feature, indexed.ExtractLine(at, Math.Min(at + length, line.Length)))
                                at += length
                            End While
                        End If
                    Next
                End Sub)
        End Function

        ''' <summary>
        ''' Moves each line end lying within tolerance of another line (but not on it) to the nearest
        ''' place of that line, which gets that place as a vertex, so that the two meet exactly.
        ''' </summary>
        Private Shared Sub SnapEnds(ByVal lines As List(Of List(Of Nts.Coordinate)), ByVal tolerance As Double)
            For i = 0 To lines.Count - 1
                For Each e In {0, lines(i).Count - 1}
                    Dim place = ConvFactory.CreatePoint(lines(i)(e))
                    Dim nearest = -1, nearestDistance = Double.MaxValue
                    For j = 0 To lines.Count - 1
                        Dim d = If(j = i, Double.MaxValue, ConvFactory.CreateLineString(lines(j).ToArray()).Distance(place))
                        If d < nearestDistance Then nearest = j : nearestDistance = d
                    Next
                    If nearest < 0 OrElse nearestDistance = 0 OrElse nearestDistance > tolerance Then Continue For
                    Dim other = ConvFactory.CreateLineString(lines(nearest).ToArray())
                    Dim at = New LocationIndexedLine(other).Project(place.Coordinate)
                    Dim onOther = at.GetCoordinate(other)
                    lines(i)(e) = onOther.Copy()
                    If Not at.IsVertex Then lines(nearest).Insert(at.SegmentIndex + 1, onOther.Copy())
                Next
            Next
        End Sub

        ''' <summary>The index of a class's object id field (0 when there is no class).</summary>
        Private Shared Function OidIndex(ByVal fc As IFeatureClass) As Integer
            If fc Is Nothing Then Return 0
            For i = 0 To fc.Fields.FieldCount - 1
                If fc.Fields.Field(i).Type = esriFieldType.esriFieldTypeOID Then Return i
            Next
            Return 0
        End Function

        ''' <summary>The pieces of a line cut at the places on it nearest to the cut points (its ends excepted).</summary>
        Private Shared Function SplitAt(ByVal line As Nts.Geometry, ByVal cuts As IEnumerable(Of Nts.Coordinate)) As List(Of Nts.Geometry)
            Dim indexed As New LengthIndexedLine(line)
            Dim places = cuts.Select(Function(c) indexed.Project(c)).Where(Function(d) d > 0 AndAlso d < line.Length).Distinct().OrderBy(Function(d) d).ToList()
            places.Insert(0, 0.0)
            places.Add(line.Length)
            Dim pieces As New List(Of Nts.Geometry)
            For k = 1 To places.Count - 1
                pieces.Add(indexed.ExtractLine(places(k - 1), places(k)))
            Next
            Return pieces
        End Function

        ''' <summary>
        ''' Groups the points of a point class by their value of groupField (in the order in which the
        ''' values first occur), orders each group by orderField's values when one is named (else keeps
        ''' stored order), and calls write with the group's first point and its coordinates.
        ''' </summary>
        Private Shared Function PointGroupsOutput(ByVal input As IFeatureClass, ByVal outPath As String, ByVal groupField As String, ByVal orderField As String, ByVal shapeType As esriGeometryType, ByRef message As String,
                                                  ByVal write As Action(Of ConversionOutput, IFeature, Nts.Coordinate()), Optional ByVal extra As IField() = Nothing, Optional ByVal hasZ As Boolean = False, Optional ByVal zOf As Func(Of IFeature, Double) = Nothing, Optional ByVal mOf As Func(Of IFeature, Double) = Nothing) As IFeatureClass
            Dim groupIndex = If(input Is Nothing, -1, input.FindField(If(groupField, "")))
            Dim orderIndex = If(input Is Nothing OrElse String.IsNullOrEmpty(orderField), -1, input.FindField(orderField))
            If input IsNot Nothing AndAlso (groupIndex < 0 OrElse (orderIndex < 0 AndAlso Not String.IsNullOrEmpty(orderField))) Then
                message = System.IO.Path.GetFileNameWithoutExtension(If(outPath, "")) & ": the input has no field " & If(groupIndex < 0, groupField, orderField)
                Return Nothing
            End If
            Dim groups As New Dictionary(Of String, List(Of IFeature))
            Return ConversionOutput.Run(input, outPath, shapeType, {esriGeometryType.esriGeometryPoint}, message,
                Sub(output, feature, shape)
                    Dim key = Convert.ToString(feature.Value(groupIndex), System.Globalization.CultureInfo.InvariantCulture)
                    If Not groups.ContainsKey(key) Then groups(key) = New List(Of IFeature)
                    groups(key).Add(feature)
                End Sub,
                Sub(output)
                    For Each group In groups.Values
                        Dim ordered = If(orderIndex < 0, group, group.OrderBy(Function(f) Convert.ToDouble(f.Value(orderIndex))).ToList())
                        write(output, ordered(0), ordered.Select(Function(f) PointAt(f, zOf, mOf)).ToArray())
                    Next
                End Sub, extra, True, hasZ, mOf IsNot Nothing)
        End Function

        ''' <summary>The place of a point feature, its Z the value zOf gives for it (when given), its M the value mOf gives (when given).</summary>
        Private Shared Function PointAt(ByVal feature As IFeature, ByVal zOf As Func(Of IFeature, Double), Optional ByVal mOf As Func(Of IFeature, Double) = Nothing) As Nts.Coordinate
            Dim c = DirectCast(feature.Shape, GeometryBase).Nts.Coordinate.Copy()
            If mOf IsNot Nothing Then Return New Nts.CoordinateZM(c.X, c.Y, If(zOf Is Nothing, c.Z, zOf(feature)), mOf(feature))
            Return If(zOf Is Nothing, c, New Nts.CoordinateZ(c.X, c.Y, zOf(feature)))
        End Function
    End Class
End Namespace
