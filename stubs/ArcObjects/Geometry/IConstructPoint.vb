' Stand-in for the host's ESRI.ArcGIS.Geometry.IConstructPoint, with esriSegmentExtension: a point
' built along a curve (Point implements it).
Namespace ESRI.ArcGIS.Geometry
    Public Enum esriSegmentExtension
        esriNoExtension = 0
        esriExtendTangentAtTo = 4
    End Enum

    Public Interface IConstructPoint
        ''' <summary>
        ''' The point at a distance along the curve (a ratio of its length where asRatio). Past its end
        ''' the point lies on the last segment's line where the extension says so, else at the end.
        ''' </summary>
        Sub ConstructAlong(ByVal curve As ICurve, ByVal extension As esriSegmentExtension, ByVal distance As Double, ByVal asRatio As Boolean)
        ''' <summary>As ConstructAlong, then moved perpendicular to the curve: a positive offset to its right.</summary>
        Sub ConstructOffset(ByVal curve As ICurve, ByVal extension As esriSegmentExtension, ByVal distance As Double, ByVal asRatio As Boolean, ByVal offset As Double)
    End Interface
End Namespace
