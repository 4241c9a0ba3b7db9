' Stand-in for the host's ESRI.ArcGIS.Geometry.ICurve: the length of a polyline, or of a polygon's
' boundary (Polyline and Polygon implement it).
Namespace ESRI.ArcGIS.Geometry
    Public Interface ICurve
        ''' <summary>The planar length in the coordinates' unit: of all paths, or all rings of a polygon.</summary>
        ReadOnly Property Length() As Double
    End Interface
End Namespace
