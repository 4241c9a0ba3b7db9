Namespace RaldeLia
    ''' <summary>
    ''' The about dialog. ETGWAbout writes the licence status into Label4 and the licence's user and
    ''' company into LinkLabel2 and LinkLabel3.
    ''' </summary>
    Public Class AboutForm
        Inherits Form
        Friend ReadOnly LinkLabel1 As New LinkLabel With {.AutoSize = True, .Location = New Point(12, 12)}
        Friend ReadOnly LinkLabel2 As New LinkLabel With {.AutoSize = True, .Location = New Point(12, 36)}
        Friend ReadOnly LinkLabel3 As New LinkLabel With {.AutoSize = True, .Location = New Point(12, 60)}
        Friend ReadOnly LinkLabel4 As New LinkLabel With {.AutoSize = True, .Location = New Point(12, 84)}
        Friend ReadOnly Label4 As New Label With {.AutoSize = True, .Location = New Point(12, 108)}

        Public Sub New()
            Controls.AddRange(New Control() {LinkLabel1, LinkLabel2, LinkLabel3, LinkLabel4, Label4})
        End Sub
    End Class
End Namespace
