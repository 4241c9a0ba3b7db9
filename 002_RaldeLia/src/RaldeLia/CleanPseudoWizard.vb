' Collects an input layer from the focus map, an output data source, the fields to carry over
' unchanged and an operation for every other field, then passes them to the proxy's
' ET_DissolvePolylinesRun call and shows the result. The layer combo fills lst1 with eligible
' fields, and the output button stores the chosen target in pDataSource. The move buttons shift
' fields between lst1 and lst2, and the fields still in lst1 become rows of pFlexGrid. Each row
' gets an operation from a pop-up list and, for two pairing operations, a partner field;
' CheckPaired keeps Finish off while any pairing is not mutual. ppCol and ppRow carry the clicked
' cell from pFlexGrid_CellClick to the two pop-up click handlers.
Option Explicit On

Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.esriSystem
Imports System.IO
Imports etgw_100_92
Imports RaldeLia.Commons.Utils
Imports RaldeLia.Commons.Functions
Imports VB = Microsoft.VisualBasic

Namespace RaldeLia
Public Class CleanPseudoWizard

#Region " Codice generato da Progettazione Windows Form "

    ''' <summary>
    ''' Fills the layer combo with the map layers returned for the resource filter, creates the
    ''' proxy and gives the first three pages one shared help text.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'Chiamata richiesta da Progettazione Windows Form.
        System.Windows.Forms.Application.DoEvents()

        InitializeComponent()

        Dim pRetColl As New Collection
        Dim pLayerNames As String
        Dim f As Integer

        ' Get layer list
        pLayerNames = LoadResString(7680)
        ' Both a Nothing result and an empty collection end in the same message, and the form is
        ' closed before the combo or proxy are set up.
        pRetColl = GetLayersCollection(pLayerNames)

        If pRetColl Is Nothing Then
            MsgBox(LoadResString(109534), MsgBoxStyle.OkOnly, LoadResString(109593))
            Me.Close()
            Exit Sub
        Else
            If pRetColl.Count = 0 Then
                Dim ans As MsgBoxResult = MsgBox(LoadResString(109534), MsgBoxStyle.OkOnly, LoadResString(109593))
                Me.Close()
                Exit Sub
            End If
        End If

        ' Legge le caratteristiche dei layers e mette su Combo
        For f = 1 To pRetColl.Count
            ' The Collection is 1-based, so the loop runs from 1 to Count and the combo keeps the
            ' same order.
            Call cmbLay.Items.Add(pRetColl.Item(f))
        Next


        ' make proxy object
        ppProxy = New WGTEGeneralFRClass

        ' Standard help text
        Me.WizardPage1.HelpText = LoadResString(200483)
        ' The second and third pages reuse the first page's help text; CheckPaired restores this
        ' text after clearing an error.
        Me.WizardPage2.HelpText = WizardPage1.HelpText
        Me.WizardPage3.HelpText = WizardPage1.HelpText

    End Sub

#End Region

    ''' <summary>
    ''' Filled by DataSourceSelection in cmdResultShape_Click and read again at Finish for the
    ''' replace check.
    ''' </summary>
    Dim pDataSource As DataSourceInfo
    Dim ppProxy As WGTEGeneralFR
    ''' <summary>
    ''' Column and row of the last clicked grid cell; lstOptions_Click and lstFields_Click write
    ''' their choice back into this cell.
    ''' </summary>
    Dim ppCol As Integer
    Dim ppRow As Integer

#Region " CleanPseudo - Help "

    ''' <summary>
    ''' F1 opens the same help topic as the wizard's Help button.
    ''' </summary>
    Private Sub CleanPseudoWizard_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        Dim KeyCode As Keys = e.KeyCode
        Select Case KeyCode
            Case Keys.F1 'HELPKEY
                Call HtmlHelp(Me.Handle.ToInt32, LoadResString(200267))
        End Select
    End Sub

    Private Sub Wizard1_HelpClick( ) Handles Wizard1.HelpClick

        Call HtmlHelp(Me.Handle.ToInt32, LoadResString(200267))

    End Sub

#End Region

