Namespace RaldeLia
    ''' <summary>The settings dialog of ETGWSettings: the licence server settings of a.ServerSettingsForm.</summary>
    Friend Class VelriVanSettingsForm
        Inherits Global.a.ServerSettingsForm
    End Class
End Namespace
