' Stand-in for the host's ESRI.ArcGIS.Geometry.ICurve: the length and first point of a polyline, or of
' a polygon's boundary (Polyline and Polygon implement it).
Namespace ESRI.ArcGIS.Geometry
    Public Interface ICurve
        ''' <summary>The planar length in the coordinates' unit: of all paths, or all rings of a polygon.</summary>
        ReadOnly Property Length() As Double
        ''' <summary>The first point: of the first path, or of a polygon's first ring.</summary>
        ReadOnly Property FromPoint() As IPoint
    End Interface
End Namespace
