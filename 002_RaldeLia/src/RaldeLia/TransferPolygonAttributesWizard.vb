' Runs a three-page wizard that transfers attributes between two polygon layers of the focused
' ArcMap map. Page one picks a source layer (cmbLay), a second layer from the rest (cmbLay1) and
' an output dataset (stored in pTargetFeatureClass). Page two moves fields of the cmbLay1 layer
' from lst1 into lst2. Page three lists each lst2 field in pFlexGrid with a value chosen from a
' popup list. Finish turns the grid rows into a field-match object and hands it, the two layer
' names and the output path to pWGTEGeneralFR, then shows the result in a summary form.
Imports ESRI.ArcGIS.Carto

Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Geodatabase

Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.esriSystem


Namespace RaldeLia
Public Class TransferPolygonAttributesWizard

    ''' <summary>
    ''' Filled by OutputDataset.Choose when the output is chosen, and read again on Finish.
    ''' </summary>
    Dim pTargetFeatureClass As OutputClassInfo
    ''' <summary>
    ''' Created at the end of the constructor and used only in Wizard1_FinishClick, where
    ''' ET_TransferAttributesRun does the transfer.
    ''' </summary>
    Dim pWGTEGeneralFR As etgw_100_92.WGTEGeneralFR
    ''' <summary>
    ''' Cell that pFlexGrid_CellClick last stored, so that lstOptions_Click and lstFields_Click
    ''' later write their choice back into that same cell.
    ''' </summary>
    Dim columIndex As Integer
    Dim rowIndex As Integer


    Sub New()

        ' Lets pending window messages be processed before the designer controls are built.
        System.Windows.Forms.Application.DoEvents()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        Dim i As Integer
        Dim pLayer As Collection
        pLayer = New Collection
        pLayer = GetPolygonLayers(ResourceText.GetText(7513))

        ' When GetPolygonLayers returns Nothing or an empty collection, the form is closed and the
        ' constructor returns early, so pWGTEGeneralFR and the page help texts are not set.
        If pLayer Is Nothing Then
            MsgBox(ResourceText.GetText(109534), MsgBoxStyle.OkOnly, ResourceText.GetText(109593))
            Me.Close()
            Exit Sub
        Else

            If pLayer.Count = 0 Then
                MsgBox(ResourceText.GetText(109534), MsgBoxStyle.OkOnly, ResourceText.GetText(109593))
                Me.Close()
                Exit Sub
            Else
                ' The result is a VB Collection, which is 1-based, so the loop runs from 1 to
                ' Count.
                For i = 1 To pLayer.Count
                    cmbLay.Items.Add(pLayer.Item(i))
                Next

            End If

        End If
        pWGTEGeneralFR = New etgw_100_92.WGTEGeneralFR
        ' All three pages share the help text of page one.
        Me.WizardPage1.HelpText = ResourceText.GetText(140995)
        Me.WizardPage2.HelpText = Me.WizardPage1.HelpText
        Me.WizardPage3.HelpText = Me.WizardPage1.HelpText
    End Sub

    Private Sub TransferPolygonAttributesWizard_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode
            Case Windows.Forms.Keys.F1
                ShowHelpTopic(Me.Handle.ToInt32, ResourceText.GetText(140936))
        End Select
    End Sub

    Private Sub CallHelp() Handles Wizard1.HelpClick
        ShowHelpTopic(Me.Handle.ToInt32, ResourceText.GetText(140936))
    End Sub
    Private Sub Wizard1_CancelClick() Handles Wizard1.CancelClick

        Dim result As MsgBoxResult
        result = MsgBox(ResourceText.GetText(109046), MsgBoxStyle.YesNo + MsgBoxStyle.Question, ResourceText.GetText(109131))

        Select Case result
            Case MsgBoxResult.Yes
                Me.Close()

            Case MsgBoxResult.No

        End Select

    End Sub

    ''' <summary>
    ''' Entering page 2 re-checks Next against lst2; entering page 3 rebuilds pFlexGrid with one row
    ''' per lst2 field, in lst2 order.
    ''' </summary>
    Private Sub Wizard1_OnMoveNext(ByVal nextPage As NorlaTro.WizardPage) Handles Wizard1.OnMoveNext
        If nextPage Is Me.WizardPage2 Then
            Me.SelectedHasValueGrid()
        ElseIf nextPage Is Me.WizardPage3 Then
            Dim i As Integer
            With pFlexGrid
                .RowCount = lst2.Items.Count
                Dim t As Double = pFlexGrid.Rows(0).Height
                For i = 0 To .RowCount - 1
                    Dim fieldName As String = lst2.Items.Item(i).ToString
                    .Rows(i).Cells(0).Value = fieldName

                    ' The type comes from the cmbLay1 layer. Two resource type names are mapped to
                    ' default labels for column 1, and any other type is shown as it stands.
                    Dim tyData As String = GetFieldType(cmbLay1.Text, fieldName)
                    If tyData = ResourceText.GetText(49500) Then
                        .Rows(i).Cells(1).Value = ResourceText.GetText(85282)
                    ElseIf tyData = ResourceText.GetText(49493) Then
                        .Rows(i).Cells(1).Value = ResourceText.GetText(85260)
                    Else
                        .Rows(i).Cells(1).Value = tyData
                    End If
                    t = t + .Rows(i).Height
                Next
            End With
            ' Enables Finish as soon as the grid is filled.
            Call WizardPage3_Activated()
        End If

    End Sub

    Private Sub Wizard1_FinishClick() Handles Wizard1.FinishClick
        Dim myApp As ESRI.ArcGIS.Framework.IApplication = CType(App, ESRI.ArcGIS.Framework.IApplication)

        Dim pMxDoc As ESRI.ArcGIS.ArcMapUI.IMxDocument = CType(myApp.Document, ESRI.ArcGIS.ArcMapUI.IMxDocument)
        Dim pMap As ESRI.ArcGIS.Carto.IMap = pMxDoc.FocusMap

        Dim tittle As String = Me.Text
        Dim i As Integer
        Dim outPutFeatureClass As String = cmbLay.Text
        Dim targetFeatureClass As String = cmbLay1.Text
        Dim targetPathName As String = pTargetFeatureClass.fullName
        ' With classReplace set, the output must pass TestAppendData first; otherwise a red
        ' message is shown, txtResult is cleared and the wizard stays open without running the
        ' transfer.
        If pTargetFeatureClass.classReplace Then
            If TestAppendData(pTargetFeatureClass.locationPath, pTargetFeatureClass.baseName, pTargetFeatureClass.locationCategory) = False Then
                Wizard1.labDescription.Text = ResourceText.GetText(110463) & pTargetFeatureClass.fullName & ResourceText.GetText(110498)
                Wizard1.labDescription.ForeColor = Color.Red
                txtResult.Text = ""
                Exit Sub
            End If
        End If
        ' Build array with selected fields
        Dim selectedFields() As String
        ReDim selectedFields(lst2.Items.Count - 1)
        For i = 0 To lst2.Items.Count - 1
            selectedFields(i) = lst2.Items.Item(i).ToString
        Next
        ' Late-bound object created from a ProgID held in the resources; Add is called with the
        ' source field name first and the column 1 value second.
        Dim matchFields As Object
        matchFields = CreateObject(ResourceText.GetText(77370))

        For i = 0 To pFlexGrid.RowCount - 1
            Dim sourceField As String = pFlexGrid.Rows(i).Cells(0).Value.ToString
            Dim matchFieldTarget As String = pFlexGrid.Rows(i).Cells(1).Value.ToString
            ' Len of a String converted to Boolean is True for any non-empty text, so only rows
            ' with a column 1 value become matches.
            If Len(matchFieldTarget) Then
                Call matchFields.Add(sourceField, matchFieldTarget)
            End If
        Next
        Dim args As String = String.Empty
        Dim fieldSelection As String = ResourceText.GetText(109163)

        ETGWLog.WriteToLog(ResourceText.GetText(109206), tittle, True)

        ' args goes in empty; when the run fails and args comes back with text, that text is shown
        ' in the summary instead of the generic failure message.
        Dim result As Boolean = pWGTEGeneralFR.ET_TransferAttributesRun(outPutFeatureClass, targetFeatureClass, targetPathName, matchFields, fieldSelection, pMap, args)
        Dim myForm As New RaldeLia.FSummary
        myForm.Text = tittle
        If result = True Then

            myForm.Box.Text = ResourceText.GetText(53674)
            ETGWLog.WriteToLog(ResourceText.GetText(109219), tittle, True)

            ETGWLog.WriteToLog(ResourceText.GetText(109238), "", False)
        Else
            If args = String.Empty Then
                myForm.Box.Text = ResourceText.GetText(109329)
            Else
                myForm.Box.Text = args
            End If

            ETGWLog.WriteToLog(ResourceText.GetText(109519), tittle, True)

            ETGWLog.WriteToLog(ResourceText.GetText(109238), "", False)
        End If
        ' The summary opens at the wizard's own top-left corner and is modal, so the wizard closes
        ' only after it is dismissed.
        myForm.StartPosition = FormStartPosition.Manual
        myForm.Left = Me.Left
        myForm.Top = Me.Top
        Dim res As DialogResult = myForm.ShowDialog
        myForm.Dispose()
        Me.Close()

        freeObject(pMxDoc)
        freeObject(pMap)

    End Sub

    ''' <summary>
    ''' Shows the rest of page one and refills cmbLay1 with every polygon layer except the one
    ''' chosen here; for layers A, B and C with B chosen, cmbLay1 gets A and C. Clearing cmbLay1
    ''' leaves it with no selection, so SelectedHasValue disables Next.
    ''' </summary>
    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged

        Me.cmdResultShape.Visible = True
        Me.txtResult.Visible = True
        Me.labS1.Visible = True
        Me.labS2.Visible = True
        Me.cmbLay1.Visible = True
        Dim i As Integer
        Dim pLayer As Collection
        pLayer = New Collection
        Me.cmbLay1.Items.Clear()
        Me.cmbLay1.Text = String.Empty
        pLayer = GetPolygonLayers(ResourceText.GetText(7513))
        For i = 1 To pLayer.Count
            If Me.cmbLay.Text = CStr(pLayer.Item(i)) Then
            Else
                Me.cmbLay1.Items.Add(pLayer.Item(i))
            End If

        Next
        Me.SelectedHasValue()
    End Sub

    Private Sub cmdResultShape_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdResultShape.Click
        ' Without a source layer, only a message is shown and no output is chosen.
        If cmbLay.SelectedIndex < 0 Then
            Call MsgBox(ResourceText.GetText(110688), MsgBoxStyle.OkOnly, ResourceText.GetText(214))
        Else

            ' OutputDataset.Choose fills pTargetFeatureClass. When it returns False, txtResult is emptied,
            ' which keeps Next disabled.
            If OutputDataset.Choose(ResourceText.GetText(110739), pTargetFeatureClass, Me) Then
                Me.txtResult.Text = pTargetFeatureClass.fullName
            Else
                Me.txtResult.Text = String.Empty
            End If
            SelectedHasValue()
        End If
    End Sub


    ''' <summary>
    ''' Fills lst1 with the editable fields of the named layer, leaving out Blob, Geometry, OID and
    ''' Date fields and one field name held in the resources.
    ''' </summary>
    Private Sub LoadFields(ByVal outPutFeatureClass As String)
        Dim pFeatureLayer As IFeatureLayer = getLayerByName(outPutFeatureClass)

        Dim pFeatureClass As ESRI.ArcGIS.Geodatabase.IFeatureClass = pFeatureLayer.FeatureClass
        Dim pFields As ESRI.ArcGIS.Geodatabase.IFields = pFeatureClass.Fields

        Dim Field As ESRI.ArcGIS.Geodatabase.IField
        Dim i As Integer
        Me.lst1.Items.Clear()
        For i = 0 To pFields.FieldCount - 1
            Field = pFields.Field(i)
            If Field.Editable Then
                If Field.Type <> esriFieldType.esriFieldTypeBlob And _
                   Field.Type <> esriFieldType.esriFieldTypeGeometry And _
                   Field.Type <> esriFieldType.esriFieldTypeOID And _
                   Field.Type <> esriFieldType.esriFieldTypeDate Then

                    If Field.Name <> ResourceText.GetText(69028) Then

                        Me.lst1.Items.Add(Field.Name)
                    End If
                End If

            End If

        Next

    End Sub

    ''' <summary>
    ''' Next on page one is enabled only when both combo boxes have a selection and an output path
    ''' is set.
    ''' </summary>
    Private Sub SelectedHasValue()
        If Me.cmbLay.SelectedIndex < 0 Then

            Me.Wizard1.CurrentPage.NextEnabled = False
            Exit Sub

        ElseIf Me.cmbLay1.SelectedIndex < 0 Then

            Me.Wizard1.CurrentPage.NextEnabled = False
            Exit Sub
        ElseIf Me.txtResult.Text = String.Empty Then

            Me.Wizard1.CurrentPage.NextEnabled = False
            Exit Sub

        Else

            Me.Wizard1.CurrentPage.NextEnabled = True

        End If

    End Sub
    ''' <summary>
    ''' A selection in either list clears the other list's selection, whose own handler then
    ''' disables its move button, so only one direction can be used at a time.
    ''' </summary>
    Private Sub lst1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lst1.SelectedIndexChanged
        If lst1.Items.Count > 0 Then
            If Me.lst1.SelectedItems.Count > 0 Then

                Me.cmd0.Enabled = True
                Me.lst2.ClearSelected()
            Else
                Me.cmd0.Enabled = False
            End If
        Else
            Me.cmd0.Enabled = False
        End If
    End Sub
    Private Sub lst2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lst2.SelectedIndexChanged
        If Me.lst2.Items.Count > 0 Then

            If Me.lst2.SelectedItems.Count > 0 Then
                Me.cmd1.Enabled = True
                Me.lst1.ClearSelected()
            Else
                Me.cmd1.Enabled = False
            End If
        Else
            Me.cmd1.Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' Selected items are copied first, in ascending order, and then removed from the highest index
    ''' down; with items 1 and 3 selected, removing 1 first would shift item 3 to index 2 and remove
    ''' the wrong entry.
    ''' </summary>
    Private Sub cmd0_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd0.Click

        Dim i As Integer

        For i = 0 To Me.lst1.Items.Count - 1
            If lst1.GetSelected(i) Then
                Me.lst2.Items.Add(lst1.Items.Item(i))

            End If
        Next


        For i = Me.lst1.Items.Count - 1 To 0 Step -1
            If lst1.GetSelected(i) Then
                Me.lst1.Items.RemoveAt(i)
            End If
        Next

        Call SelectedHasValueGrid()
    End Sub

    ''' <summary>
    ''' Same copy-then-remove order as cmd0_Click, moving fields from lst2 back to lst1.
    ''' </summary>
    Private Sub cmd1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd1.Click
        Dim i As Integer


        For i = 0 To Me.lst2.Items.Count - 1
            If lst2.GetSelected(i) Then
                Me.lst1.Items.Add(lst2.Items.Item(i))

            End If
        Next
        For i = Me.lst2.Items.Count - 1 To 0 Step -1
            If lst2.GetSelected(i) Then
                Me.lst2.Items.RemoveAt(i)
            End If
        Next

        Call SelectedHasValueGrid()
    End Sub

    ''' <summary>
    ''' Next on page two depends only on lst2 having at least one field.
    ''' </summary>
    Private Sub SelectedHasValueGrid()
        Dim itemCount As Integer = Me.lst2.Items.Count
        If itemCount = 0 Then
            Me.Wizard1.CurrentPage.NextEnabled = False
            Exit Sub
        Else
            Me.Wizard1.CurrentPage.NextEnabled = True
        End If
    End Sub

    ''' <summary>
    ''' Any exception, such as a cell with no value, is swallowed by the empty Catch, and the click
    ''' then does nothing further.
    ''' </summary>
    Private Sub pFlexGrid_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles pFlexGrid.CellClick
        Try
            ' Header-row clicks give RowIndex -1 and are ignored.
            If e.RowIndex = -1 Then
                Exit Sub
            End If
            columIndex = e.ColumnIndex
            rowIndex = e.RowIndex
            Dim cellValue As String = pFlexGrid.Item(columIndex, rowIndex).Value.ToString
            lstOptions.Visible = False

            lstFields.Visible = False
            If rowIndex > -1 Then
                lstOptions.Visible = False
                Select Case columIndex
                    Case 1

                        Dim rec As Rectangle = pFlexGrid.GetCellDisplayRectangle(columIndex, rowIndex, True)

                        Dim tyData As String = pFlexGrid.Item(0, rowIndex).Value.ToString
                        Dim selApli As String = GetFieldType(cmbLay1.Text, tyData)

                        ' The cell rectangle is relative to the grid, so the offsets of Wizard1,
                        ' WizardPage3 and the grid are added to place lstOptions over the cell.
                        Dim x As Integer = Me.Wizard1.Left + Me.WizardPage3.Left + pFlexGrid.Left + rec.Left
                        Dim y As Integer = Me.Wizard1.Top + Me.WizardPage3.Top + pFlexGrid.Top + rec.Top

                        Dim cellSize As Size = pFlexGrid.Item(columIndex, rowIndex).Size
                        Dim W As Integer = cellSize.Width
                        Dim H As Integer
                        Dim tyList() As String
                        ReDim tyList(0)
                        tyList(0) = ResourceText.GetText(85282)

                        Dim tyListF() As String
                        ReDim tyListF(2)
                        tyListF(0) = ResourceText.GetText(85260)
                        tyListF(1) = ResourceText.GetText(85271)
                        tyListF(2) = ResourceText.GetText(85282)
                        ' One resource type gets a three-entry list and another gets a one-entry
                        ' list, but the list is made visible only for the first type.
                        If selApli = ResourceText.GetText(49493) Then
                            lstOptions.DataSource = tyListF
                        ElseIf selApli = ResourceText.GetText(49500) Then
                            lstOptions.DataSource = tyList
                        End If
                        ' Height is 15 per entry, with a cap of 80 above five entries; the
                        ' three-entry list is 45 high.
                        If lstOptions.Items.Count > 5 Then
                            H = 80
                        Else
                            H = (lstOptions.Items.Count * 15)
                        End If
                        lstOptions.Location = New System.Drawing.Point(x, y)
                        lstOptions.Width = W
                        lstOptions.Height = H
                        ' Preselects the cell's current value in the popup list.
                        lstOptions.SelectedItem = cellValue
                        If selApli = ResourceText.GetText(49493) Then
                            lstOptions.Visible = True
                        End If
                End Select

            End If
        Catch
        End Try
    End Sub

    Private Sub lstOptions_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstOptions.Click
        pFlexGrid(columIndex, rowIndex).Value = lstOptions.Text
        lstOptions.Visible = False
        Call WizardPage3_Activated()
    End Sub
    Private Sub lstFields_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstFields.Click
        pFlexGrid(columIndex, rowIndex).Value = lstFields.Text
        lstFields.Visible = False
        Call WizardPage3_Activated()
    End Sub


    ''' <summary>
    ''' The loop reads both columns of every row without using the values; the method's effect is to
    ''' enable Finish.
    ''' </summary>
    Private Sub WizardPage3_Activated()
        Dim i As Integer = 0
        Dim fIdenTarget As String
        Dim fIdenSource As String

        For i = 0 To pFlexGrid.Rows.Count - 1
            fIdenSource = pFlexGrid.Item(1, i).Value.ToString
            fIdenTarget = pFlexGrid.Item(0, i).Value.ToString

        Next

        Me.Wizard1.CurrentPage.FinishEnabled = True
    End Sub

    ''' <summary>
    ''' Choosing the cmbLay1 layer reloads lst1 with its fields and empties lst2, so earlier field
    ''' choices are discarded.
    ''' </summary>
    Private Sub cmbLay1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLay1.SelectedIndexChanged
        Me.LoadFields(cmbLay1.Text)
        Me.lst2.Items.Clear()
        Me.SelectedHasValue()
    End Sub


End Class
End Namespace
