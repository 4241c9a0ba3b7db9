' The output workspace that the split wizards write their shapefiles into: a folder chosen in a folder
' dialog (OutputWorkspaces.Choose), kept in a record of its path (wsName), its category (wsCategory) and
' whether one was chosen (wsValid), under the record and dialog names the wizards use.
Namespace RaldeLia
    Public Module OutputWorkspaces
        ''' <summary>The category of a folder of shapefiles.</summary>
        Public Const FolderCategory As String = "Folder"

        ''' <summary>
        ''' The folder dialog, opening at the current folder: True with the chosen folder's path, its
        ''' category and valid set; False, the record left as it was, when the user cancels.
        ''' </summary>
        Public Function Choose(ByVal title As Object, ByRef wsName As String, ByRef wsCategory As String, ByRef wsValid As Boolean, ByVal owner As Object) As Boolean
            Using dlg As New FolderBrowserDialog With {.Description = CStr(title), .SelectedPath = Environment.CurrentDirectory}
                If dlg.ShowDialog(TryCast(owner, IWin32Window)) <> DialogResult.OK OrElse dlg.SelectedPath = "" Then Return False
                wsName = dlg.SelectedPath
                wsCategory = FolderCategory
                wsValid = True
                Return True
            End Using
        End Function
    End Module
End Namespace

Partial Public NotInheritable Class ArcMapSession
    Public Structure OutputTarget
        Public wsName, wsCategory As String
        Public wsValid As Boolean
    End Structure

    Public Shared Function SelectOutput(ByVal title As Object, ByRef record As OutputTarget, ByVal owner As Object) As Boolean
        Return Global.RaldeLia.OutputWorkspaces.Choose(title, record.wsName, record.wsCategory, record.wsValid, owner)
    End Function
End Class

Partial Public NotInheritable Class g_MyClass
    Public Structure WsObject
        Public wsName, wsCategory As String
        Public wsValid As Boolean
    End Structure

    ' The categories of a point, line and polygon output.
    Public Const g_sePoint As String = "Point", g_seLine As String = "Polyline", g_sePoly As String = "Polygon"

    ''' <summary>The folder dialog for an output workspace; kind names the kind of dataset written there ("shp").</summary>
    Public Shared Function ETDialog(ByVal kind As Object, ByRef record As WsObject, ByVal owner As Object) As Boolean
        Return Global.RaldeLia.OutputWorkspaces.Choose("", record.wsName, record.wsCategory, record.wsValid, owner)
    End Function
End Class
