Namespace a
Partial Class rem_vertices_wizard_incubator_dialog

    Private generalFR As etgw_100_92.WGTEGeneralFR

    ''' <summary>
    ''' Win32 import from user32 that asks to bring a window to the front.
    ''' </summary>
    Public Declare Ansi Function SetForegroundWindow Lib "user32" (ByVal hwnd As Long) As Long

    Public Sub New()
        InitializeComponent()
    End Sub

End Class
End Namespace
