' Stand-in for the host's ESRI.ArcGIS.Geometry.ISpatialReference and its coordinate system classes:
' a spatial reference keeps the coordinate system text of a shapefile's .prj file.
Namespace ESRI.ArcGIS.Geometry
    Public Interface ISpatialReference
    End Interface

    Public Class SpatialReference
        Implements ISpatialReference

        Public Sub New(ByVal wkt As String)
            Me.Wkt = wkt
        End Sub

        ''' <summary>The coordinate system as well-known text, as a .prj file holds it.</summary>
        Public ReadOnly Property Wkt() As String
    End Class
End Namespace
