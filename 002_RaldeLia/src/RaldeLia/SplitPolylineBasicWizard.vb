' Drives a Windows Forms wizard that splits the features of a chosen polyline layer in the ArcMap
' focus map and writes the result to a chosen feature class. The constructor fills the layer
' combo. Picking a layer and an output class rebuilds a grid of the layer's integer, small
' integer, single, double and string fields, and each field can be given a treatment from a popup
' list. Fields marked Length or Area are paired with a partner field whose row must point back to
' them. Option buttons set the split mode and which number must be non-zero before Next is
' enabled, and SortFlax enables Finish only while every pair is consistent. Finish turns the grid
' into two script objects, runs ET_SplitPolylineVertex with the mode and distance, logs the
' outcome and shows it in a result dialog before closing.
Imports System.Windows.Forms
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.DataSourcesFile


Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.SystemUI

Namespace RaldeLia
Public Class SplitPolylineBasicWizard
    ''' <summary>
    ''' Output feature class chosen in cmdResultShape_Click. Finish reads its full name, replace
    ''' flag and location. Next stays disabled until a choice succeeds, because only then is the
    ''' result box filled.
    ''' </summary>
    Dim LayerReplaceShape As General.FeatureClassInfo
    ''' <summary>
    ''' Processing object created in the constructor and used only in Finish to run the split.
    ''' </summary>
    Dim wBaseClass As etgw_100_92.WGTEGeneralFR
    ''' <summary>
    ''' Column and row of the last grid cell clicked. lstOptions_Click and lstFields_Click write
    ''' their choice back to this cell, so they depend on pFlexGrid_CellClick having run first.
    ''' </summary>
    Dim Column As Integer
    Dim Row As Integer

    Public Sub New()

        MyBase.New()
        System.Windows.Forms.Application.DoEvents()
        InitializeComponent()

        Dim i As Integer
        Dim LayersHW As Collection = New Collection()
        Dim PolyLineLayer As String = "PolyLineLayer"
        LayersHW = BaseFunctions.GetPolylineLayers(PolyLineLayer)
        ' With no polyline layers, the form shows a message and closes itself, so the combo stays
        ' empty and the processing object is not created.
        If IsNothing(LayersHW) Then
            MsgBox(Global.My.Resources.ResMsg.MsgNoPolyLineLayer, MsgBoxStyle.OkOnly, Global.My.Resources.ResMsg.AddLayerTables)
            Me.Close()
            Exit Sub
        ElseIf LayersHW.Count = 0 Then
            MsgBox(Global.My.Resources.ResMsg.MsgNoPolyLineLayer, MsgBoxStyle.OkOnly, Global.My.Resources.ResMsg.AddLayerTables)
            Me.Close()
            Exit Sub
        End If

        ' The returned Collection is one-based, so the loop runs from 1 to Count.
        For i = 1 To LayersHW.Count Step 1
            Me.cmbLay.Items.Add(LayersHW(i))
        Next i

        wBaseClass = New etgw_100_92.WGTEGeneralFRClass
        ' All three pages share one help text. SPF_CheckOptions and SortFlax copy it back into the
        ' description label to clear a red message.
        Me.WizardPage1.HelpText = "Step"
        Me.WizardPage3.HelpText = Me.WizardPage1.HelpText
        Me.WizardPage2.HelpText = Me.WizardPage1.HelpText
    End Sub

    ' "Help (F1)"
    Private Sub SplitPolylineBasicWizard_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' F1 and the wizard Help button open the same help topic.
        Select Case e.KeyCode

            Case Keys.F1

                Call HelpTools.ShowHelp(Me.Handle.ToInt32, "SplitPolylineByBaseLayer.htm")

        End Select
    End Sub

    ' Botón "Help"
    Private Sub Wizard1_HelpClick() Handles Wizard1.HelpClick
        Call HelpTools.ShowHelp(Me.Handle.ToInt32, "SplitPolylineByBaseLayer.htm")
    End Sub

    ' Botón "Cancel"
    Private Sub Wizard1_CancelClick() Handles Wizard1.CancelClick
        ' Cancel asks for confirmation; answering No leaves the wizard open with its state
        ' unchanged.
        If MsgBox(Global.My.Resources.ResMsg.MsgCancel, MsgBoxStyle.Question + MsgBoxStyle.YesNo, Global.My.Resources.ResMsg.Cancel) = MsgBoxResult.Yes Then
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Leaving page 2 revalidates the split option text boxes, and leaving page 3 revalidates the
    ''' field pairs, so the Next and Finish flags match the current values.
    ''' </summary>
    Private Sub Wizard1_OnMoveNext(pCurrentPage As NorlaTro.WizardPage) Handles Wizard1.OnMoveNext

        If pCurrentPage Is Me.WizardPage2 Then
            Call Me.SPF_CheckOptions()
        ElseIf pCurrentPage Is Me.WizardPage3 Then
            Call Me.SortFlax()
        End If
    End Sub

    ' Botón "Finish"
    Private Sub Wizard1_FinishClick() Handles Wizard1.FinishClick
        Dim i As System.Int32
        Dim distance As System.Double
        Dim bDelete As System.Boolean
        Dim pMxDocument As ESRI.ArcGIS.ArcMapUI.IMxDocument
        Dim pMap As ESRI.ArcGIS.Carto.IMap
        Dim pApp As ESRI.ArcGIS.Framework.IApplication
        Dim _sTitle As System.String
        Dim _sProcessTitle As System.String
        Dim vOption As System.String
        Dim _sResultFeatureClass As System.String
        Dim StrError As System.String
        Dim Resul As System.Boolean

        ' The focus map is passed to the processing call, and both the document and the map are
        ' released after the wizard closes.
        pApp = General.pApplication
        pMxDocument = pApp.Document
        pMap = pMxDocument.FocusMap

        _sTitle = Me.Text
        ' The layer is passed by its combo text, the same display name that OpenPolylineLayer
        ' takes.
        vOption = Me.cmbLay.Text

        ' Get the selected option and value.
        Dim _sOptionSplit As String = String.Empty
        ' Each option maps to a mode keyword and a distance taken from its text box. EQUALLY
        ' always carries a distance of 0. If no option is checked, the mode stays empty and the
        ' distance stays 0.
        If Me.opAll.Checked = True Then
            _sOptionSplit = "EQUALLY"
            distance = 0
        ElseIf Me.opVertices.Checked = True Then
            _sOptionSplit = "VERTICES"
            distance = Me.txtVertices.Text
        ElseIf Me.opSegments.Checked = True Then
            _sOptionSplit = "SEGMENTS"
            distance = Me.txtSegments.Text
        ElseIf Me.opLength.Checked = True Then
            _sOptionSplit = "LENGTH"
            distance = Me.txtLength.Text
        End If

        _sResultFeatureClass = Me.LayerReplaceShape.fullName

        ' When the output is meant to replace a class, that class must already exist. Otherwise
        ' the description turns red, the result box is cleared and Finish stops without running
        ' the split.
        If Me.LayerReplaceShape.classReplace = True Then
            If General.ExistFeatureClass(Me.LayerReplaceShape.locationPath, Me.LayerReplaceShape.baseName, Me.LayerReplaceShape.locationCategory) = False Then
                Me.Wizard1.labDescription.Text = Global.My.Resources.ResMsg.Result_feature_class_not_created + Me.LayerReplaceShape.fullName + Global.My.Resources.ResMsg.__previously
                Me.Wizard1.labDescription.ForeColor = System.Drawing.Color.Red
                Me.txtResult.Text = ""
                Exit Sub
            End If
        End If

        bDelete = Me.chkSel.Checked

        ' Get the selected fields.
        Dim pArrFromFields = CreateObject(Global.My.Resources.ResMsg.scriptArray)
        Dim pArrToFields = CreateObject(Global.My.Resources.ResMsg.scriptArray)

        For i = 0 To Me.pFlexGrid.RowCount - 1
            Dim VariableBase As System.String = Me.pFlexGrid.Rows(i).Cells(0).Value.ToString
            Dim ValorDA As System.String = Me.pFlexGrid.Rows(i).Cells(1).Value.ToString
            ' Rows with an empty assignment are skipped. "Unassigned" is not empty, so such rows
            ' are still sent.
            Select Case Len(ValorDA)
                Case 0
                Case Else

                    Select Case Me.pFlexGrid.ColumnCount
                        Case 3
                            Dim VariablePolyline As System.String = Convert.ToString(Me.pFlexGrid.Rows(i).Cells(2).Value)

                            Select Case Len(VariablePolyline)
                                Case 0
                                    pArrFromFields.Add(VariableBase, ValorDA)
                                Case Else
                                    ' Example: rows A (Length, partner B) and B (Length, partner
                                    ' A). At A, A is not a recorded partner, so the first object
                                    ' gets A = Length + separator + B and the second gets B. At B,
                                    ' B already exists in the second object, so the row is skipped
                                    ' and the pair is sent once, keyed by A.
                                    If Not pArrToFields.Exists(VariableBase) Then
                                        pArrFromFields.Add(VariableBase, ValorDA & Global.My.Resources.ResMsg.fieldSeparator & VariablePolyline)

                                        If Not pArrToFields.Exists(VariablePolyline) Then
                                            pArrToFields.Add(VariablePolyline, Global.My.Resources.ResMsg.pairedValue)
                                        End If
                                    End If
                            End Select
                        ' With any other column count, partners are ignored and each non-empty
                        ' assignment is sent as is.
                        Case Else
                            pArrFromFields.Add(VariableBase, ValorDA)
                    End Select
            End Select
        Next i

        ' StrError starts empty, so after the call a non-empty value is shown as the error text;
        ' otherwise the generic finish error message is used.
        StrError = System.String.Empty
        _sProcessTitle = Global.My.Resources.ResMsg.splitProcessTitle
        ' A start entry is logged before the call, and a success or error entry plus a separator
        ' after it.
        Logs.LogCreate(Global.My.Resources.ResMsg.processStart, _sTitle, True)

        ' Call the method.
        Resul = wBaseClass.ET_SplitPolylineVertex(vOption, _sResultFeatureClass, pArrFromFields, pArrToFields, _sProcessTitle, bDelete, _sOptionSplit, distance, pMap, StrError)

        Dim frm As ET_InfoResults = New ET_InfoResults()
        frm.Text = _sTitle

        If Resul = True Then
            frm.labInfo.Text = Global.My.Resources.ResMsg.FinishOK

            Logs.LogCreate(Global.My.Resources.ResMsg.processSucces, _sTitle, True)
            Logs.LogCreate(Global.My.Resources.ResMsg.logSeparator, "", False)

        Else

            ' Hay errores en el proceso
            If Not StrError = String.Empty Then
                frm.labInfo.Text = StrError
            Else
                frm.labInfo.Text = Global.My.Resources.ResMsg.FinishError
            End If

            Logs.LogCreate(Global.My.Resources.ResMsg.processError, _sTitle, True)
            Logs.LogCreate(Global.My.Resources.ResMsg.logSeparator, "", False)

        End If

        ' The result dialog opens at the wizard's top-left corner and is modal, so the wizard
        ' closes only after the dialog is dismissed.
        frm.StartPosition = FormStartPosition.Manual
        frm.Left = Me.Left
        frm.Top = Me.Top
        Dim Result1 As DialogResult = frm.ShowDialog
        frm.Dispose()

        Me.Close()

        ' The document and map references obtained at the start of this method are released once
        ' the form is closed.
        Dim pObject As Object = pMxDocument
        Utilities.ReleaseObject(pObject)
        pObject = pMap
        Utilities.ReleaseObject(pObject)

    End Sub

    ' Carga el resto de controles del formulario (combos, grids...) en función de la selección
    Private Sub cmbLay_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cmbLay.SelectedIndexChanged
        Dim pFClass As IFeatureClass = Nothing
        Dim pFLayer As IFeatureLayer = Nothing
        Dim Layer As String = ""
        Dim pGeoDataset As IGeoDataset
        Dim pSpatRef As ISpatialReference

        Layer = Me.cmbLay.Text
        ' Reopening the layer by name gives its feature class, whose spatial reference supplies
        ' the units label shown with the length option.
        pFLayer = BaseFunctions.OpenPolylineLayer(Layer)
        Me.cmbLay.Text = Layer
        pFClass = pFLayer.FeatureClass
        pGeoDataset = pFClass

        pSpatRef = pGeoDataset.SpatialReference
        Dim _sTypeSpatialRef As System.String = Utilities.fTypeSpatialRef(pSpatRef)
        Dim pFeatureSelection As IFeatureSelection = pFLayer
        Dim pSelectionSet As ISelectionSet = pFeatureSelection.SelectionSet
        ' The selection check box is usable only while the layer has selected features. It is
        ' cleared when disabled, so a stale tick is not passed to Finish as bDelete.
        Me.chkSel.Enabled = pSelectionSet.Count > 0
        If Not Me.chkSel.Enabled Then Me.chkSel.Checked = False
        Me.lblUnits.Text = _sTypeSpatialRef

        ' The output controls stay hidden until a layer is chosen.
        Me.cmdResultShape.Visible = True
        Me.txtResult.Visible = True
        Me.labS2.Visible = True

        ' Chequea si se rellenan los parámetros para habilitar el botón de Siguiente
        Call Me.SPF_CheckButton()

    End Sub

    Private Sub cmdResultShape_Click(sender As System.Object, e As System.EventArgs) Handles cmdResultShape.Click

        ' An output class can be chosen only after a layer.
        Dim nLy As Integer = Me.cmbLay.SelectedIndex
        If nLy < 0 Then
            MsgBox(Global.My.Resources.ResMsg.Select_Layer, MsgBoxStyle.OkOnly, Global.My.Resources.ResMsg.Err)
            Exit Sub
        End If

        ' ChooseFeatureClass fills LayerReplaceShape. A failed or cancelled choice clears the
        ' result box, which keeps Next disabled in SPF_CheckButton.
        If General.ChooseFeatureClass(Global.My.Resources.ResMsg.Result, Me.LayerReplaceShape, Me) = True Then
            Me.txtResult.Text = Me.LayerReplaceShape.fullName
        Else
            Me.txtResult.Text = String.Empty
        End If

        Call Me.SPF_CheckButton()

    End Sub

    ''' <summary>
    ''' Next is enabled only when both a layer and an output class are chosen. Each call that gets
    ''' past these checks rebuilds the field grid from scratch, so earlier assignments are lost, for
    ''' example after choosing a different output class.
    ''' </summary>
    Private Sub SPF_CheckButton() ' Chequea si se rellenan los parámetros para habilitar el botón de Siguiente

        Dim nLy As Integer = Me.cmbLay.SelectedIndex
        If nLy < 0 Then Me.Wizard1.CurrentPage.NextEnabled = False : Exit Sub
        If Me.txtResult.Text = String.Empty Then Me.Wizard1.CurrentPage.NextEnabled = False : Exit Sub

        ' Pot continuar.
        Dim pFLayer As IFeatureLayer = Nothing
        Dim Layer As String = Me.cmbLay.Text
        pFLayer = BaseFunctions.OpenPolylineLayer(Layer)
        Me.cmbLay.Text = Layer
        Dim pFClass As IFeatureClass = pFLayer.FeatureClass
        Dim pFields As IFields = pFClass.Fields
        Me.pFlexGrid.Rows.Clear()

        ' i counts grid rows separately from the field index, because only some field types get a
        ' row. Example: fields OBJECTID, Shape, NAME (string) and LEN (double) give row 0 NAME and
        ' row 1 LEN. The object ID and geometry types are not in the list.
        Dim i As Integer = 0
        Dim polyline_field As Integer
        For polyline_field = 0 To pFields.FieldCount - 1
            If pFields.Field(polyline_field).Type = esriFieldType.esriFieldTypeInteger _
            Or pFields.Field(polyline_field).Type = esriFieldType.esriFieldTypeSmallInteger _
            Or pFields.Field(polyline_field).Type = esriFieldType.esriFieldTypeSingle _
            Or pFields.Field(polyline_field).Type = esriFieldType.esriFieldTypeDouble _
            Or pFields.Field(polyline_field).Type = esriFieldType.esriFieldTypeString Then
                Me.pFlexGrid.Rows.Add()
                Me.pFlexGrid.Item(0, i).Value = pFields.Field(polyline_field).Name
                ' New rows start as Unassigned, the first entry of both popup lists.
                Me.pFlexGrid.Item(1, i).Value = "Unassigned"
                i = i + 1
            End If
        Next

        Me.Wizard1.CurrentPage.NextEnabled = True

    End Sub

    ''' <summary>
    ''' opVE_Click makes at most one of the three text boxes visible, and that box must hold a
    ''' non-zero number for Next to be enabled. With the EQUALLY option no box is visible, and Next
    ''' is enabled directly.
    ''' </summary>
    Private Sub SPF_CheckOptions()

        If Me.txtVertices.Visible = True Then
            If Me.txtVertices.Text = String.Empty Then Me.Wizard1.CurrentPage.NextEnabled = False : Exit Sub
            ' The vertex and segment boxes are tested only for emptiness before CDbl. The length
            ' box is tested with IsNumeric instead, so any non-numeric text there disables Next.
            If CDbl(Me.txtVertices.Text) = 0 Then Me.Wizard1.CurrentPage.NextEnabled = False : Exit Sub
            ' A valid value also restores the page help text in the normal colour, clearing an
            ' earlier red message.
            Me.Wizard1.labDescription.Text = Me.Wizard1.CurrentPage.HelpText
            Me.Wizard1.labDescription.ForeColor = System.Drawing.SystemColors.ControlText
        ElseIf Me.txtSegments.Visible = True Then
            If Me.txtSegments.Text = String.Empty Then Me.Wizard1.CurrentPage.NextEnabled = False : Exit Sub
            If CDbl(Me.txtSegments.Text) = 0 Then Me.Wizard1.CurrentPage.NextEnabled = False : Exit Sub
            Me.Wizard1.labDescription.Text = Me.Wizard1.CurrentPage.HelpText
            Me.Wizard1.labDescription.ForeColor = System.Drawing.SystemColors.ControlText
        ElseIf Me.txtLength.Visible = True Then
            If Not IsNumeric(Me.txtLength.Text) Then Me.Wizard1.CurrentPage.NextEnabled = False : Exit Sub
            If CDbl(Me.txtLength.Text) = 0 Then Me.Wizard1.CurrentPage.NextEnabled = False : Exit Sub
            Me.Wizard1.labDescription.Text = Me.Wizard1.CurrentPage.HelpText
            Me.Wizard1.labDescription.ForeColor = System.Drawing.SystemColors.ControlText
        End If

        Me.Wizard1.CurrentPage.NextEnabled = True

    End Sub

    ''' <summary>
    ''' Shows only the text box for the chosen split option. The units label and the extra frame
    ''' appear only for length, whose value is in the layer's spatial reference units. The options
    ''' are then revalidated, so Next follows the new choice.
    ''' </summary>
    Private Sub opVE_Click(sender As System.Object, e As System.EventArgs) Handles opAll.Click, opLength.Click, opSegments.Click, opVertices.Click
        Select Case True
            Case sender.Equals(opAll)
                Me.txtVertices.Visible = False
                Me.txtSegments.Visible = False
                Me.txtLength.Visible = False
                Me.lblUnits.Visible = False
                Me.fraOptions.Visible = False
            Case sender.Equals(opVertices)
                Me.txtVertices.Visible = True
                Me.txtSegments.Visible = False
                Me.txtLength.Visible = False
                Me.lblUnits.Visible = False
                Me.fraOptions.Visible = False
            Case sender.Equals(opSegments)
                Me.txtVertices.Visible = False
                Me.txtSegments.Visible = True
                Me.txtLength.Visible = False
                Me.lblUnits.Visible = False
                Me.fraOptions.Visible = False
            Case sender.Equals(opLength)
                Me.txtVertices.Visible = False
                Me.txtSegments.Visible = False
                Me.txtLength.Visible = True
                Me.lblUnits.Visible = True
                Me.fraOptions.Visible = True
        End Select

        Call Me.SPF_CheckOptions()

    End Sub

    ''' <summary>
    ''' Despite its name, this handler and the next one serve txtVertices. Its keystrokes go through
    ''' Utilities.Numbers, like the segment box, while txtLength uses Utilities.Decimales.
    ''' </summary>
    Private Sub txtLength_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtVertices.KeyPress
        e.Handled = Utilities.Numbers(CType(sender, TextBox), e.KeyChar)
    End Sub

    ''' <summary>
    ''' Every edit in any option box reruns SPF_CheckOptions, so Next follows the typed value.
    ''' </summary>
    Private Sub txtLength_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtVertices.TextChanged
        Call Me.SPF_CheckOptions()
    End Sub

    Private Sub txtSegments_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txtSegments.KeyPress
        e.Handled = Utilities.Numbers(CType(sender, TextBox), e.KeyChar)
    End Sub

    Private Sub txtSegments_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtSegments.TextChanged
        Call Me.SPF_CheckOptions()
    End Sub

    ''' <summary>
    ''' Only the length box uses the decimal key filter.
    ''' </summary>
    Private Sub txtLength_KeyPress_1(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txtLength.KeyPress
        e.Handled = Utilities.Decimales(CType(sender, TextBox), e.KeyChar, False)
    End Sub

    Private Sub txtLength_TextChanged_1(sender As System.Object, e As System.EventArgs) Handles txtLength.TextChanged
        Call Me.SPF_CheckOptions()
    End Sub

    ''' <summary>
    ''' Clicking a data cell opens a popup list over it: column 1 lists treatments and column 2
    ''' lists partner fields. The header row (index -1) is ignored, and the clicked position is
    ''' stored for the list click handlers.
    ''' </summary>
    Private Sub pFlexGrid_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles pFlexGrid.CellClick
        If e.RowIndex = -1 Then Exit Sub

        Column = e.ColumnIndex
        Row = e.RowIndex

        Dim primerLoad As String = Convert.ToString(pFlexGrid.Item(Column, Row).Value)

        ' Both popups are hidden first, so at most one is shown at a time.
        lstOptions.Visible = False
        lstFields.Visible = False

        Select Case Row
            Case Is >= 0
                Me.lstOptions.Visible = False
                Select Case Column
                    Case Is = 1
                        Dim cellRect As Rectangle = Me.pFlexGrid.GetCellDisplayRectangle(Column, Row, True)
                        Dim fieldDA As String = Me.pFlexGrid.Item(0, Row).Value.ToString
                        Dim valueDA As String = Me.cmbLay.Text
                        ' GetField classifies the field. NUM and BOTH each select a list, and any
                        ' other result leaves the list's previous data source in place.
                        Dim typeField As String = BaseFunctions.GetField(valueDA, fieldDA)
                        ' The popup position adds the offsets of the wizard, page 2 and the grid
                        ' to the cell rectangle, so the popup lands on the clicked cell.
                        Dim posX As System.Int32 = Me.Wizard1.Left + Me.WizardPage2.Left + Me.pFlexGrid.Left + cellRect.Left
                        Dim posY As System.Int32 = Me.Wizard1.Top + Me.WizardPage2.Top + Me.pFlexGrid.Top + cellRect.Top

                        Dim pw As System.Int32 = Me.pFlexGrid.Item(Column, Row).Size.Width
                        Dim ph As System.Int32 = 80

                        Dim lstBoth(3) As String
                        lstBoth(0) = "Unassigned"
                        lstBoth(1) = Global.My.Resources.ResMsg.OptionBoth
                        lstBoth(2) = "Length"
                        lstBoth(3) = "Area"
                        Dim lstNum(3) As String
                        lstNum(0) = "Unassigned"
                        lstNum(1) = Global.My.Resources.ResMsg.OptionNum
                        lstNum(2) = "Length"
                        lstNum(3) = "Area"

                        Select Case typeField
                            Case "NUM"
                                Me.lstOptions.DataSource = lstNum
                            Case "BOTH"
                                Me.lstOptions.DataSource = lstBoth
                        End Select
                        ' With the four entries built here, the height is 4 × 15 = 60 pixels; 80
                        ' is used only above five entries.
                        If Me.lstOptions.Items.Count > 5 Then
                            ph = 80
                        Else
                            ph = Me.lstOptions.Items.Count * 15
                        End If

                        Me.lstOptions.Location = New Drawing.Point(posX, posY)
                        Me.lstOptions.Width = pw
                        Me.lstOptions.Height = ph
                        ' The current cell value is preselected in the list.
                        Me.lstOptions.SelectedItem = primerLoad
                        Me.lstOptions.Visible = True
                    Case Is = 2
                        Dim cellRect As Rectangle = Me.pFlexGrid.GetCellDisplayRectangle(Column, Row, True)
                        Dim FieldDA As String = Me.pFlexGrid.Rows(Row).Cells(0).Value.ToString
                        Dim t1 As String = Me.pFlexGrid.Rows(Row).Cells(1).Value.ToString
                        ' A partner can be picked only when the row's treatment is Length or Area.
                        If t1 = "Length" Or t1 = "Area" Then
                            lstFields.Items.Clear()

                            For r As Integer = 0 To Me.pFlexGrid.Rows.Count - 1 Step 1
                                Dim FieldBase As String = Me.pFlexGrid.Rows(r).Cells(0).Value.ToString
                                ' The row's own field is excluded, so a field cannot be paired
                                ' with itself. Only fields classified NUM or BOTH are offered.
                                If r <> Row Then
                                    Dim typeField As String = BaseFunctions.GetField(Me.cmbLay.Text, FieldBase)
                                    If typeField = "NUM" Or typeField = "BOTH" Then
                                        lstFields.Items.Add(FieldBase)
                                    End If
                                End If
                            Next
                            Dim posX As System.Int32 = Me.Wizard1.Left + Me.WizardPage2.Left + Me.pFlexGrid.Left + cellRect.Left
                            Dim posY As System.Int32 = Me.Wizard1.Top + Me.WizardPage2.Top + Me.pFlexGrid.Top + cellRect.Top
                            Dim pw As System.Int32 = Me.pFlexGrid.Item(Column, Row).Size.Width
                            Dim ph As System.Int32 = 80
                            Me.lstFields.Location = New Drawing.Point(posX, posY)
                            Me.lstFields.Width = pw
                            Me.lstFields.Height = ph
                            Me.lstFields.SelectedItem = primerLoad
                            Me.lstFields.Visible = True
                        End If

                End Select

        End Select

    End Sub

    ''' <summary>
    ''' Writes the chosen treatment into the stored cell, then clears the partner of every row not
    ''' marked Length or Area. Column 2 is shown, with column 1 narrowed from 170 to 90, only while
    ''' at least one row is Length or Area.
    ''' </summary>
    Private Sub lstOptions_Click(sender As Object, e As System.EventArgs) Handles lstOptions.Click
        Me.pFlexGrid.Item(Column, Row).Value = Me.lstOptions.Text
        Me.lstOptions.Visible = False

        Dim bFindFields As Boolean = False
        Dim i As Integer = 0
        For i = 0 To Me.pFlexGrid.Rows.Count - 1 Step 1
            Dim FieldBase As String = Me.pFlexGrid.Rows(i).Cells(1).Value.ToString
            If FieldBase = "Length" Or FieldBase = "Area" Then
                bFindFields = True
            Else
                Me.pFlexGrid.Rows(i).Cells(2).Value = String.Empty
            End If
        Next i

        If bFindFields = True Then
            Me.pFlexGrid.Columns(1).Width = 90
            Me.pFlexGrid.Columns(2).Width = 80
            Me.pFlexGrid.Columns(2).Visible = True
        Else

            Me.pFlexGrid.Columns(1).Width = 170
            Me.pFlexGrid.Columns(2).Width = 80
            Me.pFlexGrid.Columns(2).Visible = False
        End If

        ' The pairs are revalidated after every change.
        Call Me.SortFlax()

    End Sub

    ''' <summary>
    ''' Writes the chosen partner, then mirrors the pair: the partner's row gets the same treatment
    ''' and points back. Example: setting row A to Length with partner B makes row B Length with
    ''' partner A.
    ''' </summary>
    Private Sub lstFields_Click(sender As Object, e As System.EventArgs) Handles lstFields.Click
        Me.pFlexGrid.Item(Column, Row).Value = Me.lstFields.Text
        Me.lstFields.Visible = False
        ' These values are read after the write above, so FieldPo is the partner just chosen.
        Dim FieldBase As String = Me.pFlexGrid.Rows(Row).Cells(1).Value.ToString
        Dim FieldDA As String = Me.pFlexGrid.Rows(Row).Cells(0).Value.ToString
        Dim FieldPo As String = Me.pFlexGrid.Rows(Row).Cells(2).Value.ToString
        Dim i As Integer = 0

        For i = 0 To Me.pFlexGrid.Rows.Count - 1 Step 1
            Dim FieldDA1 As String = Me.pFlexGrid.Rows(i).Cells(0).Value.ToString
            If FieldDA1 = FieldPo Then
                Me.pFlexGrid.Rows(i).Cells(1).Value = FieldBase
                Me.pFlexGrid.Rows(i).Cells(2).Value = FieldDA
            End If
        Next i

        Call Me.SortFlax()

    End Sub

    ''' <summary>
    ''' For each Length or Area row, any row named as its partner must have the same treatment and
    ''' name it back. Otherwise the label turns red with the field name and Finish is disabled. Rows
    ''' without Length or Area get their partner cleared.
    ''' </summary>
    Private Sub SortFlax()

        Dim i As Integer = 0
        For i = 0 To Me.pFlexGrid.Rows.Count - 1
            Dim FieldBase1 As String = Me.pFlexGrid.Rows(i).Cells(1).Value.ToString()
            Dim FieldDA1 As String = Me.pFlexGrid.Rows(i).Cells(0).Value.ToString()
            Dim FieldPo1 As String = String.Empty
            ' The partner cell can be Nothing on a row never edited, so it is read only when set.
            If Not IsNothing(Me.pFlexGrid.Rows(i).Cells(2).Value) Then
                FieldPo1 = Me.pFlexGrid.Rows(i).Cells(2).Value.ToString()
            End If

            If FieldBase1 = "Length" Or FieldBase1 = "Area" Then
                Dim j As Integer = 0
                For j = 0 To Me.pFlexGrid.Rows.Count - 1
                    If j <> i Then
                        Dim FieldDA2 As String = Me.pFlexGrid.Rows(j).Cells(0).Value.ToString()
                        If FieldDA2 = FieldPo1 Then
                            Dim FieldBase2 As String = Me.pFlexGrid.Rows(j).Cells(1).Value.ToString()
                            Dim FieldPo2 As String = Me.pFlexGrid.Rows(j).Cells(2).Value.ToString()
                            ' Example: A (Length, B) with B (Area, A) fails at A because the
                            ' treatments differ. A (Length, B) with B (Length, C) fails because B
                            ' does not point back to A.
                            If FieldBase2 <> FieldBase1 Or FieldPo2 <> FieldDA1 Then
                                Me.Wizard1.labDescription.Text = Global.My.Resources.ResMsg._for + FieldDA1
                                Me.Wizard1.labDescription.ForeColor = System.Drawing.Color.Red
                                Me.Wizard1.CurrentPage.FinishEnabled = False
                                Exit Sub
                            Else
                                ' A matching pair restores the help text in the normal colour.
                                Me.Wizard1.labDescription.Text = Me.Wizard1.CurrentPage.HelpText
                                Me.Wizard1.labDescription.ForeColor = System.Drawing.SystemColors.ControlText
                            End If
                        End If
                    End If
                Next j
            Else
                Me.pFlexGrid.Item(2, i).Value = String.Empty
            End If
        Next i

        ' This line is reached only when no pair failed the check.
        Me.Wizard1.CurrentPage.FinishEnabled = True

    End Sub

End Class
End Namespace
