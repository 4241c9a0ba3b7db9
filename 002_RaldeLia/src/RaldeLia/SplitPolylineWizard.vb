' Runs a three-page wizard that gathers a polyline input layer, a partner point or polyline layer,
' an output dataset and a transfer method for each field. It passes these to
' WGTEGeneralFR.ET_SplitPolyline and shows the returned report. Choosing the input layer fills the
' partner list and rebuilds the field grid, and the partner layer's geometry decides whether a
' tolerance box is shown. A grid cell click stores the clicked cell in pColIndex and pRowIndex and
' opens a list box over it; the list box handlers write back to that stored cell, so a cell click
' must come before a list click. Validate_Layer, Validate_Target and Validate_PFields turn the
' Next and Finish buttons on or off, and Finish_OK reads the same controls they check.
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

Namespace RaldeLia

    Public Class SplitPolylineWizard

        'Holds the output dataset chosen by the user
        Private pOutGDBFeatClass As ESRIDataset

        'Reference to the core geoprocessing functions
        Private WGTEGeneralFR As etgw_100_92.WGTEGeneralFR

        ''' <summary>
        ''' Column and row of the grid cell last clicked in pFlexGrid_CellClick; lstOptions_Click
        ''' and lstFields_Click write their choice into this cell, so both stay meaningful only
        ''' after a cell click.
        ''' </summary>
        Private pColIndex As Integer
        Private pRowIndex As Integer

        ''' <summary>
        ''' Fills the input layer combo with the map's polyline layers and prepares the processing
        ''' object and the shared help text; if no such layers come back, it shows a message and
        ''' closes the form.
        ''' </summary>
        Public Sub New()

            MyBase.New()
            ' Lets pending window messages run before the form's controls are built.
            System.Windows.Forms.Application.DoEvents()

            'This call is required by the Windows Form Designer.
            InitializeComponent()

            Dim lColCount As Integer
            Dim nCol As Integer
            Dim pColl As Collection
            pColl = New Collection

            ' The first New Collection is replaced here by whatever GetLayers returns, so a
            ' Nothing result is handled separately from an empty one.
            pColl = GetLayers("POLYLINE")

            If pColl Is Nothing Then
                MsgBox(GetResourceManager.GetString("WGTE_No_Layers_Available"), MsgBoxStyle.OkOnly, GetResourceManager.GetString("WGTE_Info"))
                Me.Close()
                Exit Sub
            End If

            lColCount = pColl.Count
            If lColCount = 0 Then
                Dim i As Integer = MsgBox(GetResourceManager.GetString("WGTE_No_Layers_Available"), MsgBoxStyle.OkOnly, GetResourceManager.GetString("WGTE_Info"))
                Me.Close()
                Exit Sub
            End If

            ' Collection indexes are 1-based, so the loop runs from 1 to Count.
            For nCol = 1 To pColl.Count
                Me.cmbLay.Items.Add(pColl.Item(nCol))
            Next nCol

            WGTEGeneralFR = New etgw_100_92.WGTEGeneralFRClass

            ' All three pages share one help string, which Validate_Target and Validate_PFields
            ' later put back into the description label to clear a red error.
            Me.WizardPage1.HelpText = GetResourceManager.GetString("WGTE_Split_polyline_help")
            Me.WizardPage3.HelpText = Me.WizardPage1.HelpText
            Me.WizardPage2.HelpText = Me.WizardPage1.HelpText

        End Sub

