' Stand-in for the host's composite domain of a tool parameter: ESRI.ArcGIS.Geoprocessing.
' IGPCompositeDomain and GPCompositeDomainClass (also created as GPCompositeDomain), which keeps the domains it is made of.
Imports ESRI.ArcGIS.Geodatabase

Namespace ESRI.ArcGIS.Geoprocessing
    Public Interface IGPCompositeDomain
        Inherits IGPDomain
        Sub AddDomain(ByVal domain As IGPDomain)
    End Interface

    Public Class GPCompositeDomainClass
        Implements IGPCompositeDomain

        ''' <summary>The domains, in the order they were added.</summary>
        Public ReadOnly Property Domains() As New List(Of IGPDomain)

        Public Sub AddDomain(ByVal domain As IGPDomain) Implements IGPCompositeDomain.AddDomain
            Domains.Add(domain)
        End Sub
    End Class

    Public Class GPCompositeDomain
        Inherits GPCompositeDomainClass
    End Class
End Namespace
