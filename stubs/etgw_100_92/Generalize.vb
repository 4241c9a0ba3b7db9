' Working replacement for the core component etgw_100_92: the vertex-count family of ETGW_Core:
' DensifyPolylines (vertices added), GeneralizePolylines and GeneralizePolygons (vertices removed,
' Douglas-Peucker with NetTopologySuite), each written as a new shapefile, feature by feature, with the
' input's attributes and its Z and M values.
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports NetTopologySuite.Simplify
Imports Nts = NetTopologySuite.Geometries

Namespace etgw_100_92
    Partial Public Class ETGW_Core
        ''' <summary>
        ''' Writes the lines of a polyline class to outPath with vertices added: a segment longer than
        ''' maxDistance is cut into the fewest equal parts no longer than maxDistance (0: none cut), the
        ''' new vertices' Z and M values interpolated along the segment. maxDeviation bounds how far a
        ''' curved segment's chords may lie from the curve; shapefile lines hold straight segments
        ''' only, on which every added vertex lies, so it adds none. Returns the new class, or Nothing
        ''' with the reason in errorText.
        ''' </summary>
        Public Function DensifyPolylines(ByVal inputFeatureClass As IFeatureClass, ByVal outPath As String, ByVal maxDistance As Double, ByVal maxDeviation As Double, ByRef errorText As String) As IFeatureClass
            Try
                Dim def = ShapeDef(inputFeatureClass)
                Return WriteReshaped(inputFeatureClass, outPath, esriGeometryType.esriGeometryPolyline, def.HasZ, def.HasM, Nothing,
                    Function(f) {LinearOf(ShapeOf(f), LinesOf(ShapeOf(f)).Select(Function(l) Densified(l, maxDistance)))})
            Catch ex As Exception
                errorText = ex.Message
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Writes the lines of a polyline class to outPath generalized with the Douglas-Peucker method:
        ''' the vertices kept are those that lie farther than distance from the line through the kept
        ''' ones (the end points always kept). Each output line has FMEditor_ID, its source feature's
        ''' object id. Returns the new class, or Nothing with the reason in errorText.
        ''' </summary>
        Public Function GeneralizePolylines(ByVal inputFeatureClass As IFeatureClass, ByVal outPath As String, ByVal distance As Double, ByRef errorText As String) As IFeatureClass
            Try
                Dim def = ShapeDef(inputFeatureClass)
                Return WriteReshaped(inputFeatureClass, outPath, esriGeometryType.esriGeometryPolyline, def.HasZ, def.HasM, {SourceId(inputFeatureClass, "FMEditor_ID")},
                    Function(f) {DouglasPeuckerSimplifier.Simplify(ShapeOf(f), distance)})
            Catch ex As Exception
                errorText = ex.Message
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Writes the polygons of a polygon class to outPath generalized with the Douglas-Peucker method
        ''' within distance, each ring kept a ring that neither collapses nor crosses another of its
        ''' polygon (NetTopologySuite's topology preserving simplifier). Returns the new class, or
        ''' Nothing with the reason in errorText.
        ''' </summary>
        Public Function GeneralizePolygons(ByVal inputFeatureClass As IFeatureClass, ByVal outPath As String, ByVal distance As Double, ByRef errorText As String) As IFeatureClass
            Try
                Dim def = ShapeDef(inputFeatureClass)
                Return WriteReshaped(inputFeatureClass, outPath, esriGeometryType.esriGeometryPolygon, def.HasZ, def.HasM, Nothing,
                    Function(f) {TopologyPreservingSimplifier.Simplify(ShapeOf(f), distance)})
            Catch ex As Exception
                errorText = ex.Message
                Return Nothing
            End Try
        End Function

        ''' <summary>A line with each segment longer than maxDistance cut into equal parts no longer than it.</summary>
        Private Shared Function Densified(ByVal line As Nts.LineString, ByVal maxDistance As Double) As Nts.LineString
            If maxDistance <= 0 Then Return line
            Dim points = line.Coordinates
            Dim result As New List(Of Nts.Coordinate)
            For i = 0 To points.Length - 2
                result.Add(points(i))
                Dim parts = CInt(Math.Ceiling(points(i).Distance(points(i + 1)) / maxDistance))
                For k = 1 To parts - 1
                    result.Add(Between(points(i), points(i + 1), k / parts))
                Next
            Next
            result.Add(points(points.Length - 1))
            Return line.Factory.CreateLineString(result.ToArray())
        End Function

        ''' <summary>The point at fraction t from a to b, with its Z and M (where a has them) interpolated.</summary>
        Private Shared Function Between(ByVal a As Nts.Coordinate, ByVal b As Nts.Coordinate, ByVal t As Double) As Nts.Coordinate
            Dim c = a.Copy()
            c.X = a.X + (b.X - a.X) * t
            c.Y = a.Y + (b.Y - a.Y) * t
            If Not Double.IsNaN(a.Z) Then c.Z = a.Z + (b.Z - a.Z) * t
            If Not Double.IsNaN(a.M) Then c.M = a.M + (b.M - a.M) * t
            Return c
        End Function
    End Class
End Namespace