#Region "GUI Items and Events"

        ''' <summary>
        ''' F1 opens the same default help topic as the wizard's Help button, using the form's
        ''' window handle as a 32-bit integer.
        ''' </summary>
        Private Sub SplitPolylineWizard_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
            If e.KeyCode = Keys.F1 Then
                Dim lHwnd As Integer
                lHwnd = Me.Handle.ToInt32
                ETGLLaunchHtmlHelp(lHwnd, "GeoWizards_Default.htm")
            End If
        End Sub

        Private Sub HelpClickHandler() Handles Wizard1.HelpClick

            Dim lHwnd As Integer
            lHwnd = Me.Handle.ToInt32
            ETGLLaunchHtmlHelp(lHwnd, "GeoWizards_Default.htm")

        End Sub

        ''' <summary>
        ''' Cancel closes the form only when the user answers Yes; No leaves the wizard as it was.
        ''' </summary>
        Private Sub CancelClickHandler() Handles Wizard1.CancelClick

            Dim lResult As MsgBoxResult
            lResult = MsgBox(GetResourceManager.GetString("WGTE_Wizard_quit_warning"), MsgBoxStyle.Question + MsgBoxStyle.YesNo, GetResourceManager.GetString("WGTE_Ready_to_Start_Title"))
            If lResult = MsgBoxResult.Yes Then
                Me.Close()
            End If

        End Sub

        ''' <summary>
        ''' Checks run as the user leaves a page: leaving page 2 re-checks the partner layer and
        ''' tolerance, and leaving page 3 re-checks the field pairings.
        ''' </summary>
        Private Sub NextClickHandler(ByVal WizardPage As NorlaTro.WizardPage) Handles Wizard1.OnMoveNext
            If WizardPage Is WizardPage2 Then
                Me.Validate_Target()
            ElseIf WizardPage Is WizardPage3 Then
                Me.Validate_PFields()
            End If
        End Sub

        ''' <summary>
        ''' Reads the chosen layers, tolerance, output dataset and grid rows, calls
        ''' ET_SplitPolyline, logs the outcome and shows the report in a SplitResults dialog before
        ''' closing the wizard.
        ''' </summary>
        Private Sub Finish_OK() Handles Wizard1.FinishClick

            Dim lRet As Boolean
            Dim xTolerance As Double
            Dim sResult As String
            Dim lCtr As Integer

            Dim pApp As ESRI.ArcGIS.Framework.IApplication
            pApp = m_application

            Dim pFocusMap As ESRI.ArcGIS.Carto.IMap
            Dim pMxDoc As ESRI.ArcGIS.ArcMapUI.IMxDocument
            ' The focus map of the host application's document is passed to ET_SplitPolyline and
            ' released after the wizard closes.
            pMxDoc = pApp.Document
            pFocusMap = pMxDoc.FocusMap

            Dim sTitle As String
            sTitle = Me.Text

            Dim InputLayer As String
            InputLayer = Me.cmbLay.Text

            Dim outputResult As String
            Dim outfeatname As String

            Dim targetLayer As String
            targetLayer = Me.cmbLay1.Text

            'Get tolerance value
            If IsNumeric(Me.txtTolerance.Text) Then
                ' A blank or non-numeric entry gives 0.0; this happens when the partner layer is a
                ' polyline layer, because the tolerance box is hidden and left empty in that case.
                xTolerance = Convert.ToDouble(Me.txtTolerance.Text)
            Else : xTolerance = 0.0
            End If

            'Get the full feature class name
            outfeatname = Me.pOutGDBFeatClass.fullName

            ' When the output is flagged for replacement and ExistsFC returns False, the error is
            ' shown in red in the description label and the method returns with the wizard still
            ' open, so the user can choose again.
            If Me.pOutGDBFeatClass.classReplace = True Then
                If ExistsFC(Me.pOutGDBFeatClass.locationPath, Me.pOutGDBFeatClass.baseName, Me.pOutGDBFeatClass.locationCategory) = False Then
                    Me.Wizard1.labDescription.Text = GetResourceManager.GetString("WGTE_Workspace_Error_Private_1") & Me.pOutGDBFeatClass.fullName & GetResourceManager.GetString("WGTE_Workspace_Error_Private_2")
                    Me.Wizard1.labDescription.ForeColor = System.Drawing.Color.Red
                    Me.txtResult.Text = ""
                    Exit Sub
                End If
            End If

            ' Two late-bound lists are built from the grid: arrayAttributes holds each field with
            ' its method text, and arrayValues records fields already named as a partner.
            Dim arrayAttributes As Object
            arrayAttributes = CreateObject("System.Collections.ArrayList")

            Dim arrayValues As Object
            arrayValues = CreateObject("System.Collections.ArrayList")

            ' Each grid row has the field name in column 0, the method in column 1 and, when a
            ' third column exists, an optional partner field in column 2.
            For lCtr = 0 To Me.pFlexGrid.RowCount - 1

                Dim Field As String
                Dim Method As String
                Dim MZField As String

                'Get the attribute, value desired and pass in pair
                Field = Me.pFlexGrid.Rows(lCtr).Cells(0).Value.ToString
                Method = Me.pFlexGrid.Rows(lCtr).Cells(1).Value.ToString

                ' Rows whose method is empty add nothing.
                If Len(Method) <> 0 Then
                    If Me.pFlexGrid.ColumnCount = 3 Then 'if the paired field column is present
                        MZField = String.Empty
                        If Me.pFlexGrid.Rows(lCtr).Cells(2).Value IsNot Nothing Then
                            MZField = Me.pFlexGrid.Rows(lCtr).Cells(2).Value.ToString
                        End If

                        ' A row with a partner field has its method and partner joined by the
                        ' "<:>" separator, for example a Multiply row paired with Length gives the
                        ' Multiply text, then <:>, then Length.
                        If Len(MZField) <> 0 Then
                            ' A field that an earlier row already named as its partner is skipped,
                            ' so a pair that Validate_PFields made symmetric adds only one entry,
                            ' taken from whichever row comes first.
                            If Not arrayValues.Exists(Field) Then
                                arrayAttributes.Add(Field, Method & "<:>" & MZField)
                                If Not arrayValues.Exists(MZField) Then
                                    arrayValues.Add(MZField, "Paired")
                                End If
                            End If
                        Else 'if nothing in the paired field then just pass the method
                            arrayAttributes.Add(Field, Method)
                        End If

                    Else

                        arrayAttributes.Add(Field, Method)

                    End If
                End If

            Next lCtr

            'Set up empty string for outputResult
            outputResult = String.Empty

            sResult = GetResourceManager.GetString("WGTE_NO_RESULT")

            'Set the Description text
            Dim sDescr As String
            sDescr = GetResourceManager.GetString("WGTE_Result_to_Canvas")
            ETGWLog.WriteToLog(sDescr, sTitle, True)

            ' Receives the input and partner layer names, the output name, both lists, the
            ' tolerance and the focus map; the Boolean result picks the report text and log lines
            ' below.
            lRet = WGTEGeneralFR.ET_SplitPolyline(InputLayer, targetLayer, outfeatname, arrayAttributes, arrayValues, sResult, xTolerance, pFocusMap, outputResult)

            Dim test As New SplitResults
            test.Text = sTitle

            ' On success the report shows a fixed layer-report text; on failure it shows
            ' outputResult, or a fixed not-processed text when outputResult is still empty.
            If lRet = True Then
                test.tbCont.Text = GetResourceManager.GetString("WGTE_ET_ProcessAdd_LayerReport")
                sDescr = GetResourceManager.GetString("WGTE_Layer_to_Canvas1")
                ETGWLog.WriteToLog(sDescr, sTitle, True)
                sDescr = GetResourceManager.GetString("WGTE_Blank")
                ETGWLog.WriteToLog(sDescr, "", False)

            Else
                If outputResult = String.Empty Then
                    test.tbCont.Text = GetResourceManager.GetString("WGTE_ET_SplitPolylineLine_NotProcessed")
                Else : test.tbCont.Text = outputResult
                End If

                sDescr = GetResourceManager.GetString("WGTE_Process_Result")
                ETGWLog.WriteToLog(sDescr, sTitle, True)
                sDescr = GetResourceManager.GetString("WGTE_Blank")
                ETGWLog.WriteToLog(sDescr, "", False)
            End If

            'Display the results      
            test.StartPosition = FormStartPosition.Manual
            test.Left = Me.Left
            test.Top = Me.Top
            Dim dResult As DialogResult
            dResult = test.ShowDialog()
            test.Dispose()

            Me.Close()

            ' Both map references are released after the form closes, so they are not used again
            ' in this method.
            ReleaseObject(CObj(pMxDoc))
            ReleaseObject(CObj(pFocusMap))

        End Sub

        ''' <summary>
        ''' Choosing an input layer shows the output controls, rebuilds the partner list from point
        ''' and polyline layers and then rebuilds the field grid through Validate_Layer.
        ''' </summary>
        Private Sub cmbLay_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged

            'show the output controls
            cmdResultShape.Visible = True
            txtResult.Visible = True
            labS1.Visible = True

            Dim lColCount As Integer

            Dim pColl As Collection
            pColl = New Collection

            ' The partner list is cleared first so that choosing another input layer does not
            ' leave the earlier layers in it.
            cmbLay1.Items.Clear()

            pColl = GetLayers("POINT_POLYLINE")

            If pColl Is Nothing Then
                Dim i As Integer = MsgBox(GetResourceManager.GetString("WGTE_No_Layers_Available"), MsgBoxStyle.OkOnly, GetResourceManager.GetString("WGTE_Info"))
                Me.Close()
                Exit Sub
            End If

            lColCount = pColl.Count
            If lColCount = 0 Then
                Dim i As Integer = MsgBox(GetResourceManager.GetString("WGTE_No_Layers_Available"), MsgBoxStyle.OkOnly, GetResourceManager.GetString("WGTE_Info"))
                Me.Close()
                Exit Sub
            End If

            Dim lc As Integer

            'Add the partner layer
            For lc = 1 To pColl.Count

                ' The input layer is left out of its own partner list by comparing layer names as
                ' text.
                If pColl.Item(lc).ToString <> Me.cmbLay.Text Then
                    Me.cmbLay1.Items.Add(pColl.Item(lc))
                End If
            Next lc

            Me.Validate_Layer()

        End Sub

        ''' <summary>
        ''' The output dataset can be picked only after an input layer is chosen; on success the
        ''' dataset's full name is shown, and on failure the text box is cleared, which keeps Next
        ''' disabled.
        ''' </summary>
        Private Sub cmdResultShape_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdResultShape.Click

            'Display the explorer dialog to either locate a path or enter a new shape file name
            Dim iSel As Integer
            iSel = Me.cmbLay.SelectedIndex
            If iSel < 0 Then
                Dim i As Integer = MsgBox(GetResourceManager.GetString("WGTE_Select_Input_Layer"), MsgBoxStyle.OkOnly, Me.Text)
                Exit Sub
            End If

            Dim sCaption As String
            sCaption = Me.labS1.Text
            ' ET_Explorer gets the output label's text as its caption together with
            ' pOutGDBFeatClass; Finish_OK later reads fullName and the replace settings from that
            ' same field.
            If ET_Explorer(sCaption, Me.pOutGDBFeatClass, Me) = True Then
                Me.txtResult.Text = Me.pOutGDBFeatClass.fullName
            Else
                Me.txtResult.Text = String.Empty
            End If

            Me.Validate_Layer()

        End Sub

        ''' <summary>
        ''' Enables Next only when both an input layer and an output name are set, and refills the
        ''' grid with one row for each transferable field of the input layer.
        ''' </summary>
        Private Sub Validate_Layer()

            Dim lColCount As Integer
            Dim pLayer As ESRI.ArcGIS.Carto.IFeatureLayer
            Dim pFclass As ESRI.ArcGIS.Geodatabase.IFeatureClass
            Dim pOldFields As ESRI.ArcGIS.Geodatabase.IFields

            'Error: No items selected
            If Me.cmbLay.SelectedIndex < 0 Then
                Me.Wizard1.CurrentPage.NextEnabled = False
                Exit Sub
            End If

            'Error : No File name selected
            If Me.txtResult.Text = String.Empty Then
                Me.Wizard1.CurrentPage.NextEnabled = False
                Exit Sub
            End If

            'Create the field list - add only numeric and text fields
            pLayer = ModuleCore.GetLayer(Me.cmbLay.Text)
            pFclass = pLayer.FeatureClass
            pOldFields = pFclass.Fields

            'Clear out any pre-existing lookup fields
            Me.pFlexGrid.Rows.Clear()

            lColCount = 0
            For lcount As Integer = 0 To pOldFields.FieldCount - 1 'if a field type that can be used to write in the new layer.
                ' Only integer, small integer, single, double and string fields get a row; fields
                ' of any other type are left out and cannot be transferred.
                If pOldFields.Field(lcount).Type = esriFieldType.esriFieldTypeInteger Or pOldFields.Field(lcount).Type = esriFieldType.esriFieldTypeSmallInteger Or pOldFields.Field(lcount).Type = esriFieldType.esriFieldTypeSingle Or pOldFields.Field(lcount).Type = esriFieldType.esriFieldTypeDouble Or pOldFields.Field(lcount).Type = esriFieldType.esriFieldTypeString Then
                    Dim irow As Integer
                    irow = Me.pFlexGrid.Rows.Add()
                    ' Rows are added one at a time and lColCount counts only accepted fields, so
                    ' lColCount is always the index of the row just added; for example, if the
                    ' third field is a date, the fourth field still fills row 2.
                    Me.pFlexGrid.Item(0, lColCount).Value = pOldFields.Field(lcount).Name
                    ' Every row starts with the First Value method, so Validate_PFields finds no
                    ' pairs until a paired method is chosen.
                    Me.pFlexGrid.Item(1, lColCount).Value = GetResourceManager.GetString("WGTE_First_Value")
                    lColCount = lColCount + 1
                End If
            Next lcount

            Me.Wizard1.CurrentPage.NextEnabled = True

        End Sub

        ''' <summary>
        ''' Looks at the chosen partner layer's geometry: a point layer shows the tolerance box
        ''' labelled with the linear unit of its spatial reference, and any other geometry hides it.
        ''' </summary>
        Private Sub cmbLay1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLay1.SelectedIndexChanged

            Dim pLayer As ESRI.ArcGIS.Carto.IFeatureLayer
            Dim pFclass As ESRI.ArcGIS.Geodatabase.IFeatureClass
            Dim pGeoDataset As ESRI.ArcGIS.Geodatabase.IGeoDataset
            Dim mSpatRef As ESRI.ArcGIS.Geometry.ISpatialReference
            Dim unitName As String

            ' Get the target layer
            pLayer = ModuleCore.GetLayer(Me.cmbLay1.Text)

            pFclass = pLayer.FeatureClass
            Select Case pFclass.ShapeType
                Case esriGeometryType.esriGeometryPoint
                    ' The feature class is used through its IGeoDataset interface to reach the
                    ' spatial reference that ETGLGetLinearUnitName turns into a unit name.
                    pGeoDataset = pFclass
                    mSpatRef = pGeoDataset.SpatialReference
                    unitName = ETGLGetLinearUnitName(mSpatRef)
                    labS3.Visible = True
                    Me.txtTolerance.Visible = True
                    Me.lblUnits.Visible = True
                    Me.lblUnits.Text = unitName
                Case Else
                    labS3.Visible = False
                    Me.txtTolerance.Visible = False
                    Me.lblUnits.Visible = False
            End Select

            ' Validation runs after the visibility change because Validate_Target checks the
            ' tolerance only while the box is visible.
            Me.Validate_Target()

        End Sub

        Private Sub txtTolerance_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtTolerance.KeyPress

            Dim KeyAscii As Char
            Dim txtBox As System.Windows.Forms.TextBox = CType(sender, System.Windows.Forms.TextBox)
            KeyAscii = e.KeyChar
            ' ValidateNumericKey decides whether each keystroke is rejected; setting Handled to
            ' True stops the character from reaching the box.
            e.Handled = ValidateNumericKey(txtBox, KeyAscii, False)

        End Sub

        ''' <summary>
        ''' Every edit to the tolerance re-checks whether Next may be enabled.
        ''' </summary>
        Private Sub txtTolerance_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTolerance.TextChanged
            Me.Validate_Target()
        End Sub

        ''' <summary>
        ''' Enables Next when a partner layer is chosen and, if the tolerance box is visible, when
        ''' it holds a nonzero number; a valid entry also puts the page help text back in place of
        ''' an earlier red error.
        ''' </summary>
        Private Sub Validate_Target()

            'Error: No target layer selected
            If Me.cmbLay1.SelectedIndex < 0 Then
                Me.Wizard1.CurrentPage.NextEnabled = False
                Exit Sub
            End If

            'Error: No search radius specified
            If Me.txtTolerance.Visible = True Then
                If Not IsNumeric(Me.txtTolerance.Text) Then
                    Me.Wizard1.CurrentPage.NextEnabled = False
                    Exit Sub
                End If

                Dim tolerance As Double
                ' A numeric entry such as "0.5" passes; "0" or "0.0" converts to zero and keeps
                ' Next disabled.
                tolerance = CDbl(Me.txtTolerance.Text)

                If tolerance = 0 Then
                    Me.Wizard1.CurrentPage.NextEnabled = False
                    Exit Sub
                Else
                    Me.Wizard1.labDescription.Text = Me.Wizard1.CurrentPage.HelpText
                    Me.Wizard1.labDescription.ForeColor = Drawing.SystemColors.ControlText
                End If
            End If

            'Enable Next Button
            Me.Wizard1.CurrentPage.NextEnabled = True

        End Sub

        ''' <summary>
        ''' Opens a list box over the clicked cell: column 1 gets the method list, and column 2 gets
        ''' the candidate partner fields, but only when the row's method is Concatenate or Multiply;
        ''' any exception in the handler ends it without a message.
        ''' </summary>
        Private Sub pFlexGrid_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles pFlexGrid.CellClick

            Try
                ' Header clicks have a row index of -1 and are ignored before the stored cell
                ' indexes change.
                If e.RowIndex = -1 Then Exit Sub
                pColIndex = e.ColumnIndex
                pRowIndex = e.RowIndex

                Dim sT As String
                Dim cellRect As Drawing.Rectangle
                Dim iL, iT As Integer
                Dim wd As Integer
                Dim ht As Integer

                sT = Me.pFlexGrid.Item(pColIndex, pRowIndex).Value.ToString

                ' Both pop-up lists are hidden first, so a click on column 0 or on a column 2 cell
                ' with an unpaired method just closes any open list.
                Me.lstOptions.Visible = False
                Me.lstFields.Visible = False
                If pRowIndex > -1 Then
                    Me.lstOptions.Visible = False

                    If pColIndex = 1 Then 'if this entry is a transfer method entry
                        cellRect = Me.pFlexGrid.GetCellDisplayRectangle(pColIndex, pRowIndex, True)

                        Dim lstVariable As String
                        lstVariable = Me.pFlexGrid.Item(0, pRowIndex).Value.ToString

                        Dim tF As String
                        tF = Me.cmbLay.Text

                        Dim sFieldType As String
                        ' The field type is looked up by the input layer name and the row's field
                        ' name, and it picks the list shown below.
                        sFieldType = ModuleCore.getFieldType(tF, lstVariable)

                        ' The list box sits on the form, so its position adds up the wizard, page
                        ' and grid offsets and the cell's position inside the grid.
                        iL = Me.Wizard1.Left + Me.WizardPage2.Left + Me.pFlexGrid.Left + cellRect.Left 'Left coordinate
                        iT = Me.Wizard1.Top + Me.WizardPage2.Top + Me.pFlexGrid.Top + cellRect.Top 'Top coordinate                       
                        wd = Me.pFlexGrid.Item(pColIndex, pRowIndex).Size.Width

                        Dim lstStrings = New String() {GetResourceManager.GetString("WGTE_First_Value"), GetResourceManager.GetString("WGTE_Last_Value"), GetResourceManager.GetString("WGTE_Concatenate"), GetResourceManager.GetString("WGTE_Multiply")}
                        Dim lstVariables = New String() {GetResourceManager.GetString("WGTE_First_Value"), GetResourceManager.GetString("WGTE_Last_Value"), GetResourceManager.GetString("WGTE_Concatenate"), GetResourceManager.GetString("WGTE_Multiply")}

                        ' Both arrays hold the same four methods, so numeric and text fields see
                        ' the same choices; a field type that is neither keeps whatever list was
                        ' bound before.
                        If sFieldType = GetResourceManager.GetString("WGTE_Double") Then
                            Me.lstOptions.DataSource = lstVariables
                        ElseIf sFieldType = "TEXT" Then
                            Me.lstOptions.DataSource = lstStrings
                        End If

                        ' With more than five items the height is 15 pixels per item; the four
                        ' methods here give the fixed 80 pixels.
                        Select Case Me.lstOptions.Items.Count
                            Case Is > 5
                                ht = Me.lstOptions.Items.Count * 15
                            Case Else
                                ht = 80
                        End Select
                        Me.lstOptions.Location = New System.Drawing.Point(iL, iT)
                        Me.lstOptions.Width = wd
                        Me.lstOptions.Height = ht
                        ' The current method is preselected so the list opens on the cell's
                        ' existing value.
                        Me.lstOptions.SelectedItem = sT
                        Me.lstOptions.Visible = True

                    ElseIf pColIndex = 2 Then
                        cellRect = Me.pFlexGrid.GetCellDisplayRectangle(pColIndex, pRowIndex, True)
                        Dim sf As String
                        sf = Me.pFlexGrid.Item(0, pRowIndex).Value.ToString

                        Dim varType As String = Me.pFlexGrid.Item(1, pRowIndex).Value.ToString

                        'Only a paired method needs a field list
                        If varType = GetResourceManager.GetString("WGTE_Concatenate") Or varType = GetResourceManager.GetString("WGTE_Multiply") Then

                            Me.lstFields.Items.Clear()

                            ' Candidate partners are every other row whose field type matches the
                            ' double type string; the clicked row itself is skipped so a field
                            ' cannot be paired with itself.
                            For p As Integer = 0 To Me.pFlexGrid.Rows.Count - 1
                                Dim pMethod As String
                                pMethod = Me.pFlexGrid.Item(0, p).Value.ToString
                                If p = pRowIndex Then
                                    Continue For
                                Else
                                    Dim tFtv As String
                                    Dim tF As String

                                    tF = Me.cmbLay.Text

                                    tFtv = ModuleCore.getFieldType(tF, pMethod)

                                    If tFtv = GetResourceManager.GetString("WGTE_Double") Then
                                        Dim ilst0 As Integer
                                        ilst0 = Me.lstFields.Items.Add(pMethod)
                                    End If
                                End If
                            Next

                            iL = Me.Wizard1.Left + Me.WizardPage2.Left + Me.pFlexGrid.Left + cellRect.Left 'Left coordinate
                            iT = Me.Wizard1.Top + Me.WizardPage2.Top + Me.pFlexGrid.Top + cellRect.Top 'Top coordinate
                            wd = Me.pFlexGrid.Item(pColIndex, pRowIndex).Size.Width
                            ht = 80

                            Me.lstFields.Location = New System.Drawing.Point(iL, iT)
                            Me.lstFields.Width = wd
                            Me.lstFields.Height = ht
                            Me.lstFields.SelectedItem = sT
                            Me.lstFields.Visible = True

                        End If
                    End If
                End If

            Catch
            End Try
        End Sub

        ''' <summary>
        ''' Writes the chosen method into the stored cell, clears the partner of every row without a
        ''' paired method and shows column 2 only while at least one row uses Concatenate or
        ''' Multiply.
        ''' </summary>
        Private Sub lstOptions_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstOptions.Click

            Me.pFlexGrid.Item(pColIndex, pRowIndex).Value = Me.lstOptions.Text

            'Hide the selection list
            Me.lstOptions.Visible = False

            'Check whether any method needs a paired field
            Dim bHasDouble As Boolean
            bHasDouble = False
            Dim pMethod As String
            For p As Integer = 0 To Me.pFlexGrid.Rows.Count - 1

                pMethod = Me.pFlexGrid.Item(1, p).Value.ToString
                If pMethod = GetResourceManager.GetString("WGTE_Concatenate") Or pMethod = GetResourceManager.GetString("WGTE_Multiply") Then
                    bHasDouble = True
                Else
                    Me.pFlexGrid.Item(2, p).Value = String.Empty
                End If
            Next
            If bHasDouble = True Then
                ' The widths 90 + 80 with column 2 shown, or 170 with it hidden, keep the method
                ' area at the same total width either way.
                Me.pFlexGrid.Columns.Item(1).Width = 90 'Nudge the widths just a little      
                Me.pFlexGrid.Columns.Item(2).Width = 80
                Me.pFlexGrid.Columns.Item(2).Visible = True
            Else
                Me.pFlexGrid.Columns.Item(1).Width = 170
                Me.pFlexGrid.Columns.Item(2).Width = 80
                Me.pFlexGrid.Columns.Item(2).Visible = False
            End If

            ' The pairing check runs again because changing a method can break a pair that was
            ' valid before.
            Me.Validate_PFields()

        End Sub

        ''' <summary>
        ''' Writes the chosen partner into the stored cell, then updates the partner's row to point
        ''' back with the same method, so each pair is stored on both rows.
        ''' </summary>
        Private Sub lstFields_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstFields.Click

            'Set the value to the selected item
            Me.pFlexGrid.Item(pColIndex, pRowIndex).Value = Me.lstFields.Text

            'Hide the selection list
            Me.lstFields.Visible = False

            Dim sf As String
            ' sf holds the clicked row's method, which is copied to the partner row.
            sf = Me.pFlexGrid.Item(1, pRowIndex).Value.ToString

            'Set the paired field to the selected field
            Dim pMeth As String
            Dim selectedName As String
            Dim selectedField As String
            selectedField = Me.pFlexGrid.Item(0, pRowIndex).Value.ToString
            selectedName = Me.pFlexGrid.Item(2, pRowIndex).Value.ToString
            For i As Integer = 0 To Me.pFlexGrid.Rows.Count - 1
                pMeth = Me.pFlexGrid.Item(0, i).Value.ToString
                ' For example, choosing Length as the partner of an Area row that uses Multiply
                ' sets the Length row to Multiply with Area as its partner.
                If pMeth = selectedName Then
                    Me.pFlexGrid.Item(1, i).Value = sf
                    Me.pFlexGrid.Item(2, i).Value = selectedField
                End If
            Next

            Me.Validate_PFields()

        End Sub

        ''' <summary>
        ''' Enables Finish only if every row using Concatenate or Multiply names a partner row that
        ''' has the same method and names it back; the first mismatch shows a red error with the
        ''' field name and stops the check.
        ''' </summary>
        Private Sub Validate_PFields()

            Dim Col2ind As Integer
            Col2ind = 0
            For ir As Integer = Col2ind To Me.pFlexGrid.Rows.Count - 1
                Dim sf As String
                Dim selectedField As String

                selectedField = Me.pFlexGrid.Item(1, ir).Value.ToString
                sf = Me.pFlexGrid.Item(0, ir).Value.ToString

                Dim CurrentMethod As String
                CurrentMethod = String.Empty

                ' The partner cell may never have been filled, so a null value is read as an empty
                ' string.
                If Not Me.pFlexGrid.Item(2, ir).Value Is Nothing Then
                    CurrentMethod = Me.pFlexGrid.Item(2, ir).Value.ToString
                End If

                If selectedField = GetResourceManager.GetString("WGTE_Concatenate") Or selectedField = GetResourceManager.GetString("WGTE_Multiply") Then

                    Dim jr2 As Integer
                    Dim StrSelected As String
                    Dim FieldType As String
                    Dim PairedName As String

                    For jr2 = 0 To Me.pFlexGrid.Rows.Count - 1

                        If jr2 = ir Then
                            Continue For
                        End If

                        StrSelected = Me.pFlexGrid.Item(0, jr2).Value.ToString

                        ' Only the row whose field name equals this row's partner is checked; if
                        ' no row matches, this row adds no error.
                        If StrSelected = CurrentMethod Then

                            FieldType = Me.pFlexGrid.Item(1, jr2).Value.ToString
                            PairedName = Me.pFlexGrid.Item(2, jr2).Value.ToString

                            ' For example, Area with Multiply and partner Length passes only if
                            ' the Length row also has Multiply and partner Area; if Length uses
                            ' Concatenate, Finish stays disabled.
                            If Not FieldType = selectedField Or Not PairedName = sf Then
                                Me.Wizard1.labDescription.Text = GetResourceManager.GetString("WGTE_Field_Type_Error") & sf
                                Me.Wizard1.labDescription.ForeColor = Drawing.Color.Red
                                Me.Wizard1.CurrentPage.FinishEnabled = False
                                Exit Sub
                            Else
                                Me.Wizard1.labDescription.Text = Me.Wizard1.CurrentPage.HelpText
                                Me.Wizard1.labDescription.ForeColor = Drawing.SystemColors.ControlText
                            End If
                        End If
                    Next

                Else
                    ' Rows without a paired method have any leftover partner cleared, so Finish_OK
                    ' sees an empty column 2 for them.
                    Me.pFlexGrid.Item(2, ir).Value = String.Empty
                End If
            Next

            Me.Wizard1.CurrentPage.FinishEnabled = True

        End Sub

#End Region

    End Class
End Namespace
