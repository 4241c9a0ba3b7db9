' Stand-in for the host's ESRI.ArcGIS.Geometry.EnvelopeClass: a new envelope, empty until its bounds
' are set (XMin, XMax, YMin, YMax).
Namespace ESRI.ArcGIS.Geometry
    Public Class EnvelopeClass
        Inherits Envelope

        Public Sub New()
            MyBase.New(New NetTopologySuite.Geometries.Envelope())
        End Sub
    End Class
End Namespace
