Namespace RaldeLia
    ''' <summary>
    ''' The one help opener: opens the help file, or the named page of the help folder, with the
    ''' system's handler for it. hWnd is the window asking for help.
    ''' </summary>
    Public NotInheritable Class ETGWAppSc
        Public Shared Sub NewHelp(ByVal hWnd As Integer, ByVal topic As String)
            Dim helpFolder As String = IO.Path.Combine(My.Application.Info.DirectoryPath, "help")
            Process.Start(IO.Path.Combine(helpFolder, If(topic = "", "VelriVan.chm", topic)))
        End Sub
    End Class
End Namespace
