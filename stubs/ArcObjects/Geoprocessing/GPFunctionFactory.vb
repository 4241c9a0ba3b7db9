' Stand-in for the host's geoprocessing factory interfaces, ESRI.ArcGIS.Geoprocessing.IGPFunctionFactory,
' IEnumGPName (with its class EnumGPNameClass, which keeps the names added to it in order) and
' IEnumGPEnvironment: the host lists a factory's tools through them and creates each by name.
Imports ESRI.ArcGIS.esriSystem

Namespace ESRI.ArcGIS.Geoprocessing
    Public Interface IEnumGPName
        Sub Reset()
        Function [Next]() As IGPName
    End Interface

    Public Interface IEnumGPEnvironment
    End Interface

    Public Interface IGPFunctionFactory
        ReadOnly Property [Alias]() As String
        ReadOnly Property CLSID() As UID
        ReadOnly Property Name() As String
        Function GetFunction(ByVal name As String) As IGPFunction
        Function GetFunctionName(ByVal name As String) As IGPName
        Function GetFunctionNames() As IEnumGPName
        Function GetFunctionEnvironments() As IEnumGPEnvironment
    End Interface

    Public Class EnumGPNameClass
        Inherits Array
        Implements IEnumGPName

        Private m_next As Integer

        Public Sub Reset() Implements IEnumGPName.Reset
            m_next = 0
        End Sub

        ''' <summary>The next name in the order they were added; Nothing after the last.</summary>
        Public Function [Next]() As IGPName Implements IEnumGPName.Next
            If m_next >= Count Then Return Nothing
            m_next += 1
            Return CType(Element(m_next - 1), IGPName)
        End Function
    End Class
End Namespace
