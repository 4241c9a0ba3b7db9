Namespace a
Partial Class rem_vertices_wizard_incubator_dialog

    Private generalFR As etgw_100_92.WGTEGeneralFR

    ''' <summary>
    ''' Win32 import from user32 that asks to bring a window to the front.
    ''' </summary>
    Public Declare Ansi Function SetForegroundWindow Lib "user32" (ByVal hwnd As IntPtr) As Integer

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>Save asks for a file and writes what the three boxes hold into it, a line each.</summary>
    Private Sub cmbSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmbSave.Click
        If SaveFD.ShowDialog(Me) <> DialogResult.OK Then Exit Sub
        IO.File.WriteAllLines(SaveFD.FileName, {txtPar0.Text, txtPar1.Text, txtPar2.Text})
    End Sub

End Class
End Namespace
