' Runs a three-page wizard dialog that collects a layer, an output dataset and a list of fields,
' with a setting for each field. The constructor fills the layer combo and closes the dialog at
' once if there is nothing to list. Page one needs a layer and an output before Next is enabled.
' On page two, fields are moved between lst1 and lst2, and lst2 must hold at least one field for
' Next to be enabled. Page three's grid gets its rows from lst2, and its cells are set through
' lstOptions. Finish returns OK with the choices left in the controls, while Cancel only closes
' the dialog.
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Framework

Namespace a
Partial Friend Class Form8
    Dim pGeneralUtilities As GeneralUtilities
    Dim pGeneralUtilitiesFR As etgw_100_92.WGTEGeneralFR
    Dim sSTIP, MDMM As Integer
    Public Sub New()
        MyBase.New()
        Application.DoEvents()
        Me.InitializeComponent()
        Dim M As New Collection
        Dim R As String = StringTable.GetText(49181)
        M = GeneralModule.GetLayerList(R)
        ' A missing list and an empty one both end in the same message and close, before any
        ' handler is attached.
        If M Is Nothing Then
            Dim rv As MsgBoxResult = MsgBox(StringTable.GetText(109534), MsgBoxStyle.OkOnly, StringTable.GetText(109593))
            Me.Close()
            Exit Sub
        End If
        Dim PS As Integer = 0
        If M.Count = PS Then
            Dim rv As MsgBoxResult = MsgBox(StringTable.GetText(109534), MsgBoxStyle.OkOnly, StringTable.GetText(109593))
            Me.Close()
            Exit Sub
        End If
        Dim Q As Integer
        ' The Collection is 1-based, so with three layers Q runs 1, 2, 3 and adds M(1) to M(3).
        For Q = 1 To M.Count
            Me.cmbLay.Items.Add(M(Q))
        Next
        pGeneralUtilitiesFR = New etgw_100_92.WGTEGeneralFRClass()
        Me.WizardPage1.HelpText = StringTable.GetText(117275)
        Me.WizardPage2.HelpText = Me.WizardPage1.HelpText
        ' Handlers are attached only after the combo is filled, so filling it runs none of them.
        AddHandler Me.KeyDown, AddressOf Form8_KeyDown
        AddHandler Me.Wizard1.FinishClick, AddressOf Wizard1_FinishClick
        AddHandler Me.Wizard1.OnMoveNext, AddressOf Wizard1_OnMoveNext
        AddHandler Me.Wizard1.CancelClick, AddressOf Wizard1_CancelClick
        AddHandler Me.Wizard1.HelpClick, AddressOf Wizard1_HelpClick
        AddHandler Me.cmdResultShape.Click, AddressOf cmdResultShape_Click
        AddHandler Me.cmbLay.SelectedIndexChanged, AddressOf cmbLay_SelectedIndexChanged
        AddHandler Me.cmd1.Click, AddressOf cmd1_Click
        AddHandler Me.cmd0.Click, AddressOf cmd0_Click
        AddHandler Me.lst2.SelectedIndexChanged, AddressOf lst2_SelectedIndexChanged
        AddHandler Me.lst1.SelectedIndexChanged, AddressOf lst1_SelectedIndexChanged
        AddHandler Me.lstOptions.Click, AddressOf lstOptions_Click
        AddHandler Me.cmd4.Click, AddressOf cmd4_Click
        AddHandler Me.cmd3.Click, AddressOf cmd3_Click
        AddHandler Me.pFlexGrid.CellClick, AddressOf pFlexGrid_CellClick
    End Sub

    Private Sub Form8_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
        If e.KeyCode = Keys.F1 Then Wizard1_HelpClick()
    End Sub

    ''' <summary>The choices are made: the dialog ends with OK, its controls holding them for the caller.</summary>
    Private Sub Wizard1_FinishClick()
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>The second page lists the layer's fields to choose from; the third has a row for each chosen one.</summary>
    Private Sub Wizard1_OnMoveNext(ByVal page As NorlaTro.WizardPage)
        If page Is WizardPage2 Then
            ' Entering page two lists the fields again and empties lst2, so earlier picks are
            ' dropped and Next stays off until a field is moved across.
            RaldeLia.DialogLists.ListFields(lst1, cmbLay.Text)
            lst2.Items.Clear()
            WizardPage2.NextEnabled = False
        ElseIf page Is WizardPage3 Then
            ' The grid is rebuilt on each entry, so going back and changing the picks leaves no
            ' stale rows.
            pFlexGrid.Rows.Clear()
            For Each item In lst2.Items
                pFlexGrid.Rows.Add(item)
            Next
        End If
    End Sub

    Private Sub Wizard1_CancelClick()
        Me.Close()
    End Sub

    Private Sub Wizard1_HelpClick()
        ShowHelpTopic(Me.Handle.ToInt32, "")
    End Sub

    Private Sub cmdResultShape_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim record As RaldeLia.OutputDataset = Nothing
        ' txtResult changes only when Choose returns True, but the Next state is rechecked either
        ' way.
        If RaldeLia.OutputDataset.Choose("", record, Me) Then txtResult.Text = record.fullName
        cmbLay_SelectedIndexChanged(sender, e)
    End Sub

    ''' <summary>Next needs a layer and an output.</summary>
    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)
        ' For example, with a layer selected but txtResult empty, Next stays disabled.
        WizardPage1.NextEnabled = cmbLay.SelectedIndex >= 0 AndAlso txtResult.Text <> ""
    End Sub

    Private Sub cmd0_Click(ByVal sender As Object, ByVal e As EventArgs)
        RaldeLia.DialogLists.MoveItems(lst1, lst2)
        ' Next on page two follows lst2's count after every move.
        WizardPage2.NextEnabled = lst2.Items.Count > 0
    End Sub

    Private Sub cmd1_Click(ByVal sender As Object, ByVal e As EventArgs)
        RaldeLia.DialogLists.MoveItems(lst2, lst1)
        WizardPage2.NextEnabled = lst2.Items.Count > 0
    End Sub

    Private Sub cmd3_Click(ByVal sender As Object, ByVal e As EventArgs)
        RaldeLia.DialogLists.MoveItems(lst1, lst2, True)
        WizardPage2.NextEnabled = lst2.Items.Count > 0
    End Sub

    Private Sub cmd4_Click(ByVal sender As Object, ByVal e As EventArgs)
        RaldeLia.DialogLists.MoveItems(lst2, lst1, True)
        ' Next is switched off directly here instead of being taken from lst2's count.
        WizardPage2.NextEnabled = False
    End Sub

    Private Sub lst1_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)
        ' The move button works only while an item is selected in its source list.
        cmd0.Enabled = lst1.SelectedIndex >= 0
    End Sub

    Private Sub lst2_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)
        cmd1.Enabled = lst2.SelectedIndex >= 0
    End Sub

    Private Sub pFlexGrid_CellClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs)
        ' The clicked cell's row and column place lstOptions, and PickForCell later uses
        ' lstOptions to set that cell's value.
        RaldeLia.DialogLists.ShowAtCell(lstOptions, pFlexGrid, e.RowIndex, e.ColumnIndex)
    End Sub

    Private Sub lstOptions_Click(ByVal sender As Object, ByVal e As EventArgs)
        RaldeLia.DialogLists.PickForCell(lstOptions)
    End Sub
End Class
End Namespace
