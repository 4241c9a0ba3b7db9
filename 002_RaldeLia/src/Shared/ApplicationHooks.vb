' The names under which the wizards reach the host's application, each reading the one global that
' ETGWCommand.OnCreate sets (RaldeLia.m_application).
Partial Public NotInheritable Class clsGeneral
    ''' <summary>
    ''' Each property below reads the global again on every access, so every name returns the same
    ''' object and sees the new value as soon as the global changes.
    ''' </summary>
    Public Shared ReadOnly Property Application As Object
        Get
            ' Qualified with Global.RaldeLia because this class lies outside the RaldeLia
            ' namespace.
            Return Global.RaldeLia.m_application
        End Get
    End Property
End Class
Partial Public NotInheritable Class AppGlobals
    Public Shared ReadOnly Property ArcApplication As Object
        Get
            Return Global.RaldeLia.m_application
        End Get
    End Property
End Class
Partial Public NotInheritable Class modGlobalWizard
    Public Shared ReadOnly Property g_application As Object
        Get
            Return Global.RaldeLia.m_application
        End Get
    End Property
End Class
Partial Public NotInheritable Class ETGlobals
    Public Shared ReadOnly Property ArcMapApp As Object
        Get
            Return Global.RaldeLia.m_application
        End Get
    End Property
End Class
Namespace RaldeLia
    Partial Public NotInheritable Class modToolsArc
        Public Shared ReadOnly Property arcApp As Object
            Get
                Return Global.RaldeLia.m_application
            End Get
        End Property
    End Class
    Partial Public NotInheritable Class [Module]
        Partial Public NotInheritable Class [Module]
            ''' <summary>
            ''' The inner [Module] lets code written as Module.Module.thisApplication compile; the
            ''' brackets are needed because Module is a VB keyword.
            ''' </summary>
            Public Shared ReadOnly Property thisApplication As Object
                Get
                    Return Global.RaldeLia.m_application
                End Get
            End Property
        End Class
    End Class
    ' PolygonToPolylineWizard reaches the application as Application, the name of a WinForms class.
    Partial Class PolygonToPolylineWizard
        ''' <summary>
        ''' Private and Shared, so only the wizard's own code reaches it, and inside the wizard this
        ''' name takes precedence over any outer type called Application.
        ''' </summary>
        Private Shared ReadOnly Property Application As Object
            Get
                Return Global.RaldeLia.m_application
            End Get
        End Property
    End Class
End Namespace
Namespace VelriVan
    Partial Public NotInheritable Class DataUtil
        ''' <summary>
        ''' Qualified in full because the property is itself named m_application; unqualified, the
        ''' name would refer to this property and call itself without end.
        ''' </summary>
        Public Shared ReadOnly Property m_application As Object
            Get
                Return Global.RaldeLia.m_application
            End Get
        End Property
    End Class
End Namespace
Namespace My
    Friend Module ApplicationHooks
        ''' <summary>
        ''' A member of a module in namespace My, so it can be reached as My.ThisApplication.
        ''' </summary>
        Friend ReadOnly Property ThisApplication As Object
            Get
                Return Global.RaldeLia.m_application
            End Get
        End Property
    End Module
End Namespace
