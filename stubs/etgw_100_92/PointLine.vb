' Working replacement for the core component etgw_100_92: the point and polyline family of ETGW_Core
' that the point and polyline wizards' runs (PointLineRuns.vb) use: CleanPoints (points repeating an
' earlier one's place left out), FlipPolylines (lines turned to start toward a side or corner),
' PointsOnFeatures (points lying on features of another class), LinesFromPointsAzimuth and PieSegments
' (a line or a pie from each point by its direction and distance fields, the direction counted as the
' caller says), RectanglesAtPoints, SpiderAttributes (polygons with the count and mean length of the
' links from the features linked to them), SpiderToCentres (lines from the sampling points to the
' centre of the nearest polygon) and SplitPolylineVertex (lines split at vertices, into equal parts or
' lengths). Each writes a new shapefile and returns its class, or Nothing with the reason in message.
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports Nts = NetTopologySuite.Geometries
Imports NetTopologySuite.LinearReferencing

Namespace etgw_100_92
    Partial Public Class ETGW_Core
        ''' <summary>
        ''' The points of a class less each point at the place of a point before it; with
        ''' duplicatesPath not "", the points left out are written there. duplicates gives their count.
        ''' </summary>
        Public Function CleanPoints(ByVal input As IFeatureClass, ByVal outPath As String, ByVal duplicatesPath As String, ByRef duplicates As Integer, ByRef message As String) As IFeatureClass
            Try
                Dim seen As New HashSet(Of Nts.Coordinate)
                Dim repeated As New HashSet(Of IFeature)
                For Each f In FeaturesOf(input)
                    If Not seen.Add(ShapeOf(f).Coordinate) Then repeated.Add(f)
                Next
                duplicates = repeated.Count
                Dim def = ShapeDef(input)
                If duplicatesPath <> "" Then WriteReshaped(input, duplicatesPath, input.ShapeType, def.HasZ, def.HasM, Nothing, Function(f) If(repeated.Contains(f), {ShapeOf(f)}, {}))
                Return WriteReshaped(input, outPath, input.ShapeType, def.HasZ, def.HasM, Nothing, Function(f) If(repeated.Contains(f), {}, {ShapeOf(f)}))
            Catch ex As Exception
                message = ex.Message
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' The direction (x, y) toward a side or corner: "Upper Left", "Lower Left", "Upper Right",
        ''' "Lower Right", "Top", "Bottom", "Left", "Right"; any other: "Left".
        ''' </summary>
        Private Shared Function Toward(ByVal startAt As String) As Double()
            Dim text = If(startAt, "").ToLowerInvariant()
            Dim x = If(text.Contains("right"), 1, If(text.Contains("left"), -1, 0))
            Dim y = If(text.Contains("upper") OrElse text = "top", 1, If(text.Contains("lower") OrElse text = "bottom", -1, 0))
            If x = 0 AndAlso y = 0 Then x = -1
            Return {x, y}
        End Function

        ''' <summary>
        ''' The lines of a class, each reversed whose end lies farther toward startAt (Toward) than
        ''' its start, so that every line starts at its end nearer that side or corner. flipped gives
        ''' the number of lines reversed.
        ''' </summary>
        Public Function FlipPolylines(ByVal input As IFeatureClass, ByVal outPath As String, ByVal startAt As String, ByRef flipped As Integer, ByRef message As String) As IFeatureClass
            Dim d = Toward(startAt)
            Dim reversed = 0
            Dim result = ConversionOutput.Run(input, outPath, esriGeometryType.esriGeometryPolyline, {esriGeometryType.esriGeometryPolyline}, message,
                Sub(output, feature, shape)
                    Dim first = shape.Coordinates.First(), last = shape.Coordinates.Last()
                    If last.X * d(0) + last.Y * d(1) > first.X * d(0) + first.Y * d(1) Then
                        shape = shape.Reverse()
                        reversed += 1
                    End If
                    output.Add(feature, shape)
                End Sub)
            flipped = reversed
            Return result
        End Function

        ''' <summary>
        ''' The points of a class that lie within tolerance of a feature of other (not the point
        ''' itself, when other is the same class), with their attributes.
        ''' </summary>
        Public Function PointsOnFeatures(ByVal points As IFeatureClass, ByVal other As IFeatureClass, ByVal outPath As String, ByVal tolerance As Double, ByRef message As String) As IFeatureClass
            Dim targets = If(other Is Nothing, New List(Of IFeature), FeaturesOf(other))
            Return ConversionOutput.Run(points, outPath, esriGeometryType.esriGeometryPoint, {esriGeometryType.esriGeometryPoint}, message,
                Sub(output, feature, shape)
                    If targets.Any(Function(t) Not (other Is points AndAlso OidOf(other, t) = OidOf(points, feature)) AndAlso ShapeOf(t).Distance(shape) <= tolerance) Then output.Add(feature, shape)
                End Sub)
        End Function

        ''' <summary>
        ''' An angle in the unit named converted to degrees: "radians"/"r", "gons"/"g" (400 a
        ''' circle), "mils" (6400 a circle), "DMS" (D.MMSS), "dm" (D.MM, minutes with decimals), any
        ''' other ("degrees", "d") degrees.
        ''' </summary>
        Private Shared Function Degrees(ByVal value As Double, ByVal unit As String) As Double
            Select Case If(unit, "").ToLowerInvariant()
                Case "radians", "r" : Return value * 180 / Math.PI
                Case "gons", "g" : Return value * 0.9
                Case "mils" : Return value * 360 / 6400
                Case "dm" : Return Math.Truncate(value) + (value - Math.Truncate(value)) * 100 / 60
                Case "dms"
                    Dim d = Math.Truncate(value)
                    Dim m = Math.Truncate((value - d) * 100 + 0.0000001)
                    Return d + m / 60 + ((value - d) * 100 - m) * 100 / 3600
                Case Else : Return value
            End Select
        End Function

        ''' <summary>
        ''' A direction as an azimuth (degrees clockwise from north), counted as zero names it: "NNE"
        ''' from north toward east, "SSE" from south toward east, "SSW" from south toward west, "NNW"
        ''' from north toward west; any other as "NNE".
        ''' </summary>
        Private Shared Function Azimuth(ByVal angle As Double, ByVal zero As String) As Double
            Select Case zero
                Case "SSE" : Return 180 - angle
                Case "SSW" : Return 180 + angle
                Case "NNW" : Return -angle
                Case Else : Return angle
            End Select
        End Function

        ''' <summary>The place at distance from c toward an azimuth (degrees).</summary>
        Private Shared Function Along(ByVal c As Nts.Coordinate, ByVal azimuthDegrees As Double, ByVal distance As Double) As Nts.Coordinate
            Dim a = azimuthDegrees * Math.PI / 180
            Return New Nts.Coordinate(c.X + distance * Math.Sin(a), c.Y + distance * Math.Cos(a))
        End Function

        ''' <summary>The number a feature holds in a field (the index), Nothing when it is empty.</summary>
        Private Shared Function NumberIn(ByVal feature As IFeature, ByVal index As Integer) As Double?
            Dim value = feature.Value(index)
            If value Is Nothing OrElse IsDBNull(value) Then Return Nothing
            Return Convert.ToDouble(value)
        End Function

        ''' <summary>The indexes of the fields named, or Nothing with the first missing one named in message.</summary>
        Private Shared Function FieldIndexes(ByVal fc As IFeatureClass, ByVal names As String(), ByRef message As String) As Integer()
            Dim indexes = names.Select(Function(n) If(fc Is Nothing, 0, fc.FindField(n))).ToArray()
            Dim missing = Array.IndexOf(indexes, -1)
            If missing < 0 Then Return indexes
            message = names(missing) & ": no such field"
            Return Nothing
        End Function

        ''' <summary>
        ''' For each point, a line from it as long as its distanceField value (map units) in the
        ''' direction of its directionField value, in unit (Degrees) counted as zero says (Azimuth).
        ''' Points without both values are left out; the lines carry the points' attributes.
        ''' </summary>
        Public Function LinesFromPointsAzimuth(ByVal points As IFeatureClass, ByVal outPath As String, ByVal distanceField As String, ByVal directionField As String, ByVal zero As String, ByVal unit As String, ByRef message As String) As IFeatureClass
            Dim index = FieldIndexes(points, {distanceField, directionField}, message)
            If index Is Nothing Then Return Nothing
            Return ConversionOutput.Run(points, outPath, esriGeometryType.esriGeometryPolyline, {esriGeometryType.esriGeometryPoint}, message,
                Sub(output, feature, shape)
                    Dim distance = NumberIn(feature, index(0)), direction = NumberIn(feature, index(1))
                    If distance Is Nothing OrElse direction Is Nothing OrElse distance.Value = 0 Then Return
                    Dim c = shape.Coordinate
                    output.Add(feature, ConvFactory.CreateLineString({c.Copy(), Along(c, Azimuth(Degrees(direction.Value, unit), zero), distance.Value)}))
                End Sub)
        End Function

        ''' <summary>
        ''' For each point, a pie segment around it of the radius in distanceField, centred on the
        ''' direction in directionField and opening as wide as the angle in angleField (both in unit,
        ''' Degrees; the direction counted as zero says, Azimuth), its arc a vertex at least every
        ''' degree; a width of 360 or more makes the whole circle. Points without the three values, or
        ''' with no radius or width, are left out.
        ''' </summary>
        Public Function PieSegments(ByVal points As IFeatureClass, ByVal outPath As String, ByVal distanceField As String, ByVal directionField As String, ByVal angleField As String, ByVal zero As String, ByVal unit As String, ByRef message As String) As IFeatureClass
            Dim index = FieldIndexes(points, {distanceField, directionField, angleField}, message)
            If index Is Nothing Then Return Nothing
            Return ConversionOutput.Run(points, outPath, esriGeometryType.esriGeometryPolygon, {esriGeometryType.esriGeometryPoint}, message,
                Sub(output, feature, shape)
                    Dim radius = NumberIn(feature, index(0)), direction = NumberIn(feature, index(1)), width = NumberIn(feature, index(2))
                    If radius Is Nothing OrElse direction Is Nothing OrElse width Is Nothing OrElse radius.Value <= 0 OrElse width.Value <= 0 Then Return
                    Dim sweep = Math.Min(Degrees(width.Value, unit), 360)
                    Dim start = Azimuth(Degrees(direction.Value, unit), zero) - sweep / 2
                    Dim c = shape.Coordinate
                    Dim steps = CInt(Math.Ceiling(sweep))
                    Dim ring = Enumerable.Range(0, steps + 1).Select(Function(s) Along(c, start + sweep * s / steps, radius.Value)).ToList()
                    If sweep < 360 Then ring.Insert(0, c.Copy()) Else ring.RemoveAt(ring.Count - 1)
                    ring.Add(ring(0).Copy())
                    Dim pie = ConvFactory.CreatePolygon(ring.ToArray())
                    output.AddArea(feature, If(pie.Shell.IsCCW, pie.Reverse(), pie))
                End Sub)
        End Function

        ''' <summary>
        ''' For each point, a rectangle width by height turned by angle degrees counterclockwise about
        ''' the point, which is its anchor: "Top" the middle of its top side, "Bottom" of its bottom,
        ''' "Left" of its left side, "Right" (or "Rigth") of its right, any other ("Center") its centre.
        ''' A field named gives the value of each point instead (widthField, heightField, angleField:
        ''' "" for none); points whose width or height is not above 0 are left out.
        ''' </summary>
        Public Function RectanglesAtPoints(ByVal points As IFeatureClass, ByVal outPath As String, ByVal width As Double, ByVal widthField As String, ByVal height As Double, ByVal heightField As String,
                                           ByVal angle As Double, ByVal angleField As String, ByVal anchor As String, ByRef message As String) As IFeatureClass
            Dim named = {widthField, heightField, angleField}.Where(Function(n) n <> "").ToArray()
            If FieldIndexes(points, named, message) Is Nothing Then Return Nothing
            Dim valueOf = Function(feature As IFeature, field As String, given As Double) If(field = "", given, If(NumberIn(feature, points.FindField(field)), 0.0))
            Dim text = If(anchor, "").ToLowerInvariant()
            Dim ax = If(text = "left", 0.5, If(text = "right" OrElse text = "rigth", -0.5, 0))
            Dim ay = If(text = "top", -0.5, If(text = "bottom", 0.5, 0))
            Return ConversionOutput.Run(points, outPath, esriGeometryType.esriGeometryPolygon, {esriGeometryType.esriGeometryPoint}, message,
                Sub(output, feature, shape)
                    Dim w = valueOf(feature, widthField, width), h = valueOf(feature, heightField, height)
                    If w <= 0 OrElse h <= 0 Then Return
                    Dim a = valueOf(feature, angleField, angle) * Math.PI / 180
                    Dim c = shape.Coordinate
                    Dim corners = {New Double() {-0.5, -0.5}, New Double() {0.5, -0.5}, New Double() {0.5, 0.5}, New Double() {-0.5, 0.5}, New Double() {-0.5, -0.5}}.Select(
                        Function(k)
                            Dim x = (k(0) + ax) * w, y = (k(1) + ay) * h
                            Return New Nts.Coordinate(c.X + x * Math.Cos(a) - y * Math.Sin(a), c.Y + x * Math.Sin(a) + y * Math.Cos(a))
                        End Function).ToArray()
                    Dim rectangle = ConvFactory.CreatePolygon(corners)
                    output.AddArea(feature, If(rectangle.Shell.IsCCW, rectangle.Reverse(), rectangle))
                End Sub)
        End Function

        ''' <summary>
        ''' The polygons of centres, each with SP_COUNT, the number of features of attractors linked
        ''' to it, and SP_MEAN, the mean length of those links (0 for none). An attractor links to the
        ''' polygons whose centreField value equals its attractorField value, from the polygon's
        ''' centre to the attractor's middle point (middlePoint) or its nearest part; with tolerance
        ''' above 0 only within it; with closestOnly only to the nearest of those polygons.
        ''' </summary>
        Public Function SpiderAttributes(ByVal centres As IFeatureClass, ByVal centreField As String, ByVal attractors As IFeatureClass, ByVal attractorField As String, ByVal outPath As String,
                                         ByVal closestOnly As Boolean, ByVal middlePoint As Boolean, ByVal tolerance As Double, ByRef message As String) As IFeatureClass
            If FieldIndexes(centres, {centreField}, message) Is Nothing OrElse FieldIndexes(attractors, {attractorField}, message) Is Nothing Then Return Nothing
            Try
                Dim polygons = FeaturesOf(centres)
                Dim links = polygons.ToDictionary(Function(p) p, Function(p) New List(Of Double))
                Dim key = Function(fc As IFeatureClass, f As IFeature, field As String) Convert.ToString(f.Value(fc.FindField(field)), Globalization.CultureInfo.InvariantCulture)
                For Each attractor In FeaturesOf(attractors)
                    Dim target = If(middlePoint, ShapeOf(attractor).InteriorPoint, ShapeOf(attractor))
                    Dim reach = polygons.Where(Function(p) key(centres, p, centreField) = key(attractors, attractor, attractorField)).
                        Select(Function(p) New With {.Polygon = p, .Length = ShapeOf(p).Centroid.Distance(target)}).
                        Where(Function(l) tolerance <= 0 OrElse l.Length <= tolerance).OrderBy(Function(l) l.Length).ToList()
                    For Each link In If(closestOnly, reach.Take(1), reach)
                        links(link.Polygon).Add(link.Length)
                    Next
                Next
                Dim added = {New AddedField With {.Name = "SP_COUNT", .Type = esriFieldType.esriFieldTypeInteger, .ValueOf = Function(f) links(f).Count},
                             New AddedField With {.Name = "SP_MEAN", .Type = esriFieldType.esriFieldTypeDouble, .ValueOf = Function(f) If(links(f).Count = 0, 0, links(f).Average())}}
                Return WriteReshaped(centres, outPath, centres.ShapeType, False, False, added, Function(f) {ShapeOf(f)})
            Catch ex As Exception
                message = ex.Message
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' For each sampling point, a line from the centre of the polygon of coding nearest to it (the
        ''' one holding it; the first on a tie) to the point, left out where shorter than minDistance.
        ''' The lines carry the point's attributes, I (the point's id), J (the polygon's id) and LENGTH.
        ''' </summary>
        Public Function SpiderToCentres(ByVal coding As IFeatureClass, ByVal samples As IFeatureClass, ByVal outPath As String, ByVal minDistance As Double, ByRef message As String) As IFeatureClass
            Try
                Dim polygons = FeaturesOf(coding)
                If polygons.Count = 0 Then
                    message = "No coding polygons"
                    Return Nothing
                End If
                Dim nearest = FeaturesOf(samples).ToDictionary(Function(p) p, Function(p) polygons.OrderBy(Function(c) ShapeOf(c).Distance(ShapeOf(p))).First())
                Dim lineOf = Function(p As IFeature) ConvFactory.CreateLineString({ShapeOf(nearest(p)).Centroid.Coordinate, ShapeOf(p).Coordinate})
                Dim added = {SourceId(samples, "I"),
                             New AddedField With {.Name = "J", .Type = esriFieldType.esriFieldTypeInteger, .ValueOf = Function(p) OidOf(coding, nearest(p))},
                             New AddedField With {.Name = "LENGTH", .Type = esriFieldType.esriFieldTypeDouble, .ValueOf = Function(p) lineOf(p).Length}}
                Return WriteReshaped(samples, outPath, esriGeometryType.esriGeometryPolyline, False, False, added,
                    Function(p) If(nearest.ContainsKey(p) AndAlso lineOf(p).Length >= minDistance, {CType(lineOf(p), Nts.Geometry)}, {}))
            Catch ex As Exception
                message = ex.Message
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Each line split into pieces with its attributes: "VERTICES" a piece every value vertices,
        ''' "SEGMENTS" value pieces of equal length, "LENGTH" pieces value long (the last shorter), any
        ''' other ("EQUALLY" and "") a piece between each two vertices.
        ''' </summary>
        Public Function SplitPolylineVertex(ByVal input As IFeatureClass, ByVal outPath As String, ByVal splitOption As String, ByVal value As Double, ByRef message As String) As IFeatureClass
            Dim kind = If(splitOption, "").ToUpperInvariant()
            If {"VERTICES", "SEGMENTS", "LENGTH"}.Contains(kind) AndAlso Not value > 0 Then
                message = kind & ": the value must be greater than 0"
                Return Nothing
            End If
            Return ConversionOutput.Run(input, outPath, esriGeometryType.esriGeometryPolyline, {esriGeometryType.esriGeometryPolyline}, message,
                Sub(output, feature, shape)
                    For Each line In LinesOf(shape)
                        Dim indexed As New LengthIndexedLine(line)
                        Dim cuts As New List(Of Double)
                        Select Case kind
                            Case "SEGMENTS"
                                cuts.AddRange(Enumerable.Range(0, CInt(Math.Round(value)) + 1).Select(Function(k) line.Length * k / Math.Round(value)))
                            Case "LENGTH"
                                cuts.AddRange(Enumerable.Range(0, CInt(Math.Ceiling(line.Length / value))).Select(Function(k) k * value))
                                cuts.Add(line.Length)
                            Case Else
                                Dim every = If(kind = "VERTICES", CInt(Math.Round(value)), 1)
                                Dim at = 0.0
                                For v = 0 To line.NumPoints - 1
                                    If v > 0 Then at += line.GetCoordinateN(v - 1).Distance(line.GetCoordinateN(v))
                                    If v Mod every = 0 OrElse v = line.NumPoints - 1 Then cuts.Add(at)
                                Next
                        End Select
                        For k = 1 To cuts.Count - 1
                            If cuts(k) > cuts(k - 1) Then output.Add(feature, indexed.ExtractLine(cuts(k - 1), cuts(k)))
                        Next
                    Next
                End Sub)
        End Function
    End Class
End Namespace
