Namespace My
    ' The licence server settings that ServerSettingsForm shows and saves. The server is this
    ' machine until the user saves another; the ports have no default.
    Partial Friend NotInheritable Class MySettings
        ''' <summary>
        ''' The setting is user-scoped, so each Windows user keeps a separate value. A change is
        ''' written only when the settings' Save runs. The default is the local loopback address.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("127.0.0.1")>
        Public Property LicenceServer() As String
            Get
                ' The value is read through the settings base indexer by the property's own name,
                ' so the key text must match the property name exactly.
                Return CType(Me("LicenceServer"), String)
            End Get
            Set(ByVal value As String)
                Me("LicenceServer") = value
            End Set
        End Property

        ''' <summary>
        ''' Ports are stored as text, not numbers, so whoever reads them must parse them and cope
        ''' with blank or non-numeric text.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property LicenceUDPPort() As String
            Get
                Return CType(Me("LicenceUDPPort"), String)
            End Get
            Set(ByVal value As String)
                Me("LicenceUDPPort") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property LicenceTCPPort() As String
            Get
                Return CType(Me("LicenceTCPPort"), String)
            End Get
            Set(ByVal value As String)
                Me("LicenceTCPPort") = value
            End Set
        End Property
    End Class
End Namespace
