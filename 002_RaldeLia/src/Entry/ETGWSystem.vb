Imports etgw_100_92

Namespace RaldeLia
    ''' <summary>
    ''' The extension's licence state as the commands read it, taken from the core component.
    ''' </summary>
    Public NotInheritable Class ETGWSystem
        Private Shared m_licenseCode As String = String.Empty

        ''' <summary>Asks the core component for the licence; the code is its licence text when licensed.</summary>
        Public Shared Sub ETGWststem()
            Dim info As String = String.Empty
            Dim errorMessage As String = String.Empty
            Dim core As WGTEGeneralFR = New WGTEGeneralFRClass
            m_isPropertyCreated = core.IsLicensed(info, errorMessage)
            m_licenseCode = If(m_isPropertyCreated, info, String.Empty)
        End Sub

        Public Shared Function GetLincenseCode() As String
            Return m_licenseCode
        End Function

        Public Shared Function IsPropertyCreated() As Boolean
            Return m_isPropertyCreated
        End Function
    End Class
End Namespace
