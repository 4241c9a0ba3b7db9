' Stand-in for the host's coded value domain of a tool parameter: ESRI.ArcGIS.Geodatabase.
' IGPCodedValueDomain and the class ESRI.ArcGIS.Geoprocessing.GPCodedValueDomain
' (GPCodedValueDomainClass): the codes, each a name and the value's text, that the parameter takes.
Imports ESRI.ArcGIS.Geodatabase

Namespace ESRI.ArcGIS.Geodatabase
    Public Interface IGPCodedValueDomain
        Inherits IGPDomain
        Sub AddStringCode(ByVal value As String, ByVal name As String)
    End Interface
End Namespace

Namespace ESRI.ArcGIS.Geoprocessing
    Public Class GPCodedValueDomain
        Implements IGPCodedValueDomain

        Private ReadOnly m_values As New List(Of String)

        Public Sub AddStringCode(ByVal value As String, ByVal name As String) Implements IGPCodedValueDomain.AddStringCode
            m_values.Add(If(value, ""))
        End Sub

        ''' <summary>Whether a value's text is one of the codes' values.</summary>
        Public Function Contains(ByVal value As IGPValue) As Boolean
            Return m_values.Contains(value.GetAsText())
        End Function
    End Class

    Public Class GPCodedValueDomainClass
        Inherits GPCodedValueDomain
    End Class
End Namespace
