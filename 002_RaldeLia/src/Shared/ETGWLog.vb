Namespace RaldeLia
    ''' <summary>
    ''' The one log writer: the wizards append their lines to the log file that the log viewer shows.
    ''' </summary>
    Public Module ETGWLog
        ''' <summary>The log file, in the user's local application data folder.</summary>
        Public ReadOnly Property ETLog10File() As String
            Get
                Dim folder As String = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)
                Return IO.Path.Combine(folder, "VelriVan", "VelriVan.log")
            End Get
        End Property

        ''' <summary>Appends text and title as one line, after the date and time when stamp is set.</summary>
        Public Function WriteToLog(ByVal text As String, ByVal title As String, ByVal stamp As Boolean) As Boolean
            Dim line As String = text & title
            If stamp Then line = Now.ToString() & " " & line
            IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(ETLog10File))
            IO.File.AppendAllText(ETLog10File, line & Environment.NewLine)
            Return True
        End Function
    End Module
End Namespace
