' Stand-in for the host's ADF base classes ESRI.ArcGIS.ADF.BaseClasses.BaseMenu and BaseToolbar:
' they keep the items that AddItem and BeginGroup give, in order, for the host to read (IMenuDef).
Imports ESRI.ArcGIS.SystemUI

Namespace ESRI.ArcGIS.ADF.BaseClasses
    Public MustInherit Class BaseCommandBar
        Implements IMenuDef

        Private ReadOnly m_items As New List(Of ItemDef)
        Private m_beginGroup As Boolean

        Protected Sub AddItem(ByVal id As String)
            m_items.Add(New ItemDef With {.ID = id, .Group = m_beginGroup})
            m_beginGroup = False
        End Sub

        Protected Sub BeginGroup()
            m_beginGroup = True
        End Sub

        Public ReadOnly Property ItemCount() As Integer Implements IMenuDef.ItemCount
            Get
                Return m_items.Count
            End Get
        End Property

        Public Sub GetItemInfo(ByVal pos As Integer, ByVal itemDef As IItemDef) Implements IMenuDef.GetItemInfo
            itemDef.ID = m_items(pos).ID
            itemDef.Group = m_items(pos).Group
        End Sub

        Public MustOverride ReadOnly Property Caption() As String Implements IMenuDef.Caption
        Public MustOverride ReadOnly Property Name() As String Implements IMenuDef.Name
    End Class

    Public MustInherit Class BaseMenu
        Inherits BaseCommandBar
    End Class

    Public MustInherit Class BaseToolbar
        Inherits BaseCommandBar
    End Class
End Namespace
