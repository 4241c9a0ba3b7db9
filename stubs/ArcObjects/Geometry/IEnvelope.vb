' Stand-in for the host's ESRI.ArcGIS.Geometry.IEnvelope, a rectangle of a map (kept by the extent
' field of the a.VectorGridWizard dialog): its width and height; its bounds, also set one by one; Union widens it to hold another; Project keeps its
' coordinates, as the stand-in has no projection engine (a map's layers share one coordinate system).
Namespace ESRI.ArcGIS.Geometry
    Public Interface IEnvelope
        ReadOnly Property Width() As Double
        ReadOnly Property Height() As Double
        ReadOnly Property IsEmpty() As Boolean
        Property XMin() As Double
        Property YMin() As Double
        Property XMax() As Double
        Property YMax() As Double
        Sub Union(ByVal other As IEnvelope)
        Sub Project(ByVal spatialReference As ISpatialReference)
    End Interface
End Namespace
