' Working replacement for the core component etgw_100_92: the conversion family of ETGW_Core, each
' computed with NetTopologySuite from the features of the input class and written as a new shapefile
' at the path the caller gives: PolygonToPolyline, PolylineToPoint2, PolygonToPoint, ExportNodes,
' FeaturesToEnvelopes, FeaturesToConvexPolygons, FeaturesToBoundingCircles, Explode, FillPolygonHoles.
' Each returns the new feature class, or Nothing with the reason in its last (ByRef) argument.
Imports System.IO
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports Nts = NetTopologySuite.Geometries

Namespace etgw_100_92
    Partial Public Class ETGW_Core
        Private Shared ReadOnly ConvFactory As New Nts.GeometryFactory

        ''' <summary>Each polygon as one polyline made of its rings (outer and inner), with its attributes.</summary>
        Public Function PolygonToPolyline(ByVal inputFeatureClass As IFeatureClass, ByVal outPath As String, ByRef message As String) As IFeatureClass
            Return ConversionOutput.Run(inputFeatureClass, outPath, esriGeometryType.esriGeometryPolyline, {esriGeometryType.esriGeometryPolygon}, message,
                Sub(output, feature, shape)
                    Dim rings As New List(Of Nts.LineString)
                    For i = 0 To shape.NumGeometries - 1
                        Dim part = DirectCast(shape.GetGeometryN(i), Nts.Polygon)
                        rings.Add(ConvFactory.CreateLineString(part.Shell.Coordinates))
                        rings.AddRange(part.Holes.Select(Function(h) ConvFactory.CreateLineString(h.Coordinates)))
                    Next
                    output.Add(feature, ConvFactory.CreateMultiLineString(rings.ToArray()))
                End Sub)
        End Function

        ''' <summary>
        ''' Points of polylines, with the attributes of the line they come from. pointType "Nodes": each
        ''' distinct end point of the lines once; "ALL": every vertex; any other ("START_END", or the
        ''' empty text): the start and end of each line part. atVertices adds the inner vertices; atForks
        ''' adds each place not yet given a point where three or more branches meet (a line end counts
        ''' one branch, an inner vertex two). removeDuplicates keeps one point for each place.
        ''' </summary>
        Public Function PolylineToPoint2(ByVal inputFeatureClass As IFeatureClass, ByVal outPath As String, ByVal pointType As String, ByVal removeDuplicates As Boolean, ByVal atForks As Boolean, ByVal atVertices As Boolean, ByRef message As String) As IFeatureClass
            Dim branches As New Dictionary(Of Nts.Coordinate, Integer)
            Dim firstAt As New Dictionary(Of Nts.Coordinate, IFeature)
            Dim points As New List(Of KeyValuePair(Of IFeature, Nts.Coordinate))
            Dim nodes As New HashSet(Of Nts.Coordinate)
            Return ConversionOutput.Run(inputFeatureClass, outPath, esriGeometryType.esriGeometryPoint, {esriGeometryType.esriGeometryPolyline}, message,
                Sub(output, feature, shape)
                    For i = 0 To shape.NumGeometries - 1
                        Dim line = shape.GetGeometryN(i).Coordinates
                        For v = 0 To line.Length - 1
                            Dim isEnd = v = 0 OrElse v = line.Length - 1
                            Dim c As New Nts.Coordinate(line(v).X, line(v).Y)
                            branches(c) = If(branches.ContainsKey(c), branches(c), 0) + If(isEnd, 1, 2)
                            If Not firstAt.ContainsKey(c) Then firstAt(c) = feature
                            Dim take As Boolean
                            Select Case pointType
                                Case "ALL" : take = True
                                Case "Nodes" : take = isEnd AndAlso nodes.Add(c)
                                Case Else : take = isEnd
                            End Select
                            If take OrElse (atVertices AndAlso Not isEnd) Then points.Add(New KeyValuePair(Of IFeature, Nts.Coordinate)(feature, c))
                        Next
                    Next
                End Sub,
                Sub(output)
                    If atForks Then
                        Dim taken As New HashSet(Of Nts.Coordinate)(points.Select(Function(p) p.Value))
                        For Each place In branches.Where(Function(b) b.Value >= 3 AndAlso Not taken.Contains(b.Key)).Select(Function(b) b.Key).ToList()
                            points.Add(New KeyValuePair(Of IFeature, Nts.Coordinate)(firstAt(place), place))
                        Next
                    End If
                    Dim written As New HashSet(Of Nts.Coordinate)
                    For Each p In points
                        If removeDuplicates AndAlso Not written.Add(p.Value) Then Continue For
                        output.Add(p.Key, ConvFactory.CreatePoint(p.Value))
                    Next
                End Sub)
        End Function

        ''' <summary>
        ''' One point for each polygon, with its attributes. pointType "CENTROID": the centroid;
        ''' "ALL": every vertex of its rings; "INSIDE": the centroid where it lies inside the polygon,
        ''' else a point inside; any other (such as "LABEL"): a point inside the polygon (its label
        ''' point). An output that exists is replaced when overwrite is set, else the run fails.
        ''' </summary>
        Public Function PolygonToPoint(ByVal inputFeatureClass As IFeatureClass, ByVal outPath As String, ByVal pointType As String, ByVal overwrite As Boolean, ByRef message As String) As IFeatureClass
            If overwrite Then ConversionOutput.DeleteShapefile(outPath)
            Return ConversionOutput.Run(inputFeatureClass, outPath, esriGeometryType.esriGeometryPoint, {esriGeometryType.esriGeometryPolygon}, message,
                Sub(output, feature, shape)
                    Select Case pointType
                        Case "CENTROID"
                            output.Add(feature, shape.Centroid)
                        Case "ALL"
                            For i = 0 To shape.NumGeometries - 1
                                Dim part = DirectCast(shape.GetGeometryN(i), Nts.Polygon)
                                For Each ring In New Nts.LineString() {part.Shell}.Concat(part.Holes)
                                    For Each c In ring.Coordinates.Take(ring.NumPoints - 1)
                                        output.Add(feature, ConvFactory.CreatePoint(c))
                                    Next
                                Next
                            Next
                        Case "INSIDE"
                            output.Add(feature, If(shape.Contains(shape.Centroid), shape.Centroid, shape.InteriorPoint))
                        Case Else
                            output.Add(feature, shape.InteriorPoint)
                    End Select
                End Sub)
        End Function

        ''' <summary>
        ''' The nodes of a polyline class (the places where line parts end) of the kinds asked for: dead
        ''' ends (one line end), line nodes (two) and cross nodes (three or more). Each node's point has
        ''' INNODE (the number of line ends there), COD (1 dead end, 2 line node, 3 cross node), XPOS and
        ''' YPOS; with idField naming a field of the lines, also that field, holding the value of the first
        ''' line that ends there.
        ''' </summary>
        Public Function ExportNodes(ByVal inputFeatureClass As IFeatureClass, ByVal outPath As String, ByVal lineNodes As Boolean, ByVal crossNodes As Boolean, ByVal deadEnds As Boolean, ByVal idField As String, ByRef message As String) As IFeatureClass
            Dim ends As New Dictionary(Of Nts.Coordinate, Integer)
            Dim firstAt As New Dictionary(Of Nts.Coordinate, IFeature)
            Dim idIndex = If(inputFeatureClass Is Nothing OrElse String.IsNullOrEmpty(idField), -1, inputFeatureClass.Fields.FindField(idField))
            Dim extra As New List(Of IField) From {
                ConversionOutput.NewField("INNODE", esriFieldType.esriFieldTypeInteger), ConversionOutput.NewField("COD", esriFieldType.esriFieldTypeInteger),
                ConversionOutput.NewField("XPOS", esriFieldType.esriFieldTypeDouble), ConversionOutput.NewField("YPOS", esriFieldType.esriFieldTypeDouble)}
            If idIndex >= 0 Then extra.Add(inputFeatureClass.Fields.Field(idIndex))
            Return ConversionOutput.Run(inputFeatureClass, outPath, esriGeometryType.esriGeometryPoint, {esriGeometryType.esriGeometryPolyline}, message,
                Sub(output, feature, shape)
                    For i = 0 To shape.NumGeometries - 1
                        Dim line = DirectCast(shape.GetGeometryN(i), Nts.LineString)
                        For Each c In {New Nts.Coordinate(line.StartPoint.X, line.StartPoint.Y), New Nts.Coordinate(line.EndPoint.X, line.EndPoint.Y)}
                            ends(c) = If(ends.ContainsKey(c), ends(c), 0) + 1
                            If Not firstAt.ContainsKey(c) Then firstAt(c) = feature
                        Next
                    Next
                End Sub,
                Sub(output)
                    For Each node In ends
                        Dim code = Math.Min(node.Value, 3)
                        Dim wanted = If(code = 1, deadEnds, If(code = 2, lineNodes, crossNodes))
                        If Not wanted Then Continue For
                        Dim values As New List(Of Object) From {node.Value, code, node.Key.X, node.Key.Y}
                        If idIndex >= 0 Then values.Add(firstAt(node.Key).Value(idIndex))
                        output.Add(Nothing, ConvFactory.CreatePoint(node.Key), values.ToArray())
                    Next
                End Sub, extra.ToArray(), False)
        End Function

        ''' <summary>Each feature as the rectangle of its extent, with its attributes; features whose extent spans no area are left out.</summary>
        Public Function FeaturesToEnvelopes(ByVal inputFeatureClass As IFeatureClass, ByVal outPath As String, ByRef message As String) As IFeatureClass
            Return ConversionOutput.Run(inputFeatureClass, outPath, esriGeometryType.esriGeometryPolygon, Nothing, message,
                Sub(output, feature, shape) output.AddArea(feature, ConvFactory.ToGeometry(shape.EnvelopeInternal)))
        End Function

        ''' <summary>Each feature as its convex hull, with its attributes; features whose hull spans no area are left out.</summary>
        Public Function FeaturesToConvexPolygons(ByVal inputFeatureClass As IFeatureClass, ByVal outPath As String, ByRef message As String) As IFeatureClass
            Return ConversionOutput.Run(inputFeatureClass, outPath, esriGeometryType.esriGeometryPolygon, Nothing, message,
                Sub(output, feature, shape) output.AddArea(feature, shape.ConvexHull()))
        End Function

        ''' <summary>Each feature as its smallest enclosing circle (a polygon), with its attributes; features of a single place are left out.</summary>
        Public Function FeaturesToBoundingCircles(ByVal inputFeatureClass As IFeatureClass, ByVal outPath As String, ByRef message As String) As IFeatureClass
            Return ConversionOutput.Run(inputFeatureClass, outPath, esriGeometryType.esriGeometryPolygon, Nothing, message,
                Sub(output, feature, shape)
                    Dim circle As New NetTopologySuite.Algorithm.MinimumBoundingCircle(shape)
                    If circle.GetRadius() > 0 Then output.AddArea(feature, ConvFactory.CreatePoint(circle.GetCentre()).Buffer(circle.GetRadius(), 32))
                End Sub)
        End Function

        ''' <summary>Each part of each feature as a feature of its own, with the feature's attributes and shape type.</summary>
        Public Function Explode(ByVal inputFeatureClass As IFeatureClass, ByVal outPath As String, ByRef message As String) As IFeatureClass
            Return ConversionOutput.Run(inputFeatureClass, outPath, If(inputFeatureClass Is Nothing, esriGeometryType.esriGeometryNull, inputFeatureClass.ShapeType), Nothing, message,
                Sub(output, feature, shape)
                    For i = 0 To shape.NumGeometries - 1
                        Dim part = shape.GetGeometryN(i)
                        If TypeOf shape Is Nts.MultiPoint Then part = ConvFactory.CreateMultiPoint({DirectCast(part, Nts.Point)})
                        output.Add(feature, part)
                    Next
                End Sub)
        End Function

        ''' <summary>
        ''' Each polygon with its holes of at most maxArea filled (every hole when maxArea is 0), with
        ''' its attributes and ET_Exp, the number of holes it had filled.
        ''' </summary>
        Public Function FillPolygonHoles(ByVal inputFeatureClass As IFeatureClass, ByVal outPath As String, ByVal maxArea As Double, ByRef message As String) As IFeatureClass
            Return ConversionOutput.Run(inputFeatureClass, outPath, esriGeometryType.esriGeometryPolygon, {esriGeometryType.esriGeometryPolygon}, message,
                Sub(output, feature, shape)
                    Dim filled = 0
                    Dim parts As New List(Of Nts.Polygon)
                    For i = 0 To shape.NumGeometries - 1
                        Dim part = DirectCast(shape.GetGeometryN(i), Nts.Polygon)
                        Dim kept = part.Holes.Where(Function(h) maxArea > 0 AndAlso ConvFactory.CreatePolygon(h).Area > maxArea).ToArray()
                        filled += part.NumInteriorRings - kept.Length
                        parts.Add(ConvFactory.CreatePolygon(part.Shell, kept))
                    Next
                    output.Add(feature, ConvFactory.CreateMultiPolygon(parts.ToArray()), filled)
                End Sub, Nothing, {ConversionOutput.NewField("ET_Exp", esriFieldType.esriFieldTypeInteger)})
        End Function
    End Class

    ''' <summary>
    ''' The output of a conversion: a new shapefile with the input's fields (its shape field of the
    ''' output's shape type) followed by the extra fields, and the features added to it.
    ''' </summary>
    Friend NotInheritable Class ConversionOutput
        Private ReadOnly m_class As IFeatureClass
        Private ReadOnly m_inputFieldCount As Integer
        Private ReadOnly m_extraIndexes As New List(Of Integer)

        Private Sub New(ByVal output As IFeatureClass, ByVal inputFieldCount As Integer, ByVal extra As IField())
            m_class = output
            m_inputFieldCount = inputFieldCount
            For Each f In extra
                m_extraIndexes.Add(output.Fields.FindField(f.Name))
            Next
        End Sub

        ''' <summary>
        ''' Creates the output, calls perFeature for every feature that has a shape (with its shape),
        ''' then finish. Returns the output, or Nothing with the reason in message (and no output left
        ''' behind) when there is no input, its shape type is none of inputTypes (if given), the output
        ''' cannot be written or gets no feature. hasZ, hasM: the output's shapes carry Z, M values.
        ''' </summary>
        Public Shared Function Run(ByVal input As IFeatureClass, ByVal outPath As String, ByVal shapeType As esriGeometryType, ByVal inputTypes As esriGeometryType(), ByRef message As String,
                                   ByVal perFeature As Action(Of ConversionOutput, IFeature, Nts.Geometry), Optional ByVal finish As Action(Of ConversionOutput) = Nothing,
                                   Optional ByVal extra As IField() = Nothing, Optional ByVal withInputFields As Boolean = True, Optional ByVal hasZ As Boolean = False, Optional ByVal hasM As Boolean = False) As IFeatureClass
            message = Path.GetFileNameWithoutExtension(If(outPath, ""))
            If input Is Nothing Then
                message &= ": no input feature class"
                Return Nothing
            End If
            If inputTypes IsNot Nothing AndAlso Not inputTypes.Contains(input.ShapeType) Then
                message &= ": the input holds no " & String.Join(" or ", inputTypes.Select(Function(t) t.ToString().Replace("esriGeometry", "").ToLowerInvariant() & "s"))
                Return Nothing
            End If
            Dim created = False
            Try
                extra = If(extra, New IField() {})
                Dim fields As New Fields
                Dim inputFieldCount = 0
                For i = 0 To input.Fields.FieldCount - 1
                    Dim field = input.Fields.Field(i)
                    If field.Type = esriFieldType.esriFieldTypeGeometry Then
                        Dim def As New GeometryDef
                        def.GeometryType_2 = shapeType
                        def.SpatialReference_2 = CType(input, IGeoDataset).SpatialReference
                        def.HasZ_2 = hasZ
                        def.HasM_2 = hasM
                        Dim shapeField = NewField(field.Name, esriFieldType.esriFieldTypeGeometry)
                        shapeField.GeometryDef_2 = def
                        field = shapeField
                    ElseIf Not withInputFields AndAlso field.Type <> esriFieldType.esriFieldTypeOID Then
                        Continue For
                    End If
                    fields.AddField(field)
                    inputFieldCount += 1
                Next
                For Each field In extra
                    If fields.FindField(field.Name) < 0 Then fields.AddField(field)
                Next
                Dim workspace As IFeatureWorkspace = New ShapefileWorkspaceFactory().OpenFromFile(Path.GetDirectoryName(Path.GetFullPath(outPath)), 0)
                Dim output As New ConversionOutput(workspace.CreateFeatureClass(Path.GetFileName(outPath), fields, Nothing, Nothing, esriFeatureType.esriFTSimple, "Shape", ""), If(withInputFields, inputFieldCount, 0), extra)
                created = True
                Dim cursor = input.Search(Nothing, False)
                Dim feature = cursor.NextFeature()
                While feature IsNot Nothing
                    If feature.Shape IsNot Nothing Then perFeature(output, feature, DirectCast(feature.Shape, GeometryBase).Nts)
                    feature = cursor.NextFeature()
                End While
                If finish IsNot Nothing Then finish(output)
                If output.Count > 0 Then Return output.m_class
                message &= ": no feature to write"
            Catch ex As Exception
                message &= ": " & ex.Message
            End Try
            ' A failed run leaves no output of its own behind.
            If created Then DeleteShapefile(outPath)
            Return Nothing
        End Function

        ''' <summary>The number of features written.</summary>
        Public Property Count() As Integer

        ''' <summary>Writes a feature of the shape with the attributes of source (if any) and the values of the extra fields.</summary>
        Public Sub Add(ByVal source As IFeature, ByVal shape As Nts.Geometry, ParamArray ByVal extraValues As Object())
            Dim feature = m_class.CreateFeature()
            feature.Shape = GeometryBase.FromNts(shape)
            If source IsNot Nothing Then
                For i = 0 To m_inputFieldCount - 1
                    Dim type = m_class.Fields.Field(i).Type
                    If type <> esriFieldType.esriFieldTypeOID AndAlso type <> esriFieldType.esriFieldTypeGeometry Then feature.Value(i) = source.Value(i)
                Next
            End If
            For k = 0 To extraValues.Length - 1
                feature.Value(m_extraIndexes(k)) = extraValues(k)
            Next
            feature.Store()
            Count += 1
        End Sub

        ''' <summary>Writes a polygon shape (with the attributes of source); a shape that spans no area is left out.</summary>
        Public Sub AddArea(ByVal source As IFeature, ByVal shape As Nts.Geometry)
            If TypeOf shape Is Nts.Polygon AndAlso shape.Area > 0 Then Add(source, shape)
        End Sub

        Public Shared Function NewField(ByVal name As String, ByVal type As esriFieldType) As Field
            Dim field As New Field
            field.Name_2 = name
            field.Type_2 = type
            Return field
        End Function

        ''' <summary>Deletes the files of the shapefile at a path (the .shp and its side files), if any.</summary>
        Public Shared Sub DeleteShapefile(ByVal outPath As String)
            Dim folder = Path.GetDirectoryName(Path.GetFullPath(outPath))
            Dim baseName = Path.GetFileNameWithoutExtension(outPath)
            If Not Directory.Exists(folder) Then Return
            For Each f In Directory.GetFiles(folder, baseName & ".*")
                If String.Equals(Path.GetFileNameWithoutExtension(f), baseName, StringComparison.OrdinalIgnoreCase) Then File.Delete(f)
            Next
        End Sub
    End Class
End Namespace
