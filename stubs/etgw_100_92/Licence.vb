' Working replacement for the core component etgw_100_92: the licence members. No licence can be had
' here: IsLicensed is False and releasing a licence fails.
Namespace etgw_100_92
    Public Interface WGTEGeneralFR
        Function IsLicensed(ByRef info As String, ByRef errorMessage As String) As Boolean
        Function ETFReleaseLicense() As Boolean
    End Interface

    Public Class WGTEGeneralFRClass
        Implements WGTEGeneralFR

        Public Function IsLicensed(ByRef info As String, ByRef errorMessage As String) As Boolean Implements WGTEGeneralFR.IsLicensed
            Return False
        End Function

        Public Function ETFReleaseLicense() As Boolean Implements WGTEGeneralFR.ETFReleaseLicense
            Return False
        End Function
    End Class
End Namespace
