' Working replacement for the core component etgw_100_92: more of the polygon family of ETGW_Core,
' each computed with NetTopologySuite from the features of the input class and written as a new
' shapefile at the path the caller gives: DissolvePolygons, TriangulatePolygons, SnapPolygons,
' EliminatePolygons (with the shape measures Thickness and Circularity that choose the polygons to
' eliminate), PreparedPolygons (holes filled, outlines densified, shapes repaired, the first step of
' other operations) and CountContained (the number of the input's polygons each output polygon holds).
' Each returns the new feature class, or Nothing with the reason in its message.
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports NetTopologySuite.Algorithm
Imports NetTopologySuite.Operation.Distance
Imports NetTopologySuite.Triangulate.Polygon
Imports Nts = NetTopologySuite.Geometries

Namespace etgw_100_92
    Partial Public Class ETGW_Core
        ''' <summary>
        ''' The polygons with the same values of the dissolve fields made one (all of them one when no
        ''' field is given): their union, with the dissolve fields' values, then a field for each key of
        ''' summaries (a dictionary of field name and rule), of the same name, holding the rule's value
        ''' over the polygons dissolved: "SUM", "MEAN", "MIN", "MAX", "COUNT", "LAST"; any other rule
        ''' (the wizard's rules are hidden texts) the first value.
        ''' </summary>
        Public Function DissolvePolygons(ByVal input As IFeatureClass, ByVal outPath As String, ByVal dissolveFields As String(), ByVal summaries As Object, ByRef message As String) As IFeatureClass
            If input Is Nothing Then
                message = "no input feature class"
                Return Nothing
            End If
            Dim keys = If(dissolveFields, {}).Select(Function(n) input.FindField(n)).ToArray()
            If keys.Contains(-1) Then
                message = "the input has no field " & dissolveFields(Array.IndexOf(keys, -1))
                Return Nothing
            End If
            Dim rules As New List(Of KeyValuePair(Of Integer, String))
            If TypeOf summaries Is IDictionary Then
                For Each entry As DictionaryEntry In DirectCast(summaries, IDictionary)
                    Dim index = input.FindField(CStr(entry.Key))
                    If index >= 0 AndAlso Not keys.Contains(index) Then rules.Add(New KeyValuePair(Of Integer, String)(index, CStr(entry.Value).ToUpperInvariant()))
                Next
            End If
            Dim fields = keys.Select(Function(i) CType(ConversionOutput.NewField(input.Fields.Field(i).Name, input.Fields.Field(i).Type), IField)).
                Concat(rules.Select(Function(r) CType(ConversionOutput.NewField(input.Fields.Field(r.Key).Name, SummaryType(r.Value, input.Fields.Field(r.Key).Type)), IField))).ToArray()
            Dim groups As New List(Of KeyValuePair(Of Object(), List(Of KeyValuePair(Of IFeature, Nts.Geometry))))
            Return ConversionOutput.Run(input, outPath, esriGeometryType.esriGeometryPolygon, PolyTypes, message,
                Sub(output, feature, shape)
                    Dim values = keys.Select(Function(i) feature.Value(i)).ToArray()
                    Dim group = groups.FirstOrDefault(Function(g) g.Key.SequenceEqual(values))
                    If group.Key Is Nothing Then
                        group = New KeyValuePair(Of Object(), List(Of KeyValuePair(Of IFeature, Nts.Geometry)))(values, New List(Of KeyValuePair(Of IFeature, Nts.Geometry)))
                        groups.Add(group)
                    End If
                    group.Value.Add(New KeyValuePair(Of IFeature, Nts.Geometry)(feature, shape))
                End Sub,
                Sub(output)
                    For Each g In groups
                        Dim members = g.Value
                        Dim union = NetTopologySuite.Operation.Union.UnaryUnionOp.Union(members.Select(Function(m) m.Value).ToList())
                        output.Add(Nothing, union, g.Key.Concat(rules.Select(Function(r) Summary(members.Select(Function(m) m.Key.Value(r.Key)).ToList(), r.Value))).ToArray())
                    Next
                End Sub, fields, False)
        End Function

        ''' <summary>The type of a summary field: a double for a sum or mean, an integer for a count, else the field's own.</summary>
        Private Shared Function SummaryType(ByVal rule As String, ByVal type As esriFieldType) As esriFieldType
            Select Case rule
                Case "SUM", "MEAN" : Return esriFieldType.esriFieldTypeDouble
                Case "COUNT" : Return esriFieldType.esriFieldTypeInteger
            End Select
            Return type
        End Function

        ''' <summary>A rule's value over the values of the polygons dissolved (empty values left out of the sums and means).</summary>
        Private Shared Function Summary(ByVal values As List(Of Object), ByVal rule As String) As Object
            Dim numbers = values.Where(Function(v) v IsNot Nothing AndAlso Not IsDBNull(v) AndAlso IsNumeric(v)).Select(Function(v) Convert.ToDouble(v)).ToList()
            Select Case rule
                Case "SUM" : Return numbers.Sum()
                Case "MEAN" : Return If(numbers.Count = 0, CObj(DBNull.Value), numbers.Average())
                Case "MIN" : Return values.Min()
                Case "MAX" : Return values.Max()
                Case "COUNT" : Return values.Count
                Case "LAST" : Return values.Last()
            End Select
            Return values.First()
        End Function

        ''' <summary>
        ''' Each polygon cut into triangles (its constrained Delaunay triangulation, no vertex added),
        ''' each written with POLY_ID, the polygon's object id, and a field for each role that roles (a
        ''' dictionary of field name and role) gives, named by the role ("Name", "Type"), holding the
        ''' polygon's value of the field given it.
        ''' </summary>
        Public Function TriangulatePolygons(ByVal input As IFeatureClass, ByVal outPath As String, ByVal roles As Object, ByRef message As String) As IFeatureClass
            Dim given As New List(Of KeyValuePair(Of Integer, String))
            If TypeOf roles Is IDictionary AndAlso input IsNot Nothing Then
                For Each entry As DictionaryEntry In DirectCast(roles, IDictionary)
                    Dim index = input.FindField(CStr(entry.Key))
                    If index >= 0 AndAlso CStr(entry.Value) <> "" Then given.Add(New KeyValuePair(Of Integer, String)(index, CStr(entry.Value)))
                Next
            End If
            Dim fields = {ConversionOutput.NewField("POLY_ID", esriFieldType.esriFieldTypeInteger)}.
                Concat(given.Select(Function(g) ConversionOutput.NewField(g.Value, input.Fields.Field(g.Key).Type))).Cast(Of IField)().ToArray()
            Dim oid = OidIndex(input)
            Return ConversionOutput.Run(input, outPath, esriGeometryType.esriGeometryPolygon, PolyTypes, message,
                Sub(output, feature, shape)
                    Dim values = {feature.Value(oid)}.Concat(given.Select(Function(g) feature.Value(g.Key))).ToArray()
                    For Each part In PartsOf(shape)
                        Dim triangles = ConstrainedDelaunayTriangulator.Triangulate(part)
                        For i = 0 To triangles.NumGeometries - 1
                            output.Add(Nothing, triangles.GetGeometryN(i), values)
                        Next
                    Next
                End Sub, extra:=fields, withInputFields:=False)
        End Function

        ''' <summary>
        ''' Each polygon of the input with its vertices within tolerance of the target's features (the
        ''' same feature of the same class left out) moved onto them: onto their nearest vertex when
        ''' toVertices, else (or when none is near) onto the nearest place of their outlines or lines
        ''' when toEdges. Only the polygons whose object ids are in onlyIds are snapped when it is given
        ''' (the others are written as they are). Each is written with its attributes.
        ''' </summary>
        Public Function SnapPolygons(ByVal input As IFeatureClass, ByVal target As IFeatureClass, ByVal outPath As String, ByVal tolerance As Double, ByVal toVertices As Boolean, ByVal toEdges As Boolean, ByVal onlyIds As ICollection(Of Integer), ByRef message As String) As IFeatureClass
            If target Is Nothing Then
                message = "no target feature class"
                Return Nothing
            End If
            Dim sameClass = input IsNot Nothing AndAlso DatasetKey(input) = DatasetKey(target)
            Dim targets = FeaturesOf(target).Select(Function(f) New With {.Id = OidOf(target, f), .Shape = ShapeOf(f), .Lines = If(ShapeOf(f).Dimension = 2, ShapeOf(f).Boundary, ShapeOf(f))}).ToList()
            Return ConversionOutput.Run(input, outPath, esriGeometryType.esriGeometryPolygon, PolyTypes, message,
                Sub(output, feature, shape)
                    Dim id = OidOf(input, feature)
                    If onlyIds IsNot Nothing AndAlso Not onlyIds.Contains(id) Then
                        output.Add(feature, shape)
                        Return
                    End If
                    Dim near = targets.Where(Function(t) Not (sameClass AndAlso t.Id = id) AndAlso t.Shape.Distance(shape) <= tolerance).ToList()
                    Dim move = Function(at As Nts.Coordinate) As Nts.Coordinate
                                   Dim point = shape.Factory.CreatePoint(at)
                                   Dim spot As Nts.Coordinate = Nothing
                                   If toVertices Then spot = near.SelectMany(Function(t) t.Shape.Coordinates).Where(Function(c) c.Distance(at) <= tolerance).OrderBy(Function(c) c.Distance(at)).FirstOrDefault()
                                   If spot Is Nothing AndAlso toEdges Then spot = near.Select(Function(t) DistanceOp.NearestPoints(t.Lines, point)(0)).Where(Function(c) c.Distance(at) <= tolerance).OrderBy(Function(c) c.Distance(at)).FirstOrDefault()
                                   Return If(spot Is Nothing, at.Copy(), New Nts.Coordinate(spot.X, spot.Y))
                               End Function
                    Dim f = shape.Factory
                    Dim ring = Function(r As Nts.LineString) f.CreateLinearRing(r.Coordinates.Select(move).ToArray())
                    output.Add(feature, f.CreateMultiPolygon(PartsOf(shape).Select(Function(p) f.CreatePolygon(ring(p.Shell), p.Holes.Select(ring).ToArray())).ToArray()))
                End Sub)
        End Function

        ''' <summary>
        ''' The thickness of a polygon: its least width (the narrowest strip that holds it) over the
        ''' length of the rectangle of that width that holds it (1 for a square, near 0 for a sliver).
        ''' </summary>
        Friend Shared Function Thickness(ByVal shape As Nts.Geometry) As Double
            Dim diameter As New MinimumDiameter(shape)
            Dim rectangle = diameter.GetMinimumRectangle().Coordinates
            If rectangle.Length < 3 Then Return 0
            Dim longest = Math.Max(rectangle(0).Distance(rectangle(1)), rectangle(1).Distance(rectangle(2)))
            Return If(longest = 0, 0, diameter.Length / longest)
        End Function

        ''' <summary>The circularity of a polygon: 4 pi times its area over its perimeter squared (1 for a circle).</summary>
        Friend Shared Function Circularity(ByVal shape As Nts.Geometry) As Double
            Return If(shape.Length = 0, 0, 4 * Math.PI * shape.Area / (shape.Length * shape.Length))
        End Function

        ''' <summary>
        ''' The polygons of a class with those that chosen picks eliminated, the smallest first: by
        ''' mergeRule "Delete" left out; "largest" joined to the neighbour (a polygon sharing a stretch
        ''' of outline, not itself chosen) of the largest area; "Field_Value" to a neighbour of the same
        ''' value of mergeField first; "Identify" none eliminated, each polygon written with ELIMINATE,
        ''' 1 for those chosen, else 0; any other ("longestweed") to the neighbour with which it shares
        ''' the longest stretch (also the second choice of the others). A chosen polygon with no
        ''' neighbour stays as it is; when reportFolder is an existing folder, their object ids are
        ''' written to the report Eliminate_report.txt in it.
        ''' </summary>
        Public Function EliminatePolygons(ByVal input As IFeatureClass, ByVal outPath As String, ByVal chosen As Func(Of IFeature, Nts.Geometry, Boolean), ByVal mergeRule As String, ByVal mergeField As String, ByVal reportFolder As String, ByRef message As String) As IFeatureClass
            Try
                Dim shapes = FeaturesOf(input).ToDictionary(Function(f) f, Function(f) ShapeOf(f))
                Dim picked = New HashSet(Of IFeature)(shapes.Keys.Where(Function(f) chosen(f, shapes(f))))
                Dim def = ShapeDef(input)
                If mergeRule = "Identify" Then
                    Dim mark As New AddedField With {.Name = "ELIMINATE", .Type = esriFieldType.esriFieldTypeInteger, .ValueOf = Function(f) If(picked.Contains(f), 1, 0)}
                    Return WriteReshaped(input, outPath, esriGeometryType.esriGeometryPolygon, def.HasZ, def.HasM, {mark}, Function(f) {shapes(f)})
                End If
                Dim field = If(String.IsNullOrEmpty(mergeField), -1, input.FindField(mergeField))
                Dim alone As New List(Of IFeature)
                Dim gone As New HashSet(Of IFeature)
                For Each f In picked.OrderBy(Function(c) shapes(c).Area).ToList()
                    Dim neighbours = shapes.Keys.Where(Function(o) Not picked.Contains(o) AndAlso SharedBorder(shapes(f), shapes(o)) > 0)
                    Dim ordered = If(mergeRule = "largest", neighbours.OrderByDescending(Function(o) shapes(o).Area),
                                     neighbours.OrderByDescending(Function(o) mergeRule = "Field_Value" AndAlso field >= 0 AndAlso Equals(o.Value(field), f.Value(field))))
                    Dim into = If(mergeRule = "Delete", Nothing, ordered.ThenByDescending(Function(o) SharedBorder(shapes(f), shapes(o))).FirstOrDefault())
                    If into IsNot Nothing Then shapes(into) = shapes(into).Union(shapes(f))
                    If into Is Nothing AndAlso mergeRule <> "Delete" Then alone.Add(f) Else gone.Add(f)
                Next
                If alone.Count > 0 AndAlso Not String.IsNullOrEmpty(reportFolder) AndAlso IO.Directory.Exists(reportFolder) Then
                    IO.File.WriteAllLines(IO.Path.Combine(reportFolder, "Eliminate_report.txt"), alone.Select(Function(f) CStr(OidOf(input, f))))
                End If
                Return WriteReshaped(input, outPath, esriGeometryType.esriGeometryPolygon, def.HasZ, def.HasM, Nothing,
                    Function(f) shapes.Where(Function(s) s.Key Is f AndAlso Not gone.Contains(f)).Select(Function(s) s.Value))
            Catch ex As Exception
                message = ex.Message
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Each polygon with its attributes, made ready for a further operation: its holes filled when
        ''' fillHoles, its outlines densified to maxDistance (where above 0), its shape repaired (made
        ''' valid) when repair.
        ''' </summary>
        Public Function PreparedPolygons(ByVal input As IFeatureClass, ByVal outPath As String, ByVal fillHoles As Boolean, ByVal maxDistance As Double, ByVal repair As Boolean, ByRef message As String) As IFeatureClass
            Return ConversionOutput.Run(input, outPath, esriGeometryType.esriGeometryPolygon, PolyTypes, message,
                Sub(output, feature, shape)
                    If repair AndAlso Not shape.IsValid Then shape = shape.Buffer(0)
                    Dim f = shape.Factory
                    Dim ring = Function(r As Nts.LineString) f.CreateLinearRing(Densified(r, maxDistance).Coordinates)
                    Dim parts = PartsOf(shape).Select(Function(p) f.CreatePolygon(ring(p.Shell), If(fillHoles, New Nts.LinearRing() {}, p.Holes.Select(Function(h) ring(h)).ToArray()))).ToArray()
                    output.Add(feature, f.CreateMultiPolygon(parts))
                End Sub)
        End Function

        ''' <summary>Each polygon with its attributes and the integer field fieldName: the number of the polygons of contained that lie in it.</summary>
        Public Function CountContained(ByVal polygons As IFeatureClass, ByVal contained As IFeatureClass, ByVal outPath As String, ByVal fieldName As String, ByRef message As String) As IFeatureClass
            Dim inner = FeaturesOf(contained).Select(Function(f) ShapeOf(f).InteriorPoint).ToList()
            Return ConversionOutput.Run(polygons, outPath, esriGeometryType.esriGeometryPolygon, PolyTypes, message,
                Sub(output, feature, shape) output.Add(feature, shape, inner.Where(Function(p) shape.Contains(p)).Count()),
                extra:={ConversionOutput.NewField(fieldName, esriFieldType.esriFieldTypeInteger)})
        End Function
    End Class
End Namespace
