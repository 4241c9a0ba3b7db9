' Stand-in for the host's editor extension, ESRI.ArcGIS.Editor: IEditor, its edit state and the
' editor object that the application hands out (IApplication.FindExtensionByName("ESRI Object Editor")).
Namespace ESRI.ArcGIS.Editor
    Public Enum esriEditState
        esriStateNotEditing = 0
        esriStateEditing = 1
        esriStateEditingUnfocused = 2
    End Enum

    Public Interface IEditor
        ReadOnly Property EditState() As esriEditState
    End Interface

    ''' <summary>The application's editor: it keeps whether an edit session is open.</summary>
    Public Class EditorClass
        Implements IEditor
        Public Property EditState() As esriEditState = esriEditState.esriStateNotEditing Implements IEditor.EditState
    End Class
End Namespace
