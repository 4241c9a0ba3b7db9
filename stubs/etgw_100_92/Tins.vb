' Working replacement for the core component etgw_100_92: the TIN and surface family of ETGW_Core,
' computed with NetTopologySuite: TinCharacteristics (TIN triangles, polygons with Z, with their
' height, slope, aspect, hillshade and surface area), TinToPolygonZ (the triangles of a TIN dataset as
' polygons with Z), SurfaceAreaZ (the area of polygons along their Z values), ZFromPoints and
' InterpolateZ (features given Z values from a surface: the TIN of points with Z, or polygons with Z),
' CheckPointsZ (the Z values of points against their neighbours) and HelmertTransform (a layer moved
' by a plane similarity transformation). Each returns the feature class written, or Nothing with the
' reason in its last (ByRef) argument.
Imports System.IO
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports NetTopologySuite.Triangulate
Imports Nts = NetTopologySuite.Geometries

Namespace etgw_100_92
    Partial Public Class ETGW_Core
        Private Const Degree As Double = Math.PI / 180

        ''' <summary>The slope, in degrees from level, of a plane with this upward normal.</summary>
        Private Shared Function FaceSlope(ByVal n As Double()) As Double
            Return Math.Atan2(Math.Sqrt(n(0) ^ 2 + n(1) ^ 2), Math.Abs(n(2))) / Degree
        End Function

        ''' <summary>The compass bearing, in degrees, that a plane with this upward normal faces downhill; -1 when level.</summary>
        Private Shared Function FaceAspect(ByVal n As Double()) As Double
            If n(0) = 0 AndAlso n(1) = 0 Then Return -1.0
            Return ((90 - Math.Atan2(n(1), n(0)) / Degree) Mod 360 + 360) Mod 360
        End Function

        ''' <summary>The brightness, 0 to 255, of a plane with this upward normal lit from the sun at azimuth and altitude (degrees).</summary>
        Private Shared Function FaceHillshade(ByVal n As Double(), ByVal azimuth As Double, ByVal altitude As Double) As Integer
            Dim zenith = (90 - altitude) * Degree
            Dim slope = FaceSlope(n) * Degree
            Return CInt(Math.Round(255 * Math.Max(0, Math.Cos(zenith) * Math.Cos(slope) + Math.Sin(zenith) * Math.Sin(slope) * Math.Cos((azimuth - FaceAspect(n)) * Degree))))
        End Function

        ''' <summary>
        ''' The fields a TIN triangle (a polygon with Z) may be given, those asked for in this order:
        ''' ET_ELEV (the mean Z of its outer ring's corners), ET_SLOPE, ET_ASPECT, ET_HILLSH (lit from
        ''' azimuth and altitude) and ET_AREA3D (its surface area, along its Z values).
        ''' </summary>
        Private Shared Function FaceFields(ByVal elevation As Boolean, ByVal slope As Boolean, ByVal aspect As Boolean, ByVal hillshade As Boolean, ByVal area As Boolean, ByVal azimuth As Double, ByVal altitude As Double) As List(Of AddedField)
            Dim fields As New List(Of AddedField)
            If elevation Then fields.Add(New AddedField With {.Name = "ET_ELEV", .Type = esriFieldType.esriFieldTypeDouble, .ValueOf = Function(f) OuterCorners(f).Average(Function(c) c.Z)})
            If slope Then fields.Add(New AddedField With {.Name = "ET_SLOPE", .Type = esriFieldType.esriFieldTypeDouble, .ValueOf = Function(f) FaceSlope(Normal(f))})
            If aspect Then fields.Add(New AddedField With {.Name = "ET_ASPECT", .Type = esriFieldType.esriFieldTypeDouble, .ValueOf = Function(f) FaceAspect(Normal(f))})
            If hillshade Then fields.Add(New AddedField With {.Name = "ET_HILLSH", .Type = esriFieldType.esriFieldTypeInteger, .ValueOf = Function(f) FaceHillshade(Normal(f), azimuth, altitude)})
            If area Then fields.Add(New AddedField With {.Name = "ET_AREA3D", .Type = esriFieldType.esriFieldTypeDouble, .ValueOf = Function(f) SurfaceArea(ShapeOf(f))})
            Return fields
        End Function

        ''' <summary>The corners of a polygon's first outer ring, its closing vertex not again.</summary>
        Private Shared Function OuterCorners(ByVal feature As IFeature) As IEnumerable(Of Nts.Coordinate)
            Dim ring = DirectCast(ShapeOf(feature).GetGeometryN(0), Nts.Polygon).Shell.Coordinates
            Return ring.Take(ring.Length - 1)
        End Function

        ''' <summary>
        ''' Each polygon with Z values (a TIN triangle) with its attributes and the fields of
        ''' FaceFields asked for (a larger polygon taken as the plane of its outer ring).
        ''' </summary>
        Public Function TinCharacteristics(ByVal input As IFeatureClass, ByVal outPath As String, ByVal elevation As Boolean, ByVal slope As Boolean, ByVal aspect As Boolean, ByVal hillshade As Boolean, ByVal area As Boolean, ByVal azimuth As Double, ByVal altitude As Double, ByRef message As String) As IFeatureClass
            Try
                If input.ShapeType <> esriGeometryType.esriGeometryPolygon OrElse Not ShapeDef(input).HasZ Then Throw New ArgumentException("the input holds no polygons with Z values")
                Return WithValues(input, outPath, False, FaceFields(elevation, slope, aspect, hillshade, area, azimuth, altitude))
            Catch ex As Exception
                message = ex.Message
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' The triangles of a TIN dataset (ITinAdvanced) as polygons with Z values, each with ID (the
        ''' triangle's number) and the fields of FaceFields asked for, in the TIN's spatial reference.
        ''' </summary>
        Public Function TinToPolygonZ(ByVal tin As ITin, ByVal outPath As String, ByVal elevation As Boolean, ByVal slope As Boolean, ByVal aspect As Boolean, ByVal hillshade As Boolean, ByVal area As Boolean, ByVal azimuth As Double, ByVal altitude As Double, ByRef message As String) As IFeatureClass
            Try
                Dim triangles = TryCast(tin, ITinAdvanced)
                If triangles Is Nothing OrElse triangles.TriangleCount = 0 Then Throw New ArgumentException("no TIN triangles given")
                Dim added = FaceFields(elevation, slope, aspect, hillshade, area, azimuth, altitude)
                Dim def As New GeometryDef
                def.GeometryType_2 = esriGeometryType.esriGeometryPolygon
                def.SpatialReference_2 = CType(tin, IGeoDataset).SpatialReference
                def.HasZ_2 = True
                Dim shapeField = ConversionOutput.NewField("Shape", esriFieldType.esriFieldTypeGeometry)
                shapeField.GeometryDef_2 = def
                Dim fields As New Fields
                For Each field In {ConversionOutput.NewField("FID", esriFieldType.esriFieldTypeOID), shapeField, ConversionOutput.NewField("ID", esriFieldType.esriFieldTypeInteger)}.Concat(added.Select(Function(a) ConversionOutput.NewField(a.Name, a.Type)))
                    fields.AddField(field)
                Next
                Dim workspace As IFeatureWorkspace = New ShapefileWorkspaceFactory().OpenFromFile(Path.GetDirectoryName(Path.GetFullPath(outPath)), 0)
                Dim output = workspace.CreateFeatureClass(Path.GetFileName(outPath), fields, Nothing, Nothing, esriFeatureType.esriFTSimple, "Shape", "")
                Dim inserter = output.Insert(True)
                For t = 1 To triangles.TriangleCount
                    Dim triangle = triangles.GetTriangle(t)
                    Dim corners = {0, 1, 2, 0}.Select(Function(k) triangle.Node(k)).Select(Function(n) CType(New Nts.CoordinateZ(n.X, n.Y, n.Z), Nts.Coordinate)).ToArray()
                    Dim made = output.CreateFeatureBuffer()
                    made.Shape = GeometryBase.FromNts(ConvFactory.CreatePolygon(corners))
                    made.Value(output.FindField("ID")) = triangle.Index
                    For Each field In added
                        made.Value(output.FindField(field.Name)) = field.ValueOf(CType(made, IFeature))
                    Next
                    inserter.InsertFeature(made)
                Next
                inserter.Flush()
                Return output
            Catch ex As Exception
                message = ex.Message
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' The area of a polygon along its Z values: the sum of the areas, in space, of the triangles
        ''' it is cut into (a vertex without Z taken at 0); the plain area for a polygon without Z.
        ''' </summary>
        Private Shared Function SurfaceArea(ByVal shape As Nts.Geometry) As Double
            Dim heights As New Dictionary(Of Nts.Coordinate, Double)
            For Each c In shape.Coordinates
                heights(New Nts.Coordinate(c.X, c.Y)) = If(Double.IsNaN(c.Z), 0, c.Z)
            Next
            Dim pieces = NetTopologySuite.Triangulate.Polygon.PolygonTriangulator.Triangulate(shape)
            Dim total = 0.0
            For i = 0 To pieces.NumGeometries - 1
                Dim p = pieces.GetGeometryN(i).Coordinates.Take(3).Select(Function(c) New Double() {c.X, c.Y, If(heights.ContainsKey(New Nts.Coordinate(c.X, c.Y)), heights(New Nts.Coordinate(c.X, c.Y)), 0)}).ToArray()
                Dim u = {p(1)(0) - p(0)(0), p(1)(1) - p(0)(1), p(1)(2) - p(0)(2)}
                Dim v = {p(2)(0) - p(0)(0), p(2)(1) - p(0)(1), p(2)(2) - p(0)(2)}
                total += Math.Sqrt((u(1) * v(2) - u(2) * v(1)) ^ 2 + (u(2) * v(0) - u(0) * v(2)) ^ 2 + (u(0) * v(1) - u(1) * v(0)) ^ 2) / 2
            Next
            Return total
        End Function

        ''' <summary>
        ''' Gives each polygon ET_AREA3D, its area along its Z values (SurfaceArea): written into the
        ''' class itself with sameClass, else into a copy of it at outPath (its attributes and shapes).
        ''' </summary>
        Public Function SurfaceAreaZ(ByVal input As IFeatureClass, ByVal outPath As String, ByVal sameClass As Boolean, ByRef message As String) As IFeatureClass
            Try
                If input.ShapeType <> esriGeometryType.esriGeometryPolygon Then Throw New ArgumentException("the input holds no polygons")
                Return WithValues(input, outPath, sameClass, FaceFields(False, False, False, False, True, 0, 0))
            Catch ex As Exception
                message = ex.Message
                Return Nothing
            End Try
        End Function

        ''' <summary>The class with the fields added: into the class itself with sameClass (AddValues), else into a copy at outPath.</summary>
        Private Shared Function WithValues(ByVal input As IFeatureClass, ByVal outPath As String, ByVal sameClass As Boolean, ByVal added As IEnumerable(Of AddedField)) As IFeatureClass
            If sameClass Then Return AddValues(input, added)
            Return WriteReshaped(input, outPath, input.ShapeType, ShapeDef(input).HasZ, ShapeDef(input).HasM, added, Function(f) {ShapeOf(f)})
        End Function

        ''' <summary>Adds the fields to a class (where missing), fills them for each feature and writes the class back.</summary>
        Private Shared Function AddValues(ByVal fc As IFeatureClass, ByVal added As IEnumerable(Of AddedField)) As IFeatureClass
            Dim values = FeaturesOf(fc).Select(Function(f) added.Select(Function(a) a.ValueOf(f)).ToArray()).ToList()
            For Each a In added.Where(Function(x) fc.FindField(x.Name) < 0)
                fc.AddField(ConversionOutput.NewField(a.Name, a.Type))
            Next
            Dim indexes = added.Select(Function(a) fc.FindField(a.Name)).ToArray()
            Dim features = FeaturesOf(fc)
            For i = 0 To features.Count - 1
                For k = 0 To indexes.Length - 1
                    features(i).Value(indexes(k)) = values(i)(k)
                Next
                features(i).Store()
            Next
            Return fc
        End Function

        ''' <summary>
        ''' The height of a surface of triangles (corners with Z) at a place: on the plane of the
        ''' triangle it lies in; outside every triangle, the Z of the nearest corner.
        ''' </summary>
        Private Shared Function SurfaceHeight(ByVal triangles As List(Of Nts.Coordinate())) As Func(Of Nts.Coordinate, Double)
            If triangles.Count = 0 Then Throw New ArgumentException("the surface holds no triangles")
            Dim index As New NetTopologySuite.Index.Strtree.STRtree(Of Nts.Coordinate())
            For Each t In triangles
                index.Insert(New Nts.Envelope(t), t)
            Next
            Dim corners = triangles.SelectMany(Function(t) t).ToList()
            Return Function(c)
                       For Each t In index.Query(New Nts.Envelope(c))
                           Dim d = (t(1).Y - t(2).Y) * (t(0).X - t(2).X) + (t(2).X - t(1).X) * (t(0).Y - t(2).Y)
                           If d = 0 Then Continue For
                           Dim a = ((t(1).Y - t(2).Y) * (c.X - t(2).X) + (t(2).X - t(1).X) * (c.Y - t(2).Y)) / d
                           Dim b = ((t(2).Y - t(0).Y) * (c.X - t(2).X) + (t(0).X - t(2).X) * (c.Y - t(2).Y)) / d
                           If a >= -0.000000001 AndAlso b >= -0.000000001 AndAlso 1 - a - b >= -0.000000001 Then Return a * t(0).Z + b * t(1).Z + (1 - a - b) * t(2).Z
                       Next
                       Return corners.OrderBy(Function(p) p.Distance(c)).First().Z
                   End Function
        End Function

        ''' <summary>Each feature with its attributes, every vertex given the Z of the surface there (SurfaceHeight).</summary>
        Private Shared Function DrapedOn(ByVal features As IFeatureClass, ByVal outPath As String, ByVal triangles As List(Of Nts.Coordinate()), ByRef message As String) As IFeatureClass
            Try
                Dim height = SurfaceHeight(triangles)
                Return WriteReshaped(features, outPath, features.ShapeType, True, ShapeDef(features).HasM, Nothing,
                    Function(f)
                        Dim sequences = ShapeOf(f).Factory.CoordinateSequenceFactory
                        Dim draped As New NetTopologySuite.Geometries.Utilities.GeometryEditor.CoordinateSequenceOperation(
                            Function(sequence, g) sequences.Create(sequence.ToCoordinateArray().Select(Function(c) CType(New Nts.CoordinateZ(c.X, c.Y, height(c)), Nts.Coordinate)).ToArray()))
                        Return {New NetTopologySuite.Geometries.Utilities.GeometryEditor(ShapeOf(f).Factory).Edit(ShapeOf(f), draped)}
                    End Function)
            Catch ex As Exception
                message = ex.Message
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' The features of a class (lines or polygons) with Z values from the surface of a point class:
        ''' the Delaunay triangles of its points (the first point at a place), each with its own Z.
        ''' </summary>
        Public Function ZFromPoints(ByVal features As IFeatureClass, ByVal points As IFeatureClass, ByVal outPath As String, ByRef message As String) As IFeatureClass
            If points.ShapeType <> esriGeometryType.esriGeometryPoint Then
                message = "the surface layer holds no points"
                Return Nothing
            End If
            Dim heights As New Dictionary(Of Nts.Coordinate, Double)
            For Each c In FeaturesOf(points).Select(Function(f) ShapeOf(f).Coordinate)
                If Not Double.IsNaN(c.Z) AndAlso Not heights.ContainsKey(New Nts.Coordinate(c.X, c.Y)) Then heights(New Nts.Coordinate(c.X, c.Y)) = c.Z
            Next
            Dim builder As New DelaunayTriangulationBuilder
            builder.SetSites(heights.Keys.ToList())
            Dim made = builder.GetTriangles(ConvFactory)
            Dim triangles = Enumerable.Range(0, made.NumGeometries).Select(Function(i) made.GetGeometryN(i).Coordinates.Take(3).Select(Function(c) CType(New Nts.CoordinateZ(c.X, c.Y, heights(New Nts.Coordinate(c.X, c.Y))), Nts.Coordinate)).ToArray()).ToList()
            Return DrapedOn(features, outPath, triangles, message)
        End Function

        ''' <summary>
        ''' The features of a class with Z values from a surface of polygons with Z (TIN triangles; a
        ''' larger polygon taken as the fan of triangles from its first vertex).
        ''' </summary>
        Public Function InterpolateZ(ByVal features As IFeatureClass, ByVal surface As IFeatureClass, ByVal outPath As String, ByRef message As String) As IFeatureClass
            If surface.ShapeType <> esriGeometryType.esriGeometryPolygon OrElse Not ShapeDef(surface).HasZ Then
                message = "the surface layer holds no polygons with Z values"
                Return Nothing
            End If
            Dim triangles As New List(Of Nts.Coordinate())
            For Each shape In FeaturesOf(surface).Select(Function(f) ShapeOf(f))
                For p = 0 To shape.NumGeometries - 1
                    Dim ring = DirectCast(shape.GetGeometryN(p), Nts.Polygon).Shell.Coordinates
                    For k = 1 To ring.Length - 3
                        triangles.Add({ring(0), ring(k), ring(k + 1)})
                    Next
                Next
            Next
            Return DrapedOn(features, outPath, triangles, message)
        End Function

        ''' <summary>
        ''' The Z values of a point class checked against its neighbours: each point gets ET_Z (its Z;
        ''' noData where it has none, or one of noData or more from zero), ET_ZDIFF and ET_ANGLE (the
        ''' greatest height difference and slope, in degrees, to a point with Z within lineTolerance of
        ''' it) and ET_CHECK (1 where it has no Z or that slope is more than angleTolerance degrees, else
        ''' 0): written into the class itself with sameClass, else into a copy at outPath. Fails when no
        ''' point has a Z value.
        ''' </summary>
        Public Function CheckPointsZ(ByVal input As IFeatureClass, ByVal outPath As String, ByVal sameClass As Boolean, ByVal angleTolerance As Double, ByVal lineTolerance As Double, ByVal noData As Double, ByRef message As String) As IFeatureClass
            Try
                If input.ShapeType <> esriGeometryType.esriGeometryPoint Then Throw New ArgumentException("the input holds no points")
                Dim hasZ As Func(Of Nts.Coordinate, Boolean) = Function(c) Not Double.IsNaN(c.Z) AndAlso Math.Abs(c.Z) < noData
                Dim places = FeaturesOf(input).Select(Function(f) ShapeOf(f).Coordinate).Where(hasZ).ToList()
                If places.Count = 0 Then Throw New ArgumentException("no point has a Z value")
                Dim near As Func(Of IFeature, IEnumerable(Of Nts.Coordinate)) =
                    Function(f) places.Where(Function(p) Not (p.Equals2D(ShapeOf(f).Coordinate) AndAlso p.Z = ShapeOf(f).Coordinate.Z) AndAlso p.Distance(ShapeOf(f).Coordinate) <= lineTolerance)
                Dim diff As Func(Of IFeature, Double) = Function(f) If(hasZ(ShapeOf(f).Coordinate), near(f).Select(Function(p) Math.Abs(p.Z - ShapeOf(f).Coordinate.Z)).DefaultIfEmpty(0).Max(), 0)
                Dim angle As Func(Of IFeature, Double) = Function(f) If(hasZ(ShapeOf(f).Coordinate), near(f).Select(Function(p) Math.Atan2(Math.Abs(p.Z - ShapeOf(f).Coordinate.Z), p.Distance(ShapeOf(f).Coordinate)) / Degree).DefaultIfEmpty(0).Max(), 0)
                Dim added = {
                    New AddedField With {.Name = "ET_Z", .Type = esriFieldType.esriFieldTypeDouble, .ValueOf = Function(f) If(hasZ(ShapeOf(f).Coordinate), ShapeOf(f).Coordinate.Z, noData)},
                    New AddedField With {.Name = "ET_ZDIFF", .Type = esriFieldType.esriFieldTypeDouble, .ValueOf = Function(f) diff(f)},
                    New AddedField With {.Name = "ET_ANGLE", .Type = esriFieldType.esriFieldTypeDouble, .ValueOf = Function(f) angle(f)},
                    New AddedField With {.Name = "ET_CHECK", .Type = esriFieldType.esriFieldTypeInteger, .ValueOf = Function(f) If(Not hasZ(ShapeOf(f).Coordinate) OrElse angle(f) > angleTolerance, 1, 0)}}
                Return WithValues(input, outPath, sameClass, added)
            Catch ex As Exception
                message = ex.Message
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' The features of a class, with their attributes, moved by the plane Helmert (similarity)
        ''' transformation: turned by rotation degrees (counterclockwise) about the origin, scaled by
        ''' 1 + scalePpm millionths, then shifted by translationX and translationY. Z and M values stay.
        ''' </summary>
        Public Function HelmertTransform(ByVal input As IFeatureClass, ByVal outPath As String, ByVal translationX As Double, ByVal translationY As Double, ByVal rotation As Double, ByVal scalePpm As Double, ByRef message As String) As IFeatureClass
            Try
                Dim scale = 1 + scalePpm / 1000000.0
                Dim move = NetTopologySuite.Geometries.Utilities.AffineTransformation.RotationInstance(rotation * Degree)
                move.Scale(scale, scale)
                move.Translate(translationX, translationY)
                Dim def = ShapeDef(input)
                Return WriteReshaped(input, outPath, input.ShapeType, def.HasZ, def.HasM, Nothing, Function(f) {move.Transform(ShapeOf(f))})
            Catch ex As Exception
                message = ex.Message
                Return Nothing
            End Try
        End Function
    End Class
End Namespace
