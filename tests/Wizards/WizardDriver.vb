Imports GeoWizards

Namespace WizardTests
''' <summary>
''' Drives the wizards as a user does: opens one from the launcher's band with Go (the row of its
''' class, or the row of the name given), and answers each modal window that a press opens (the save
''' dialog with a file name, a question with Yes, any other window with its close).
''' </summary>
Friend Module WizardDriver
    Function Open(Of T As Form)(ByVal band As Button, Optional ByVal name As String = Nothing) As T
        Dim launcher = CType(band.FindForm(), UI_Wizard)
        band.PerformClick()
        Dim row = launcher.dgvWizards.Rows.Cast(Of DataGridViewRow)().Single(Function(r) If(name Is Nothing, {GetType(T).Name, GetType(T).FullName}, {name}).Contains(CStr(r.Cells(0).Value)))
        launcher.dgvWizards.CurrentCell = row.Cells(0)
        launcher.btnGo.PerformClick()
        Return Application.OpenForms.OfType(Of T)().Single()
    End Function

    Sub Answering(ByVal press As Action, Optional ByVal saveAs As String = "")
        Dim t As New Timer With {.Interval = 200}
        AddHandler t.Tick, Sub()
                               ' The newest modal window only; the save is clicked after the tick, so that the
                               ' question it may ask (replace the file?) is answered by a later tick.
                               Dim f = Application.OpenForms.Cast(Of Form).LastOrDefault(Function(x) x.Modal)
                               If f Is Nothing Then Return
                               Dim save = AllControls(f).OfType(Of Button)().FirstOrDefault(Function(b) b.Text.Replace("&", "") = "Save")
                               Dim yes = AllControls(f).OfType(Of Button)().FirstOrDefault(Function(b) b.Text.Replace("&", "") = "Yes" OrElse (f.GetType().Name = "MessageBoxForm" AndAlso b.Text = "OK"))
                               If yes IsNot Nothing Then
                                   yes.PerformClick()
                               ElseIf save IsNot Nothing Then
                                   AllControls(f).OfType(Of ComboBox)().First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = saveAs
                                   f.BeginInvoke(New Action(AddressOf save.PerformClick))
                               Else
                                   f.Close()
                               End If
                           End Sub
        t.Start()
        Try
            press()
        Finally
            t.Stop()
            t.Dispose()
        End Try
    End Sub

    ' A left press and release on the button, delivered through the window procedure of the message loop as the window system delivers them.
    Sub Click(ByVal button As Control)
        Dim deliver = GetType(NativeWindow).GetMethod("WndProc", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static)
        Dim message = deliver.GetParameters()(1).ParameterType
        For Each m In {&H201, &H202}
            deliver.Invoke(Nothing, {button.Handle, [Enum].ToObject(message, m), New IntPtr(If(m = &H201, 1, 0)), New IntPtr(5 << 16 Or 5)})
        Next
    End Sub

    ' A user's click on the box: its Click event, which ticks or unticks it.
    Sub UserClick(ByVal box As CheckBox)
        GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(box, {EventArgs.Empty})
    End Sub

    Function AllControls(ByVal c As Control) As IEnumerable(Of Control)
        Return c.Controls.Cast(Of Control)().SelectMany(Function(x) {x}.Concat(AllControls(x)))
    End Function
End Module
End Namespace
