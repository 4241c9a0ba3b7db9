Namespace RaldeLia
    ''' <summary>
    ''' The one help opener: opens the help file at the given topic ("" for its start) in the help
    ''' viewer, above the window hWnd.
    ''' </summary>
    Public NotInheritable Class ETGWAppSc
        Public Shared Sub NewHelp(ByVal hWnd As Integer, ByVal topic As String)
            Dim helpFile As String = IO.Path.Combine(My.Application.Info.DirectoryPath, "help", "VelriVan.chm")
            System.Windows.Forms.Help.ShowHelp(Control.FromHandle(New IntPtr(hWnd)), helpFile, topic)
        End Sub
    End Class
End Namespace