#Region "   Wizard1   "

    ''' <summary>
    ''' The form closes only on a Yes answer; No leaves the wizard as it was.
    ''' </summary>
    Private Sub Wizard1_CancelClick( ) Handles Wizard1.CancelClick

        Dim TheAns As MsgBoxResult = MsgBox(LoadResString(109046), MsgBoxStyle.Question +
                                            MsgBoxStyle.YesNo, LoadResString(109131))
        Select Case TheAns
            Case MsgBoxResult.Yes
                Me.Close()
        End Select

    End Sub

    ''' <summary>
    ''' Leaving page two re-checks lst1 to set Next and Finish; leaving page three rebuilds the grid
    ''' from the fields still in lst1.
    ''' </summary>
    Private Sub Wizard1_OnMoveNext(ByVal CurrentWizardPage As NorlaTro.WizardPage) _
Handles Wizard1.OnMoveNext

        If CurrentWizardPage Is Me.WizardPage2 Then
            CheckAnyLeft2Paired()
        ElseIf CurrentWizardPage Is Me.WizardPage3 Then
            With pFlexGrid
                ' set the rows
                .RowCount = lst1.Items.Count

                ' set heights
                Dim H As Double
                H = pFlexGrid.Rows(0).Height

                Dim rr As Integer
                Dim chkVal As String
                Dim ppTest As String

                ' Each row gets the field name in column 0 and a default operation in column 1
                ' that depends on the field type: one resource text for STRING, another for
                ' NUMERIC, and otherwise the returned text itself.
                For rr = 0 To .RowCount - 1

                    chkVal = lst1.Items.Item(rr).ToString
                    .Rows(rr).Cells(0).Value = chkVal

                    ppTest = subCheckTransportableField(cmbLay.Text, chkVal)
                    If ppTest = "STRING" Then
                        .Rows(rr).Cells(1).Value = LoadResString(189749)
                    ElseIf ppTest = "NUMERIC" Then
                        .Rows(rr).Cells(1).Value = LoadResString(189760)
                    Else
                        .Rows(rr).Cells(1).Value = ppTest
                    End If
                    H = H + .Rows(rr).Height
                Next
            End With
            ' set paired fields
            CheckPaired()
        End If

    End Sub

    ''' <summary>
    ''' Checks the replace case, gathers the transfer fields from lst2 and the per-field operations
    ''' from the grid, runs the proxy call, shows the outcome in a ShowMessages dialog, and closes
    ''' the wizard.
    ''' </summary>
    Private Sub Wizard1_FinishClick( ) Handles Wizard1.FinishClick
        Dim retValue As Boolean


        ' ArcMap
        Dim pApp As IApplication = CType(g_oApp, IApplication)
        Dim mMap As IMap
        Dim mxDocument As IMxDocument = CType(pApp.Document, IMxDocument)
        mMap = mxDocument.FocusMap


        ' Classes/feature datasets replacement
        Dim wcName As String = Me.Text

        Dim TransferFields() As String
        Dim inFClass As String = cmbLay.Text
        Dim outFClass As String = txtResult.Text

        ' When the output replaces an existing class, the run goes ahead only if
        ' IsDictionaryOrWorkspace accepts the location; otherwise the error is shown in red, the
        ' output path is cleared and the wizard stays open.
        If pDataSource.classReplace Then
            If Not IsDictionaryOrWorkspace(pDataSource.locationPath, pDataSource.baseName, pDataSource.locationCategory) Then
                ' The input file(s) is(are) not modified.
                Me.Wizard1.labDescription.Text = LoadResString(110463) & pDataSource.fullName & LoadResString(110498)
                Me.Wizard1.labDescription.ForeColor = Color.Red
                txtResult.Text = ""
                Exit Sub
            End If
        End If

        ' Get transfer fields
        ReDim TransferFields(0 To Me.lst2.Items.Count - 1)
        ' The transfer list is lst2 in display order; an empty lst2 gives an empty array.
        Dim i As Integer
        For i = 0 To Me.lst2.Items.Count - 1
            TransferFields(i) = Me.lst2.Items.Item(i).ToString
        Next
        ' Create collections
        Dim colFieldInfo As Object = New System.Collections.Specialized.OrderedDictionary
        ' Holds the partner names already covered, so the second row of a pair is skipped.
        Dim colPairedFields As Object = New System.Collections.Specialized.OrderedDictionary

        ' Builds name to operation entries; a paired row is stored as "operation|partner". For
        ' rows A (pair B) then B (pair A), A is added as "op|B" and B is marked, so row B adds
        ' nothing.
        With pFlexGrid
            'create array of WizardFieldsNameType pairs
            For i = 0 To .RowCount - 1
                Dim fldName As String
                Dim fldOper As String
                Dim fldPairName As String

                fldName = .Rows(i).Cells(0).Value.ToString
                fldOper = .Rows(i).Cells(1).Value.ToString

                ' Len is used as a Boolean, so rows with an empty operation text are left out.
                If Len(fldOper) Then
                    Select Case .ColumnCount
                        Case 3
                            fldPairName = .Rows(i).Cells(2).Value.ToString
                            If Len(fldPairName) Then
                                ' A row whose name was already marked as a partner is skipped, so
                                ' each mutual pair gives one entry keyed by whichever row comes
                                ' first.
                                If Not colPairedFields.Contains(fldName) Then
                                    colFieldInfo.Add(fldName, fldOper & "|" & fldPairName)
                                    If Not colPairedFields.Contains(fldPairName) Then
                                        colPairedFields.Add(fldPairName, LoadResString(200314))
                                    End If
                                End If
                            Else
                                colFieldInfo.Add(fldName, fldOper)
                            End If
                        ' Any column count other than 3 means there is no partner column, so only
                        ' the operation is stored.
                        Case Else
                            colFieldInfo.Add(fldName, fldOper)
                    End Select
                End If
            Next
        End With

        Dim stTemp As String = String.Empty

        Dim stOperation As String = LoadResString(109163)
        ETGWLog.WriteToLog(LoadResString(109206), wcName, True)
        ' stTemp is read again after the call as the error text to show when the call returns
        ' False.
        retValue = ppProxy.ET_DissolvePolylinesRun(inFClass,
                                                   outFClass,
                                                   TransferFields,
                                                   colFieldInfo,
                                                   stOperation,
                                                   mMap,
                                                   stTemp)

        ' send warnings to users
        Dim frmTd As New Commons.ShowMessages
        frmTd.Text = wcName
        If retValue Then
            frmTd.labErrorDetected.Text = LoadResString(53674)
            ETGWLog.WriteToLog(LoadResString(109219), wcName, True)
            ETGWLog.WriteToLog(LoadResString(109238), "", False)
        Else
            ' If no error text came back, a generic resource message is shown instead.
            If stTemp = String.Empty Then
                frmTd.labErrorDetected.Text = LoadResString(109329)
            Else
                frmTd.labErrorDetected.Text = stTemp
            End If
            ETGWLog.WriteToLog(LoadResString(109519), wcName, True)
            ETGWLog.WriteToLog(LoadResString(109238), "", False)
        End If


        ' The result dialog opens at the wizard's top-left corner and is disposed before the
        ' wizard closes.
        frmTd.StartPosition = FormStartPosition.Manual
        frmTd.Left = Me.Left
        frmTd.Top = Me.Top
        Dim dr As DialogResult = frmTd.ShowDialog
        frmTd.Dispose()

        ' The COM references to the document and the map are released only after the wizard has
        ' been closed.
        Me.Close()

        ReleaseObject(mxDocument)
        ReleaseObject(mMap)

    End Sub

