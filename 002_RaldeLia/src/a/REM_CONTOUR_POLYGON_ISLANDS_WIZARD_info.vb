' Partial class whose constructor calls InitializeComponent and which imports the user32
' SetForegroundWindow function.
Namespace a
Partial Class REM_CONTOUR_POLYGON_ISLANDS_WIZARD_info

    Public Declare Ansi Function SetForegroundWindow Lib "user32" (ByVal hwnd As Long) As Long

    Public Sub New()
        InitializeComponent()
    End Sub

End Class
End Namespace
