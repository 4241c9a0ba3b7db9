' Stand-in for the COM class "System.Collections.ArrayList" that CreateObject names (no COM here). Its
' callers use it as a keyed list: Add(key, value), Exists(key), Contains(key); the core reads it as a
' dictionary, in the order added.
Namespace Collections
    <ProgId("System.Collections.ArrayList")>
    Public Class ArrayList
        Inherits System.Collections.Specialized.OrderedDictionary

        Public Function Exists(ByVal key As Object) As Boolean
            Return Contains(key)
        End Function
    End Class
End Namespace
