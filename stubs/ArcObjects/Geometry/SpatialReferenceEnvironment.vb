' Stand-in for the host's ESRI.ArcGIS.Geometry.SpatialReferenceEnvironment
' (SpatialReferenceEnvironmentClass), ISpatialReferenceFactory and esriSRGeoCSType: makes a coordinate system from its EPSG code. It knows the one
' the callers ask for, 4326 (WGS 1984, geographic).
Namespace ESRI.ArcGIS.Geometry
    Public Interface ISpatialReferenceFactory
        Function CreateGeographicCoordinateSystem(ByVal code As Integer) As IGeographicCoordinateSystem
    End Interface

    ''' <summary>The geographic coordinate systems by their codes.</summary>
    Public Enum esriSRGeoCSType
        esriSRGeoCS_WGS1984 = 4326
    End Enum

    Public Class SpatialReferenceEnvironment
        Implements ISpatialReferenceFactory
        Private Const Wgs84 As String = "GEOGCS[""GCS_WGS_1984"",DATUM[""D_WGS_1984"",SPHEROID[""WGS_1984"",6378137.0,298.257223563]],PRIMEM[""Greenwich"",0.0],UNIT[""Degree"",0.0174532925199433]]"

        Public Function CreateGeographicCoordinateSystem(ByVal code As Integer) As IGeographicCoordinateSystem Implements ISpatialReferenceFactory.CreateGeographicCoordinateSystem
            If code <> esriSRGeoCSType.esriSRGeoCS_WGS1984 Then Throw New ArgumentException("Unknown geographic coordinate system " & code)
            Return CType(SpatialReference.FromWkt(Wgs84), IGeographicCoordinateSystem)
        End Function
    End Class

    Public Class SpatialReferenceEnvironmentClass
        Inherits SpatialReferenceEnvironment
    End Class
End Namespace
