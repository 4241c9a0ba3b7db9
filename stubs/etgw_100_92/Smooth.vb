' Working replacement for the core component etgw_100_92: the smoothing family of ETGW_Core:
' SmoothPolylines3, each line replaced by the clamped uniform B-spline curve whose control points are
' its vertices (a line of no more vertices than the degree plus one: its Bezier curve), written as a
' new polyline shapefile with the input's attributes.
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports NetTopologySuite.Simplify
Imports Nts = NetTopologySuite.Geometries

Namespace etgw_100_92
    Partial Public Class ETGW_Core
        ''' <summary>
        ''' Writes the lines of a polyline class to outPath smoothed. Each line (first densified to
        ''' densifyDistance and generalized within generalizeDistance, where these are above 0) becomes
        ''' the curve of the given degree whose control points are its vertices: the clamped B-spline
        ''' with uniform knots, which begins and ends at the line's ends; its degree is at most the
        ''' number of vertices less one, and a line with that few vertices gets its Bezier curve. The
        ''' curve is written as pointsPerSpan vertices along each knot span (twice as many with
        ''' morePoints), and its end. When idField is a name, an integer field of that name holds each
        ''' line's source object id. Returns the new class, or Nothing with the reason in errorText.
        ''' </summary>
        Public Function SmoothPolylines3(ByVal inputFeatureClass As IFeatureClass, ByVal outPath As String, ByVal idField As String, ByVal degree As Short, ByVal pointsPerSpan As Short, ByVal morePoints As Boolean, ByVal densifyDistance As Double, ByVal generalizeDistance As Double, ByRef errorText As String) As IFeatureClass
            Try
                Dim def = ShapeDef(inputFeatureClass)
                Dim perSpan = If(morePoints, 2 * pointsPerSpan, CInt(pointsPerSpan))
                Return WriteReshaped(inputFeatureClass, outPath, esriGeometryType.esriGeometryPolyline, def.HasZ, def.HasM, If(String.IsNullOrEmpty(idField), Nothing, {SourceId(inputFeatureClass, idField)}),
                    Function(f)
                        Dim shape = ShapeOf(f)
                        If densifyDistance > 0 Then shape = LinearOf(shape, LinesOf(shape).Select(Function(l) Densified(l, densifyDistance)))
                        If generalizeDistance > 0 Then shape = DouglasPeuckerSimplifier.Simplify(shape, generalizeDistance)
                        Return {LinearOf(shape, LinesOf(shape).Select(Function(l) l.Factory.CreateLineString(Spline(l.Coordinates, degree, perSpan))))}
                    End Function)
            Catch ex As Exception
                errorText = ex.Message
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' The points of the clamped uniform B-spline of the degree (at most the points' count less
        ''' one) with these control points: perSpan points along each knot span, then the last point.
        ''' </summary>
        Private Shared Function Spline(ByVal points As Nts.Coordinate(), ByVal degree As Integer, ByVal perSpan As Integer) As Nts.Coordinate()
            Dim n = points.Length
            Dim p = Math.Min(degree, n - 1)
            If p < 1 OrElse perSpan < 1 Then Return points
            Dim spans = n - p
            ' The knots: p + 1 at 0, one at each whole number up to spans, p + 1 at spans.
            Dim knots = Enumerable.Range(0, n + p + 1).Select(Function(i) CDbl(Math.Min(Math.Max(i - p, 0), spans))).ToArray()
            Dim result As New List(Of Nts.Coordinate)
            For s = 0 To spans - 1
                For k = 0 To perSpan - 1
                    result.Add(DeBoor(points, knots, p, s + p, s + k / perSpan))
                Next
            Next
            result.Add(points(n - 1).Copy())
            Return result.ToArray()
        End Function

        ''' <summary>The curve's point at u in the knot span j (de Boor's algorithm), Z and M along.</summary>
        Private Shared Function DeBoor(ByVal points As Nts.Coordinate(), ByVal knots As Double(), ByVal p As Integer, ByVal j As Integer, ByVal u As Double) As Nts.Coordinate
            Dim d = Enumerable.Range(0, p + 1).Select(Function(i) points(j - p + i)).ToArray()
            For r = 1 To p
                For i = p To r Step -1
                    Dim alpha = (u - knots(j - p + i)) / (knots(i + 1 + j - r) - knots(j - p + i))
                    d(i) = Between(d(i - 1), d(i), alpha)
                Next
            Next
            Return d(p)
        End Function
    End Class
End Namespace
