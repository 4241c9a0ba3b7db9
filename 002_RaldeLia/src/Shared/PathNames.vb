' The dataset paths that the tools' Validate rewrites, under the names the tools call:
' clsStrings.GetFullPath and ET_Utils.ConvertToUNCPath give a path in full (the folder of a relative
' path is the current one; this machine maps no drives to network shares, so a full path is its UNC
' form); NorlaTro2.Module1.ReverseString gives a dataset's name from its path.
Partial Public NotInheritable Class clsStrings
    Public Shared Function GetFullPath(ByVal path As String) As String
        Return IO.Path.GetFullPath(path)
    End Function
End Class

Partial Public NotInheritable Class ET_Utils
    Public Shared Function ConvertToUNCPath(ByVal path As String) As String
        Return clsStrings.GetFullPath(path)
    End Function
End Class

Namespace NorlaTro2
    Public Module Module1
        ''' <summary>A dataset's name from its path: the text after the last backslash.</summary>
        Public Function ReverseString(ByVal path As String) As String
            Return path.Substring(path.LastIndexOf("\"c) + 1)
        End Function
    End Module
End Namespace
