' More names under which the wizards reach the host's application, each reading the one global that
' ETGWCommand.OnCreate sets (RaldeLia.m_application).
Namespace RaldeLia
    ''' <summary>
    ''' Module members can be used without qualification anywhere in namespace RaldeLia, so wizard
    ''' code can write any of these names bare; each returns the global as it stands at the time of
    ''' the call.
    ''' </summary>
    Public Module ApplicationNames
        Public ReadOnly Property AplicacionGeodatabaseEntrada As Object
            Get
                ' The unqualified m_application resolves to the global because this module
                ' declares no member of that name.
                Return m_application
            End Get
        End Property
        Public ReadOnly Property gApp As Object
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
        Public ReadOnly Property m_pApp As Object
            Get
                Return m_application
            End Get
        End Property
        ''' <summary>Lets the host's application handle its pending window messages.</summary>
        Public Sub DoEvents()
            ' Handles pending window messages before it returns, so event handlers can run during
            ' the call, including handlers that re-enter the caller's own code.
            Application.DoEvents()
        End Sub
        Public ReadOnly Property CurrentApplication As Object
            Get
                Return m_application
            End Get
        End Property
        Public ReadOnly Property g_App As Object
            Get
                Return m_application
            End Get
        End Property
        Public ReadOnly Property g_pApp As Object
            Get
                Return m_application
            End Get
        End Property
        Public ReadOnly Property g_application As Object
            Get
                Return m_application
            End Get
        End Property
        Public ReadOnly Property g_oMxApplication As Object
            Get
                Return m_application
            End Get
        End Property
        Public ReadOnly Property getThisApplication As Object
            Get
                Return m_application
            End Get
        End Property
        Public ReadOnly Property ThisApplication As Object
            Get
                Return m_application
            End Get
        End Property
        Public ReadOnly Property p_application As Object
            Get
                Return m_application
            End Get
        End Property
        Public ReadOnly Property appRef As Object
            Get
                Return m_application
            End Get
        End Property
        Public ReadOnly Property m_pApplication As Object
            Get
                Return m_application
            End Get
        End Property
    End Module

    Partial Public NotInheritable Class Tools
        Partial Public NotInheritable Class DataSources
            ''' <summary>
            ''' The nesting matches code written as Tools.DataSources.ArcApplication.
            ''' </summary>
            Public Shared ReadOnly Property ArcApplication As Object
                Get
                    Return m_application
                End Get
            End Property
        End Class
    End Class

    Partial Class BuildTINWizard
        Partial Friend NotInheritable Class App
            ''' <summary>
            ''' Friend, so it is visible only inside this assembly; BuildTINWizard's code reaches
            ''' the application as App.ArcMapApplication.
            ''' </summary>
            Public Shared ReadOnly Property ArcMapApplication As Object
                Get
                    Return m_application
                End Get
            End Property
        End Class
    End Class

    ' PolylinesToPolygonsWizard reaches the application as ArcMap.Application.
    Partial Class PolylinesToPolygonsWizard
        ''' <summary>
        ''' A private nested class, so inside the wizard the name ArcMap means this class rather
        ''' than RaldeLia.ArcMap; both return the same global.
        ''' </summary>
        Private NotInheritable Class ArcMap
            Public Shared ReadOnly Property Application As Object
                Get
                    Return m_application
                End Get
            End Property
        End Class
    End Class

    Partial Public NotInheritable Class modGeneral
        ''' <summary>
        ''' Needs the Global.RaldeLia qualifier because VB names ignore case: an unqualified
        ''' m_application here would mean this property and make it call itself without end.
        ''' </summary>
        Public Shared ReadOnly Property m_Application As Object
            Get
                Return Global.RaldeLia.m_application
            End Get
        End Property
    End Class

    Partial Public NotInheritable Class ArcMap
        Public Shared ReadOnly Property Application As Object
            Get
                Return m_application
            End Get
        End Property
    End Class

    Partial Public NotInheritable Class ET
        ''' <summary>
        ''' Nested in ET, so ET.ArcMap.Application and ArcMap.Application belong to two separate
        ''' classes that return the same object.
        ''' </summary>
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
    ''' <summary>
    ''' This class and the ones after it lie outside namespace RaldeLia, so each reaches the global
    ''' through Global.RaldeLia.
    ''' </summary>
    Public Shared ReadOnly Property App As Object
        Get
            Return Global.RaldeLia.m_application
        End Get
    End Property
End Class

Partial Public NotInheritable Class ET_General
    Public Shared ReadOnly Property gApplication As Object
        Get
            Return Global.RaldeLia.m_application
        End Get
    End Property
End Class

Partial Public NotInheritable Class AppUtil
    Public Shared ReadOnly Property ThisApp As Object
        Get
            Return Global.RaldeLia.m_application
        End Get
    End Property
End Class

Partial Public NotInheritable Class gModule
    ''' <summary>
    ''' Shares its name with the global it returns; the full qualifier keeps the getter from
    ''' referring to itself.
    ''' </summary>
    Public Shared ReadOnly Property m_application As Object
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

Partial Public NotInheritable Class CatalogHelper
    ''' <summary>
    ''' The case differs, but VB treats m_Application and m_application as one name, so this getter
    ''' also needs the qualifier.
    ''' </summary>
    Public Shared ReadOnly Property m_Application As Object
        Get
            Return Global.RaldeLia.m_application
        End Get
    End Property
End Class

Partial Public NotInheritable Class clsGeneralFunctions
    Public Shared ReadOnly Property ArcGISApplication As Object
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

Partial Public NotInheritable Class ClsMain
    ''' <summary>
    ''' Same name clash as in gModule, handled the same way.
    ''' </summary>
    Public Shared ReadOnly Property m_application As Object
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
