' Stand-in for the host's component categories ESRI.ArcGIS.ADF.CATIDs: each keeps the class keys that
' Register is given, so the host stand-in can find what registered.
Namespace ESRI.ArcGIS.ADF.CATIDs
    Public MustInherit Class ComponentCategory
        Protected Shared Function Keys(ByVal category As String) As List(Of String)
            If Not m_registry.ContainsKey(category) Then m_registry(category) = New List(Of String)
            Return m_registry(category)
        End Function
        ''' <summary>
        ''' Unlike the ADF, whose Register marks the class's registry key with the category, this
        ''' stub keeps the keys only in this process's memory, so registration ends with the
        ''' program.
        ''' </summary>
        Private Shared ReadOnly m_registry As New Dictionary(Of String, List(Of String))

        ''' <summary>The class id in a key such as HKEY_CLASSES_ROOT\CLSID\{guid}.</summary>
        Public Shared Function ClassIdOf(ByVal regKey As String) As Guid
            Return New Guid(regKey.Substring(regKey.LastIndexOf("{"c)).Trim("{"c, "}"c))
        End Function
    End Class

    Public NotInheritable Class MxCommands
        Inherits ComponentCategory
        Public Shared Sub Register(ByVal regKey As String)
            If Not Keys("MxCommands").Contains(regKey) Then Keys("MxCommands").Add(regKey)
        End Sub
        Public Shared Sub Unregister(ByVal regKey As String)
            Keys("MxCommands").Remove(regKey)
        End Sub
        Public Shared ReadOnly Property Registered() As List(Of String)
            Get
                Return Keys("MxCommands")
            End Get
        End Property
    End Class

    Public NotInheritable Class MxCommandBars
        Inherits ComponentCategory
        Public Shared Sub Register(ByVal regKey As String)
            If Not Keys("MxCommandBars").Contains(regKey) Then Keys("MxCommandBars").Add(regKey)
        End Sub
        Public Shared Sub Unregister(ByVal regKey As String)
            Keys("MxCommandBars").Remove(regKey)
        End Sub
        Public Shared ReadOnly Property Registered() As List(Of String)
            Get
                Return Keys("MxCommandBars")
            End Get
        End Property
    End Class

    Public NotInheritable Class GPFunctionFactories
        Inherits ComponentCategory
        Public Shared Sub Register(ByVal regKey As String)
            If Not Keys("GPFunctionFactories").Contains(regKey) Then Keys("GPFunctionFactories").Add(regKey)
        End Sub
        Public Shared Sub Unregister(ByVal regKey As String)
            Keys("GPFunctionFactories").Remove(regKey)
        End Sub
        Public Shared ReadOnly Property Registered() As List(Of String)
            Get
                Return Keys("GPFunctionFactories")
            End Get
        End Property
    End Class
End Namespace
