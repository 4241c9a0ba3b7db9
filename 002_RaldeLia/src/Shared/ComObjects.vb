Namespace RaldeLia
    ''' <summary>
    ''' Releases a reference to a host object the wizards are done with. Only a COM object holds a
    ''' reference to release; Nothing and managed objects are left to the garbage collector.
    ''' </summary>
    Public Module ComObjects
        Public Sub Release(ByVal o As Object)
            If o IsNot Nothing AndAlso Runtime.InteropServices.Marshal.IsComObject(o) Then
                Runtime.InteropServices.Marshal.FinalReleaseComObject(o)
            End If
        End Sub
    End Module
End Namespace
