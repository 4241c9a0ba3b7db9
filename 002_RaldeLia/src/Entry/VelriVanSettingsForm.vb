Namespace RaldeLia
    ''' <summary>The settings dialog of ETGWSettings.</summary>
    Friend Class VelriVanSettingsForm
        Inherits Global.a.ServerSettingsForm
    End Class
End Namespace
