' More names under which the wizards reach the host's application, each reading the one global that
' ETGWCommand.OnCreate sets (RaldeLia.m_application).
Namespace RaldeLia
    Public Module ApplicationNames
        Public ReadOnly Property AplicacionGeodatabaseEntrada As Object
            Get
                Return m_application
            End Get
        End Property
        Public ReadOnly Property gApplication As Object
            Get
                Return m_application
            End Get
        End Property
        Public ReadOnly Property rapp As Object
            Get
                Return m_application
            End Get
        End Property
        Public ReadOnly Property Wg3dGpApp As Object
            Get
                Return m_application
            End Get
        End Property
        Public ReadOnly Property g_App As Object
            Get
                Return m_application
            End Get
        End Property
    End Module

    Partial Public NotInheritable Class Tools
        Partial Public NotInheritable Class DataSources
            Public Shared ReadOnly Property ArcApplication As Object
                Get
                    Return m_application
                End Get
            End Property
        End Class
    End Class

    Partial Class BuildTINWizard
        Partial Friend NotInheritable Class App
            Public Shared ReadOnly Property ArcMapApplication As Object
                Get
                    Return m_application
                End Get
            End Property
        End Class
    End Class

    Partial Public NotInheritable Class ET
        Public NotInheritable Class ArcMap
            Public Shared ReadOnly Property Application As Object
                Get
                    Return m_application
                End Get
            End Property
        End Class
    End Class
End Namespace

Partial Public NotInheritable Class ArcMapSession
    Public Shared ReadOnly Property App As Object
        Get
            Return Global.RaldeLia.m_application
        End Get
    End Property
End Class

Partial Public NotInheritable Class g_MyClass
    Public Shared ReadOnly Property g_AppHk As Object
        Get
            Return Global.RaldeLia.m_application
        End Get
    End Property
End Class

Partial Public NotInheritable Class cmruDAO
    Public Shared ReadOnly Property Application_Renamed As Object
        Get
            Return Global.RaldeLia.m_application
        End Get
    End Property
End Class

Partial Public NotInheritable Class clsGlobal
    Public Shared ReadOnly Property appAO As Object
        Get
            Return Global.RaldeLia.m_application
        End Get
    End Property
End Class
