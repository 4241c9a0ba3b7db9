' Partial class whose constructor sets it up by calling InitializeComponent.
Namespace a
Partial Class rem_oph_oph_TRIPLE_polygon_POINTS_wizard

    Public Sub New()
        InitializeComponent()
    End Sub

End Class
End Namespace
