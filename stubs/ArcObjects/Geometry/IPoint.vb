' Stand-in for the host's ESRI.ArcGIS.Geometry.IPoint: a point's coordinates (x, y and z) (Point implements it).
Namespace ESRI.ArcGIS.Geometry
    Public Interface IPoint
        Inherits IGeometry
        Property X() As Double
        Property Y() As Double
        Property Z() As Double
        Sub PutCoords(ByVal x As Double, ByVal y As Double)
        ReadOnly Property IsEmpty() As Boolean
    End Interface
End Namespace
