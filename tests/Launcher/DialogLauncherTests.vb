Imports Nts = NetTopologySuite.Features

Namespace LauncherTests
' The smaller dialogs that the launcher lists beside the wizards (by their full class names), each
' opened with Go in the host started on a shapefile: their lists of the map's layers and fields, the
' checks that keep Next/Finish off, and their Finish/OK ending them for the caller.
Public Class DialogLauncherTests
    Inherits WizardTests.WizardFixture

    Private Shared ReadOnly Parcels As Object() = {"parcels"}

    ' parcels: one square of side 4 with a field NAME.
    Public Sub New()
        Write("parcels", {Square(0, 0, 4)}, Function(i) New Nts.AttributesTable From {{"NAME", "p"}})
        Start("parcels")
    End Sub

    ' Presses the band, selects the row and presses Go, as a user does.
    Private Sub Go(ByVal band As Button, ByVal row As String)
        band.PerformClick()
        m_launcher.dgvWizards.CurrentCell = m_launcher.dgvWizards.Rows.Cast(Of DataGridViewRow)().Single(Function(r) CStr(r.Cells(0).Value) = row).Cells(0)
        m_launcher.btnGo.PerformClick()
    End Sub

    Private Function Opened(Of T As Form)(ByVal band As Button, ByVal row As String) As T
        Go(band, row)
        Return Application.OpenForms.OfType(Of T)().Single()
    End Function

    <Fact>
    Public Sub BufferAndElimination_OpenUnderTheirFunctionNames_WithTheLayersInBothLists_AndRefuseNext()
        Using buffer = Opened(Of a.BufferOrEliminationWizard)(m_launcher.bndGeoproc, "a.BufferOrEliminationWizard(" & a.BufferOrElimination.sGBufferName & ")")
            Assert.Equal(Parcels, buffer.cmbLay.Items.Cast(Of Object)().ToArray())
            Assert.Equal(Parcels, buffer.cmbLay1.Items.Cast(Of Object)().ToArray())
            Assert.False(buffer.Wizard1.btnNext.Enabled)
            Assert.Equal(a.BufferOrElimination.sGBufferName, buffer.Wizard1.HelpTitle)
        End Using
        Using elimination = Opened(Of a.BufferOrEliminationWizard)(m_launcher.bndPolygons, "a.BufferOrEliminationWizard(" & a.BufferOrElimination.sGEliminationName & ")")
            Assert.False(elimination.Wizard1.btnNext.Enabled)
            Assert.Equal(a.BufferOrElimination.sGEliminationName, elimination.Wizard1.HelpTitle)
        End Using
    End Sub

    <Fact>
    Public Sub LayerDialogs_OpenFromTheirBands_OnTheLayersOfTheMap()
        Using snapShape = Opened(Of a.ET_Snap_Shape)(m_launcher.bndBasic, "a.ET_Snap_Shape")
            Assert.Equal(Parcels, snapShape.cmbLay.Items.Cast(Of Object)().ToArray())
        End Using
        Using snapTol = Opened(Of a.ET_Snap_Tol)(m_launcher.bndBasic, "a.ET_Snap_Tol")
            Assert.Equal(Parcels, snapTol.cmbLay.Items.Cast(Of Object)().ToArray())
        End Using
        Using coding = Opened(Of GeoWizard.Create_Coding_Frequency_Table)(m_launcher.bndBasic, "GeoWizard.Create_Coding_Frequency_Table")
            Assert.Equal(Parcels, coding.cmbLay.Items.Cast(Of Object)().ToArray())
        End Using
        Using mapper = Opened(Of VelriVan.FieldMapper)(m_launcher.bndGeoproc, "VelriVan.FieldMapper")
            Assert.Equal(Parcels, mapper.cmbLay.Items.Cast(Of Object)().ToArray())
        End Using
    End Sub

    <Fact>
    Public Sub InfoDialogs_OpenFromTheirBands_AndEndWithOK()
        For Each place In {(m_launcher.bndPolylines, GetType(a.rem_crosses)), (m_launcher.bndConvert, GetType(a.rem_oph_oph_TRIPLE_polygon_POINTS_wizard)), (m_launcher.bndSurface, GetType(a.REM_CONTOUR_POLYGON_ISLANDS_WIZARD_info))}
            Dim seen = DialogTests.DialogTests.Answering(Sub() Go(place.Item1, place.Item2.FullName), Sub(f) f.AcceptButton.PerformClick())
            Assert.IsType(place.Item2, seen.Single())
            Assert.Equal(DialogResult.OK, seen.Single().DialogResult)
        Next
    End Sub

    ' The dialogs that only gather choices for a caller: each refuses Next until its first page's
    ' choices are made, opens the help on F1 pressed in its first list (the form sees the key first)
    ' and closes with its Cancel. The snap, coding and field-mapping ones, their
    ' layers and output chosen, list the layer's fields on their second page, where Finish (once a
    ' field is moved over, in those that move fields between lists) ends them with OK.
    <Fact>
    Public Sub GatheringDialogs_RefuseNextWithNothingChosen_AndCloseWithTheirFinishAndCancel()
        Dim snapCodingAndMapper = {(m_launcher.bndBasic, "a.ET_Snap_Shape"), (m_launcher.bndBasic, "a.ET_Snap_Tol"), (m_launcher.bndBasic, "GeoWizard.Create_Coding_Frequency_Table"), (m_launcher.bndGeoproc, "VelriVan.FieldMapper")}
        For Each place In snapCodingAndMapper.Concat({(m_launcher.bndMisc, "a.NewDatasetWizard"), (m_launcher.bndBasic, "a.Form8"), (m_launcher.bndBasic, "VelriVan.frmWizard")})
            Dim dialog = Gathering(place.Item1, place.Item2)
            Assert.False(WizardOf(dialog).btnNext.Enabled)
            Dim list = WizardTests.AllControls(dialog).OfType(Of ComboBox)().First()
            Assert.EndsWith(Path.Combine("help", "VelriVan.chm"), HostTests.HostTests.HelpViewerOpened(Sub() PressKey(list, Keys.F1)))
            WizardOf(dialog).btnCancel.PerformClick()
            Assert.True(dialog.IsDisposed)
        Next
        For Each place In snapCodingAndMapper
            Dim dialog = Gathering(place.Item1, place.Item2)
            Dim wiz = WizardOf(dialog)
            ToSecondPage(dialog)
            Dim lists = WizardTests.AllControls(dialog).OfType(Of ListBox)()
            Dim over = ButtonOf(dialog, ">")
            If over IsNot Nothing Then
                Assert.False(wiz.btnFinish.Enabled)
                lists.First().SelectedItem = "NAME"
                over.PerformClick()
            End If
            Assert.Contains("NAME", lists.SelectMany(Function(l) l.Items.Cast(Of String)()))
            wiz.btnFinish.PerformClick()
            Assert.Equal(DialogResult.OK, dialog.DialogResult)
            Assert.True(dialog.IsDisposed)
        Next
    End Sub

    ' Chooses the first item of each layer list and, where the page has the save dialog's button, an
    ' output, then presses Next.
    Private Sub ToSecondPage(ByVal dialog As Form)
        For Each layers In WizardTests.AllControls(dialog).OfType(Of ComboBox)()
            layers.SelectedIndex = 0
        Next
        Dim browse = ButtonOf(dialog, "...")
        If browse IsNot Nothing Then Answering(AddressOf browse.PerformClick, Output("out"))
        WizardOf(dialog).btnNext.PerformClick()
    End Sub

    ' A field picked from the list over a cell of the grid's new row stays in the cell up to Finish:
    ' the coding dialog's first pick (its click makes the cell current, no edit begun), and the snap
    ' dialog's pick after Esc has ended the edit that its click on the current cell began.
    <Fact>
    Public Sub GridDialogs_KeepAFieldPickedForTheNewRow_UpToFinish()
        Dim coding = Opened(Of GeoWizard.Create_Coding_Frequency_Table)(m_launcher.bndBasic, "GeoWizard.Create_Coding_Frequency_Table")
        ToSecondPage(coding)
        Dim paired = coding.pFlexGrid.Rows(0).Cells(coding.PairedField.Index)
        ClickCell(paired)
        PickItem(coding.lstFields, "NAME")
        Assert.Equal("NAME", paired.Value)
        Assert.Equal("NAME", AtFinish(coding, paired))
        Dim snap = Opened(Of a.ET_Snap_Tol)(m_launcher.bndBasic, "a.ET_Snap_Tol")
        ToSecondPage(snap)
        Dim field = snap.pFlexGrid.Rows(0).Cells(snap.Column1.Index)
        ClickCell(field)
        Assert.True(field.IsInEditMode)
        PressKey(snap.pFlexGrid, Keys.Escape)
        Assert.False(field.IsInEditMode)
        PickItem(snap.lstFields, "NAME")
        Assert.Equal("NAME", field.Value)
        Assert.Equal("NAME", AtFinish(snap, field))
    End Sub

    ' Presses the key in the control, as the window system hands it a key down.
    Friend Shared Sub PressKey(ByVal c As Control, ByVal key As Keys)
        GetType(Control).GetMethod("ProcessKeyMessage", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(c, {Message.Create(c.Handle, &H100, New IntPtr(key), IntPtr.Zero)})
    End Sub

    ' Clicks the cell as a user does: the mouse pressed, released and clicked over it.
    Private Shared Sub ClickCell(ByVal cell As DataGridViewCell)
        Dim shown = cell.DataGridView.GetCellDisplayRectangle(cell.ColumnIndex, cell.RowIndex, False)
        Dim at As New MouseEventArgs(MouseButtons.Left, 1, shown.X + shown.Width \ 2, shown.Y + shown.Height \ 2, 0)
        For Each method In {"OnMouseDown", "OnMouseUp", "OnMouseClick"}
            Raise(cell.DataGridView, method, at)
        Next
    End Sub

    ' Clicks the item of the list shown over a cell.
    Private Shared Sub PickItem(ByVal list As ListBox, ByVal item As String)
        Assert.True(list.Visible)
        list.SelectedItem = item
        Raise(list, "OnClick", EventArgs.Empty)
    End Sub

    ' Presses Finish: the cell's value as the dialog closes with OK.
    Private Shared Function AtFinish(ByVal dialog As Form, ByVal cell As DataGridViewCell) As Object
        Dim value As Object = Nothing
        AddHandler dialog.FormClosing, Sub() value = cell.Value
        WizardOf(dialog).btnFinish.PerformClick()
        Assert.Equal(DialogResult.OK, dialog.DialogResult)
        Return value
    End Function

    ' The dialog that Go opens: the newest form.
    Private Function Gathering(ByVal band As Button, ByVal row As String) As Form
        Go(band, row)
        Return Application.OpenForms.Cast(Of Form)().Last()
    End Function

    Private Shared Function WizardOf(ByVal dialog As Form) As NorlaTro.Wizard
        Return dialog.Controls.OfType(Of NorlaTro.Wizard)().Single()
    End Function

    <Fact>
    Public Sub ADialogOnAnEmptyMap_SaysSoAndOpensNothing()
        DialogTests.DialogTests.Started()
        Dim seen = DialogTests.DialogTests.Answering(Sub() Go(m_launcher.bndBasic, "a.ET_Snap_Tol"), Sub(f) Return)
        Assert.Single(seen)
        Assert.Empty(Application.OpenForms.OfType(Of a.ET_Snap_Tol)())
    End Sub

    <Fact>
    Public Sub FieldsWizard_NeedsAnOutputUnlessTheLayerIsKept_AndEndsWithTheChosenField()
        Using wiz = Opened(Of VelriVan.frmWizard)(m_launcher.bndBasic, "VelriVan.frmWizard")
            wiz.cmbLay.SelectedIndex = 0
            Assert.False(wiz.WizardPage1.NextEnabled)
            Answering(Sub() wiz.cmdResultShape.PerformClick(), Path.Combine(m_folder, "out.shp"))
            Assert.True(wiz.WizardPage1.NextEnabled)
            wiz.txtResult.Text = ""
            wiz.opSame.PerformClick()
            Assert.True(wiz.WizardPage1.NextEnabled)
            wiz.Wizard1.btnNext.PerformClick()
            Assert.Contains("NAME", wiz.lstFields.Items.Cast(Of String)())
            Assert.False(wiz.WizardPage2.FinishEnabled)
            wiz.lstFields.SelectedItem = "NAME"
            wiz.Wizard1.btnFinish.PerformClick()
            Assert.Equal(DialogResult.OK, wiz.DialogResult)
        End Using
    End Sub

    <Fact>
    Public Sub ListWizard_MovesFieldsBetweenItsLists_AndGivesEachChosenOneARow()
        Using wiz = Opened(Of a.Form8)(m_launcher.bndBasic, "a.Form8")
            wiz.cmbLay.SelectedIndex = 0
            Answering(Sub() wiz.cmdResultShape.PerformClick(), Path.Combine(m_folder, "out.shp"))
            wiz.Wizard1.btnNext.PerformClick()
            Assert.Contains("NAME", wiz.lst1.Items.Cast(Of String)())
            Assert.False(wiz.WizardPage2.NextEnabled)
            wiz.lst1.SelectedItem = "NAME"
            wiz.cmd0.PerformClick()
            Assert.Equal(New Object() {"NAME"}, wiz.lst2.Items.Cast(Of Object)().ToArray())
            wiz.cmd3.PerformClick()
            wiz.cmd4.PerformClick()
            Assert.Empty(wiz.lst2.Items)
            Assert.False(wiz.WizardPage2.NextEnabled)
            wiz.lst1.SelectedItem = "NAME"
            wiz.cmd0.PerformClick()
            wiz.Wizard1.btnNext.PerformClick()
            Assert.Equal("NAME", wiz.pFlexGrid.Rows(0).Cells(0).Value)
            wiz.Wizard1.btnFinish.PerformClick()
            Assert.Equal(DialogResult.OK, wiz.DialogResult)
        End Using
    End Sub

    ' Raises a control's event as a click of the user does (OnCellClick, OnClick, the mouse's).
    Private Shared Sub Raise(ByVal c As Control, ByVal method As String, ByVal e As EventArgs)
        c.GetType().GetMethod(method, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(c, {e})
    End Sub

    <Fact>
    Public Sub NewDatasetWizard_TakesTheMapsSpatialReference_AndPicksFieldTypesInItsGrid()
        File.WriteAllText(Path.Combine(m_folder, "parcels.prj"), "PROJCS[""Grid 32"",GEOGCS[""GCS"",DATUM[""D"",SPHEROID[""S"",6378137,298.257]],PRIMEM[""Greenwich"",0],UNIT[""Degree"",0.0174532925199433]],PROJECTION[""Transverse_Mercator""],UNIT[""Meter"",1]]")
        DialogTests.DialogTests.Started(Path.Combine(m_folder, "parcels.shp"))
        Using wiz = Opened(Of a.NewDatasetWizard)(m_launcher.bndMisc, "a.NewDatasetWizard")
            Assert.Equal("Grid 32", wiz.labSRef.Text)
            Assert.Equal(3, wiz.cmbType.Items.Count)
            wiz.cmbType.SelectedIndex = 1
            Assert.False(wiz.chkZ.Enabled)
            Assert.False(wiz.WizardPage1.NextEnabled)
            Answering(Sub() wiz.cmdResultShape.PerformClick(), Path.Combine(m_folder, "new.shp"))
            Assert.True(wiz.WizardPage1.NextEnabled)
            wiz.Wizard1.btnNext.PerformClick()
            Raise(wiz.pFlexGrid, "OnCellClick", New DataGridViewCellEventArgs(wiz.Column2.Index, 0))
            Assert.True(wiz.lstOptions.Visible)
            wiz.lstOptions.SelectedItem = "Double"
            Raise(wiz.lstOptions, "OnClick", EventArgs.Empty)
            Assert.Equal("Double", wiz.pFlexGrid.Rows(0).Cells(wiz.Column2.Index).Value)
            Assert.False(wiz.lstOptions.Visible)
            wiz.Wizard1.btnFinish.PerformClick()
            Assert.Equal(DialogResult.OK, wiz.DialogResult)
        End Using
    End Sub
End Class
End Namespace
