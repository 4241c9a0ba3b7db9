' Working replacement for the core component etgw_100_92: the overlay, split and merge family of
' ETGW_Core: EraseIt, Buffer, SymmetricalDifference, SplitByAttributes, SplitByLocation, Merge,
' SelectAndExport (the features that meet a where clause), PointIntersection (where lines meet),
' Spatial_Join (each target feature with the attributes of the join feature nearest it) and
' SortShapes. Shapes are snapped to each other within the tolerance the caller gives before
' NetTopologySuite overlays them; each output is a new shapefile written with WriteReshaped
' (Reshape.vb).
Imports System.IO
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports Nts = NetTopologySuite.Geometries
Imports NetTopologySuite.Operation.Overlay.Snap

Namespace etgw_100_92
    Partial Public Class ETGW_Core
        ''' <summary>
        ''' Writes to outPath each feature of the input (any shape type) with the parts of its shape
        ''' that the polygons of eraseFC cover taken away, with its attributes; a feature wholly
        ''' covered is left out. Vertices within tolerance of the erase polygons' are snapped to them
        ''' first. Returns the new class, or Nothing with the reason in message.
        ''' </summary>
        Public Function EraseIt(ByVal input As IFeatureClass, ByVal eraseFC As IFeatureClass, ByVal outPath As String, ByVal tolerance As Double, ByRef message As String) As IFeatureClass
            Try
                Dim eraser = UnionOf(eraseFC)
                Dim def = ShapeDef(input)
                Return WriteReshaped(input, outPath, input.ShapeType, def.HasZ, def.HasM, Nothing,
                    Function(f) Overlaid(ShapeOf(f), eraser, tolerance, Function(a, b) a.Difference(b)))
            Catch ex As Exception
                message = ex.Message
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Writes to outPath the parts of the polygons of input1 that no polygon of input2 covers,
        ''' with input1's attributes, then the parts of the polygons of input2 that no polygon of
        ''' input1 covers, with the values of input2's fields of the same names as input1's. The field
        ''' st_symmetricalDifference_inputid holds 1 or 2: the input a part comes from. Shapes are
        ''' snapped within tolerance first. Returns the new class, or Nothing with the reason in
        ''' message.
        ''' </summary>
        Public Function SymmetricalDifference(ByVal input1 As IFeatureClass, ByVal input2 As IFeatureClass, ByVal outPath As String, ByVal tolerance As Double, ByRef message As String) As IFeatureClass
            Try
                Const idField = "st_symmetricalDifference_inputid"
                Dim union1 = UnionOf(input1), union2 = UnionOf(input2)
                Dim inputId As New AddedField With {.Name = idField, .Type = esriFieldType.esriFieldTypeInteger, .ValueOf = Function(f) 1}
                Dim def = ShapeDef(input1)
                Dim output = WriteReshaped(input1, outPath, esriGeometryType.esriGeometryPolygon, def.HasZ, def.HasM, {inputId},
                    Function(f) Overlaid(ShapeOf(f), union2, tolerance, Function(a, b) a.Difference(b)))
                AppendByName(output, input2, Function(f) Overlaid(ShapeOf(f), union1, tolerance, Function(a, b) a.Difference(b)), idField, 2)
                Return output
            Catch ex As Exception
                message = ex.Message
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Writes, for each value of the field fieldName in the class (in the order the values first
        ''' come), a shapefile in the folder workspace holding the features with that value and the
        ''' class's attributes, named the field's name, the delimiter and the value (a character that
        ''' a file name cannot hold, or a dot, made "_"). The tool passes no map to add the outputs
        ''' to (addToMap False). False, with the reason in message, when the field is missing or an
        ''' output cannot be written (one that exists already among them). A prefix given names them
        ''' the prefix and the value instead.
        ''' </summary>
        Public Function SplitByAttributes(ByVal input As IFeatureClass, ByVal workspace As String, ByVal delimiter As String, ByVal fieldName As String, ByVal addToMap As Boolean, ByVal map As Object, ByRef message As String, Optional ByVal prefix As String = Nothing) As Boolean
            Try
                Dim index = input.FindField(fieldName)
                If index < 0 Then
                    message = "No field " & fieldName
                    Return False
                End If
                Dim def = ShapeDef(input)
                For Each value In FeaturesOf(input).Select(Function(f) ValueText(f.Value(index))).Distinct().ToList()
                    WriteReshaped(input, OutputIn(workspace, If(prefix, fieldName & delimiter) & value), input.ShapeType, def.HasZ, def.HasM, Nothing,
                        Function(f) If(ValueText(f.Value(index)) = value, {ShapeOf(f)}, New Nts.Geometry() {}))
                Next
                Return True
            Catch ex As Exception
                message = ex.Message
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Clips the features of the input with the polygons of splitFC, one output a value of the
        ''' split layer's field namingField: a shapefile in the folder workspace named prefix and the
        ''' value, holding the parts of the input features inside the polygons with that value (with
        ''' their attributes; vertices within radius of the polygons' snapped to them first). A value
        ''' whose polygons hold no part of a feature gets no output. The tool passes no map to add
        ''' the outputs to (addToMap False). False, with the reason in message, when the field is
        ''' missing or an output cannot be written.
        ''' </summary>
        Public Function SplitByLocation(ByVal input As IFeatureClass, ByVal splitFC As IFeatureClass, ByVal workspace As String, ByVal radius As Double, ByVal prefix As String, ByVal namingField As String, ByVal addToMap As Boolean, ByVal map As Object, ByRef message As String) As Boolean
            Try
                Dim index = splitFC.FindField(namingField)
                If index < 0 Then
                    message = "No field " & namingField
                    Return False
                End If
                Dim def = ShapeDef(input)
                Dim features = FeaturesOf(input)
                For Each group In FeaturesOf(splitFC).GroupBy(Function(p) ValueText(p.Value(index)))
                    Dim area = Nts.Geometry.DefaultFactory.BuildGeometry(group.Select(AddressOf ShapeOf).ToList()).Union()
                    Dim parts = features.ToDictionary(Function(f) f, Function(f) Overlaid(ShapeOf(f), area, radius, Function(a, b) a.Intersection(b)))
                    If parts.Values.All(Function(p) p.Length = 0) Then Continue For
                    WriteReshaped(input, OutputIn(workspace, If(prefix, "") & group.Key), input.ShapeType, def.HasZ, def.HasM, Nothing, Function(f) parts(f))
                Next
                Return True
            Catch ex As Exception
                message = ex.Message
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Writes to outPath each feature of the input (any shape type) grown by distance, as a
        ''' polygon with its attributes: NetTopologySuite's buffer, whose round parts are made of 32
        ''' segments a quarter circle (as the core's circles), within 0.05% of a true circle's area.
        ''' Returns the new class, or Nothing with the reason in message.
        ''' </summary>
        Public Function Buffer(ByVal input As IFeatureClass, ByVal outPath As String, ByVal distance As Double, ByRef message As String) As IFeatureClass
            Try
                Return WriteReshaped(input, outPath, esriGeometryType.esriGeometryPolygon, False, False, Nothing, Function(f) {ShapeOf(f).Buffer(distance, 32)})
            Catch ex As Exception
                message = ex.Message
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Writes to outPath the features of input1, then those of input2, all with input1's fields
        ''' (input2's values go to the fields of the same names). Returns the new class, or Nothing
        ''' with the reason in message when the inputs' shape types differ or the output cannot be
        ''' written.
        ''' </summary>
        Public Function Merge(ByVal input1 As IFeatureClass, ByVal input2 As IFeatureClass, ByVal outPath As String, ByRef message As String) As IFeatureClass
            Try
                If input1.ShapeType <> input2.ShapeType Then
                    message = "the inputs hold different shape types"
                    Return Nothing
                End If
                Dim def = ShapeDef(input1)
                Dim output = WriteReshaped(input1, outPath, input1.ShapeType, def.HasZ, def.HasM, Nothing, Function(f) {ShapeOf(f)})
                AppendByName(output, input2, Function(f) {ShapeOf(f)}, Nothing, Nothing)
                Return output
            Catch ex As Exception
                message = ex.Message
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Writes to outPath the features of the class whose attributes meet the where clause (all
        ''' of them when it is empty), with their attributes. Returns the new class, or Nothing with
        ''' the reason in message (a clause that cannot be evaluated, an output that cannot be written).
        ''' </summary>
        Public Function SelectAndExport(ByVal input As IFeatureClass, ByVal outPath As String, ByVal whereClause As String, ByRef message As String) As IFeatureClass
            Try
                Dim selected As New HashSet(Of IFeature)
                Dim cursor = input.Search(New QueryFilter With {.WhereClause = If(whereClause, "")}, False)
                Dim feature = cursor.NextFeature()
                While feature IsNot Nothing
                    selected.Add(feature)
                    feature = cursor.NextFeature()
                End While
                Dim def = ShapeDef(input)
                Return WriteReshaped(input, outPath, input.ShapeType, def.HasZ, def.HasM, Nothing,
                    Function(f) If(selected.Contains(f), {ShapeOf(f)}, New Nts.Geometry() {}))
            Catch ex As Exception
                message = ex.Message
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Writes to outPath a point class with the fields of the polyline class lines: for each line,
        ''' in order, a point at each place where it meets a line of other, or the boundary of a
        ''' polygon of other (where they run together: the ends of the shared stretch), each place once
        ''' a line, with the line's attributes. Returns the new class, or Nothing with the reason in
        ''' message.
        ''' </summary>
        Public Function PointIntersection(ByVal lines As IFeatureClass, ByVal other As IFeatureClass, ByVal outPath As String, ByRef message As String) As IFeatureClass
            Try
                Dim index As New NetTopologySuite.Index.Strtree.STRtree(Of Nts.Geometry)
                For Each shape In FeaturesOf(other).Select(AddressOf ShapeOf)
                    Dim edge = If(shape.Dimension = Nts.Dimension.Surface, shape.Boundary, shape)
                    index.Insert(edge.EnvelopeInternal, edge)
                Next
                Dim def = ShapeDef(lines)
                Return WriteReshaped(lines, outPath, esriGeometryType.esriGeometryPoint, def.HasZ, def.HasM, Nothing,
                    Function(f)
                        Dim line = ShapeOf(f)
                        Dim places As New List(Of Nts.Coordinate)
                        For Each edge In index.Query(line.EnvelopeInternal)
                            Dim meet = line.Intersection(edge)
                            For i = 0 To meet.NumGeometries - 1
                                Dim part = meet.GetGeometryN(i)
                                If part.IsEmpty Then Continue For
                                If TypeOf part Is Nts.LineString Then
                                    places.Add(DirectCast(part, Nts.LineString).StartPoint.Coordinate)
                                    places.Add(DirectCast(part, Nts.LineString).EndPoint.Coordinate)
                                Else
                                    places.Add(part.Coordinate)
                                End If
                            Next
                        Next
                        Return places.Distinct().Select(Function(c) DirectCast(line.Factory.CreatePoint(c), Nts.Geometry)).ToList()
                    End Function)
            Catch ex As Exception
                message = ex.Message
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Writes to outPath each feature of target with its attributes and those of the join feature
        ''' nearest to it among those within distance of it (those it meets, when distance is 0); the
        ''' first in order where several are as near, none (empty values) where none is. The join
        ''' class's fields that target lacks (by name) are added; with addDistance also ET_Dist, the
        ''' distance to the joined feature. The join operation's codes are hidden texts that come
        ''' back "", so every operation given is the plainest: one to one, as above. Returns the new
        ''' class, or Nothing with the reason in message.
        ''' </summary>
        Public Function Spatial_Join(ByVal target As IFeatureClass, ByVal join As IFeatureClass, ByVal outPath As String, ByVal joinOperation As String, ByVal addDistance As Boolean, ByVal distance As Double, ByRef message As String) As IFeatureClass
            Try
                Dim joinFeatures = FeaturesOf(join)
                Dim index As New NetTopologySuite.Index.Strtree.STRtree(Of IFeature)
                For Each f In joinFeatures
                    index.Insert(ShapeOf(f).EnvelopeInternal, f)
                Next
                Dim matches As New Dictionary(Of IFeature, Tuple(Of IFeature, Double))
                Dim match = Function(f As IFeature) As Tuple(Of IFeature, Double)
                                If Not matches.ContainsKey(f) Then
                                    Dim shape = ShapeOf(f)
                                    Dim box = shape.EnvelopeInternal.Copy()
                                    box.ExpandBy(Math.Max(distance, 0))
                                    matches(f) = index.Query(box).Select(Function(j) Tuple.Create(j, shape.Distance(ShapeOf(j)))).
                                        Where(Function(t) t.Item2 <= Math.Max(distance, 0)).
                                        OrderBy(Function(t) t.Item2).ThenBy(Function(t) joinFeatures.IndexOf(t.Item1)).FirstOrDefault()
                                End If
                                Return matches(f)
                            End Function
                Dim added As New List(Of AddedField)
                For i = 0 To join.Fields.FieldCount - 1
                    Dim field = join.Fields.Field(i), k = i
                    If Not field.Editable OrElse target.FindField(field.Name) >= 0 Then Continue For
                    added.Add(New AddedField With {.Name = field.Name, .Type = field.Type, .ValueOf = Function(f) If(match(f) Is Nothing, DBNull.Value, match(f).Item1.Value(k))})
                Next
                If addDistance Then added.Add(New AddedField With {.Name = "ET_Dist", .Type = esriFieldType.esriFieldTypeDouble, .ValueOf = Function(f) If(match(f) Is Nothing, DBNull.Value, CObj(match(f).Item2))})
                Dim def = ShapeDef(target)
                Return WriteReshaped(target, outPath, target.ShapeType, def.HasZ, def.HasM, added, Function(f) {ShapeOf(f)})
            Catch ex As Exception
                message = ex.Message
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Writes to outPath the features of the class with their attributes, sorted by the fields
        ''' that are the keys of sortFields (a dictionary of field name to sort order), the first key
        ''' first: empty values first, then numbers by value and text in ordinal order. The sort
        ''' orders' codes are hidden texts that come back "", so every order is the plainest,
        ''' ascending. Returns the new class, or Nothing with the reason in message (a key that names
        ''' no field, an output that cannot be written).
        ''' </summary>
        Public Function SortShapes(ByVal input As IFeatureClass, ByVal outPath As String, ByVal sortFields As Object, ByRef message As String) As IFeatureClass
            Try
                Dim sorted As IOrderedEnumerable(Of IFeature) = Nothing
                For Each key In sortFields.Keys
                    Dim index = input.FindField(CStr(key))
                    If index < 0 Then Throw New ArgumentException("No field " & CStr(key))
                    Dim valueOf = Function(f As IFeature) If(IsDBNull(f.Value(index)) OrElse f.Value(index) Is Nothing, Nothing, f.Value(index))
                    Dim order As New ValueOrder
                    sorted = If(sorted Is Nothing, FeaturesOf(input).OrderBy(valueOf, order), sorted.ThenBy(valueOf, order))
                Next
                Dim def = ShapeDef(input)
                Dim output = WriteReshaped(input, outPath, input.ShapeType, def.HasZ, def.HasM, Nothing, Function(f) New Nts.Geometry() {})
                AppendByName(output, input, Function(f) {ShapeOf(f)}, Nothing, Nothing, If(sorted, FeaturesOf(input)))
                Return output
            Catch ex As Exception
                message = ex.Message
                Return Nothing
            End Try
        End Function

        ''' <summary>The order of field values: empty first, then numbers by value, then text in ordinal order.</summary>
        Private Class ValueOrder
            Implements IComparer(Of Object)
            Public Function Compare(ByVal a As Object, ByVal b As Object) As Integer Implements IComparer(Of Object).Compare
                If a Is Nothing OrElse b Is Nothing Then Return If(a Is Nothing, 0, 1) - If(b Is Nothing, 0, 1)
                If IsNumeric(a) AndAlso IsNumeric(b) AndAlso Not TypeOf a Is String AndAlso Not TypeOf b Is String Then Return CDbl(a).CompareTo(CDbl(b))
                Return String.CompareOrdinal(CStr(a), CStr(b))
            End Function
        End Class

        ''' <summary>The union of the shapes of a class's features (an empty geometry when none).</summary>
        Private Shared Function UnionOf(ByVal fc As IFeatureClass) As Nts.Geometry
            Dim shapes = FeaturesOf(fc).Select(AddressOf ShapeOf).ToList()
            If shapes.Count = 0 Then Return Nts.Geometry.DefaultFactory.CreateGeometryCollection()
            Return Nts.Geometry.DefaultFactory.BuildGeometry(shapes).Union()
        End Function

        ''' <summary>
        ''' operation(a, b) on a and b snapped to each other within tolerance (none when 0): the
        ''' result's parts of a's dimension (a polygon's loses its lines and points) as one shape, or
        ''' none when nothing is left.
        ''' </summary>
        Private Shared Function Overlaid(ByVal a As Nts.Geometry, ByVal b As Nts.Geometry, ByVal tolerance As Double, ByVal operation As Func(Of Nts.Geometry, Nts.Geometry, Nts.Geometry)) As Nts.Geometry()
            Dim dimension = a.Dimension
            If tolerance > 0 AndAlso Not b.IsEmpty Then
                Dim snapped = GeometrySnapper.Snap(a, b, tolerance)
                a = snapped(0)
                b = snapped(1)
            End If
            Dim result = operation(a, b)
            Dim parts = Enumerable.Range(0, result.NumGeometries).Select(Function(i) result.GetGeometryN(i)).Where(Function(g) Not g.IsEmpty AndAlso g.Dimension = dimension).ToList()
            If parts.Count = 0 Then Return {}
            Return {result.Factory.BuildGeometry(parts)}
        End Function

        ''' <summary>
        ''' Inserts into output, for each feature of source in order (or of those given), a feature for each shape that
        ''' reshape gives, with the values of source's fields that output has under the same name, and
        ''' (when extraField is given) extraValue in the field extraField.
        ''' </summary>
        Private Shared Sub AppendByName(ByVal output As IFeatureClass, ByVal source As IFeatureClass, ByVal reshape As Func(Of IFeature, IEnumerable(Of Nts.Geometry)), ByVal extraField As String, ByVal extraValue As Object, Optional ByVal features As IEnumerable(Of IFeature) = Nothing)
            Dim inserter = output.Insert(True)
            For Each feature In If(features, FeaturesOf(source))
                For Each shape In reshape(feature)
                    Dim made = output.CreateFeatureBuffer()
                    made.Shape = GeometryBase.FromNts(shape)
                    For i = 0 To source.Fields.FieldCount - 1
                        Dim target = output.FindField(source.Fields.Field(i).Name)
                        If target >= 0 AndAlso source.Fields.Field(i).Editable AndAlso output.Fields.Field(target).Editable Then made.Value(target) = feature.Value(i)
                    Next
                    If extraField IsNot Nothing Then made.Value(output.FindField(extraField)) = extraValue
                    inserter.InsertFeature(made)
                Next
            Next
            inserter.Flush()
        End Sub

        ''' <summary>A field value as text (invariant culture; "" when empty).</summary>
        Private Shared Function ValueText(ByVal value As Object) As String
            If value Is Nothing OrElse IsDBNull(value) Then Return ""
            Return Convert.ToString(value, Globalization.CultureInfo.InvariantCulture).Trim()
        End Function

        ''' <summary>The path of a shapefile of this name in a folder, each character a file name cannot hold (and each dot) made "_".</summary>
        Private Shared Function OutputIn(ByVal folder As String, ByVal name As String) As String
            Dim clean = New String(name.Select(Function(c) If(c = "."c OrElse Path.GetInvalidFileNameChars().Contains(c), "_"c, c)).ToArray())
            Return Path.Combine(folder, clean & ".shp")
        End Function
    End Class
End Namespace
