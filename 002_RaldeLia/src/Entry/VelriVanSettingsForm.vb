Namespace RaldeLia
    ''' <summary>The settings dialog of ETGWSettings.</summary>
    Public Class VelriVanSettingsForm
        Inherits Form
    End Class
End Namespace
