Namespace RaldeLia
    ''' <summary>
    ''' What the smaller wizard dialogs do with their lists: move items between the two lists of a
    ''' pair, list a layer's fields, and pick a grid cell's value from a list shown over the cell.
    ''' </summary>
    Public Module DialogLists
        ''' <summary>Moves the selected items (all of them when all is set) from one list to the other.</summary>
        Public Sub MoveItems(ByVal source As ListBox, ByVal target As ListBox, Optional ByVal all As Boolean = False)
            Dim items = If(all, source.Items.Cast(Of Object)(), source.SelectedItems.Cast(Of Object)()).ToList()
            For Each item In items
                target.Items.Add(item)
                source.Items.Remove(item)
            Next
        End Sub

        ''' <summary>Fills the list with the names of the fields of the focus map's layer of this name.</summary>
        Public Sub ListFields(ByVal list As ListBox, ByVal layerName As String)
            list.Items.Clear()
            Dim layer = MapLayers.Find(layerName)
            If layer Is Nothing Then Exit Sub
            For n As Integer = 0 To layer.FeatureClass.Fields.FieldCount - 1
                list.Items.Add(layer.FeatureClass.Fields.Field(n).Name)
            Next
        End Sub

        ''' <summary>Shows the list over the grid's cell, for its value to be picked; an empty list stays hidden.</summary>
        Public Sub ShowAtCell(ByVal list As ListBox, ByVal grid As DataGridView, ByVal row As Integer, ByVal col As Integer)
            If row < 0 OrElse col < 0 OrElse list.Items.Count = 0 Then Exit Sub
            Dim cell = grid.GetCellDisplayRectangle(col, row, False)
            list.Parent = grid.Parent
            list.SetBounds(grid.Left + cell.Left, grid.Top + cell.Bottom, Math.Max(cell.Width, 80), 60)
            list.Tag = grid.Rows(row).Cells(col)
            list.Visible = True
            list.BringToFront()
        End Sub

        ''' <summary>
        ''' Writes the list's chosen item into the cell it was shown for, and hides the list. A cell of the
        ''' grid's new row is first made current, its edit begun and ended: Mono reads every cell of the
        ''' new row as empty, and only an ended edit makes that row one of the grid's, a new row under it.
        ''' </summary>
        Public Sub PickForCell(ByVal list As ListBox)
            Dim cell = TryCast(list.Tag, DataGridViewCell)
            If cell IsNot Nothing AndAlso list.SelectedItem IsNot Nothing Then
                If cell.OwningRow.IsNewRow Then
                    cell.DataGridView.CurrentCell = cell
                    cell.DataGridView.BeginEdit(False)
                    cell.DataGridView.EndEdit()
                End If
                cell.Value = list.SelectedItem
            End If
            list.Visible = False
        End Sub
    End Module
End Namespace
