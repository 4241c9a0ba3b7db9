' Stand-in for the host's ESRI.ArcGIS.Geometry.UnknownCoordinateSystem (UnknownCoordinateSystemClass,
' IUnknownCoordinateSystem):
' the spatial reference of data whose coordinate system is not known; it has no well-known text, so a
' dataset made with it gets no .prj file.
Namespace ESRI.ArcGIS.Geometry
    Public Interface IUnknownCoordinateSystem
    End Interface

    Public Class UnknownCoordinateSystem
        Inherits SpatialReference
        Implements IUnknownCoordinateSystem

        Public Sub New()
            MyBase.New("")
        End Sub
    End Class

    Public Class UnknownCoordinateSystemClass
        Inherits UnknownCoordinateSystem
    End Class
End Namespace
