' Runs a wizard that dissolves the polygons of one map layer. The user first picks a layer and an
' output target. Then the user moves the fields to dissolve on from lst1 to lst2. Next, each field
' left in lst1 gets a summary rule in the pFlexGrid grid. On Finish, the layer name, the output
' name, the dissolve fields and the grid rules go to ET_DissolvePolygonsRun on the WGTEGeneralFR
' object, and the outcome appears in an fResults dialog. The two list boxes, the grid and the
' chosen layer in cmbLay are the shared state that every page reads.
Option Strict Off
Option Explicit On

Imports ESRI.ArcGIS
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework

Namespace RaldeLia
''' <summary>
''' Wizard form whose pages, lists and grid are defined in its designer part; the event handlers
''' below keep the Next and Finish buttons in step with what the user has chosen.
''' </summary>
Public Class DissolvePolygonsWizard

    ''' <summary>
    ''' Output target filled in by addFgdbChildWS when the output button is used; Finish reads its
    ''' fullName, classReplace, locationPath, baseName and locationCategory.
    ''' </summary>
    Private m_OutputTarget As RaldeLia.modFunctions.DatasetTarget

#Region "Variables"

    ''' <summary>
    ''' Created once in the constructor and used only in Finish to run the dissolve.
    ''' </summary>
    Dim objWGTEGeneralFR As etgw_100_92.WGTEGeneralFR

    'PFLEXGRID INFO
    Dim mlFGR As Integer
    ''' <summary>
    ''' Row (mlFGR) and column (mlFGC) of the last clicked grid cell, saved by Pane_Click so that
    ''' the pop-up list handlers know which cell to write.
    ''' </summary>
    Dim mlFGC As Integer

#End Region

    ''' <summary>
    ''' DoEvents runs before the designer setup so that pending window messages are handled first.
    ''' The layer combo is then filled from the layer list.
    ''' </summary>
    Public Sub New()

        System.Windows.Forms.Application.DoEvents()
        InitializeComponent()

        Dim i As Integer
        Dim colLayers As New Microsoft.VisualBasic.Collection
        ' The layer list is filtered by the text of label 7513; an empty or missing result means
        ' there is nothing to dissolve.
        colLayers = RaldeLia.NativeFunctions.GetLayerList(LabelManager.getLanguageLable(7513))

        ' Both the null case and the zero-count case show the same message and close the form
        ' before the combo or the run object are set up.
        If colLayers Is Nothing Then
            MsgBox(LabelManager.getLanguageLable(109534), MsgBoxStyle.OkOnly, LabelManager.getLanguageLable(109593))
            Me.Close()
            Exit Sub
        End If

        If colLayers.Count = 0 Then
            MsgBox(LabelManager.getLanguageLable(109534), MsgBoxStyle.OkOnly, LabelManager.getLanguageLable(109593))
            Me.Close()
            Exit Sub
        End If

        For i = 1 To colLayers.Count
            cmbLay.Items.Add(colLayers(i))
        Next

        ' Created only after at least one layer has been added to the combo.
        objWGTEGeneralFR = New etgw_100_92.WGTEGeneralFRClass

        ' All three pages share one help text, copied from the first page.
        WizardPage1.HelpText = LabelManager.getLanguageLable(189806)
        WizardPage2.HelpText = WizardPage1.HelpText
        WizardPage3.HelpText = WizardPage1.HelpText

    End Sub

    ''' <summary>
    ''' F1 opens the same HTML help topic as the wizard's Help button.
    ''' </summary>
    Private Sub DissolvePolygonsWizard_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        Select Case e.KeyCode

            Case Keys.F1
                RaldeLia.modErrorHandler.ShowHTMLHelp(Me.Handle.ToInt32, LabelManager.getLanguageLable(189692))

        End Select

    End Sub

    Private Sub Wizard1_HelpClick() Handles Wizard1.HelpClick
        RaldeLia.modErrorHandler.ShowHTMLHelp(Me.Handle.ToInt32, LabelManager.getLanguageLable(189692))
    End Sub

    Private Sub Wizard1_CancelClick() Handles Wizard1.CancelClick

        Dim Result As MsgBoxResult


        ' Asks for confirmation; the form closes only on Yes, and on No the wizard stays where it
        ' was.
        Result = MsgBox(LabelManager.getLanguageLable(109046), MsgBoxStyle.YesNo + MsgBoxStyle.Question, LabelManager.getLanguageLable(109131))

        If Result = MsgBoxResult.Yes Then
            Me.Close()
        Else
            Exit Sub
        End If

    End Sub

    Private Sub Wizard1_OnMoveNext(ByVal currentPage As NorlaTro.WizardPage) Handles Wizard1.OnMoveNext

        ' For WizardPage2, Next and Finish are reset from whatever is still in lst1.
        If currentPage Is WizardPage2 Then
            initializeDisplay()
        ElseIf currentPage Is WizardPage3 Then

            ' For WizardPage3, the grid is rebuilt with one row per field left in lst1, so any
            ' rules set earlier are replaced by the defaults below.
            pFlexGrid.RowCount = lst1.Items.Count

            Dim mdH As Double = pFlexGrid.Rows(0).Height

            For i As Integer = 0 To pFlexGrid.RowCount - 1
                Dim val As String = lst1.Items(i).ToString

                pFlexGrid.Rows(i).Cells(0).Value = val

                ' The field type decides the default rule. One type, named by label 49500, starts
                ' with label 189749, and the type named by label 49493 starts with label 189760.
                ' Any other type shows its own type name, and Pane_Click offers no choices for
                ' those rows.
                Dim sFieldType As String = NativeFunctions.GetFieldType(cmbLay.Text, val)

                Select Case sFieldType
                    Case LabelManager.getLanguageLable(49500)
                        pFlexGrid.Rows(i).Cells(1).Value = LabelManager.getLanguageLable(189749)
                    Case LabelManager.getLanguageLable(49493)
                        pFlexGrid.Rows(i).Cells(1).Value = LabelManager.getLanguageLable(189760)
                    Case Else
                        pFlexGrid.Rows(i).Cells(1).Value = sFieldType

                End Select

                mdH = mdH + pFlexGrid.Rows(i).Height
            Next

            calcFinish()
        End If
    End Sub

    ''' <summary>
    ''' Checks the output target, collects the dissolve fields from lst2 and the rules from the
    ''' grid, traces the run, calls the dissolve and shows the result dialog. The app and map
    ''' references are released in Finally on every path, including an early exit.
    ''' </summary>
    Private Sub Wizard1_FinishClick() Handles Wizard1.FinishClick

        Dim pApp As IApplication
        Dim pMxDoc As IMxDocument
        Dim pMap As ESRI.ArcGIS.Carto.IMap

        pApp = RaldeLia.ThisApplication
        pMxDoc = pApp.Document
        pMap = pMxDoc.FocusMap
        Dim bRes As Boolean


        Try
            '--------------------------------------------------------------------------------
            Dim pTitle As String = Me.Text
            '--------------------------------------------------------------------------------

            Dim sL As String = cmbLay.Text
            Dim strResultShape As String = Me.m_OutputTarget.fullName
            '--------------------------------------------------------------------------------
            If Me.m_OutputTarget.classReplace = True Then
                ' When classReplace is set, the target must already exist. Otherwise the
                ' description turns red, the result text is cleared and the method returns without
                ' running.
                If (RaldeLia.modFunctions.Exist(Me.m_OutputTarget.locationPath, Me.m_OutputTarget.baseName, Me.m_OutputTarget.locationCategory) = False) Then

                    Me.Wizard1.labDescription.Text = LabelManager.getLanguageLable(110463) + Me.m_OutputTarget.fullName + LabelManager.getLanguageLable(110498)
                    Me.Wizard1.labDescription.ForeColor = System.Drawing.Color.Red
                    Me.txtResult.Text = ""
                    Exit Sub
                End If

            End If

            Dim iLen As Integer
            Dim sFields() As String
            ' Upper bound is Count - 1, so with no dissolve fields chosen the array is empty
            ' rather than holding one blank entry.
            ReDim sFields(Me.lst2.Items.Count - 1)
            For iLen = 0 To Me.lst2.Items.Count - 1
                sFields(iLen) = Me.lst2.Items(iLen).ToString
            Next

            'Summary Fields
            'Get Fields and stats
            Dim aFields As Object = CreateObject("System.Collections.ArrayList")
            Dim aStats As Object = CreateObject("System.Collections.ArrayList")

            ' Each grid row pairs a field name (column 0) with its summary rule (column 1). Any
            ' exception here is shown in a message and the wizard stays open.
            For i As Integer = 0 To pFlexGrid.RowCount - 1

                Dim ftn As String = pFlexGrid.Rows(i).Cells(0).Value.ToString
                Dim stn As String = pFlexGrid.Rows(i).Cells(1).Value.ToString

                ' Rows whose rule cell is empty are left out of the summary list.
                If Len(stn) <> 0 Then
                    aFields.Add(ftn, stn)
                End If
            Next

            '--------------------------------------------------------------------------------
            Dim strResultMsg As String = String.Empty
            ' Passed unchanged as the workspace argument of the run call.
            Dim strCurWorkspace As String = "file"
            '--------------------------------------------------------------------------------
            Dim bok As Boolean

            Dim pStyle As String = Me.Text
            ' Opens a trace entry titled with the form text before the run; each outcome below
            ' adds two more entries.
            bRes = RaldeLia.modtrace.Trace(pTitle, pStyle, True)

            ' Returns True on success; on failure strResultMsg may hold the reason, and the empty
            ' case is handled below.
            bok = objWGTEGeneralFR.ET_DissolvePolygonsRun(sL, strResultShape, sFields, aFields, strCurWorkspace, pMap, strResultMsg)

            Dim ResultFRM As fResults
            ResultFRM = New fResults
            ResultFRM.Text = pTitle

            If bok = True Then
                ResultFRM.ResultsText.Text = LabelManager.getLanguageLable(53674)

                bRes = RaldeLia.modtrace.Trace(LabelManager.getLanguageLable(109219), pTitle, True)
                bRes = RaldeLia.modtrace.Trace(LabelManager.getLanguageLable(109238), "", False)

            Else
                ' A failure with no message falls back to the generic text of label 109329.
                If strResultMsg = String.Empty Then

                    ResultFRM.ResultsText.Text = LabelManager.getLanguageLable(109329)

                Else
                    ResultFRM.ResultsText.Text = strResultMsg
                End If

                bRes = RaldeLia.modtrace.Trace(LabelManager.getLanguageLable(109519), pTitle, True)
                bRes = RaldeLia.modtrace.Trace(LabelManager.getLanguageLable(109238), "", False)
            End If

            ' The result dialog opens at the wizard's own top-left corner and is modal. The wizard
            ' closes only after the dialog is dismissed.
            ResultFRM.StartPosition = FormStartPosition.Manual
            ResultFRM.Left = Me.Left
            ResultFRM.Top = Me.Top
            Dim rest As DialogResult
            rest = ResultFRM.ShowDialog()
            ResultFRM.Dispose()

            Me.Close()
            '--------------------------------------------------------------------------------

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, Me.Text)

        Finally
            ' Runs even after the early Exit Sub or an exception, so the COM references taken at
            ' the top are always released.
            ReleaseComObject(pApp)
            ReleaseComObject(pMap)

        End Try

    End Sub

    ''' <summary>
    ''' A new layer reveals the output controls and reloads the candidate fields. It also empties
    ''' lst2, because dissolve fields picked for another layer would not apply.
    ''' </summary>
    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged
        cmdResultShape.Visible = True
        txtResult.Visible = True
        labS1.Visible = True
        initializeLists(cmbLay.Text)

        lst2.Items.Clear()
        checkNext()
    End Sub

    ''' <summary>
    ''' Output can only be chosen after a layer. A cancelled or failed choice clears the result
    ''' text, and checkNext then keeps Next disabled.
    ''' </summary>
    Private Sub cmdResultShape_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdResultShape.Click
        If cmbLay.SelectedIndex < 0 Then
            MsgBox(LabelManager.getLanguageLable(110688), MsgBoxStyle.OkOnly, LabelManager.getLanguageLable(214))
            Exit Sub
        Else
            If RaldeLia.modFunctions.addFgdbChildWS(LabelManager.getLanguageLable(110739), Me.m_OutputTarget, Me) Then
                txtResult.Text = Me.m_OutputTarget.fullName

            Else
                txtResult.Text = String.Empty
            End If
        End If

        checkNext()


    End Sub

    ''' <summary>
    ''' Fills lst1 with the layer's fields that a user may dissolve on or summarize.
    ''' </summary>
    Private Sub initializeLists(ByVal layer As String)
        Dim pFLayer As ESRI.ArcGIS.Carto.IFeatureLayer = RaldeLia.NativeFunctions.GetLayer(layer)

        Dim i As Integer
        Dim pFld As ESRI.ArcGIS.Geodatabase.IField
        Dim pFC As ESRI.ArcGIS.Geodatabase.IFeatureClass
        Dim pFCs As ESRI.ArcGIS.Geodatabase.IFields

        pFC = pFLayer.FeatureClass
        pFCs = pFC.Fields

        lst1.Items.Clear()
        For i = 0 To pFCs.FieldCount - 1
            pFld = pFCs.Field(i)
            ' Only editable fields are listed, and blob, GlobalID, OID and GUID types are skipped.
            If pFld.Editable = True Then
                If Not (pFld.Type = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeBlob _
                    Or pFld.Type = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeGlobalID _
                    Or pFld.Type = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeOID _
                    Or pFld.Type = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeGUID) Then

                    ' One field, whose name matches the text of label 69028, is also kept out even
                    ' when its type passes.
                    If pFld.Name <> LabelManager.getLanguageLable(69028) Then
                        Dim h As Integer = Me.lst1.Items.Add(pFld.Name)
                    End If
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Next on the first page needs both a selected layer and a non-empty output name.
    ''' </summary>
    Private Sub checkNext()
        If Me.cmbLay.SelectedIndex < 0 Then
            Me.Wizard1.CurrentPage.NextEnabled = False
        ElseIf Me.txtResult.Text = String.Empty Then
            Me.Wizard1.CurrentPage.NextEnabled = False
        Else
            Me.Wizard1.CurrentPage.NextEnabled = True
        End If

    End Sub

    ''' <summary>
    ''' Selecting in lst1 clears the selection in lst2, so only one of the two move buttons acts on
    ''' a selection at a time; lst2_SelectedIndexChanged mirrors this.
    ''' </summary>
    Private Sub lst1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lst1.SelectedIndexChanged
        If Me.lst1.Items.Count > 0 Then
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
    ''' Copies the selected lst1 items to lst2 in list order, then removes them from lst1.
    ''' </summary>
    Private Sub cmd0_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd0.Click

        Dim i As Integer
        For i = 0 To Me.lst1.Items.Count - 1
            If Me.lst1.GetSelected(i) = True Then
                Dim h As Integer = Me.lst2.Items.Add(Me.lst1.Items.Item(i))
            End If
        Next i

        ' Removal runs from the end so that earlier indexes stay valid. With items 1 and 3
        ' selected, removing 3 first leaves 1 at the same place.
        For i = Me.lst1.Items.Count - 1 To 0 Step -1
            If Me.lst1.GetSelected(i) = True Then
                Me.lst1.Items.RemoveAt(i)
            End If
        Next i

        initializeDisplay()

    End Sub


    ''' <summary>
    ''' Mirror of cmd0_Click, moving selected dissolve fields back to lst1.
    ''' </summary>
    Private Sub cmd1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd1.Click
        Dim i As Integer
        For i = 0 To Me.lst2.Items.Count - 1
            If Me.lst2.GetSelected(i) = True Then
                Dim h As Integer = Me.lst1.Items.Add(Me.lst2.Items.Item(i))

            End If
        Next i

        For i = Me.lst2.Items.Count - 1 To 0 Step -1
            If Me.lst2.GetSelected(i) = True Then
                Me.lst2.Items.RemoveAt(i)
            End If
        Next i

        initializeDisplay()
    End Sub

    ''' <summary>
    ''' If every field has been moved to lst2, no field is left for a summary rule, so Next is
    ''' disabled and Finish is enabled directly; otherwise the user must go on to the rules page.
    ''' </summary>
    Private Sub initializeDisplay()

        If Me.lst1.Items.Count = 0 Then

            Me.Wizard1.CurrentPage.NextEnabled = False
            Me.Wizard1.CurrentPage.FinishEnabled = True
        Else

            Me.Wizard1.CurrentPage.NextEnabled = True
            Me.Wizard1.CurrentPage.FinishEnabled = False

        End If

    End Sub

