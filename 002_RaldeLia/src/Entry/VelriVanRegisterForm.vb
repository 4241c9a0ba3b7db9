Namespace RaldeLia
    ''' <summary>The registration dialog (commercial key) of ETGWRegister: a.REM_VERTICES_WIZARD_REMOVE_NULL_ARCS_CONTAINER.</summary>
    Friend Class VelriVanRegisterForm
        Inherits Global.a.REM_VERTICES_WIZARD_REMOVE_NULL_ARCS_CONTAINER
    End Class
End Namespace
