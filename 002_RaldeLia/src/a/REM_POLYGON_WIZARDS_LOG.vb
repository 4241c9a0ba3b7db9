Namespace a
Partial Class REM_POLYGON_WIZARDS_LOG

    ''' <summary>
    ''' Creates logTB and the buttons; touch no control before this call.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

End Class
End Namespace
