' A two-page wizard that runs Triangulate Polygons on a polygon layer from the map. On the first
' page the user picks the source layer in cmbLay and, through cmdResultShape, an output polygon
' dataset that p_DatasetName then holds. Each change rebuilds pFlexGrid with the layer's numeric
' and text fields. Clicking a cell in the grid's second column opens lstOptions so an option can
' be set for that field. Finish collects the mapped rows and calls pGC.ET_TriangulatePolygonRun,
' then reports the outcome in a frmTable dialog and closes the wizard.
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Carto

Namespace RaldeLia
Public Class TriangulatePolygonsWizard

#Region "Class level members"
    ''' <summary>
    ''' Set by OutputDataset.Choose; Finish reads FullName, ClassReplace, LocationPath and BaseName
    ''' from it.
    ''' </summary>
    Private p_DatasetName As clsFrmTableName
    Private pGC As etgw_100_92.WGTEGeneralFR
    ''' <summary>
    ''' Column and row of the last clicked grid cell, kept so the list click handlers write the
    ''' chosen option back into that same cell.
    ''' </summary>
    Private pFlexColumn As Integer
    Private pFlexRow As Integer
#End Region

    Private Sub TriangulatePolygonsWizard_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Select Case e.KeyCode
            Case Keys.F1
                ShowHelp(Me.Handle.ToInt32, "atpolygon.htm")
        End Select
    End Sub

    Public Sub New()
        MyBase.New()

        Application.DoEvents()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        'Add polygon layer in source in layer list.
        Dim hk As Integer
        ' The Collection is indexed from 1 in the loop below, so items 1 to Count are added to
        ' cmbLay.
        Dim pHFCs As New Collection
        pHFCs = MapLayers.Names("Polygon")

        If pHFCs Is Nothing Then
            MsgBox("No polygon layer exists in source", MsgBoxStyle.OkOnly, "Error")
            Me.Close()
            Exit Sub
        End If

        If pHFCs.Count = 0 Then
            MsgBox("No polygon layer exists in source", MsgBoxStyle.OkOnly, "Error")
            Me.Close()
            Exit Sub
        End If

        For hk = 1 To pHFCs.Count
            cmbLay.Items.Add(pHFCs(hk))
        Next hk

        ' Created only after the layer checks pass, so the early exits above leave pGC unset.
        pGC = New etgw_100_92.WGTEGeneralFRClass

        WizardPage1.HelpText = "Select the polygon layer to triangulate and the output feature class or shapefile, then click Next."
        WizardPage2.HelpText = WizardPage1.HelpText

    End Sub

    Private Sub Wizard1_HelpClick() Handles Wizard1.HelpClick
        ShowHelp(Me.Handle.ToInt32, "atpolygon.htm")
    End Sub

    Private Sub Wizard1_CancelClick() Handles Wizard1.CancelClick
        Dim iResult As MsgBoxResult

        iResult = MsgBox("Are you sure you want to cancel Triangulate Polygons?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, "Exit Wizard")

        If iResult = MsgBoxResult.Yes Then
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Leaving the second page enables Finish.
    ''' </summary>
    Private Sub Wizard1_MoveNext(ByVal currentPage As NorlaTro.WizardPage) Handles Wizard1.OnMoveNext
        If currentPage Is WizardPage2 Then
            SetFinishButtenState()
        End If
    End Sub

    Private Sub Wizard1_FinishClick() Handles Wizard1.FinishClick
        Dim pMxDoc As IMxDocument = CType(m_application.Document, IMxDocument)
        Dim pMap As IMap = pMxDoc.FocusMap

        Dim sWzText As String = Me.Text
        Dim sPoly As String = cmbLay.Text
        Dim sTableName As String = p_DatasetName.FullName

        ' Stops before running if the output is set to be replaced while that dataset is open in
        ' the session; the message shows in red and txtResult is cleared.
        If p_DatasetName.ClassReplace And MapLayers.IsOpen(p_DatasetName.LocationPath, p_DatasetName.BaseName) Then
            Me.Wizard1.labDescription.Text = "It is not possible to replace the file (" & p_DatasetName.FullName & _
            ") because it is not included in the Cache " & _
            "because it is open in this session of ArcGIS. "
            Me.Wizard1.labDescription.ForeColor = System.Drawing.Color.Red
            txtResult.Text = ""
            Exit Sub
        End If

        Dim pField As Object
        Dim sOutPath As Object
        ' Late-bound dictionary mapping each input field name to the option chosen for it in the
        ' grid.
        pField = CreateObject("Scripting.Dictionary")
        sOutPath = CreateObject("Scripting.Dictionary")

        Dim lq As Integer
        Dim strInname As String
        Dim strOutname As String
        For lq = 0 To Me.pFlexGrid.RowCount - 1
            strInname = Me.pFlexGrid.Rows(lq).Cells(0).Value.ToString
            strOutname = Me.pFlexGrid.Rows(lq).Cells(1).Value.ToString
            ' Rows with an empty option are skipped. For example, rows AREA→"Type" and NAME→""
            ' give the single entry AREA→Type.
            If Len(strOutname) <> 0 Then
                pField.Add(strInname, strOutname)
            End If

        Next

        Dim Result As Boolean
        Dim OutMessage As String
        Dim sHelp As String
        ' sHelp starts empty; after a failed run its text, if no longer empty, becomes the dialog
        ' title instead of the generic failure line.
        sHelp = ""
        OutMessage = "Triangulate Polygons"
        UpdateStatus("Running command ", sWzText, True)
        ' The status bar shows "Running command" before the call, then a completion or failure
        ' line followed by "Ready".
        Result = pGC.ET_TriangulatePolygonRun(sPoly, sTableName, pField, OutMessage, pMap, sHelp)

        Dim frmT As frmTable
        frmT = New frmTable
        frmT.Text = sWzText
        If Result = True Then
            frmT.labTitle.Text = "Triangulate Polygons complete with the following messages:"

            UpdateStatus("Command complete: ", sWzText, True)
            UpdateStatus("Ready", "", False)
        Else
            If sHelp = String.Empty Then
                frmT.labTitle.Text = "Triangulate Polygons failed."
            Else
                frmT.labTitle.Text = sHelp
            End If

            UpdateStatus("Command failed: ", sWzText, True)
            UpdateStatus("Ready", "", False)
        End If

        ' Manual start position places the result dialog at the wizard's top-left corner.
        frmT.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        frmT.Left = Me.Left
        frmT.Top = Me.Top
        Dim dlgres As DialogResult
        dlgres = frmT.ShowDialog()
        frmT.Dispose()

        Me.Close()

        ' The map document and map are released only after the wizard has closed.
        ReleaseObject(CObj(pMxDoc))
        ReleaseObject(CObj(pMap))
    End Sub

    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged

        Me.cmdResultShape.Visible = True

        Me.txtResult.Visible = True
        SetNextButtonState()
    End Sub

    ''' <summary>
    ''' An output can be chosen only after a layer is selected. A cancelled chooser clears
    ''' txtResult, which keeps Next disabled.
    ''' </summary>
    Private Sub cmdResultShape_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdResultShape.Click
        Dim TheIndex As Integer
        TheIndex = cmbLay.SelectedIndex
        If TheIndex < 0 Then
            MsgBox("Please select one polygon layer.", , "Information")
            Exit Sub
        End If

        If OutputDataset.Choose("esriGeometryPolygon", p_DatasetName, Me) = True Then
            Me.txtResult.Text = p_DatasetName.FullName
        Else
            Me.txtResult.Text = String.Empty
        End If
        SetNextButtonState()
    End Sub

    ''' <summary>
    ''' Next is enabled only when both a layer and an output name are set. Every call clears and
    ''' rebuilds the grid, so earlier option choices are lost whenever the layer or output changes.
    ''' </summary>
    Private Sub SetNextButtonState()

        Dim pFLayer As IFeatureLayer
        Dim pFClass As IFeatureClass
        Dim pFields As IFields

        Dim TheIndex As Integer
        TheIndex = cmbLay.SelectedIndex
        If TheIndex < 0 Then
            Me.Wizard1.CurrentPage.NextEnabled = False
            Exit Sub
        End If


        If Me.txtResult.Text = String.Empty Then
            Me.Wizard1.CurrentPage.NextEnabled = False
            Exit Sub
        End If

        pFLayer = MapLayers.Find(cmbLay.Text)

        pFClass = pFLayer.FeatureClass
        pFields = pFClass.Fields


        Dim i As Integer
        Dim lTable As Integer
        pFlexGrid.Rows.Clear()
        i = 0
        For lTable = 0 To pFields.FieldCount - 1
            ' Only double, integer, small integer, single and string fields are listed; other
            ' field types get no row. Each row starts with an empty option.
            If pFields.Field(lTable).Type = esriFieldType.esriFieldTypeDouble Or pFields.Field(lTable).Type = esriFieldType.esriFieldTypeInteger Or pFields.Field(lTable).Type = esriFieldType.esriFieldTypeSmallInteger Or pFields.Field(lTable).Type = esriFieldType.esriFieldTypeSingle Or pFields.Field(lTable).Type = esriFieldType.esriFieldTypeString Then
                Me.pFlexGrid.Rows.Add()
                Me.pFlexGrid.Item(0, i).Value = pFields.Field(lTable).Name
                Me.pFlexGrid.Item(1, i).Value = ""
                i = i + 1
            End If
        Next

        Me.Wizard1.CurrentPage.NextEnabled = True

    End Sub

    ''' <summary>
    ''' Returns the result of CheckTextKeyPress as e.Handled, so a True result discards the typed
    ''' character.
    ''' </summary>
    Private Sub AnyTextBoxBoxes_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)

        Dim KeyChar As Char

        Dim txt As TextBox = DirectCast(sender, TextBox)

        KeyChar = e.KeyChar

        e.Handled = CheckTextKeyPress(txt, KeyChar, False)
    End Sub


    Private Sub Wizard1_OnFinish(ByVal sender As Object, ByVal e As System.EventArgs)
        SetFinishButtenState()
    End Sub

    Private Sub SetFinishButtenState()
        Me.Wizard1.CurrentPage.FinishEnabled = True
    End Sub

    Private Sub pFlexGrid_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles pFlexGrid.CellClick
        Try
            ' A header click gives row index -1 and is ignored. Any exception later in the handler
            ' is swallowed by the surrounding Try.
            If e.RowIndex = -1 Then
                Exit Sub
            End If

            pFlexColumn = e.ColumnIndex
            pFlexRow = e.RowIndex


            Dim Ss As String

            Ss = pFlexGrid(pFlexColumn, pFlexRow).Value.ToString

            Me.lstOptions.Visible = False
            Me.lstFields.Visible = False

            If pFlexRow > -1 Then

                Me.lstOptions.Visible = False
                Select Case pFlexColumn
                    ' Only the option column opens the list; clicks on the field name column just
                    ' hide both lists.
                    Case 1
                        Dim gRect As Rectangle = pFlexGrid.GetCellDisplayRectangle(pFlexColumn, pFlexRow, True)

                        Dim sFieldName As String = pFlexGrid(0, pFlexRow).Value.ToString
                        Dim sLayerName As String = cmbLay.Text
                        Dim sFieldType As String = FieldTypes.GetFieldType(sLayerName, sFieldName)
                        ' Adds the offsets of the wizard, the page and the grid to the cell
                        ' rectangle to place the list over the cell. For example, offsets 0, 10
                        ' and 20 with a cell left of 35 give a left of 65.
                        Dim Left As Integer = Me.Wizard1.Left + Me.WizardPage2.Left + Me.pFlexGrid.Left + gRect.Left
                        Dim Top As Integer = Me.Wizard1.Top + Me.WizardPage2.Top + Me.pFlexGrid.Top + gRect.Top
                        Dim Wd As Integer = pFlexGrid(pFlexColumn, pFlexRow).Size.Width
                        Dim Ht As Integer

                        Dim asType() As String
                        Dim asField() As String

                        asType = New String() {"", "Type"}

                        asField = New String() {"", "Name"}

                        ' Text fields get the "Name" choice and numeric fields get "Type". Any
                        ' other type reported by FieldTypes leaves the previous data source in
                        ' place.
                        If sFieldType = "Text" Then
                            lstOptions.DataSource = asField
                        ElseIf sFieldType = "Numeric" Then
                            lstOptions.DataSource = asType
                        End If


                        ' Each item gets 15 pixels, capped at 80. A two-item list is 30 pixels
                        ' high, while seven items would give 80.
                        If lstOptions.Items.Count <= 5 Then
                            Ht = lstOptions.Items.Count * 15
                        Else
                            Ht = 80
                        End If

                        Me.lstOptions.Location = New Point(Left, Top)
                        Me.lstOptions.Width = Wd
                        Me.lstOptions.Height = Ht
                        ' Preselects the cell's current value so the list opens on the existing
                        ' choice.
                        Me.lstOptions.SelectedItem = Ss
                        Me.lstOptions.Visible = True
                    Case Else
                End Select
            End If

        Catch
        End Try
    End Sub

    Private Sub lstOptions_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstOptions.Click
        ' Writes into the cell remembered by the last CellClick, then enables Finish.
        pFlexGrid(pFlexColumn, pFlexRow).Value = lstOptions.Text
        lstOptions.Visible = False

        SetFinishButtenState()
    End Sub

    Private Sub lstFields_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstFields.Click
        ' Follows the same pattern as lstOptions_Click, but takes the text from lstFields.
        pFlexGrid(pFlexColumn, pFlexRow).Value = lstFields.Text
        lstFields.Visible = False
        SetFinishButtenState()
    End Sub

End Class
End Namespace
