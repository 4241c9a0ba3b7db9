Namespace RaldeLia
    ''' <summary>The web addresses of the extension: hidden strings, read through the one lookup.</summary>
    Public NotInheritable Class ETGWUrls
        Public Shared Function PurchaseURL() As String
            Return ResourceText.GetText("PurchaseURL")
        End Function
    End Class
End Namespace
