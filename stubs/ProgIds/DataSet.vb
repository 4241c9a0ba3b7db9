' Stand-in for the COM class "System.Data.DataSet" that CreateObject names (no COM here). Its caller
' keeps field names with their values in it: Contains(name), Append(name, value); the core reads it as
' a dictionary, in the order appended.
Namespace Data
    <ProgId("System.Data.DataSet")>
    Public Class DataSet
        Inherits System.Collections.Specialized.OrderedDictionary

        Public Sub Append(ByVal key As Object, ByVal value As Object)
            Add(key, value)
        End Sub
    End Class
End Namespace
