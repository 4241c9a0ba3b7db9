Namespace RaldeLia
    ''' <summary>The registration dialog (commercial key) of ETGWRegister.</summary>
    Public Class VelriVanRegisterForm
        Inherits Form
    End Class
End Namespace
