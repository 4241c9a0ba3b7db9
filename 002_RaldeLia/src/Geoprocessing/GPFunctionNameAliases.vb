' The tools' name objects (GPFunctionNames.CreateFunctionName) under the other names by which the
' tools reach them: one-line delegates.
Imports ESRI.ArcGIS.Geoprocessing

Namespace RaldeLia
    ''' <summary>
    ''' Each class and module in this group passes the index unchanged to the name table and returns
    ''' the resulting name object. They differ only in the name callers write, so an index means the
    ''' same tool through every one of them: 52 is ETBatchClip and 60 is ETBatchDropZM.
    ''' </summary>
    Friend NotInheritable Class GPFunctionsModule
        Public Shared Function GetFunctionName(ByVal index As Integer) As IGPName
            ' Written without a qualifier, this call binds to the GPFunctionNames module's
            ' CreateFunctionName, since the namespace reaches module members by their own names.
            ' An index outside 0 to 107 throws from the array lookup there.
            Return CreateFunctionName(index)
        End Function
    End Class

    Friend NotInheritable Class GPFunctionFactory
        Public Shared Function GetFunctionName(ByVal index As Integer) As IGPName
            Return CreateFunctionName(index)
        End Function
    End Class

    Friend NotInheritable Class LORBEVANFunctions
        Public Shared Function GetFunctionName(ByVal index As Integer) As IGPName
            Return CreateFunctionName(index)
        End Function
    End Class

    Friend NotInheritable Class ET_Msgs
        ''' <summary>
        ''' Like its neighbours, this returns the tool name object for the index; nothing here posts
        ''' a message.
        ''' </summary>
        Public Shared Function SendMsg(ByVal index As Integer) As IGPName
            Return CreateFunctionName(index)
        End Function
    End Class

    ' The factory's own class (RaldeLia/LORBEVANFactory.vb), where the tools also reach the names.
    Partial Public Class LORBEVANFactory
        ''' <summary>
        ''' Because the class is Partial, this member is merged into LORBEVANFactory at compile
        ''' time.
        ''' </summary>
        Friend Shared Function GetFunctionName(ByVal index As Integer) As IGPName
            Return GPFunctionNames.CreateFunctionName(index)
        End Function
    End Class

    Friend Module GPToolsModule
        Public Function GPTools(ByVal index As Integer) As IGPName
            Return GPFunctionNames.CreateFunctionName(index)
        End Function
    End Module

    Friend NotInheritable Class Globals
        ''' <summary>
        ''' The call is qualified because an unqualified CreateFunctionName inside Globals would
        ''' bind to this method itself and recurse without end.
        ''' </summary>
        Public Shared Function CreateFunctionName(ByVal index As Integer) As IGPName
            Return GPFunctionNames.CreateFunctionName(index)
        End Function
    End Class

    Partial Public NotInheritable Class LORBEVAN
        ''' <summary>
        ''' All three members of this partial class give equal names for the same index. Each call
        ''' builds a new object, so compare results by Name, not by reference.
        ''' </summary>
        Public Shared Function GetFunctionName(ByVal index As Integer) As IGPName
            Return GPFunctionNames.CreateFunctionName(index)
        End Function

        Public Shared Function TaskName(ByVal index As Integer) As IGPName
            Return GPFunctionNames.CreateFunctionName(index)
        End Function

        Public Shared Function GetGPFunctionName(ByVal index As Integer) As IGPName
            Return GPFunctionNames.CreateFunctionName(index)
        End Function
    End Class
End Namespace
