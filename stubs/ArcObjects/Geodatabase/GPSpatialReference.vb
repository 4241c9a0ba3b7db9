' Stand-in for the host's spatial reference value ESRI.ArcGIS.Geoprocessing.IGPSpatialReference,
' GPSpatialReference (GPSpatialReferenceClass) and its data type GPSpatialReferenceType
' (GPSpatialReferenceTypeClass). Its text is a coordinate system's well-known text (as a .prj file
' holds it) or the path of a .prj file or of a shapefile whose .prj gives it.
Imports System.IO
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

Namespace ESRI.ArcGIS.Geoprocessing
    Public Interface IGPSpatialReference
        Inherits IGPValue
        ReadOnly Property SpatialReference() As ISpatialReference
    End Interface

    Public Class GPSpatialReference
        Implements IGPSpatialReference, ESRI.ArcGIS.esriSystem.IClone

        Private m_text As String = ""

        ''' <summary>The coordinate system that the text gives, or Nothing while empty.</summary>
        Public ReadOnly Property SpatialReference() As ISpatialReference Implements IGPSpatialReference.SpatialReference
            Get
                If m_text = "" Then Return Nothing
                Dim wkt = m_text
                If Not wkt.TrimStart().EndsWith("]") Then wkt = File.ReadAllText(Path.ChangeExtension(wkt, ".prj"))
                Return Geometry.SpatialReference.FromWkt(wkt)
            End Get
        End Property

        Public Function GetAsText() As String Implements IGPValue.GetAsText
            Return m_text
        End Function

        Public Function SetAsText(ByVal text As String) As IGPMessage Implements IGPValue.SetAsText
            m_text = If(text, "").Trim()
            Return New GPMessage
        End Function

        Public Function IsEmpty() As Boolean Implements IGPValue.IsEmpty
            Return m_text = ""
        End Function

        Public Function Clone() As ESRI.ArcGIS.esriSystem.IClone Implements ESRI.ArcGIS.esriSystem.IClone.Clone
            Return DirectCast(MemberwiseClone(), GPSpatialReference)
        End Function
    End Class

    Public Class GPSpatialReferenceClass
        Inherits GPSpatialReference
    End Class

    Public Class GPSpatialReferenceType
        Implements IGPDataType
    End Class

    Public Class GPSpatialReferenceTypeClass
        Inherits GPSpatialReferenceType
    End Class
End Namespace
