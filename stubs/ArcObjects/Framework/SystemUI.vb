' Stand-in for the host's ESRI.ArcGIS.SystemUI interfaces: commands, command bars and toolbar controls.
Namespace ESRI.ArcGIS.SystemUI
    ''' <summary>
    ''' Unlike the host's ICommand, this stub lacks the Bitmap, HelpContextID and HelpFile
    ''' properties.
    ''' </summary>
    Public Interface ICommand
        Sub OnCreate(ByVal hook As Object)
        Sub OnClick()
        ReadOnly Property Enabled() As Boolean
        ReadOnly Property Checked() As Boolean
        ReadOnly Property Category() As String
        ReadOnly Property Caption() As String
        ReadOnly Property Message() As String
        ReadOnly Property Tooltip() As String
        ReadOnly Property Name() As String
    End Interface

    ''' <summary>
    ''' Unlike the host's IItemDef, this stub lacks the SubType property.
    ''' </summary>
    Public Interface IItemDef
        Property ID() As String
        Property Group() As Boolean
    End Interface

    ''' <summary>One item of a menu or toolbar: a command name, and whether a separator comes before it.</summary>
    Public Class ItemDef
        Implements IItemDef
        Public Property ID() As String Implements IItemDef.ID
        Public Property Group() As Boolean Implements IItemDef.Group
    End Class

    Public Interface IMenuDef
        ReadOnly Property ItemCount() As Integer
        Sub GetItemInfo(ByVal pos As Integer, ByVal itemDef As IItemDef)
        ReadOnly Property Caption() As String
        ReadOnly Property Name() As String
    End Interface

    Public Enum esriCmdBarType
        esriCmdBarTypeToolbar = 0
        esriCmdBarTypeMenu = 1
        esriCmdBarTypeShortcutMenu = 2
    End Enum

    Public Interface ICompletionNotify
        Sub SetComplete()
    End Interface

    Public Interface IToolControl
        ReadOnly Property hWnd() As Integer
        Function OnDrop(ByVal barType As esriCmdBarType) As Boolean
        Sub OnFocus(ByVal complete As ICompletionNotify)
    End Interface
End Namespace
