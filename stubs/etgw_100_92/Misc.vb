' Working replacement for the core component etgw_100_92: ETGW_Core's miscellaneous operations that
' the index, calculate, order fields, ungenerate, spider and licence tools call (AddAttributeIndex,
' AddSpatialIndex, Calculate, OrderFields, Ungenerate, SpiderDiagram, SpiderDiagramLink,
' ReleaseLicense), and the polygon coordinates operation of the sibling core cyvovo_100_92
' (CYVOVO_Core, etPolygonCoordinate).
Imports System.IO
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports Nts = NetTopologySuite.Geometries

Namespace etgw_100_92
    Partial Public Class ETGW_Core
        ''' <summary>There is no licence to release here: False.</summary>
        Public Function ReleaseLicense() As Boolean
            Return False
        End Function

        ''' <summary>The shapefile path of a feature class that a shapefile workspace holds.</summary>
        Private Shared Function ShapefileOf(ByVal fc As IFeatureClass) As String
            Dim ds = CType(fc, IDataset)
            Return Path.Combine(ds.Workspace.PathName, Path.ChangeExtension(ds.Name, ".shp"))
        End Function

        ''' <summary>
        ''' Writes an attribute index of a field next to the shapefile ("name.field.atx"): a line
        ''' "value TAB object id" for each feature, sorted by value (descending unless ascending).
        ''' False, with the reason in message, when the field does not exist, or unique is asked and a
        ''' value occurs twice.
        ''' </summary>
        Public Function AddAttributeIndex(ByVal fc As IFeatureClass, ByVal fieldName As String, ByVal unique As Boolean, ByVal ascending As Boolean, ByRef message As String) As Boolean
            Try
                Dim index = fc.FindField(fieldName)
                If index < 0 Then
                    message = "No field " & fieldName
                    Return False
                End If
                Dim rows = FeaturesOrAll(fc).Select(Function(f) New KeyValuePair(Of Object, Integer)(f.Value(index), OidOf(fc, f))).ToList()
                If unique AndAlso rows.Select(Function(r) r.Key).Distinct().Count() < rows.Count Then
                    message = "The values of " & fieldName & " are not unique"
                    Return False
                End If
                Dim sorted = If(ascending, rows.OrderBy(Function(r) r.Key), rows.OrderByDescending(Function(r) r.Key))
                File.WriteAllLines(Path.ChangeExtension(ShapefileOf(fc), "." & fieldName & ".atx"), sorted.Select(Function(r) String.Format(Globalization.CultureInfo.InvariantCulture, "{0}{1}{2}", r.Key, vbTab, r.Value)))
                Return True
            Catch ex As Exception
                message = ex.Message
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Writes the shapefile's spatial index next to it ("name.qix", the quadtree index that the
        ''' open shapefile readers keep; the .sbn layout is not published): the header "SQT", byte
        ''' order 1 (least significant byte first), version 1, three bytes 0, the number of shapes and
        ''' the tree's depth; then each node, the root first: the bytes its sub-nodes take, its box
        ''' (xmin, ymin, xmax, ymax), the number and record numbers (from 0) of the shapes it holds,
        ''' the number of its sub-nodes and they. A node holds the shapes that no quarter of its box
        ''' holds whole. False, with the reason in message, when it cannot be written.
        ''' </summary>
        Public Function AddSpatialIndex(ByVal fc As IFeatureClass, ByRef message As String) As Boolean
            Try
                Dim items = FeaturesOf(fc).Select(Function(f) New KeyValuePair(Of Integer, Nts.Envelope)(OidOf(fc, f), ShapeOf(f).EnvelopeInternal)).ToList()
                Dim depth = 1
                While items.Count > 8 * Math.Pow(4, depth - 1) AndAlso depth < 12
                    depth += 1
                End While
                Dim extent As New Nts.Envelope
                items.ForEach(Sub(i) extent.ExpandToInclude(i.Value))
                Using writer As New BinaryWriter(File.Create(Path.ChangeExtension(ShapefileOf(fc), ".qix")))
                    writer.Write(Text.Encoding.ASCII.GetBytes("SQT"))
                    writer.Write(New Byte() {1, 1, 0, 0, 0})
                    writer.Write(items.Count)
                    writer.Write(depth)
                    writer.Write(QuadNode(extent, items, depth))
                End Using
                Return True
            Catch ex As Exception
                message = ex.Message
                Return False
            End Try
        End Function

        ''' <summary>The bytes of a quadtree node of the box and its sub-nodes (AddSpatialIndex), depth levels deep at most.</summary>
        Private Shared Function QuadNode(ByVal box As Nts.Envelope, ByVal items As List(Of KeyValuePair(Of Integer, Nts.Envelope)), ByVal depth As Integer) As Byte()
            Dim cx = (box.MinX + box.MaxX) / 2, cy = (box.MinY + box.MaxY) / 2
            Dim quarters = If(depth > 1, {New Nts.Envelope(box.MinX, cx, box.MinY, cy), New Nts.Envelope(cx, box.MaxX, box.MinY, cy), New Nts.Envelope(box.MinX, cx, cy, box.MaxY), New Nts.Envelope(cx, box.MaxX, cy, box.MaxY)}, {})
            Dim quarterOf = items.ToDictionary(Function(i) i.Key, Function(i) Array.FindIndex(quarters, Function(q) q.Covers(i.Value)))
            Dim here = items.Where(Function(i) quarterOf(i.Key) < 0).ToList()
            Dim below = Enumerable.Range(0, quarters.Length).Select(Function(k) New With {.K = k, .Items = items.Where(Function(i) quarterOf(i.Key) = k).ToList()}).Where(Function(s) s.Items.Count > 0).Select(Function(s) QuadNode(quarters(s.K), s.Items, depth - 1)).ToList()
            Using bytes As New MemoryStream, writer As New BinaryWriter(bytes)
                writer.Write(below.Sum(Function(b) b.Length))
                For Each v In {box.MinX, box.MinY, box.MaxX, box.MaxY}
                    writer.Write(v)
                Next
                writer.Write(here.Count)
                here.ForEach(Sub(i) writer.Write(i.Key))
                writer.Write(below.Count)
                below.ForEach(Sub(b) writer.Write(b))
                writer.Flush()
                Return bytes.ToArray()
            End Using
        End Function
        ''' <summary>Every feature of a class in order, with or without a shape.</summary>
        Private Shared Function FeaturesOrAll(ByVal fc As IFeatureClass) As List(Of IFeature)
            Dim result As New List(Of IFeature)
            Dim cursor = fc.Search(Nothing, False)
            Dim feature = cursor.NextFeature()
            While feature IsNot Nothing
                result.Add(feature)
                feature = cursor.NextFeature()
            End While
            Return result
        End Function

        ''' <summary>
        ''' Writes a measure of each feature into Double fields of the class itself (added where
        ''' missing), by operation: "XY" the centroid into ETGWx and ETGWy; "Centroid" into ETGWcx and
        ''' ETGWcy; "Vertex" a point's x and y into ETGWxout and ETGWYout; "Angle" into ETGWangle the
        ''' direction (degrees counterclockwise from east, 0 to 180) of the long side of the feature's
        ''' smallest enclosing rectangle. The pairs hold in their "in" field the measure of the whole
        ''' shape (holes taken out of the area, their rings counted in the perimeter) and in their "out"
        ''' field that of the outer boundary alone: "Length" (a polygon's perimeter) into ETGWlength and
        ''' ETGWlenout, "Perimeter" into ETGWperin and ETGWperout, and any other (the empty text among
        ''' them) the area into ETGWarein and ETGWareout; in the coordinates' unit. "LinePoint", "AssA"
        ''' and "NameToCode" are refused: the tool gives none of what they need. False, with the reason
        ''' in message, when refused or the class cannot be written.
        ''' </summary>
        Public Function Calculate(ByVal fc As IFeatureClass, ByVal operation As String, ByRef message As String) As Boolean
            Dim names As String(), values As Func(Of Nts.Geometry, Double())
            Dim outer = Function(g As Nts.Geometry) If(TypeOf g Is Nts.IPolygonal, g.Factory.BuildGeometry(PartsOf(g).Select(Function(p) p.Factory.CreatePolygon(p.Shell))), g)
            Select Case operation
                Case "XY", "Centroid", "Vertex"
                    names = If(operation = "XY", {"ETGWx", "ETGWy"}, If(operation = "Vertex", {"ETGWxout", "ETGWYout"}, {"ETGWcx", "ETGWcy"}))
                    values = Function(g) {g.Centroid.X, g.Centroid.Y}
                Case "Angle"
                    names = {"ETGWangle"}
                    values = Function(g)
                                 Dim r = New NetTopologySuite.Algorithm.MinimumDiameter(g).GetMinimumRectangle().Coordinates
                                 If r.Length < 2 Then Return {0.0}
                                 Dim s = If(r.Length < 3 OrElse r(0).Distance(r(1)) >= r(1).Distance(r(2)), 0, 1)
                                 Return {(Math.Atan2(r(s + 1).Y - r(s).Y, r(s + 1).X - r(s).X) * 180 / Math.PI + 360) Mod 180}
                             End Function
                Case "Length", "Perimeter"
                    names = If(operation = "Length", {"ETGWlength", "ETGWlenout"}, {"ETGWperin", "ETGWperout"})
                    values = Function(g) {g.Length, outer(g).Length}
                Case "LinePoint", "AssA", "NameToCode"
                    message = operation & ": not available, the tool gives none of what it needs"
                    Return False
                Case Else
                    names = {"ETGWarein", "ETGWareout"}
                    values = Function(g) {g.Area, outer(g).Area}
            End Select
            Try
                For Each name In names.Where(Function(n) fc.FindField(n) < 0)
                    Dim field As IFieldEdit = New Field
                    field.Name = name
                    field.Type = esriFieldType.esriFieldTypeDouble
                    fc.AddField(field)
                Next
                For Each feature In FeaturesOf(fc)
                    Dim measured = values(ShapeOf(feature))
                    For i = 0 To names.Length - 1
                        feature.Value(fc.FindField(names(i))) = measured(i)
                    Next
                    feature.Store()
                Next
                Return True
            Catch ex As Exception
                message = ex.Message
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Writes the features to a new shapefile at outPath whose attribute fields come in the order
        ''' of fieldOrder (field names; a dictionary gives its keys), the fields it does not name after
        ''' them in their own order. Nothing, with the reason in message, when a name is no field of the
        ''' class or the output cannot be written.
        ''' </summary>
        Public Function OrderFields(ByVal fc As IFeatureClass, ByVal outPath As String, ByVal fieldOrder As Object, ByRef message As String) As IFeatureClass
            Try
                Dim names = If(TypeOf fieldOrder Is IDictionary, CType(fieldOrder, IDictionary).Keys, CType(fieldOrder, IEnumerable)).Cast(Of Object)().Select(Function(n) CStr(n)).ToList()
                Dim missing = names.FirstOrDefault(Function(n) fc.FindField(n) < 0)
                If missing IsNot Nothing Then
                    message = "No field " & missing
                    Return Nothing
                End If
                Dim order = names.Select(Function(n) fc.FindField(n)).ToList()
                order.AddRange(Enumerable.Range(0, fc.Fields.FieldCount).Where(Function(i) Not order.Contains(i)))
                Dim fields As IFieldsEdit = New Fields
                For Each i In order.Where(Function(k) fc.Fields.Field(k).Editable OrElse fc.Fields.Field(k).Type = esriFieldType.esriFieldTypeGeometry)
                    fields.AddField(DirectCast(DirectCast(fc.Fields.Field(i), ESRI.ArcGIS.esriSystem.IClone).Clone(), IField))
                Next
                Dim workspace As IFeatureWorkspace = New ShapefileWorkspaceFactory().OpenFromFile(Path.GetDirectoryName(Path.GetFullPath(outPath)), 0)
                Dim output = workspace.CreateFeatureClass(Path.GetFileName(outPath), fields, Nothing, Nothing, esriFeatureType.esriFTSimple, fc.ShapeFieldName, "")
                Dim inserter = output.Insert(True)
                For Each feature In FeaturesOrAll(fc)
                    Dim copy = output.CreateFeatureBuffer()
                    copy.Shape = feature.Shape
                    For i = 0 To fc.Fields.FieldCount - 1
                        If fc.Fields.Field(i).Editable Then copy.Value(output.FindField(fc.Fields.Field(i).Name)) = feature.Value(i)
                    Next
                    inserter.InsertFeature(copy)
                Next
                inserter.Flush()
                Return output
            Catch ex As Exception
                message = ex.Message
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Writes the features' shapes to a text file at outPath in the ungenerate (generate) format, as
        ''' mode says: "Centre_Line" each line or ring as "id", its vertices "x, y" and "END";
        ''' "Power_Line" each vertex as a point "id, x, y"; "C&COS" (or any other) a point as "id, x, y",
        ''' a line as in "Centre_Line", a polygon's rings after "id, x, y" of a point inside it. The file
        ''' ends with "END". With selectedOnly, only the features selected in the layers of the running
        ''' application's map that show the class (none selected: none). nativePath is set to the file's
        ''' full path; returns it, or "" when the file cannot be written.
        ''' </summary>
        Public Function Ungenerate(ByVal fc As IFeatureClass, ByVal outPath As String, ByVal selectedOnly As Boolean, ByVal mode As String, ByRef nativePath As String) As String
            Try
                nativePath = Path.GetFullPath(outPath)
                Dim xy = Function(c As Nts.Coordinate) String.Format(Globalization.CultureInfo.InvariantCulture, "{0}, {1}", c.X, c.Y)
                Dim selected As New HashSet(Of Integer)
                Dim app = ESRI.ArcGIS.Framework.AppRef.Running
                If selectedOnly AndAlso app IsNot Nothing Then
                    Dim map = CType(app.Document, ESRI.ArcGIS.ArcMapUI.IMxDocument).FocusMap
                    For Each layer In Enumerable.Range(0, map.LayerCount).Select(Function(i) TryCast(map.Layer(i), ESRI.ArcGIS.Carto.IFeatureLayer)).Where(Function(l) l IsNot Nothing AndAlso l.FeatureClass Is fc)
                        Dim ids = CType(layer, ESRI.ArcGIS.Carto.IFeatureSelection).SelectionSet.IDs
                        Dim id = ids.Next()
                        While id >= 0
                            selected.Add(id)
                            id = ids.Next()
                        End While
                    Next
                End If
                Dim lines As New List(Of String)
                For Each feature In FeaturesOf(fc).Where(Function(f) Not selectedOnly OrElse selected.Contains(OidOf(fc, f)))
                    Dim id = OidOf(fc, feature)
                    Dim shape = ShapeOf(feature)
                    If TypeOf shape Is Nts.IPuntal OrElse mode = "Power_Line" Then
                        lines.AddRange(shape.Coordinates.Distinct().Select(Function(c) id & ", " & xy(c)))
                        Continue For
                    End If
                    Dim rings = If(TypeOf shape Is Nts.IPolygonal, Enumerable.Range(0, shape.NumGeometries).SelectMany(Function(i) RingsOf(DirectCast(shape.GetGeometryN(i), Nts.Polygon))), LinesOf(shape))
                    lines.Add(If(TypeOf shape Is Nts.IPolygonal AndAlso mode <> "Centre_Line", id & ", " & xy(shape.InteriorPoint.Coordinate), CStr(id)))
                    For Each ring In rings
                        lines.AddRange(ring.Coordinates.Select(xy))
                        lines.Add("END")
                    Next
                Next
                lines.Add("END")
                File.WriteAllLines(nativePath, lines)
                Return nativePath
            Catch
                Return ""
            End Try
        End Function

        ''' <summary>A polygon's outer ring and then its holes.</summary>
        Private Shared Function RingsOf(ByVal polygon As Nts.Polygon) As IEnumerable(Of Nts.LineString)
            Return {CType(polygon.Shell, Nts.LineString)}.Concat(polygon.Holes)
        End Function

        ''' <summary>
        ''' A spider diagram: for each point a line to the nearest centre point (of centres), left out
        ''' where that is farther than maxDistance (0: no limit). The lines carry the point's
        ''' attributes and I (the point's id), J (the centre's id) and LENGTH. sr is the input's (the
        ''' output keeps it). Nothing, with the reason in message, when there is no centre or the
        ''' output cannot be written.
        ''' </summary>
        Public Function SpiderDiagram(ByVal points As IFeatureClass, ByVal centres As IFeatureClass, ByVal outPath As String, ByVal maxDistance As Double, ByVal sr As ISpatialReference, ByRef message As String) As IFeatureClass
            Try
                Dim hubs = FeaturesOf(centres)
                If hubs.Count = 0 Then
                    message = "No centre points"
                    Return Nothing
                End If
                Dim nearest = FeaturesOf(points).ToDictionary(Function(p) p, Function(p) hubs.OrderBy(Function(h) ShapeOf(h).Distance(ShapeOf(p))).First())
                Return SpiderLines(points, outPath, nearest, maxDistance, Function(h) OidOf(centres, h), "J")
            Catch ex As Exception
                message = ex.Message
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Spider links: for each survey feature, a line from the guide point whose guideField value
        ''' equals the feature's surveyField value (the nearest when several do) to the feature's
        ''' nearest point, left out where that is farther than searchRadius (0: no limit). With
        ''' searchTable False the ids are not looked at: each feature links to the nearest guide point.
        ''' The lines carry the survey feature's attributes and GUIDE_ID (the guide point's id) and
        ''' LENGTH. With createLinks a line connects to the feature itself (its nearest point), else to
        ''' its centre (a point inside it). Nothing, with the reason in message, for a field that does
        ''' not exist or an output that cannot be written.
        ''' </summary>
        Public Function SpiderDiagramLink(ByVal guides As IFeatureClass, ByVal guideField As String, ByVal survey As IFeatureClass, ByVal surveyField As String, ByVal outPath As String, ByVal createLinks As Boolean, ByVal searchTable As Boolean, ByVal searchRadius As Double, ByRef message As String) As IFeatureClass
            Try
                Dim gi = guides.FindField(guideField), si = survey.FindField(surveyField)
                If searchTable AndAlso (gi < 0 OrElse si < 0) Then
                    message = "No field " & If(gi < 0, guideField, surveyField)
                    Return Nothing
                End If
                Dim guidePoints = FeaturesOf(guides)
                Dim links As New Dictionary(Of IFeature, IFeature)
                For Each feature In FeaturesOf(survey)
                    Dim match = guidePoints.Where(Function(g) Not searchTable OrElse String.Equals(CStr(If(g.Value(gi), "")), CStr(If(feature.Value(si), "")))).OrderBy(Function(g) ShapeOf(g).Distance(ShapeOf(feature))).FirstOrDefault()
                    If match IsNot Nothing Then links.Add(feature, match)
                Next
                Return SpiderLines(survey, outPath, links, searchRadius, Function(g) OidOf(guides, g), "GUIDE_ID", createLinks)
            Catch ex As Exception
                message = ex.Message
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Writes, for each feature of source that links has, a line from the linked feature's point
        ''' to the source feature's nearest point (to a point inside it when not toFeature; no longer
        ''' than maxLength where it is above 0), with the source's attributes, I, the linked id under
        ''' linkName, and LENGTH.
        ''' </summary>
        Private Shared Function SpiderLines(ByVal source As IFeatureClass, ByVal outPath As String, ByVal links As Dictionary(Of IFeature, IFeature), ByVal maxLength As Double, ByVal linkId As Func(Of IFeature, Integer), ByVal linkName As String, Optional ByVal toFeature As Boolean = True) As IFeatureClass
            Dim lineOf = Function(f As IFeature) ConvFactory.CreateLineString(NetTopologySuite.Operation.Distance.DistanceOp.NearestPoints(ShapeOf(links(f)), If(toFeature, ShapeOf(f), ShapeOf(f).InteriorPoint)))
            Dim added = {SourceId(source, "I"),
                         New AddedField With {.Name = linkName, .Type = esriFieldType.esriFieldTypeInteger, .ValueOf = Function(f) linkId(links(f))},
                         New AddedField With {.Name = "LENGTH", .Type = esriFieldType.esriFieldTypeDouble, .ValueOf = Function(f) lineOf(f).Length}}
            Return WriteReshaped(source, outPath, esriGeometryType.esriGeometryPolyline, False, False, added,
                Function(f) If(links.ContainsKey(f) AndAlso (maxLength <= 0 OrElse lineOf(f).Length <= maxLength), {CType(lineOf(f), Nts.Geometry)}, {}))
        End Function
    End Class
End Namespace

Namespace cyvovo_100_92
    ''' <summary>The core class of cyvovo_100_92; its operations are the module's (etPolygonCoordinate).</summary>
    Public Class CYVOVO_Core
    End Class

    Public Module CYVOVOFunctions
        ''' <summary>
        ''' Writes each polygon's point into Double fields of the class itself (added where missing),
        ''' rounded to decimals: its centroid into X_Centroid and Y_Centroid, or, with inside, a point
        ''' sure to lie inside it into X_Inside and Y_Inside. The coordinates are the layer's own, or
        ''' with mapCoordinates those of the running application's map (its coordinate system, through
        ''' ProjNET). kind is a hidden text ("") and asks for nothing more. units is set to the name of
        ''' the coordinates' unit; False when the class cannot be written.
        ''' </summary>
        Public Function etPolygonCoordinate(ByVal fc As IFeatureClass, ByVal inside As Boolean, ByVal kind As String, ByVal mapCoordinates As Boolean, ByVal decimals As Integer, ByRef units As String) As Boolean
            Dim names = If(inside, {"X_Inside", "Y_Inside"}, {"X_Centroid", "Y_Centroid"})
            Dim own = CType(fc, IGeoDataset).SpatialReference
            Dim app = ESRI.ArcGIS.Framework.AppRef.Running
            Dim written = If(If(mapCoordinates AndAlso app IsNot Nothing, CType(app.Document, ESRI.ArcGIS.ArcMapUI.IMxDocument).FocusMap.SpatialReference, Nothing), own)
            Dim direction As Integer
            Dim transform = If(written Is own, Nothing, TryCast(ET_ExportToGE.ET_ArcMapGlobalFunctions.GetTranformation(own, written, direction), ProjNet.CoordinateSystems.Transformations.ICoordinateTransformation))
            units = If(TypeOf written Is IProjectedCoordinateSystem, CType(written, IProjectedCoordinateSystem).CoordinateUnit.Name, If(TypeOf written Is IGeographicCoordinateSystem, CType(written, IGeographicCoordinateSystem).CoordinateUnit.Name, ""))
            Try
                For Each name In names.Where(Function(n) fc.FindField(n) < 0)
                    Dim field As IFieldEdit = New Field
                    field.Name = name
                    field.Type = esriFieldType.esriFieldTypeDouble
                    fc.AddField(field)
                Next
                Dim cursor = fc.Search(Nothing, False)
                Dim feature = cursor.NextFeature()
                While feature IsNot Nothing
                    If feature.Shape IsNot Nothing Then
                        Dim shape = DirectCast(feature.Shape, GeometryBase).Nts
                        Dim point = If(inside, shape.InteriorPoint, shape.Centroid)
                        Dim xy = If(transform Is Nothing, {point.X, point.Y}, transform.MathTransform.Transform({point.X, point.Y}))
                        feature.Value(fc.FindField(names(0))) = Math.Round(xy(0), decimals)
                        feature.Value(fc.FindField(names(1))) = Math.Round(xy(1), decimals)
                        feature.Store()
                    End If
                    feature = cursor.NextFeature()
                End While
                Return True
            Catch
                Return False
            End Try
        End Function
    End Module
End Namespace
