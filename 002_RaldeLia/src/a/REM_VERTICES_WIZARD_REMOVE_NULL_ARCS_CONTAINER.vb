' Partial class holding a WGTEGeneralFR field and a user32 SetForegroundWindow import, with a
' constructor that calls InitializeComponent.
Namespace a
Partial Class REM_VERTICES_WIZARD_REMOVE_NULL_ARCS_CONTAINER

    Private generalFR As etgw_100_92.WGTEGeneralFR

    Public Declare Ansi Function SetForegroundWindow Lib "user32" (ByVal hwnd As Long) As Long

    Public Sub New()
        InitializeComponent()
    End Sub

End Class
End Namespace
