' Working replacement for the core component etgw_100_92: the measure family of ETGW_Core, each computed
' with NetTopologySuite from the features of the classes it is given and written as a new shapefile at
' the path the caller gives (ConversionOutput): PointDistance, PointAngleAndPosition, MeasurePoints,
' StationPoints, StationLines, PointsAlongPolylines, RandomPointsOnPolyline, RandomPointsInPolygon,
' Perpendiculars_PointsToPolylines, LinesFromPointsDirectionDistance, CogoInverse. Each returns the new
' feature class, or Nothing with the reason in its last (ByRef) argument. Distances are in the data's
' coordinate units; where a tool names a unit, map units count as metres. The spatial reference the
' tools pass is the input's own (they fall back to it), so the output keeps the input's.
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports NetTopologySuite.LinearReferencing
Imports Nts = NetTopologySuite.Geometries

Namespace etgw_100_92
    Partial Public Class ETGW_Core
        Private Shared ReadOnly MeasureRandom As New Random()

        Private Shared Function NumberField(ByVal name As String) As IField
            Return ConversionOutput.NewField(name, esriFieldType.esriFieldTypeDouble)
        End Function

        Private Shared Function IdField(ByVal name As String) As IField
            Return ConversionOutput.NewField(name, esriFieldType.esriFieldTypeInteger)
        End Function

        ''' <summary>The object id of a feature of a class.</summary>
        Private Shared Function OidOf(ByVal fc As IFeatureClass, ByVal feature As IFeature) As Integer
            Dim oid = Enumerable.Range(0, fc.Fields.FieldCount).First(Function(i) fc.Fields.Field(i).Type = esriFieldType.esriFieldTypeOID)
            Return CInt(feature.Value(oid))
        End Function

        ''' <summary>The folder and name of a class's dataset, the same for two classes opened from one dataset.</summary>
        Private Shared Function DatasetKey(ByVal fc As IFeatureClass) As String
            Dim dataset = DirectCast(fc, IDataset)
            Return (dataset.Workspace.PathName & "|" & dataset.Name).ToLowerInvariant()
        End Function

        ''' <summary>Where a point lies against the nearest line of a class.</summary>
        Private Class NearLine
            Public Line As IFeature
            Public Distance As Double
            ''' <summary>The distance along the line (from its start) to the nearest place.</summary>
            Public Measure As Double
            Public Near As Nts.Coordinate
            ''' <summary>The segment of the line that holds the nearest place.</summary>
            Public Segment As Nts.LineSegment
        End Class

        ''' <summary>The nearest line of the list to a place, Nothing when none lies within maxDistance (0: any distance).</summary>
        Private Shared Function NearestLine(ByVal lines As List(Of IFeature), ByVal place As Nts.Coordinate, ByVal maxDistance As Double) As NearLine
            Dim point = ConvFactory.CreatePoint(place)
            Dim best As IFeature = Nothing
            Dim bestDistance = Double.MaxValue
            For Each line In lines
                Dim d = ShapeOf(line).Distance(point)
                If d < bestDistance Then
                    best = line
                    bestDistance = d
                End If
            Next
            If best Is Nothing OrElse (maxDistance > 0 AndAlso bestDistance > maxDistance) Then Return Nothing
            Dim shape = ShapeOf(best)
            Dim location = New LocationIndexedLine(shape).Project(place)
            Dim measure = New LengthIndexedLine(shape).Project(place)
            Return New NearLine With {.Line = best, .Distance = bestDistance, .Measure = measure,
                .Near = location.GetCoordinate(shape), .Segment = location.GetSegment(shape)}
        End Function

        ''' <summary>
        ''' For each point of fromClass, one output point at its place for each point of nearClass within
        ''' radius (0: at any distance), with the from point's attributes, FROM_ID (its object id),
        ''' NEAR_FID (the near point's object id) and NEAR_DIST (the distance between them). When both
        ''' classes are one dataset, a point is not paired with itself.
        ''' </summary>
        Public Function PointDistance(ByVal fromClass As IFeatureClass, ByVal nearClass As IFeatureClass, ByVal outPath As String, ByVal radius As Double, ByVal spatialReference As ISpatialReference, ByRef message As String) As IFeatureClass
            Dim nearPoints = If(nearClass Is Nothing, New List(Of IFeature), FeaturesOf(nearClass))
            Dim sameClass = fromClass IsNot Nothing AndAlso nearClass IsNot Nothing AndAlso DatasetKey(fromClass) = DatasetKey(nearClass)
            Return ConversionOutput.Run(fromClass, outPath, esriGeometryType.esriGeometryPoint, {esriGeometryType.esriGeometryPoint}, message,
                Sub(output, feature, shape)
                    For Each near In nearPoints
                        Dim d = shape.Distance(ShapeOf(near))
                        If sameClass AndAlso OidOf(nearClass, near) = OidOf(fromClass, feature) Then Continue For
                        If radius > 0 AndAlso d > radius Then Continue For
                        output.Add(feature, shape, OidOf(fromClass, feature), OidOf(nearClass, near), d)
                    Next
                End Sub, Nothing, {IdField("FROM_ID"), IdField("NEAR_FID"), NumberField("NEAR_DIST")})
        End Function

        ''' <summary>
        ''' Each point of pointClass that has a line of lineClass within distance (0: at any distance),
        ''' with its attributes and, for the nearest line: LINE_FID (its object id), DISTANCE (from the
        ''' point to it), ANGLE (the direction of the line where it passes nearest, degrees counter-
        ''' clockwise from east, 0 to 360), POSITION ("LEFT" or "RIGHT" of the line in its direction, "ON"
        ''' when on it), NEAR_X and NEAR_Y (the nearest place on the line).
        ''' </summary>
        Public Function PointAngleAndPosition(ByVal pointClass As IFeatureClass, ByVal lineClass As IFeatureClass, ByVal outPath As String, ByVal distance As Double, ByVal spatialReference As ISpatialReference, ByRef message As String) As IFeatureClass
            Dim lines = If(lineClass Is Nothing, New List(Of IFeature), FeaturesOf(lineClass))
            Return ConversionOutput.Run(pointClass, outPath, esriGeometryType.esriGeometryPoint, {esriGeometryType.esriGeometryPoint}, message,
                Sub(output, feature, shape)
                    Dim near = NearestLine(lines, shape.Coordinate, distance)
                    If near Is Nothing Then Return
                    Dim angle = near.Segment.Angle * 180 / Math.PI
                    If angle < 0 Then angle += 360
                    Dim side = NetTopologySuite.Algorithm.Orientation.Index(near.Segment.P0, near.Segment.P1, shape.Coordinate)
                    Dim position = If(near.Distance = 0, "ON", If(side = NetTopologySuite.Algorithm.OrientationIndex.Left, "LEFT", "RIGHT"))
                    output.Add(feature, shape, OidOf(lineClass, near.Line), near.Distance, angle, position, near.Near.X, near.Near.Y)
                End Sub, Nothing, {IdField("LINE_FID"), NumberField("DISTANCE"), NumberField("ANGLE"), ConversionOutput.NewField("POSITION", esriFieldType.esriFieldTypeString), NumberField("NEAR_X"), NumberField("NEAR_Y")})
        End Function

        ''' <summary>
        ''' Each point of pointClass that has a line of lineClass within tolerance (0: at any distance),
        ''' with its attributes and LINE_FID (the nearest line's object id), MEASURE (the distance along
        ''' that line from its start to the place nearest the point) and DISTANCE (from the point to the line).
        ''' </summary>
        Public Function MeasurePoints(ByVal pointClass As IFeatureClass, ByVal lineClass As IFeatureClass, ByVal outPath As String, ByVal tolerance As Double, ByVal spatialReference As ISpatialReference, ByRef message As String) As IFeatureClass
            Dim lines = If(lineClass Is Nothing, New List(Of IFeature), FeaturesOf(lineClass))
            Return ConversionOutput.Run(pointClass, outPath, esriGeometryType.esriGeometryPoint, {esriGeometryType.esriGeometryPoint}, message,
                Sub(output, feature, shape)
                    Dim near = NearestLine(lines, shape.Coordinate, tolerance)
                    If near IsNot Nothing Then output.Add(feature, shape, OidOf(lineClass, near.Line), near.Measure, near.Distance)
                End Sub, Nothing, {IdField("LINE_FID"), NumberField("MEASURE"), NumberField("DISTANCE")})
        End Function

        ''' <summary>The distances along a line of this length at which stations lie: 0, interval, 2 interval, ... up to the length; withEnd adds the length itself.</summary>
        Private Shared Function Stations(ByVal length As Double, ByVal interval As Double, ByVal withEnd As Boolean) As List(Of Double)
            Dim result As New List(Of Double)
            If interval <= 0 Then Throw New ArgumentException("the interval must be greater than 0")
            Dim k = 0
            While k * interval <= length + 0.000000001
                result.Add(Math.Min(k * interval, length))
                k += 1
            End While
            If withEnd AndAlso length - result(result.Count - 1) > 0.000000001 Then result.Add(length)
            Return result
        End Function

        ''' <summary>
        ''' A point every interval along each line from its start, with the line's attributes and STATION
        ''' (the distance along the line); withEnd adds a point at each line's end.
        ''' </summary>
        Public Function StationPoints(ByVal lineClass As IFeatureClass, ByVal outPath As String, ByVal interval As Double, ByVal withEnd As Boolean, ByVal spatialReference As ISpatialReference, ByRef message As String) As IFeatureClass
            Return ConversionOutput.Run(lineClass, outPath, esriGeometryType.esriGeometryPoint, {esriGeometryType.esriGeometryPolyline}, message,
                Sub(output, feature, shape)
                    Dim indexed As New LengthIndexedLine(shape)
                    For Each station In Stations(shape.Length, interval, withEnd)
                        output.Add(feature, ConvFactory.CreatePoint(indexed.ExtractPoint(station)), station)
                    Next
                End Sub, Nothing, {NumberField("STATION")})
        End Function

        ''' <summary>
        ''' Station lines along each route: at every offsetDistance along it (start and end included), a
        ''' line of length offsetDistance across the route, to the LEFT, RIGHT or BOTH sides (any other:
        ''' both), turned by angle degrees counterclockwise from the perpendicular. units: the first
        ''' letter of the distance's unit, "K" kilometres (1000 map units); any other ("M": map units, or
        ''' miles, which the first letter cannot tell apart) map units. Each line has the route's
        ''' attributes and STATION (its distance along the route). A length above 0 (in the same unit)
        ''' sets the lines' length on each side in place of offsetDistance.
        ''' </summary>
        Public Function StationLines(ByVal routeClass As IFeatureClass, ByVal outPath As String, ByVal offsetDistance As Double, ByVal side As String, ByVal units As String, ByVal angle As Double, ByRef message As String, Optional ByVal length As Double = 0) As IFeatureClass
            Dim size = offsetDistance * If(units = "K", 1000, 1)
            Dim reach = If(length > 0, length * If(units = "K", 1000, 1), size)
            Return ConversionOutput.Run(routeClass, outPath, esriGeometryType.esriGeometryPolyline, {esriGeometryType.esriGeometryPolyline}, message,
                Sub(output, feature, shape)
                    Dim indexed As New LocationIndexedLine(shape)
                    Dim lengths As New LengthIndexedLine(shape)
                    For Each station In Stations(shape.Length, size, True)
                        Dim place = lengths.ExtractPoint(station)
                        Dim segment = indexed.IndexOf(place).GetSegment(shape)
                        Dim across = segment.Angle + Math.PI / 2 + angle * Math.PI / 180
                        Dim dx = Math.Cos(across) * reach
                        Dim dy = Math.Sin(across) * reach
                        Dim left As New Nts.Coordinate(place.X + If(side = "RIGHT", 0, dx), place.Y + If(side = "RIGHT", 0, dy))
                        Dim right As New Nts.Coordinate(place.X - If(side = "LEFT", 0, dx), place.Y - If(side = "LEFT", 0, dy))
                        output.Add(feature, ConvFactory.CreateLineString({right, left}), station)
                    Next
                End Sub, Nothing, {NumberField("STATION")})
        End Function

        ''' <summary>
        ''' Points along each line: at its start and every distance (in unit: "KILOMETERS" 1000 map units,
        ''' "FEET" 0.3048, any other metres) from it, and at its end when the piece after the last point
        ''' is at least threshold (0 to 1) of the distance. Each has the line's attributes and DISTANCE
        ''' (along the line, in map units).
        ''' </summary>
        Public Function PointsAlongPolylines(ByVal lineClass As IFeatureClass, ByVal outPath As String, ByVal distance As Double, ByVal unit As String, ByVal threshold As Double, ByRef message As String) As IFeatureClass
            Dim interval = distance * If(unit = "KILOMETERS", 1000, If(unit = "FEET", 0.3048, 1))
            Return PointsAlong(lineClass, outPath, Function(length) Stations(length, interval, False), threshold * interval, message)
        End Function

        ''' <summary>
        ''' Points on each line at the distances along it that placesOf gives for its length, and at its
        ''' end when the piece after the last of them is at least minRest. Each has the line's attributes
        ''' and DISTANCE (along the line, in map units).
        ''' </summary>
        Friend Shared Function PointsAlong(ByVal lineClass As IFeatureClass, ByVal outPath As String, ByVal placesOf As Func(Of Double, List(Of Double)), ByVal minRest As Double, ByRef message As String) As IFeatureClass
            Return ConversionOutput.Run(lineClass, outPath, esriGeometryType.esriGeometryPoint, {esriGeometryType.esriGeometryPolyline}, message,
                Sub(output, feature, shape)
                    Dim indexed As New LengthIndexedLine(shape)
                    Dim places = placesOf(shape.Length)
                    Dim rest = shape.Length - places(places.Count - 1)
                    If rest > 0.000000001 AndAlso rest >= minRest Then places.Add(shape.Length)
                    For Each place In places
                        output.Add(feature, ConvFactory.CreatePoint(indexed.ExtractPoint(place)), place)
                    Next
                End Sub, Nothing, {NumberField("DISTANCE")})
        End Function

        ''' <summary>The number of points a feature asks for: the value of its field countField (when named and a number), else count.</summary>
        Private Shared Function CountFor(ByVal fc As IFeatureClass, ByVal feature As IFeature, ByVal countField As String, ByVal count As Integer) As Integer
            If String.IsNullOrEmpty(countField) Then Return count
            Dim index = fc.FindField(countField)
            If index < 0 Then Throw New ArgumentException(countField & ": no such field")
            Dim value = feature.Value(index)
            Return If(value Is Nothing OrElse IsDBNull(value), count, CInt(value))
        End Function

        ''' <summary>
        ''' Random points on each line, each at a random distance along it, with the line's attributes:
        ''' as many as its field countField says (when named), else count; in their order along the
        ''' line, drawn together towards the first where two neighbours lie more than maxShift apart.
        ''' </summary>
        Public Function RandomPointsOnPolyline(ByVal lineClass As IFeatureClass, ByVal outPath As String, ByVal countField As String, ByVal count As Integer, ByRef message As String, Optional ByVal maxShift As Double = Double.PositiveInfinity) As IFeatureClass
            Return ConversionOutput.Run(lineClass, outPath, esriGeometryType.esriGeometryPoint, {esriGeometryType.esriGeometryPolyline}, message,
                Sub(output, feature, shape)
                    Dim indexed As New LengthIndexedLine(shape)
                    Dim places = Enumerable.Range(0, CountFor(lineClass, feature, countField, count)).Select(Function(i) MeasureRandom.NextDouble() * shape.Length).OrderBy(Function(d) d).ToList()
                    Dim widest = Enumerable.Range(1, Math.Max(0, places.Count - 1)).Select(Function(i) places(i) - places(i - 1)).DefaultIfEmpty(0).Max()
                    For Each place In places
                        output.Add(feature, ConvFactory.CreatePoint(indexed.ExtractPoint(If(widest > maxShift, places(0) + (place - places(0)) * maxShift / widest, place))))
                    Next
                End Sub)
        End Function

        ''' <summary>
        ''' Random points inside each polygon, with its attributes, no two of a polygon closer than
        ''' minDistance: as many as its field countField says (when named; fewer where no more fit),
        ''' else count (none given: as many as fit; a place is tried until 1000 tries in a row find no room);
        ''' no more than maxPoints in all.
        ''' </summary>
        Public Function RandomPointsInPolygon(ByVal polygonClass As IFeatureClass, ByVal outPath As String, ByVal countField As String, ByVal minDistance As Integer, ByRef message As String, Optional ByVal count As Integer = Integer.MaxValue, Optional ByVal maxPoints As Integer = Integer.MaxValue) As IFeatureClass
            Return ConversionOutput.Run(polygonClass, outPath, esriGeometryType.esriGeometryPoint, {esriGeometryType.esriGeometryPolygon}, message,
                Sub(output, feature, shape)
                    Dim wanted = If(String.IsNullOrEmpty(countField), count, CountFor(polygonClass, feature, countField, 0))
                    Dim box = shape.EnvelopeInternal
                    Dim placed As New List(Of Nts.Point)
                    Dim misses = 0
                    While placed.Count < wanted AndAlso output.Count < maxPoints AndAlso misses < 1000
                        Dim p = ConvFactory.CreatePoint(New Nts.Coordinate(box.MinX + MeasureRandom.NextDouble() * box.Width, box.MinY + MeasureRandom.NextDouble() * box.Height))
                        If shape.Contains(p) AndAlso placed.All(Function(q) q.Distance(p) >= minDistance) Then
                            placed.Add(p)
                            output.Add(feature, p)
                            misses = 0
                        Else
                            misses += 1
                        End If
                    End While
                End Sub)
        End Function

        ''' <summary>
        ''' For each point of pointClass with a line of lineClass within distance (0: at any distance), the
        ''' perpendicular from it to the nearest line: a line from the point to the line's nearest place,
        ''' with the point's attributes, LINE_FID (the line's object id) and LENGTH. A point on a line has none.
        ''' </summary>
        Public Function Perpendiculars_PointsToPolylines(ByVal pointClass As IFeatureClass, ByVal lineClass As IFeatureClass, ByVal outPath As String, ByVal distance As Double, ByRef message As String) As IFeatureClass
            Dim lines = If(lineClass Is Nothing, New List(Of IFeature), FeaturesOf(lineClass))
            Return ConversionOutput.Run(pointClass, outPath, esriGeometryType.esriGeometryPolyline, {esriGeometryType.esriGeometryPoint}, message,
                Sub(output, feature, shape)
                    Dim near = NearestLine(lines, shape.Coordinate, distance)
                    If near Is Nothing OrElse near.Distance = 0 Then Return
                    output.Add(feature, ConvFactory.CreateLineString({shape.Coordinate.Copy(), near.Near}), OidOf(lineClass, near.Line), near.Distance)
                End Sub, Nothing, {IdField("LINE_FID"), NumberField("LENGTH")})
        End Function

        ''' <summary>
        ''' For each point, a line from it in the direction of its field directionField, as long as its
        ''' field distanceField says, with its attributes. lengthUnits: "Km" 1000 map units, "Ναυτικά
        ''' μίλια" (nautical miles) 1852, "Μίλια" (miles) 1609.344, any other metres. angleUnits: the
        ''' Cartesian ones ("Καρτεσιανό", "Καρτεσιανό (DMS)") count counterclockwise from east, the others
        ''' clockwise from north (azimuth); "Καρτεσιανό (DMS)" gives degrees as D.MMSS, "Ριζικό" radians,
        ''' any other decimal degrees. Points without both values are left out.
        ''' </summary>
        Public Function LinesFromPointsDirectionDistance(ByVal pointClass As IFeatureClass, ByVal outPath As String, ByVal distanceField As String, ByVal directionField As String, ByVal lengthUnits As String, ByVal angleUnits As String, ByRef message As String) As IFeatureClass
            Dim factor = If(lengthUnits = "Km", 1000, If(lengthUnits = "Ναυτικά μίλια", 1852, If(lengthUnits = "Μίλια", 1609.344, 1)))
            Dim distanceIndex = If(pointClass Is Nothing, -1, pointClass.FindField(distanceField))
            Dim directionIndex = If(pointClass Is Nothing, -1, pointClass.FindField(directionField))
            If pointClass IsNot Nothing AndAlso (distanceIndex < 0 OrElse directionIndex < 0) Then
                message = If(distanceIndex < 0, distanceField, directionField) & ": no such field"
                Return Nothing
            End If
            Return ConversionOutput.Run(pointClass, outPath, esriGeometryType.esriGeometryPolyline, {esriGeometryType.esriGeometryPoint}, message,
                Sub(output, feature, shape)
                    Dim length = feature.Value(distanceIndex)
                    Dim direction = feature.Value(directionIndex)
                    If length Is Nothing OrElse IsDBNull(length) OrElse direction Is Nothing OrElse IsDBNull(direction) Then Return
                    Dim value = CDbl(direction)
                    If angleUnits = "Καρτεσιανό (DMS)" Then
                        Dim degrees = Math.Truncate(value)
                        Dim minutes = Math.Truncate((value - degrees) * 100 + 0.0000001)
                        value = degrees + minutes / 60 + ((value - degrees) * 100 - minutes) * 100 / 3600
                    End If
                    Dim radians = If(angleUnits = "Ριζικό", value, value * Math.PI / 180)
                    Dim cartesian = angleUnits IsNot Nothing AndAlso angleUnits.StartsWith("Καρτεσιανό")
                    Dim d = CDbl(length) * factor
                    Dim start = shape.Coordinate
                    Dim finish = If(cartesian, New Nts.Coordinate(start.X + d * Math.Cos(radians), start.Y + d * Math.Sin(radians)),
                                                New Nts.Coordinate(start.X + d * Math.Sin(radians), start.Y + d * Math.Cos(radians)))
                    If d <> 0 Then output.Add(feature, ConvFactory.CreateLineString({start.Copy(), finish}))
                End Sub)
        End Function

        ''' <summary>A direction (azimuth in degrees, clockwise from north) as the counting system writes it, with this many decimals.</summary>
        Private Shared Function DirectionText(ByVal azimuth As Double, ByVal system As String, ByVal decimals As Integer) As String
            Dim format = "F" & decimals
            Select Case system
                Case "Angle"
                    Dim angle = 90 - azimuth
                    If angle < 0 Then angle += 360
                    Return angle.ToString(format, Globalization.CultureInfo.InvariantCulture)
                Case "Quadrant Bearing"
                    Dim ns = If(azimuth <= 90 OrElse azimuth >= 270, "N", "S")
                    Dim ew = If(azimuth <= 180, "E", "W")
                    Dim bearing = If(ns = "N", If(ew = "E", azimuth, 360 - azimuth), If(ew = "E", 180 - azimuth, azimuth - 180))
                    Return ns & " " & bearing.ToString(format, Globalization.CultureInfo.InvariantCulture) & " " & ew
                Case "Compass Points"
                    Dim points = {"N", "NNE", "NE", "ENE", "E", "ESE", "SE", "SSE", "S", "SSW", "SW", "WSW", "W", "WNW", "NW", "NNW"}
                    Return points(CInt(Math.Round(azimuth / 22.5)) Mod 16)
                Case Else
                    Return azimuth.ToString(format, Globalization.CultureInfo.InvariantCulture)
            End Select
        End Function

        ''' <summary>
        ''' COGO inverse: each segment of each line (or polygon ring) as a line of its own, with the
        ''' feature's attributes and FROM_PT and TO_PT (the numbers of its vertices in the feature, from 1),
        ''' DISTANCE (its length in unit: "Feet" 0.3048 m, "Chains" 20.1168 m, "Miles" 1609.344 m, any other
        ''' metres; with Z values through Z unless ignoreZ; rounded to distanceDecimals) and DIRECTION (its
        ''' direction from the first to the second vertex as the counting system writes it: "Azimuth" (and
        ''' "Point Number" or any other) degrees clockwise from north, "Angle" degrees counterclockwise from
        ''' east, "Quadrant Bearing" such as "N 45.00 E", "Compass Points" one of 16 winds; with
        ''' directionDecimals decimals). With orthometric each distance is reduced to sea level by the
        ''' elevation factor R / (R + h): R the earth's mean radius, 6371000 m, h the mean Z (in metres)
        ''' of the segment's ends (0 where they have none).
        ''' </summary>
        Public Function CogoInverse(ByVal inputClass As IFeatureClass, ByVal outPath As String, ByVal ignoreZ As Boolean, ByVal orthometric As Boolean, ByVal unit As String, ByVal system As String, ByVal distanceDecimals As Integer, ByVal directionDecimals As Integer, ByRef message As String) As IFeatureClass
            Dim factor = If(unit = "Feet", 0.3048, If(unit = "Chains", 20.1168, If(unit = "Miles", 1609.344, 1)))
            Return ConversionOutput.Run(inputClass, outPath, esriGeometryType.esriGeometryPolyline, {esriGeometryType.esriGeometryPolyline, esriGeometryType.esriGeometryPolygon}, message,
                Sub(output, feature, shape)
                    Dim number = 0
                    Dim parts = If(TypeOf shape Is Nts.Polygon OrElse TypeOf shape Is Nts.MultiPolygon,
                        Enumerable.Range(0, shape.NumGeometries).SelectMany(Function(i) New Nts.LineString() {DirectCast(shape.GetGeometryN(i), Nts.Polygon).Shell}.Concat(DirectCast(shape.GetGeometryN(i), Nts.Polygon).Holes)),
                        LinesOf(shape))
                    For Each part In parts
                        Dim c = part.Coordinates
                        Dim first = number + 1
                        For v = 0 To c.Length - 2
                            Dim dx = c(v + 1).X - c(v).X
                            Dim dy = c(v + 1).Y - c(v).Y
                            Dim dz = If(ignoreZ OrElse Double.IsNaN(c(v).Z) OrElse Double.IsNaN(c(v + 1).Z), 0, c(v + 1).Z - c(v).Z)
                            Dim h = If(Double.IsNaN(c(v).Z) OrElse Double.IsNaN(c(v + 1).Z), 0, (c(v).Z + c(v + 1).Z) / 2)
                            Dim length = Math.Sqrt(dx * dx + dy * dy + dz * dz) / factor * If(orthometric, 6371000 / (6371000 + h), 1)
                            Dim azimuth = Math.Atan2(dx, dy) * 180 / Math.PI
                            If azimuth < 0 Then azimuth += 360
                            output.Add(feature, ConvFactory.CreateLineString({New Nts.Coordinate(c(v).X, c(v).Y), New Nts.Coordinate(c(v + 1).X, c(v + 1).Y)}),
                                       first + v, first + v + 1, Math.Round(length, distanceDecimals), DirectionText(azimuth, system, directionDecimals))
                        Next
                        number += c.Length
                    Next
                End Sub, Nothing, {IdField("FROM_PT"), IdField("TO_PT"), NumberField("DISTANCE"), ConversionOutput.NewField("DIRECTION", esriFieldType.esriFieldTypeString)})
        End Function
    End Class
End Namespace
