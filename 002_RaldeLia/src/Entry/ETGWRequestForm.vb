Namespace RaldeLia
    ''' <summary>The licence key dialog of ETGWRequest: txtKey shows the key's state.</summary>
    Public Class ETGWRequestForm
        Inherits Form
        Friend ReadOnly txtKey As New TextBox With {.Location = New Point(12, 12), .Width = 260}

        Public Sub New()
            Controls.Add(txtKey)
        End Sub
    End Class
End Namespace
