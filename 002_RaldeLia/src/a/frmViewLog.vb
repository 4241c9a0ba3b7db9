Namespace a
Partial Class frmViewLog

    ''' <summary>
    ''' Creates logTB and the buttons; touch no control before this call.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Shows what the wizards wrote to the log file.
    ''' </summary>
    Private Sub frmViewLog_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        If IO.File.Exists(RaldeLia.ETLog10File) Then logTB.Text = IO.File.ReadAllText(RaldeLia.ETLog10File)
    End Sub

    ''' <summary>
    ''' Empties the log file and the view.
    ''' </summary>
    Private Sub cmdClear_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdClear.Click
        If IO.File.Exists(RaldeLia.ETLog10File) Then IO.File.WriteAllText(RaldeLia.ETLog10File, "")
        logTB.Text = ""
    End Sub

    Private Sub cmdClose_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

End Class
End Namespace
