' Working replacement for the core component etgw_100_92: the grid family of ETGW_Core, each writing a
' new shapefile of a regular grid at the path the caller gives, in the spatial reference it gives:
' PointGridExtents (points over an extent), PointGrid and VectorGridOrigin (a grid of rows and
' columns of cells from an origin), VectorGridExtents (cells that cover an extent). Each feature has
' ET_ID, its number (1, 2, ... row by row from the lower left). Each returns the new feature class, or
' Nothing with the reason in its last (ByRef) argument.
Imports System.IO
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports Nts = NetTopologySuite.Geometries

Namespace etgw_100_92
    Partial Public Class ETGW_Core
        ''' <summary>
        ''' Points over an extent, from its lower left corner, spacingX apart in a row and spacingY
        ''' between rows, as far as the extent reaches. arrangement "Square": spacingX both ways;
        ''' "Triangle": rows spacingX * sqrt(3) / 2 apart, every other row shifted by half a spacing, so
        ''' that each point is spacingX from its neighbours; any other (such as "Rectangle" or ""): as given.
        ''' </summary>
        Public Function PointGridExtents(ByVal outPath As String, ByVal extent As IEnvelope, ByVal spatialReference As ISpatialReference, ByVal arrangement As String, ByVal spacingX As Double, ByVal spacingY As Double, ByRef message As String) As IFeatureClass
            If String.Equals(arrangement, "Square", StringComparison.OrdinalIgnoreCase) Then spacingY = spacingX
            Dim triangle = String.Equals(arrangement, "Triangle", StringComparison.OrdinalIgnoreCase)
            If triangle Then spacingY = spacingX * Math.Sqrt(3) / 2
            Dim points As New List(Of Nts.Geometry)
            If extent IsNot Nothing AndAlso spacingX > 0 AndAlso spacingY > 0 Then
                For row = 0 To CInt(Math.Floor(extent.Height / spacingY + 0.000000001))
                    Dim shift = If(triangle AndAlso row Mod 2 = 1, spacingX / 2, 0)
                    For col = 0 To CInt(Math.Floor((extent.Width - shift) / spacingX + 0.000000001))
                        points.Add(ConvFactory.CreatePoint(New Nts.Coordinate(extent.XMin + shift + col * spacingX, extent.YMin + row * spacingY)))
                    Next
                Next
            End If
            Return WriteGrid(outPath, spatialReference, esriGeometryType.esriGeometryPoint, points, spacingX, spacingY, message)
        End Function

        ''' <summary>
        ''' A grid of rows by columns cells of cellWidth by cellHeight, its lower left corner at the
        ''' origin. featureType "LINE": each cell's outline as a polyline; "POLYGON": each cell as a
        ''' polygon; any other ("POINT", ""): a point at each cell's centre.
        ''' </summary>
        Public Function PointGrid(ByVal outPath As String, ByVal spatialReference As ISpatialReference, ByVal featureType As String, ByVal originX As Double, ByVal originY As Double, ByVal rows As Integer, ByVal columns As Integer, ByVal cellWidth As Double, ByVal cellHeight As Double, ByRef message As String) As IFeatureClass
            Dim kind = GridKind(featureType, esriGeometryType.esriGeometryPoint)
            Return WriteGrid(outPath, spatialReference, kind, GridCells(originX, originY, rows, columns, cellWidth, cellHeight, kind), cellWidth, cellHeight, message)
        End Function

        ''' <summary>
        ''' The same grid as PointGrid: geometryType "POINt" a point at each cell's centre, any other
        ''' ("POLygon", "") each cell as a polygon.
        ''' </summary>
        Public Function VectorGridOrigin(ByVal outPath As String, ByVal spatialReference As ISpatialReference, ByVal geometryType As String, ByVal originX As Double, ByVal originY As Double, ByVal rows As Integer, ByVal columns As Integer, ByVal cellWidth As Double, ByVal cellHeight As Double, ByRef message As String) As IFeatureClass
            Dim kind = GridKind(geometryType, esriGeometryType.esriGeometryPolygon)
            Return WriteGrid(outPath, spatialReference, kind, GridCells(originX, originY, rows, columns, cellWidth, cellHeight, kind), cellWidth, cellHeight, message)
        End Function

        ''' <summary>
        ''' Cells of cellWidth by cellHeight from the extent's lower left corner, as many rows and
        ''' columns as cover it. geometryType "POLYGON": each cell as a polygon; any other ("LINE", ""):
        ''' each cell's outline as a polyline.
        ''' </summary>
        Public Function VectorGridExtents(ByVal outPath As String, ByVal extent As IEnvelope, ByVal spatialReference As ISpatialReference, ByVal geometryType As String, ByVal cellWidth As Double, ByVal cellHeight As Double, ByRef message As String) As IFeatureClass
            Dim kind = GridKind(geometryType, esriGeometryType.esriGeometryPolyline)
            If kind = esriGeometryType.esriGeometryPoint Then kind = esriGeometryType.esriGeometryPolyline
            Dim cells As New List(Of Nts.Geometry)
            If extent IsNot Nothing AndAlso cellWidth > 0 AndAlso cellHeight > 0 Then
                cells = GridCells(extent.XMin, extent.YMin, CInt(Math.Ceiling(extent.Height / cellHeight)), CInt(Math.Ceiling(extent.Width / cellWidth)), cellWidth, cellHeight, kind)
            End If
            Return WriteGrid(outPath, spatialReference, kind, cells, cellWidth, cellHeight, message)
        End Function

        ''' <summary>The shape type a grid's type text names (by its first letters), or the default.</summary>
        Private Shared Function GridKind(ByVal text As String, ByVal fallback As esriGeometryType) As esriGeometryType
            text = If(text, "").ToUpperInvariant()
            If text.StartsWith("POINT") Then Return esriGeometryType.esriGeometryPoint
            If text.StartsWith("LINE") Then Return esriGeometryType.esriGeometryPolyline
            If text.StartsWith("POLYGON") Then Return esriGeometryType.esriGeometryPolygon
            Return fallback
        End Function

        ''' <summary>The cells of a grid, row by row from the lower left, as the shapes of the kind.</summary>
        Private Shared Function GridCells(ByVal x0 As Double, ByVal y0 As Double, ByVal rows As Integer, ByVal columns As Integer, ByVal width As Double, ByVal height As Double, ByVal kind As esriGeometryType) As List(Of Nts.Geometry)
            Dim result As New List(Of Nts.Geometry)
            If width <= 0 OrElse height <= 0 Then Return result
            For row = 0 To rows - 1
                For col = 0 To columns - 1
                    Dim cell = New Nts.Envelope(x0 + col * width, x0 + (col + 1) * width, y0 + row * height, y0 + (row + 1) * height)
                    Dim polygon = DirectCast(ConvFactory.ToGeometry(cell), Nts.Polygon)
                    Select Case kind
                        Case esriGeometryType.esriGeometryPoint : result.Add(ConvFactory.CreatePoint(cell.Centre))
                        Case esriGeometryType.esriGeometryPolyline : result.Add(ConvFactory.CreateLineString(polygon.Shell.Coordinates))
                        Case Else : result.Add(polygon)
                    End Select
                Next
            Next
            Return result
        End Function

        ''' <summary>
        ''' Writes the shapes as a new shapefile of the shape type in the spatial reference, each with
        ''' ET_ID, its number. Fails with the reason in message when a spacing is not above zero or there
        ''' is no shape.
        ''' </summary>
        Private Shared Function WriteGrid(ByVal outPath As String, ByVal spatialReference As ISpatialReference, ByVal shapeType As esriGeometryType, ByVal shapes As List(Of Nts.Geometry), ByVal spacingX As Double, ByVal spacingY As Double, ByRef message As String) As IFeatureClass
            message = Path.GetFileNameWithoutExtension(If(outPath, ""))
            If Not (spacingX > 0 AndAlso spacingY > 0) Then
                message &= ": the cell size and spacing must be more than zero"
                Return Nothing
            End If
            If shapes.Count = 0 Then
                message &= ": no feature to write"
                Return Nothing
            End If
            Try
                Dim fields As New Fields
                fields.AddField(ConversionOutput.NewField("FID", esriFieldType.esriFieldTypeOID))
                Dim def As New GeometryDef
                def.GeometryType_2 = shapeType
                def.SpatialReference_2 = spatialReference
                Dim shapeField = ConversionOutput.NewField("Shape", esriFieldType.esriFieldTypeGeometry)
                shapeField.GeometryDef_2 = def
                fields.AddField(shapeField)
                fields.AddField(ConversionOutput.NewField("ET_ID", esriFieldType.esriFieldTypeInteger))
                Dim workspace As IFeatureWorkspace = New ShapefileWorkspaceFactory().OpenFromFile(Path.GetDirectoryName(Path.GetFullPath(outPath)), 0)
                Dim output = workspace.CreateFeatureClass(Path.GetFileName(outPath), fields, Nothing, Nothing, esriFeatureType.esriFTSimple, "Shape", "")
                Dim inserter = output.Insert(True)
                For i = 0 To shapes.Count - 1
                    Dim made = output.CreateFeatureBuffer()
                    made.Shape = GeometryBase.FromNts(shapes(i))
                    made.Value(output.Fields.FindField("ET_ID")) = i + 1
                    inserter.InsertFeature(made)
                Next
                inserter.Flush()
                Return output
            Catch ex As Exception
                message &= ": " & ex.Message
                Return Nothing
            End Try
        End Function
    End Class
End Namespace
