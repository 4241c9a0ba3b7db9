Namespace RaldeLia
    ''' <summary>
    ''' The one lookup of the project's hidden strings: a text by number or key from the project's
    ''' resources (My.Resources, manifest name VelriVan.Resources). A key with no shipped text gives "".
    ''' </summary>
    Public NotInheritable Class ResourceText
        Public Shared Function GetText(ByVal key As Object) As String
            Dim text As String = TryCast(My.Resources.ResourceManager.GetObject(CStr(key), My.Resources.Culture), String)
            Return If(text, "")
        End Function
    End Class

    ''' <summary>The commands' string table, read through the one lookup.</summary>
    Friend NotInheritable Class ets_resourceManager
        Public Shared Function GetString(ByVal key As String) As String
            Return ResourceText.GetText(key)
        End Function
    End Class
End Namespace
