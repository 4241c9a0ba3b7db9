' Stand-in for the host's domain of a field parameter: ESRI.ArcGIS.Geoprocessing.IGPFieldDomain and
' GPFieldDomain (GPFieldDomainClass): the field types that the parameter takes.
Imports ESRI.ArcGIS.Geodatabase

Namespace ESRI.ArcGIS.Geoprocessing
    Public Interface IGPFieldDomain
        Inherits IGPDomain
        Sub AddType(ByVal type As esriFieldType)
    End Interface

    Public Class GPFieldDomain
        Implements IGPFieldDomain

        Friend ReadOnly Types As New List(Of esriFieldType)

        Public Sub AddType(ByVal type As esriFieldType) Implements IGPFieldDomain.AddType
            Types.Add(type)
        End Sub
    End Class

    Public Class GPFieldDomainClass
        Inherits GPFieldDomain
    End Class
End Namespace
