' The hidden strings that the files read as My.Resources.strNNNNN: each is the project's one lookup
' (RaldeLia.ResourceText) of its key. Module members are promoted into the namespace, so
' My.Resources.str26623 resolves here. Only the keys that files in the build read.
Namespace My.Resources
    <Global.Microsoft.VisualBasic.HideModuleName()>
    Friend Module ResourceStrings
        Private Function Text(ByVal key As String) As String
            Return Global.RaldeLia.ResourceText.GetText(key)
        End Function

        Friend ReadOnly Property str25465() As String = Text("str25465")
        Friend ReadOnly Property str26622() As String = Text("str26622")
        Friend ReadOnly Property str26623() As String = Text("str26623")
        Friend ReadOnly Property str26624() As String = Text("str26624")
        Friend ReadOnly Property str26648() As String = Text("str26648")
        Friend ReadOnly Property str26649() As String = Text("str26649")
        Friend ReadOnly Property str26652() As String = Text("str26652")
        Friend ReadOnly Property str26653() As String = Text("str26653")
        Friend ReadOnly Property str26654() As String = Text("str26654")
        Friend ReadOnly Property str26655() As String = Text("str26655")
        Friend ReadOnly Property str26663() As String = Text("str26663")
        Friend ReadOnly Property str26664() As String = Text("str26664")
        Friend ReadOnly Property str26665() As String = Text("str26665")
        Friend ReadOnly Property str26666() As String = Text("str26666")
        Friend ReadOnly Property str26667() As String = Text("str26667")
        Friend ReadOnly Property str26672() As String = Text("str26672")
        Friend ReadOnly Property str69419() As String = Text("str69419")
        Friend ReadOnly Property str82164() As String = Text("str82164")
    End Module
End Namespace
