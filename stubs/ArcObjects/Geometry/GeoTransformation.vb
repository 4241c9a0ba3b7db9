' Stand-in for the host's ESRI.ArcGIS.Geometry.IGeoTransformation (a transformation between two
' geographic coordinate systems): the type only, which a structure of VelriVan.WzBox holds.
Namespace ESRI.ArcGIS.Geometry
    Public Interface IGeoTransformation
    End Interface
End Namespace
