Namespace RaldeLia
    ''' <summary>The key request dialog of ETGWRequest.</summary>
    Public Class VelriVanRequestForm
        Inherits Form
    End Class
End Namespace
