' Stand-in for the COM class "Scripting.Dictionary" that CreateObject names (no COM here): keys in the
' order added, each with its value. The callers use Add(key, value) and Exists(key); the core reads it as a dictionary.
Namespace Scripting
    <ProgId("Scripting.Dictionary")>
    Public Class Dictionary
        Inherits System.Collections.Specialized.OrderedDictionary
        Public Function Exists(ByVal key As Object) As Boolean
            Return Contains(key)
        End Function
    End Class
End Namespace
