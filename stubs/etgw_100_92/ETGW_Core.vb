' Working replacement for the core component etgw_100_92: the class ETGW_Core (and ETGW_CoreClass, the
' name under which the project also creates it), whose operations live in one file a family
' (ConvexHull.vb, ...). Here: its licence check.
Namespace etgw_100_92
    Partial Public Class ETGW_Core
        ''' <summary>The code for "no licence for this key".</summary>
        Private Const NotLicensedCode As Short = 102

        ''' <summary>
        ''' The licence state for a tool's key. No licence can be had here, so no key is ever
        ''' licensed: the result is never the licensed code (101).
        ''' </summary>
        Public Function ET_Torbi(ByVal key As Integer) As Short
            Return NotLicensedCode
        End Function
    End Class

    Public Class ETGW_CoreClass
        Inherits ETGW_Core
    End Class
End Namespace
