Namespace RaldeLia
    ''' <summary>The tools dialog that frmCYVOVOCommand opens.</summary>
    Public Class frmToolsMnaagement
        Inherits Form
    End Class
End Namespace
