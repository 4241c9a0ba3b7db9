' Working replacement for the core component etgw_100_92: the runs of WGTEGeneralFR that the reverse
' geocode and text wizards call. ET_ReverseGeocode gives points the address values of the nearest
' feature of a reference layer; ET_Generate reads shapes from a text of coordinates (the generate
' format that ETGW_Core.Ungenerate writes, or a table of coordinates with a header row) into a
' shapefile; ET_Ungenerate writes layers' coordinates as such a text (ETGW_Core.Ungenerate, Misc.vb).
' Each finds its layers by name in the map it is given (WGTEGeneralFR.LayerClass, ConversionRuns.vb).
Imports System.Globalization
Imports System.IO
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports Nts = NetTopologySuite.Geometries

Namespace etgw_100_92
    Partial Public Class WGTEGeneralFR
        ''' <summary>
        ''' Writes the points of the map's layer pointLayer to outPath, each with the values of the
        ''' nearest feature of referenceLayer within tolerance: with searchMode "Zip5", the feature
        ''' holding the point comes first. addressFields (a keyed list: an output field name to the
        ''' reference layer's field) and extraFields (keyed by the reference layer's field names; a name
        ''' that the points have already is left out) name the values taken; STATUS holds stateOK for a
        ''' point given an address, DIST its distance to that feature (both empty for a point none lies
        ''' near). False, with the reason in message, when a layer, a field or the output is missing.
        ''' </summary>
        Public Function ET_ReverseGeocode(ByVal pointLayer As String, ByVal referenceLayer As String, ByVal outPath As String, ByVal stateOK As String, ByVal tolerance As Double, ByVal addressFields As Object, ByVal extraFields As Object, ByVal searchMode As String, ByVal map As IMap, ByRef message As String) As Boolean
            Dim points = LayerClass(map, pointLayer, message), reference = LayerClass(map, referenceLayer, message)
            If points Is Nothing OrElse reference Is Nothing Then Return False
            ' The output field, and the reference layer's field its values come from.
            Dim taken As New List(Of Tuple(Of String, Integer))
            For Each entry As DictionaryEntry In CType(addressFields, IDictionary)
                taken.Add(Tuple.Create(CStr(entry.Key), reference.FindField(CStr(entry.Value))))
            Next
            For Each name As Object In CType(extraFields, IDictionary).Keys
                If points.FindField(CStr(name)) < 0 Then taken.Add(Tuple.Create(CStr(name), reference.FindField(CStr(name))))
            Next
            Dim missing = taken.FirstOrDefault(Function(t) t.Item2 < 0)
            If missing IsNot Nothing Then
                message = referenceLayer & ": no field for " & missing.Item1
                Return False
            End If
            Dim extra As New List(Of IField)
            For Each t In taken
                Dim f = reference.Fields.Field(t.Item2)
                extra.Add(ConversionOutput.NewField(t.Item1, If(f.Type = esriFieldType.esriFieldTypeOID, esriFieldType.esriFieldTypeInteger, f.Type)))
            Next
            extra.Add(ConversionOutput.NewField("STATUS", esriFieldType.esriFieldTypeString))
            extra.Add(ConversionOutput.NewField("DIST", esriFieldType.esriFieldTypeDouble))
            ConversionOutput.DeleteShapefile(outPath)
            Dim candidates = ETGW_Core.FeaturesOf(reference)
            Return ConversionOutput.Run(points, outPath, points.ShapeType, Nothing, message,
                Sub(output, feature, shape)
                    Dim near = candidates.Select(Function(c) Tuple.Create(c, ETGW_Core.ShapeOf(c).Distance(shape))).Where(Function(c) c.Item2 <= tolerance).
                        OrderBy(Function(c) If(searchMode = "Zip5" AndAlso ETGW_Core.ShapeOf(c.Item1).Covers(shape), 0, 1)).ThenBy(Function(c) c.Item2).FirstOrDefault()
                    If near Is Nothing Then
                        output.Add(feature, shape, taken.Select(Function(t) CObj(DBNull.Value)).Concat({DBNull.Value, DBNull.Value}).ToArray())
                    Else
                        output.Add(feature, shape, taken.Select(Function(t) near.Item1.Value(t.Item2)).Concat({CObj(stateOK), near.Item2}).ToArray())
                    End If
                End Sub, extra:=extra.ToArray()) IsNot Nothing
        End Function

        ''' <summary>
        ''' Reads the shapes of a text of coordinates into a new shapefile at outPath and adds it to the
        ''' map. The text is in the generate format (a point "id, x, y"; a line "id", its vertices "x,
        ''' y" and "END", more parts each ending with "END"; a polygon the same after "id, x, y" of a
        ''' point inside; "END" at the end; a first line of four numbers, an extent, is passed over),
        ''' or, withAttributes, a table whose header row names its columns: its first column the id,
        ''' its columns X and Y (else the second and third) the vertex, the rows of one id one shape, and
        ''' attributes (a keyed list: a field name to "type;width;decimals", one for each column in
        ''' order) the fields written, each with its value in the id's first row, as text of that width
        ''' (the type codes are hidden strings, "": text, the plainest). The shapes are points where each id has one vertex, else lines,
        ''' polygons with closeShapes (or where the text gives polygons). The values are split at
        ''' delimiter (",", ";", a tab or a space; "" and any other: the first of these the line holds,
        ''' else spaces). shapeType is the type chosen; its codes are hidden strings (""), which takes
        ''' the plainest: the shapes as the text gives them. scriptTemplate is a text the run needs not. sr is the output's spatial reference
        ''' (the map's when Nothing). False when the text gives no shape or the output cannot be written.
        ''' </summary>
        Public Function ET_Generate(ByVal source As String, ByVal outPath As String, ByVal shapeType As String, ByVal scriptTemplate As String, ByVal closeShapes As Boolean, ByVal withAttributes As Boolean, ByVal attributes As Object, ByVal delimiter As String, ByVal sr As ISpatialReference, ByVal map As IMap) As Boolean
            Dim lines = File.ReadAllLines(source).Select(Function(l) l.Trim()).Where(Function(l) l <> "").ToList()
            If lines.Count = 0 Then Return False
            Dim shapes As New List(Of Tuple(Of String, List(Of List(Of Nts.Coordinate)), Boolean)) ' id, parts, polygon
            Dim fields As New List(Of IField)
            Dim values As New Dictionary(Of String, Object())
            If withAttributes Then
                Dim header = Split(lines(0), delimiter)
                Dim xi = Array.FindIndex(header, Function(h) h.Trim().ToUpperInvariant() = "X"), yi = Array.FindIndex(header, Function(h) h.Trim().ToUpperInvariant() = "Y")
                If xi < 0 OrElse yi < 0 Then
                    xi = 1
                    yi = 2
                End If
                Dim table = CType(attributes, IDictionary)
                For Each entry As DictionaryEntry In table
                    Dim spec = CStr(entry.Value).Split(";"c)
                    Dim field As New Field
                    field.Name_2 = CStr(entry.Key)
                    field.Type_2 = esriFieldType.esriFieldTypeString
                    field.Length_2 = If(spec.Length > 1 AndAlso IsNumeric(spec(1)), CInt(spec(1)), 50)
                    fields.Add(field)
                Next
                For Each line In lines.Skip(1)
                    Dim cells = Split(line, delimiter)
                    Dim p = Vertex(cells(xi), cells(yi))
                    If p Is Nothing Then Continue For
                    Dim id = cells(0).Trim()
                    If Not values.ContainsKey(id) Then
                        values(id) = Enumerable.Range(0, fields.Count).Select(Function(k) CObj(If(k < cells.Length, cells(k).Trim(), ""))).ToArray()
                        shapes.Add(Tuple.Create(id, New List(Of List(Of Nts.Coordinate)) From {New List(Of Nts.Coordinate)}, False))
                    End If
                    shapes.Last(Function(s) s.Item1 = id).Item2(0).Add(p)
                Next
            Else
                shapes = GenerateShapes(lines, delimiter)
            End If
            If shapes.Count = 0 Then Return False
            Dim kind = If(shapes.Any(Function(s) s.Item3) OrElse (closeShapes AndAlso shapes.Any(Function(s) s.Item2.Sum(Function(p) p.Count) > 1)), esriGeometryType.esriGeometryPolygon,
                          If(shapes.All(Function(s) s.Item2.Sum(Function(p) p.Count) = 1), esriGeometryType.esriGeometryPoint, esriGeometryType.esriGeometryPolyline))
            fields.Insert(0, ConversionOutput.NewField("ID", esriFieldType.esriFieldTypeString))
            Dim message = ""
            Dim output = ETLinearRef.NewClass(outPath, kind, False, If(sr, map.SpatialReference), fields, message)
            If output Is Nothing Then Return False
            Dim cursor = output.Insert(True)
            Dim factory As New Nts.GeometryFactory
            For Each s In shapes
                Dim parts = s.Item2.Where(Function(p) p.Count > 0).ToList()
                Dim shape As Nts.Geometry
                Select Case kind
                    Case esriGeometryType.esriGeometryPoint
                        shape = factory.CreatePoint(parts(0)(0))
                    Case esriGeometryType.esriGeometryPolyline
                        If parts.Any(Function(p) p.Count < 2) Then Continue For
                        shape = ETLinearRef.Multi(parts.Select(Function(p) factory.CreateLineString(p.ToArray())).ToList())
                    Case Else
                        Dim rings = parts.Where(Function(p) p.Count >= 3).Select(Function(p) factory.CreateLinearRing(If(p.First().Equals2D(p.Last()), p, p.Concat({p.First()})).ToArray())).ToList()
                        If rings.Count = 0 Then Continue For
                        shape = factory.CreatePolygon(rings(0), rings.Skip(1).ToArray())
                End Select
                Dim row As New Dictionary(Of String, Object) From {{"ID", s.Item1}}
                If values.ContainsKey(s.Item1) Then
                    For k = 0 To fields.Count - 2
                        row(fields(k + 1).Name) = values(s.Item1)(k)
                    Next
                End If
                ETLinearRef.AddFeature(output, cursor, shape, row)
            Next
            cursor.Flush()
            map.AddLayer(New FeatureLayerClass With {.Name = Path.GetFileNameWithoutExtension(outPath), .FeatureClass = output})
            Return True
        End Function

        ''' <summary>
        ''' Writes the coordinates of the map's layer layerName (every feature layer of the map, one
        ''' after another, where layerOnly is False) as text at outPath (defaultName in it where outPath
        ''' names a folder, the layer's name where that is ""), in the generate format of
        ''' ETGW_Core.Ungenerate with separator between the values. header puts the line "ID", "X",
        ''' "Y" first; envelope then a line of the extent of the layers written (xmin, ymin, xmax, ymax).
        ''' False when the layer is missing or the file cannot be written.
        ''' </summary>
        Public Function ET_Ungenerate(ByVal layerName As String, ByVal outPath As String, ByVal envelope As Boolean, ByVal header As Boolean, ByVal layerOnly As Boolean, ByVal defaultName As String, ByVal separator As String, ByVal map As IMap) As Boolean
            Dim message = ""
            Dim classes As New List(Of IFeatureClass)
            If layerOnly Then
                classes.Add(LayerClass(map, layerName, message))
            Else
                For i = 0 To map.LayerCount - 1
                    Dim layer = TryCast(map.Layer(i), IFeatureLayer)
                    If layer IsNot Nothing AndAlso layer.FeatureClass IsNot Nothing Then classes.Add(layer.FeatureClass)
                Next
            End If
            If classes.Count = 0 OrElse classes.Contains(Nothing) Then Return False
            If Directory.Exists(outPath) Then outPath = Path.Combine(outPath, If(defaultName = "", layerName & ".txt", defaultName))
            Dim text As New List(Of String)
            If header Then text.Add(String.Join(separator, {"ID", "X", "Y"}))
            If envelope Then
                Dim box As New Nts.Envelope
                For Each fc In classes
                    For Each feature In ETGW_Core.FeaturesOf(fc)
                        box.ExpandToInclude(ETGW_Core.ShapeOf(feature).EnvelopeInternal)
                    Next
                Next
                text.Add(String.Join(separator, {box.MinX, box.MinY, box.MaxX, box.MaxY}.Select(Function(v) v.ToString(CultureInfo.InvariantCulture))))
            End If
            Dim scratch = Path.GetTempFileName()
            Try
                For Each fc In classes
                    Dim written = ""
                    If New ETGW_Core().Ungenerate(fc, scratch, False, "", written) = "" Then Return False
                    Dim own = File.ReadAllLines(written).ToList()
                    own.RemoveAt(own.Count - 1)
                    text.AddRange(own.Select(Function(l) l.Replace(", ", separator)))
                Next
                text.Add("END")
                File.WriteAllLines(outPath, text)
                Return True
            Catch ex As IOException
                Return False
            Finally
                File.Delete(scratch)
            End Try
        End Function

        ''' <summary>The values of a line split at delimiter as ET_Generate says.</summary>
        Private Shared Function Split(ByVal line As String, ByVal delimiter As String) As String()
            If delimiter = "" OrElse Not {",", ";", vbTab, " "}.Contains(delimiter) Then
                delimiter = {",", ";", vbTab}.FirstOrDefault(Function(d) line.Contains(d))
            End If
            If delimiter Is Nothing OrElse delimiter = " " Then Return line.Split({" "c}, StringSplitOptions.RemoveEmptyEntries)
            Return line.Split({delimiter}, StringSplitOptions.None).Select(Function(v) v.Trim()).ToArray()
        End Function

        ''' <summary>The vertex of two texts of numbers, Nothing where one is no number.</summary>
        Private Shared Function Vertex(ByVal x As String, ByVal y As String) As Nts.Coordinate
            Dim vx, vy As Double
            If Not Double.TryParse(x, NumberStyles.Float, CultureInfo.InvariantCulture, vx) OrElse Not Double.TryParse(y, NumberStyles.Float, CultureInfo.InvariantCulture, vy) Then Return Nothing
            Return New Nts.Coordinate(vx, vy)
        End Function

        ''' <summary>The shapes of a text in the generate format: each one's id, parts and whether it is a polygon.</summary>
        Private Shared Function GenerateShapes(ByVal lines As List(Of String), ByVal delimiter As String) As List(Of Tuple(Of String, List(Of List(Of Nts.Coordinate)), Boolean))
            Dim result As New List(Of Tuple(Of String, List(Of List(Of Nts.Coordinate)), Boolean))
            Dim values = lines.Select(Function(l) Split(l, delimiter)).ToList()
            Dim i = If(values(0).Length = 4 AndAlso values(0).All(Function(v) IsNumeric(v)), 1, 0)
            Dim isEnd = Function(k As Integer) k >= values.Count OrElse (values(k).Length = 1 AndAlso values(k)(0).ToUpperInvariant() = "END")
            Dim isPair = Function(k As Integer) Not isEnd(k) AndAlso values(k).Length = 2
            While Not isEnd(i)
                Dim head = values(i)
                i += 1
                If head.Length = 3 AndAlso Not isPair(i) Then
                    Dim p = Vertex(head(1), head(2))
                    If p IsNot Nothing Then result.Add(Tuple.Create(head(0), New List(Of List(Of Nts.Coordinate)) From {New List(Of Nts.Coordinate) From {p}}, False))
                    Continue While
                End If
                Dim parts As New List(Of List(Of Nts.Coordinate))
                While isPair(i)
                    Dim part As New List(Of Nts.Coordinate)
                    While isPair(i)
                        Dim p = Vertex(values(i)(0), values(i)(1))
                        If p IsNot Nothing Then part.Add(p)
                        i += 1
                    End While
                    parts.Add(part)
                    i += 1 ' the part's END
                End While
                If parts.Count > 0 Then result.Add(Tuple.Create(head(0), parts, head.Length = 3))
            End While
            Return result
        End Function
    End Class
End Namespace
