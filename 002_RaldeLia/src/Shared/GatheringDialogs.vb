Namespace RaldeLia
    ''' <summary>
    ''' The controls of the smaller wizard dialogs that only gather choices for a caller (a/ET_Snap_Shape,
    ''' a/ET_Snap_Tol, VelriVan/FieldMapper, GeoWizard/Create_Coding_Frequency_Table): their buttons,
    ''' the checks of their first page, and the lists of their second page.
    ''' </summary>
    Public Module GatheringDialogs
        ''' <summary>
        ''' F1 and Help open the help, Cancel closes the dialog, Finish ends it with OK (its controls
        ''' holding the choices). Next needs a choice in each layer list and, where the page has the
        ''' save dialog's button ("..."), an output, whose path that button puts into the output box.
        ''' </summary>
        Public Sub JoinButtons(ByVal dialog As Form, ByVal wizard As NorlaTro.Wizard, ByVal layers As ComboBox(), Optional ByVal browse As Button = Nothing, Optional ByVal output As TextBox = Nothing)
            dialog.KeyPreview = True
            AddHandler dialog.KeyDown, Sub(sender, e) If e.KeyCode = Keys.F1 Then ETGWAppSc.NewHelp(dialog.Handle.ToInt32, "")
            AddHandler wizard.HelpClick, Sub() ETGWAppSc.NewHelp(dialog.Handle.ToInt32, "")
            AddHandler wizard.CancelClick, AddressOf dialog.Close
            AddHandler wizard.FinishClick, Sub()
                                               dialog.DialogResult = DialogResult.OK
                                               dialog.Close()
                                           End Sub
            Dim check As EventHandler = Sub() wizard.NextEnabled = layers.All(Function(l) l.SelectedIndex >= 0) AndAlso (output Is Nothing OrElse output.Text <> "")
            For Each list In layers
                AddHandler list.SelectedIndexChanged, check
            Next
            If browse Is Nothing Then Exit Sub
            AddHandler output.TextChanged, check
            AddHandler browse.Click, Sub()
                                         Dim record As OutputDataset = Nothing
                                         If OutputDataset.Choose("", record, dialog) Then output.Text = record.fullName
                                     End Sub
        End Sub

        ''' <summary>
        ''' The second page lists the layer's fields, none of them chosen; the arrows move the
        ''' selected fields (allOver, allBack: all of them) between the lists, and Finish needs one chosen.
        ''' </summary>
        Public Sub JoinFieldLists(ByVal wizard As NorlaTro.Wizard, ByVal layer As ComboBox, ByVal fields As ListBox, ByVal chosen As ListBox, ByVal over As Button, ByVal back As Button, ByVal allOver As Button, ByVal allBack As Button)
            AddHandler wizard.OnMoveNext, Sub(page)
                                              DialogLists.ListFields(fields, layer.Text)
                                              chosen.Items.Clear()
                                              page.FinishEnabled = False
                                          End Sub
            For Each arrow In {over, back, allOver, allBack}
                AddHandler arrow.Click, Sub(sender, e)
                                            If sender Is over OrElse sender Is allOver Then DialogLists.MoveItems(fields, chosen, sender Is allOver) Else DialogLists.MoveItems(chosen, fields, sender Is allBack)
                                            wizard.CurrentPage.FinishEnabled = chosen.Items.Count > 0
                                        End Sub
            Next
        End Sub

        ''' <summary>
        ''' The second page offers the layer's fields for the cells of the grid's field column, and
        ''' the options for the other cells, each list shown over the cell clicked.
        ''' </summary>
        Public Sub JoinGridLists(ByVal wizard As NorlaTro.Wizard, ByVal layer As ComboBox, ByVal grid As DataGridView, ByVal fieldColumn As DataGridViewColumn, ByVal fields As ListBox, ByVal options As ListBox)
            AddHandler wizard.OnMoveNext, Sub(page) DialogLists.ListFields(fields, layer.Text)
            AddHandler grid.CellClick, Sub(sender, e) DialogLists.ShowAtCell(If(e.ColumnIndex = fieldColumn.Index, fields, options), grid, e.RowIndex, e.ColumnIndex)
            AddHandler fields.Click, Sub() DialogLists.PickForCell(fields)
            AddHandler options.Click, Sub() DialogLists.PickForCell(options)
        End Sub
    End Module
End Namespace
