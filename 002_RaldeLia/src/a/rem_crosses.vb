' Partial class whose constructor sets it up by calling InitializeComponent.
Namespace a
Partial Class rem_crosses

    Public Sub New()
        InitializeComponent()
    End Sub

End Class
End Namespace
