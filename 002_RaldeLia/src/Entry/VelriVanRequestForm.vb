Namespace RaldeLia
    ''' <summary>The key request dialog of ETGWRequest: a.rem_vertices_wizard_incubator_dialog.</summary>
    Friend Class VelriVanRequestForm
        Inherits Global.a.rem_vertices_wizard_incubator_dialog
    End Class
End Namespace