#Region "Pane"

    ''' <summary>
    ''' Clicking a rule cell (column 1) opens lstOptions over that cell with the rules allowed for
    ''' the field's type. Any exception here is swallowed, so a bad click does nothing.
    ''' </summary>
    Private Sub Pane_Click(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles pFlexGrid.CellClick

        Try
            ' Header clicks report row -1 and are ignored.
            If e.RowIndex = -1 Then Exit Sub

            mlFGC = e.ColumnIndex
            mlFGR = e.RowIndex

            Dim sText As String = Me.pFlexGrid(mlFGC, mlFGR).Value.ToString
            lstOptions.Visible = False
            lstFields.Visible = False

            If mlFGR > -1 Then
                lstOptions.Visible = False
                If mlFGC = 1 Then

                    Dim pRow As System.Drawing.Rectangle

                    pRow = pFlexGrid.GetCellDisplayRectangle(mlFGC, mlFGR, True)

                    Dim FType As String

                    FType = pFlexGrid.Rows(mlFGR).Cells(0).Value.ToString

                    ' Numeric-style rows (label 49493) get three choices and label 49500 rows get
                    ' two; other types return before the list is shown.
                    Select Case NativeFunctions.GetFieldType(cmbLay.Text, FType)

                        Case LabelManager.getLanguageLable(49493)

                            Dim Field() As String = New String() {LabelManager.getLanguageLable(189760), LabelManager.getLanguageLable(189776), LabelManager.getLanguageLable(189791)}

                            lstOptions.DataSource = Field

                        Case LabelManager.getLanguageLable(49500)
                            Dim Field() As String = New String() {LabelManager.getLanguageLable(189749), LabelManager.getLanguageLable(189767)}

                            lstOptions.DataSource = Field

                        Case Else
                            Exit Sub

                    End Select

                    ' Adds the offsets of the wizard, the page, the grid and the cell, so the list
                    ' lands on top of the clicked cell.
                    Dim iLeft As Integer = Me.Wizard1.Left + Me.WizardPage3.Left + Me.pFlexGrid.Left + pRow.Left
                    Dim iTop As Integer = Me.Wizard1.Top + Me.WizardPage3.Top + Me.pFlexGrid.Top + pRow.Top
                    Dim iWidth As Integer = pFlexGrid(mlFGC, mlFGR).Size.Width

                    Dim iHeight As Integer
                    ' Height is 15 pixels per item up to five items and 80 pixels above that:
                    ' three choices give 45, two give 30, six give 80.
                    If lstOptions.Items.Count <= 5 Then
                        iHeight = lstOptions.Items.Count * 15
                    Else
                        iHeight = 80
                    End If

                    lstOptions.Location = New System.Drawing.Point(iLeft, iTop)
                    lstOptions.Width = iWidth
                    lstOptions.Height = iHeight
                    ' Preselects the cell's current rule so the list opens on it.
                    lstOptions.SelectedItem = sText

                    lstOptions.Visible = True


                End If
            End If

        Catch
        End Try
    End Sub

    Private Sub lstOptions_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstOptions.Click

        ' Writes the chosen rule into the cell saved by Pane_Click.
        pFlexGrid(mlFGC, mlFGR).Value = lstOptions.Text
        lstOptions.Visible = False

        calcFinish()

    End Sub

    Private Sub FieldList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstFields.Click

        pFlexGrid(mlFGC, mlFGR).Value = lstFields.Text
        lstFields.Visible = False

        calcFinish()
    End Sub


    ''' <summary>
    ''' Leaves Finish enabled after the grid is filled or a rule is changed.
    ''' </summary>
    Private Sub calcFinish()
        Dim row As Integer

        For row = 0 To pFlexGrid.Rows.Count - 1

            Dim stat As String = pFlexGrid.Rows(row).Cells(1).Value.ToString
            Dim fld As String = pFlexGrid.Rows(row).Cells(0).Value.ToString

        Next

        Wizard1.CurrentPage.FinishEnabled = True

    End Sub

#End Region

End Class
End Namespace
