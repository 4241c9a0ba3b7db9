' Stand-in for the host's ESRI.ArcGIS.Geometry.IArea: the area of a polygon (Polygon implements it).
Namespace ESRI.ArcGIS.Geometry
    Public Interface IArea
        ''' <summary>The planar area in the square of the coordinates' unit; holes are taken off.</summary>
        ReadOnly Property Area() As Double
    End Interface
End Namespace