#End Region

#Region "   Functions   "

    ''' <summary>
    ''' A new source layer reloads lst1 and empties lst2, so earlier transfer choices never carry
    ''' over to another layer.
    ''' </summary>
    Private Sub cmbLay_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbLay.SelectedIndexChanged


        cmdResultShape.Visible = True
        txtResult.Visible = True
        labS1.Visible = True

        ' *  Seleziona il layer sorgente
        SetAttributes(cmbLay.Text)

        lst2.Items.Clear()

        ChkLine()
    End Sub

    ''' <summary>
    ''' An output can be chosen only after a source layer; DataSourceSelection fills pDataSource,
    ''' and a cancelled or failed selection clears the path so Next stays off.
    ''' </summary>
    Private Sub cmdResultShape_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdResultShape.Click
        Dim chkIndex As Integer
        Dim pRetval As MsgBoxResult

        chkIndex = cmbLay.SelectedIndex
        If chkIndex < 0 Then
            pRetval = MsgBox(LoadResString(110688), MsgBoxStyle.OkOnly, LoadResString(214))
            Exit Sub
        Else
            ' * Seleziona il layer risultato
            Dim wcName As String = LoadResString(110739)
            If DataSourceSelection(wcName, pDataSource, Me) Then
                txtResult.Text = pDataSource.fullName
            Else
                txtResult.Text = String.Empty
            End If
        End If
        ChkLine()
    End Sub

    ''' <summary>
    ''' Lists only fields whose type is not geometry, blob, date or OID and that are editable,
    ''' leaving out the one name held in resource 69028.
    ''' </summary>
    Private Sub SetAttributes(ByVal sLayer As String)
        ' get the layers fields
        Dim pFClass As ESRI.ArcGIS.Carto.IFeatureLayer
        Dim pShpFeatureCls As IFeatureClass
        Dim nn As Integer
        Dim pShpFld As IField
        Dim pFlds As IFields

        ' The layer is looked up by the combo text, so the returned layer and its FeatureClass are
        ' used without a Nothing check.
        pFClass = getFeatureLayer(sLayer)
        pShpFeatureCls = pFClass.FeatureClass
        pFlds = pShpFeatureCls.Fields

        lst1.Items.Clear()

        For nn = 0 To pFlds.FieldCount - 1
            pShpFld = pFlds.Field(nn)

            ' Only certain field types
            Select Case pShpFld.Type
                Case esriFieldType.esriFieldGeometry, esriFieldType.esriFieldBlob, esriFieldType.esriFieldDate, esriFieldType.esriFieldOID
                Case Else
                    If pShpFld.Editable Then
                        If pShpFld.Name <> LoadResString(69028) Then
                            lst1.Items.Add(pShpFld.Name)
                        End If
                    End If
            End Select
        Next

    End Sub

    ''' <summary>
    ''' Next is enabled only when a source layer is selected and the output path is not empty.
    ''' </summary>
    Private Sub ChkLine()
        Dim l As Integer

        l = cmbLay.SelectedIndex

        If l < 0 Then
            Me.Wizard1.CurrentPage.NextEnabled = False
            Exit Sub
        End If

        If txtResult.Text = String.Empty Then
            Me.Wizard1.CurrentPage.NextEnabled = False
        Else
            Me.Wizard1.CurrentPage.NextEnabled = True
        End If

    End Sub

    ''' <summary>
    ''' Selecting in lst1 clears lst2's selection, so only one move button acts at a time.
    ''' </summary>
    Private Sub lst1_SelectedIndexChanged(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles lst1.SelectedIndexChanged

        Dim nItem As Integer
        nItem = lst1.Items.Count

        If nItem > 0 Then
            If lst1.SelectedItems.Count > 0 Then
                cmd0.Enabled = True
                lst2.ClearSelected()
            Else
                cmd0.Enabled = False
            End If
        Else
            cmd0.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Mirror of the lst1 handler: selecting in lst2 enables cmd1 and clears lst1's selection.
    ''' </summary>
    Private Sub lst2_SelectedIndexChanged(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles lst2.SelectedIndexChanged

        Dim nItem As Integer
        nItem = lst2.Items.Count

        If nItem > 0 Then
            If lst2.SelectedItems.Count > 0 Then
                cmd1.Enabled = True
                lst1.ClearSelected()
            Else
                cmd1.Enabled = False
            End If
        Else
            cmd1.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Moves the selected lst1 fields to lst2, then re-evaluates Next and Finish.
    ''' </summary>
    Private Sub cmd0_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmd0.Click
        Dim m, n As Integer


        ' Items are copied in a first pass in ascending order, so lst2 keeps their original order.
        For n = 0 To lst1.Items.Count - 1
            If lst1.GetSelected(n) Then
                m = lst2.Items.Add(lst1.Items.Item(n))
            End If
        Next n

        ' Removal runs from the last index down, so earlier indices stay valid. With items 1 and 3
        ' selected, removing 3 first leaves 1 in place.
        For n = lst1.Items.Count - 1 To 0 Step -1
            If lst1.GetSelected(n) Then
                lst1.Items.RemoveAt(n)
            End If
        Next n

        CheckAnyLeft2Paired()

    End Sub

    ''' <summary>
    ''' Same two-pass move as cmd0_Click, from lst2 back to lst1.
    ''' </summary>
    Private Sub cmd1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmd1.Click
        Dim m, n As Integer

        For n = 0 To lst2.Items.Count - 1
            If lst2.GetSelected(n) Then
                m = lst1.Items.Add(lst2.Items.Item(n))
            End If
        Next n

        For n = lst2.Items.Count - 1 To 0 Step -1
            If lst2.GetSelected(n) Then
                lst2.Items.RemoveAt(n)
            End If
        Next n

        CheckAnyLeft2Paired()

    End Sub

#End Region

    ''' <summary>
    ''' When every field has been moved to lst2 there is nothing left to give an operation, so
    ''' Finish replaces Next; otherwise the grid page is still required.
    ''' </summary>
    Private Sub CheckAnyLeft2Paired()

        Dim itemN As Integer
        itemN = lst1.Items.Count

        If itemN = 0 Then
            Me.Wizard1.CurrentPage.NextEnabled = False
            Me.Wizard1.CurrentPage.FinishEnabled = True
        Else
            Me.Wizard1.CurrentPage.NextEnabled = True
            Me.Wizard1.CurrentPage.FinishEnabled = False
        End If

    End Sub

#Region "   End of Wizard   "

    ''' <summary>
    ''' Opens a pop-up list over the clicked cell: operation choices in column 1, partner fields in
    ''' column 2. Any exception ends the handler silently.
    ''' </summary>
    Private Sub pFlexGrid_CellClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles pFlexGrid.CellClick

        Try
            Dim modRow As Integer
            Dim modCol As Integer

            ' get indices
            modRow = e.RowIndex
            modCol = e.ColumnIndex

            ' A RowIndex of -1 is a header click and changes nothing.
            If modRow = -1 Then
                Exit Sub
            End If

            ppCol = modCol
            ppRow = modRow

            Dim valEle As String

            valEle = pFlexGrid.Item(ppCol, ppRow).Value.ToString

            ' set combos invisible
            lstOptions.Visible = False
            lstFields.Visible = False


            If ppRow >= 0 Then
                lstOptions.Visible = False


                ' The options offered depend on the field type; a type that is neither NUMERIC nor
                ' STRING leaves the list's earlier DataSource as it was.
                If ppCol = 1 Then

                    Dim Resize As New Drawing.Rectangle
                    Resize = pFlexGrid.GetCellDisplayRectangle(ppCol, ppRow, True)

                    Dim chkValue As String
                    chkValue = CType(pFlexGrid.Item(0, ppRow).Value.ToString, String)
                    Dim retTmp As String
                    retTmp = subCheckTransportableField(cmbLay.Text, chkValue)

                    ' control the absolute position
                    Dim X0 As Integer
                    Dim Y0 As Integer
                    ' The list is placed by adding the offsets of the wizard, the page and the
                    ' grid to the cell's display rectangle.
                    X0 = Wizard1.Left + WizardPage3.Left + pFlexGrid.Left + Resize.Left
                    Y0 = Wizard1.Top + WizardPage3.Top + pFlexGrid.Top + Resize.Top

                    ' control the width
                    Dim SizeX As Integer
                    SizeX = pFlexGrid.Item(ppCol, ppRow).Size.Width

                    Dim ListChk(2) As String
                    ListChk(0) = LoadResString(189749)
                    ListChk(1) = LoadResString(189767)
                    ListChk(2) = LoadResString(200323)

                    Dim ListNumC(5) As String
                    ListNumC(0) = LoadResString(189760)
                    ListNumC(1) = LoadResString(189776)
                    ListNumC(2) = LoadResString(189791)
                    ListNumC(3) = LoadResString(200323)
                    ListNumC(4) = LoadResString(200342)
                    ListNumC(5) = LoadResString(200375)

                    If retTmp = "NUMERIC" Then
                        lstOptions.DataSource = ListNumC
                    ElseIf retTmp = "STRING" Then
                        lstOptions.DataSource = ListChk
                    End If

                    Dim nCnt As Integer
                    nCnt = lstOptions.Items.Count

                    Dim SizeYLst As Integer
                    ' The height is 15 per item up to five items and 80 above that. The string
                    ' list has 3 items, so its height is 45; the numeric list has 6 items, so its
                    ' height is 80.
                    If nCnt > 5 Then
                        SizeYLst = 80
                    Else
                        SizeYLst = lstOptions.Items.Count * 15
                    End If

                    lstOptions.Location = New System.Drawing.Point(X0, Y0)
                    lstOptions.Width = SizeX
                    lstOptions.Height = SizeYLst

                    ' The current cell value is preselected so the open list shows the existing
                    ' choice.
                    lstOptions.SelectedItem = valEle
                    lstOptions.Visible = True

                ElseIf modCol = 2 Then
                    lstFields.Visible = False

                    ' set the dimensions
                    Dim ResizeF As Drawing.Rectangle
                    ResizeF = pFlexGrid.GetCellDisplayRectangle(ppCol, ppRow, True)

                    Dim valStr As String
                    Dim optStr As String

                    valStr = pFlexGrid.Item(0, ppRow).Value.ToString
                    optStr = pFlexGrid.Item(1, ppRow).Value.ToString

                    ' A partner list appears only when the row's operation is one of the two
                    ' pairing operations.
                    If optStr = LoadResString(200342) Or optStr = LoadResString(200375) Then
                        lstFields.Items.Clear()

                        Dim chkStr As String
                        Dim tmpString As String
                        Dim i As Integer

                        ' Fill the combo with fields taken from already opened list2
                        For i = 0 To pFlexGrid.Rows.Count - 1
                            ' Only NUMERIC fields from other grid rows are offered, so a row can
                            ' never pair with itself.
                            tmpString = pFlexGrid.Item(0, i).Value.ToString
                            If i <> ppRow Then
                                chkStr = CType(subCheckTransportableField(cmbLay.Text, tmpString), String)

                                If chkStr = "NUMERIC" Then
                                    lstFields.Items.Add(tmpString)
                                End If
                            End If
                        Next

                        ' control the absolute position
                        Dim X0F, Y0F As Integer
                        X0F = Wizard1.Left + WizardPage3.Left + pFlexGrid.Left + ResizeF.Left
                        Y0F = Wizard1.Top + WizardPage3.Top + pFlexGrid.Top + ResizeF.Top

                        ' control the width
                        Dim SizeXF, SizeYF As Integer
                        SizeXF = pFlexGrid.Item(ppCol, ppRow).Size.Width
                        SizeYF = 80

                        lstFields.Location = New System.Drawing.Point(X0F, Y0F)
                        lstFields.Width = SizeXF
                        lstFields.Height = SizeYF
                        lstFields.SelectedItem = valEle

                        lstFields.Visible = True
                    End If
                End If
            End If
        Catch
        End Try

    End Sub

    ''' <summary>
    ''' Writes the chosen operation into the clicked cell, then clears the partners of all
    ''' non-pairing rows and shows or hides the partner column.
    ''' </summary>
    Private Sub lstOptions_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstOptions.Click

        Me.pFlexGrid.Item(ppCol, ppRow).Value = lstOptions.Text
        Me.lstOptions.Visible = False

        Dim ch0 As Boolean
        Dim i As Integer


        ' Delete the second paired field
        ch0 = False
        For i = 0 To Me.pFlexGrid.Rows.Count - 1
            Dim txt As String

            txt = pFlexGrid.Item(1, i).Value.ToString
            If txt = LoadResString(200342) Or txt = LoadResString(200375) Then
                ch0 = True
            Else
                Me.pFlexGrid.Item(2, i).Value = String.Empty
            End If
        Next

        ' If any row uses a pairing operation, column 1 narrows to 90 and the partner column is
        ' shown; otherwise column 1 widens to 170 and the partner column is hidden.
        If ch0 Then
            pFlexGrid.Columns.Item(1).Width = 90
            pFlexGrid.Columns.Item(2).Width = 80
            pFlexGrid.Columns.Item(2).Visible = True
        Else
            pFlexGrid.Columns.Item(1).Width = 170
            pFlexGrid.Columns.Item(2).Width = 80
            pFlexGrid.Columns.Item(2).Visible = False
        End If

        CheckPaired()
    End Sub


    ''' <summary>
    ''' Writes the chosen partner into the clicked row and makes the pairing mutual before
    ''' re-checking.
    ''' </summary>
    Private Sub lstFields_Click(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles lstFields.Click

        ' Insert value in cell and set the list unvisible
        Me.pFlexGrid.Item(ppCol, ppRow).Value = lstFields.Text
        Me.lstFields.Visible = False

        ' check for symmetry

        Dim i As Integer
        Dim CurrentName As String
        Dim CurrentPaired As String
        CurrentPaired = Me.pFlexGrid.Item(1, ppRow).Value.ToString
        CurrentName = Me.pFlexGrid.Item(0, ppRow).Value.ToString
        Dim PairedName As String
        PairedName = Me.pFlexGrid.Item(2, ppRow).Value.ToString

        Dim tmpName As String

        ' Mirrors the row onto its partner: if row A has operation P and partner B, row B is given
        ' operation P and partner A.
        For i = 0 To Me.pFlexGrid.Rows.Count - 1
            tmpName = Me.pFlexGrid.Item(0, i).Value.ToString
            If tmpName = PairedName Then
                Me.pFlexGrid.Item(1, i).Value = CurrentPaired
                Me.pFlexGrid.Item(2, i).Value = CurrentName
            End If
        Next

        CheckPaired()

    End Sub


    ''' <summary>
    ''' Checks that every pairing row has a mutual partner with the same operation; clears partners
    ''' on other rows; sets Finish and the description label.
    ''' </summary>
    Private Sub CheckPaired()

        ' set the names in the info of the paired fields

        Dim i As Integer
        Dim ThisPaired As String = ""
        Dim ThisName As String = ""
        Dim ThisPairedName As String = ""
        Try
            ' ThisName, ThisPaired and ThisPairedName are declared outside the loop, so a Nothing
            ' cell keeps the previous row's value.
            For i = 0 To pFlexGrid.Rows.Count - 1

                If Not pFlexGrid.Item(0, i).Value Is Nothing Then
                    ThisName = pFlexGrid.Item(0, i).Value.ToString
                End If
                If Not pFlexGrid.Item(1, i).Value Is Nothing Then
                    ThisPaired = pFlexGrid.Item(1, i).Value.ToString
                End If
                If Not pFlexGrid.Item(2, i).Value Is Nothing Then
                    ThisPairedName = pFlexGrid.Item(2, i).Value.ToString
                End If

                If ThisPaired = LoadResString(200342) Or ThisPaired = LoadResString(200375) Then
                    Dim ii As Integer
                    Dim tmpName As String
                    Dim tmpPair As String
                    Dim tmpWho As String

                    ' A pairing row whose partner cell is empty matches no other row, so it raises
                    ' no error, and at Finish it is stored with its operation alone.
                    For ii = 0 To pFlexGrid.Rows.Count - 1
                        If ii <> i Then
                            tmpName = pFlexGrid.Item(0, ii).Value.ToString
                            If tmpName = ThisPairedName Then
                                tmpPair = pFlexGrid.Item(1, ii).Value.ToString
                                tmpWho = pFlexGrid.Item(2, ii).Value.ToString
                                ' A mismatch in either the operation or the back reference shows
                                ' the row name in red, turns Finish off and stops the check at the
                                ' first bad row.
                                If Not (tmpPair = ThisPaired) Or Not (tmpWho = ThisName) Then
                                    Wizard1.labDescription.Text = LoadResString(200402) & ThisName
                                    Wizard1.labDescription.ForeColor = Color.Red
                                    Wizard1.CurrentPage.FinishEnabled = False
                                    Exit Sub
                                Else
                                    ' Colour standard
                                    Wizard1.labDescription.Text = Wizard1.CurrentPage.HelpText
                                    Wizard1.labDescription.ForeColor = SystemColors.ControlText
                                End If
                            End If
                        End If
                    Next
                Else
                    ' Rows without a pairing operation must not keep a stale partner, because
                    ' Finish would otherwise send it as "operation|partner".
                    Me.pFlexGrid.Item(2, i).Value = String.Empty ' When none of the pair value is set
                End If
            Next

            ' Reached only when no mismatch was found; an exception inside the loop skips this and
            ' leaves Finish as it was.
            Wizard1.CurrentPage.FinishEnabled = True
        Catch
        End Try


    End Sub

#End Region

End Class
End Namespace
