' Stand-in for the host's ESRI.ArcGIS.Geometry.IPoint: a point's coordinates (Point implements it).
Namespace ESRI.ArcGIS.Geometry
    Public Interface IPoint
        Inherits IGeometry
        Property X() As Double
        Property Y() As Double
    End Interface
End Namespace
