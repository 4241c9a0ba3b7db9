' Working replacement for the core component etgw_100_92: the surface family of ETGW_Core, computed with
' NetTopologySuite from the features of the input class and written as a new shapefile at the path the
' caller gives (through ConversionOutput, Conversions.vb, and WriteReshaped, Reshape.vb): BuildThiessen
' (the Thiessen polygons of points), BuildTIN (the Delaunay triangles of the input's vertices, with
' heights), PointToPointZM (points given Z or M values from a field), PolylineZMToPoint and
' PolygonZMToPoint (the vertices of lines and polygons as points with their Z and M values),
' PolylineGetZCharacteristics2 (lines with their Z values' characteristics). Each returns the new
' feature class, or Nothing with the reason in its last (ByRef) argument.
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports NetTopologySuite.Triangulate
Imports Nts = NetTopologySuite.Geometries

Namespace etgw_100_92
    Partial Public Class ETGW_Core
        ''' <summary>
        ''' One Thiessen polygon for each place of the input points (the first point at a place), clipped
        ''' to the rectangle of the points' extent, enlarged on every side by bufferDistance when
        ''' useBuffer is set. With withAttributes each polygon has the input's fields and its point's
        ''' values, else only ET_ID, its point's object id.
        ''' </summary>
        Public Function BuildThiessen(ByVal inputFeatureClass As IFeatureClass, ByVal outPath As String, ByVal useBuffer As Boolean, ByVal bufferDistance As Double, ByVal withAttributes As Boolean, ByRef message As String) As IFeatureClass
            Dim cells As New Dictionary(Of Nts.Coordinate, Nts.Geometry)
            Dim extra = If(withAttributes, Nothing, {ConversionOutput.NewField("ET_ID", esriFieldType.esriFieldTypeInteger)})
            If inputFeatureClass IsNot Nothing AndAlso inputFeatureClass.ShapeType = esriGeometryType.esriGeometryPoint Then
                Dim places = FeaturesOf(inputFeatureClass).Select(Function(f) New Nts.Coordinate(ShapeOf(f).Coordinate.X, ShapeOf(f).Coordinate.Y)).Distinct().ToList()
                Dim clip = New Nts.Envelope(places)
                If useBuffer Then clip.ExpandBy(bufferDistance)
                Dim builder As New VoronoiDiagramBuilder
                builder.SetSites(places)
                builder.ClipEnvelope = clip
                Dim diagram = builder.GetDiagram(ConvFactory)
                Dim region = ConvFactory.ToGeometry(clip)
                For i = 0 To diagram.NumGeometries - 1
                    Dim cell = diagram.GetGeometryN(i)
                    cells(DirectCast(cell.UserData, Nts.Coordinate)) = cell.Intersection(region)
                Next
            End If
            Dim id = If(inputFeatureClass Is Nothing, Nothing, SourceId(inputFeatureClass, "ET_ID"))
            Return ConversionOutput.Run(inputFeatureClass, outPath, esriGeometryType.esriGeometryPolygon, {esriGeometryType.esriGeometryPoint}, message,
                Sub(output, feature, shape)
                    Dim place As New Nts.Coordinate(shape.Coordinate.X, shape.Coordinate.Y)
                    Dim cell As Nts.Geometry = Nothing
                    If Not cells.TryGetValue(place, cell) Then Return
                    cells.Remove(place)
                    If withAttributes Then
                        output.AddArea(feature, cell)
                    ElseIf TypeOf cell Is Nts.Polygon AndAlso cell.Area > 0 Then
                        output.Add(feature, cell, id.ValueOf(feature))
                    End If
                End Sub, Nothing, extra, withAttributes)
        End Function

        ''' <summary>
        ''' The triangulated irregular network of the vertices of the input features (the first vertex at
        ''' a place): each Delaunay triangle a polygon with Z values, a vertex's height being the value of
        ''' heightField of its feature (the shape's own Z where no such field is named). The triangles
        ''' have the input's fields, left empty: a triangle stands for no single input feature.
        ''' </summary>
        Public Function BuildTIN(ByVal inputFeatureClass As IFeatureClass, ByVal outPath As String, ByVal heightField As String, ByRef message As String) As IFeatureClass
            Dim heightIndex = If(inputFeatureClass Is Nothing OrElse String.IsNullOrEmpty(heightField), -1, inputFeatureClass.Fields.FindField(heightField))
            Dim heights As New Dictionary(Of Nts.Coordinate, Double)
            Return ConversionOutput.Run(inputFeatureClass, outPath, esriGeometryType.esriGeometryPolygon, Nothing, message,
                Sub(output, feature, shape)
                    For Each c In shape.Coordinates
                        Dim place As New Nts.Coordinate(c.X, c.Y)
                        If heights.ContainsKey(place) Then Continue For
                        Dim z = If(heightIndex >= 0, Convert.ToDouble(feature.Value(heightIndex)), c.Z)
                        If Double.IsNaN(z) Then Throw New InvalidOperationException("no height for the vertex at " & c.X & " " & c.Y)
                        heights(place) = z
                    Next
                End Sub,
                Sub(output)
                    Dim builder As New DelaunayTriangulationBuilder
                    builder.SetSites(heights.Keys.ToList())
                    Dim triangles = builder.GetTriangles(ConvFactory)
                    For i = 0 To triangles.NumGeometries - 1
                        Dim corners = triangles.GetGeometryN(i).Coordinates.Select(Function(c) New Nts.CoordinateZ(c.X, c.Y, heights(New Nts.Coordinate(c.X, c.Y)))).ToArray()
                        output.AddArea(Nothing, ConvFactory.CreatePolygon(corners))
                    Next
                End Sub, Nothing, True, True)
        End Function

        ''' <summary>
        ''' Each point of a point class with a value of valueField as its Z value (valueType "M": as its
        ''' M value; any other, "Z" or "", as its Z), with its attributes. An empty value gives none.
        ''' </summary>
        Public Function PointToPointZM(ByVal inputFeatureClass As IFeatureClass, ByVal outPath As String, ByVal valueField As String, ByVal valueType As String, ByRef errorText As String) As IFeatureClass
            Try
                If inputFeatureClass.ShapeType <> esriGeometryType.esriGeometryPoint Then Throw New ArgumentException("the input holds no points")
                Dim index = inputFeatureClass.Fields.FindField(valueField)
                If index < 0 Then Throw New ArgumentException("the input has no field " & valueField)
                Dim asM = valueType = "M"
                Return WriteReshaped(inputFeatureClass, outPath, esriGeometryType.esriGeometryPoint, Not asM, asM, Nothing,
                    Function(f)
                        Dim c = ShapeOf(f).Coordinate
                        Dim v = If(IsDBNull(f.Value(index)), Double.NaN, Convert.ToDouble(f.Value(index)))
                        Return {ConvFactory.CreatePoint(If(asM, New Nts.CoordinateM(c.X, c.Y, v), New Nts.CoordinateZ(c.X, c.Y, v)))}
                    End Function)
            Catch ex As Exception
                errorText = ex.Message
                Return Nothing
            End Try
        End Function

        ''' <summary>Each vertex of each polyline as a point with its Z and M values (as the input has them) and the line's attributes.</summary>
        Public Function PolylineZMToPoint(ByVal inputFeatureClass As IFeatureClass, ByVal outPath As String, ByRef errorText As String) As IFeatureClass
            Return VerticesToPoints(inputFeatureClass, esriGeometryType.esriGeometryPolyline, outPath, errorText)
        End Function

        ''' <summary>
        ''' Each vertex of each ring of each polygon (the closing vertex not again) as a point with its Z
        ''' and M values (as the input has them) and the polygon's attributes.
        ''' </summary>
        Public Function PolygonZMToPoint(ByVal inputFeatureClass As IFeatureClass, ByVal outPath As String, ByRef errorText As String) As IFeatureClass
            Return VerticesToPoints(inputFeatureClass, esriGeometryType.esriGeometryPolygon, outPath, errorText)
        End Function

        Private Shared Function VerticesToPoints(ByVal input As IFeatureClass, ByVal inputType As esriGeometryType, ByVal outPath As String, ByRef errorText As String) As IFeatureClass
            Try
                If input.ShapeType <> inputType Then Throw New ArgumentException("the input holds no " & inputType.ToString().Replace("esriGeometry", "").ToLowerInvariant() & "s")
                Dim def = ShapeDef(input)
                Return WriteReshaped(input, outPath, esriGeometryType.esriGeometryPoint, def.HasZ, def.HasM, Nothing,
                    Function(f)
                        Dim shape = ShapeOf(f)
                        Dim parts = Enumerable.Range(0, shape.NumGeometries).Select(Function(i) shape.GetGeometryN(i))
                        Dim lines = If(inputType = esriGeometryType.esriGeometryPolygon,
                            parts.Cast(Of Nts.Polygon)().SelectMany(Function(p) New Nts.LineString() {p.Shell}.Concat(p.Holes)).Select(Function(r) r.Coordinates.Take(r.NumPoints - 1)),
                            parts.Select(Function(l) l.Coordinates.AsEnumerable()))
                        Return lines.SelectMany(Function(l) l).Select(Function(c) CType(ConvFactory.CreatePoint(c.Copy()), Nts.Geometry)).ToList()
                    End Function)
            Catch ex As Exception
                errorText = ex.Message
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Each line (a polygon: its rings) with its Z values, its attributes and its Z characteristics:
        ''' ET_ZSTART and ET_ZEND, the Z of its first and last vertex, rounded to nodeDigits decimals;
        ''' ET_ZMIN, ET_ZMAX and ET_ZMEAN of its vertices' Z values and ET_LEN3D, its length along the
        ''' Z values, rounded to digits decimals. A vertex whose Z is noDataZ (or none) has no Z: it
        ''' counts in no Z value, and adds its plain length; a value with no Z to take it from is noDataZ.
        ''' </summary>
        Public Function PolylineGetZCharacteristics2(ByVal inputFeatureClass As IFeatureClass, ByVal outPath As String, ByVal digits As Integer, ByVal nodeDigits As Integer, ByVal noDataZ As Double, ByRef errorText As String) As IFeatureClass
            Try
                If Not {esriGeometryType.esriGeometryPolyline, esriGeometryType.esriGeometryPolygon}.Contains(inputFeatureClass.ShapeType) Then Throw New ArgumentException("the input holds no polylines or polygons")
                Dim hasZ As Func(Of Nts.Coordinate, Boolean) = Function(c) Not Double.IsNaN(c.Z) AndAlso c.Z <> noDataZ
                Dim zs As Func(Of IFeature, IEnumerable(Of Double)) = Function(f) ShapeOf(f).Coordinates.Where(hasZ).Select(Function(c) c.Z)
                Dim rounded As Func(Of IEnumerable(Of Double), Func(Of IEnumerable(Of Double), Double), Integer, Object) =
                    Function(values, take, places) If(values.Any(), Math.Round(take(values), places), noDataZ)
                Dim node As Func(Of IFeature, Boolean, Object) =
                    Function(f, first)
                        Dim c = If(first, ShapeOf(f).Coordinates.First(), ShapeOf(f).Coordinates.Last())
                        Return rounded(If(hasZ(c), {c.Z}, New Double() {}), Function(v) v.First(), nodeDigits)
                    End Function
                Dim length3D As Func(Of IFeature, Double) =
                    Function(f)
                        Dim total = 0.0
                        Dim shape = ShapeOf(f)
                        For Each part In Enumerable.Range(0, shape.NumGeometries).SelectMany(Function(i) PartLines(shape.GetGeometryN(i)))
                            Dim c = part.Coordinates
                            For k = 1 To c.Length - 1
                                Dim dz = If(hasZ(c(k)) AndAlso hasZ(c(k - 1)), c(k).Z - c(k - 1).Z, 0)
                                total += Math.Sqrt(c(k).Distance(c(k - 1)) ^ 2 + dz ^ 2)
                            Next
                        Next
                        Return total
                    End Function
                Dim added = {
                    New AddedField With {.Name = "ET_ZSTART", .Type = esriFieldType.esriFieldTypeDouble, .ValueOf = Function(f) node(f, True)},
                    New AddedField With {.Name = "ET_ZEND", .Type = esriFieldType.esriFieldTypeDouble, .ValueOf = Function(f) node(f, False)},
                    New AddedField With {.Name = "ET_ZMIN", .Type = esriFieldType.esriFieldTypeDouble, .ValueOf = Function(f) rounded(zs(f), Function(v) v.Min(), digits)},
                    New AddedField With {.Name = "ET_ZMAX", .Type = esriFieldType.esriFieldTypeDouble, .ValueOf = Function(f) rounded(zs(f), Function(v) v.Max(), digits)},
                    New AddedField With {.Name = "ET_ZMEAN", .Type = esriFieldType.esriFieldTypeDouble, .ValueOf = Function(f) rounded(zs(f), Function(v) v.Average(), digits)},
                    New AddedField With {.Name = "ET_LEN3D", .Type = esriFieldType.esriFieldTypeDouble, .ValueOf = Function(f) Math.Round(length3D(f), digits)}}
                Return WriteReshaped(inputFeatureClass, outPath, esriGeometryType.esriGeometryPolyline, True, False, added,
                    Function(f)
                        Dim shape = ShapeOf(f)
                        Dim lines = Enumerable.Range(0, shape.NumGeometries).SelectMany(Function(i) PartLines(shape.GetGeometryN(i))).ToArray()
                        Return {ConvFactory.CreateMultiLineString(lines)}
                    End Function)
            Catch ex As Exception
                errorText = ex.Message
                Return Nothing
            End Try
        End Function

        ''' <summary>The lines of a part: a line itself, a polygon's rings.</summary>
        Private Shared Function PartLines(ByVal part As Nts.Geometry) As IEnumerable(Of Nts.LineString)
            Dim polygon = TryCast(part, Nts.Polygon)
            If polygon Is Nothing Then Return {DirectCast(part, Nts.LineString)}
            Return New Nts.LineString() {ConvFactory.CreateLineString(polygon.Shell.CoordinateSequence)}.Concat(polygon.Holes.Select(Function(h) ConvFactory.CreateLineString(h.CoordinateSequence)))
        End Function
    End Class
End Namespace
