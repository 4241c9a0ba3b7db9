' Working replacement for the core component etgw_100_92: the licence members of the class
' WGTEGeneralFR (and WGTEGeneralFRClass, the name under which the project also creates it). Its other
' families of operations add to the partial class. No licence can be had here: IsLicensed is False
' and releasing a licence fails.
Namespace etgw_100_92
    Partial Public Class WGTEGeneralFR
        ''' <summary>No licence is installed: False, and info and errorMessage stay as given.</summary>
        Public Function IsLicensed(ByRef info As String, ByRef errorMessage As String) As Boolean
            Return False
        End Function

        ''' <summary>There is no licence to release: False.</summary>
        Public Function ETFReleaseLicense() As Boolean
            Return False
        End Function
    End Class

    Public Class WGTEGeneralFRClass
        Inherits WGTEGeneralFR
    End Class
End Namespace
