' Stand-in for the host's domain of a feature layer parameter: ESRI.ArcGIS.Geoprocessing.
' IGPFeatureClassDomain and GPFeatureClassDomain (GPFeatureClassDomainClass): the shape types that
' the parameter takes.
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

Namespace ESRI.ArcGIS.Geoprocessing
    Public Interface IGPFeatureClassDomain
        Inherits IGPDomain
        Sub AddType(ByVal type As esriGeometryType)
    End Interface

    Public Class GPFeatureClassDomain
        Implements IGPFeatureClassDomain

        Friend ReadOnly Types As New List(Of esriGeometryType)

        Public Sub AddType(ByVal type As esriGeometryType) Implements IGPFeatureClassDomain.AddType
            Types.Add(type)
        End Sub
    End Class

    Public Class GPFeatureClassDomainClass
        Inherits GPFeatureClassDomain
    End Class
End Namespace
