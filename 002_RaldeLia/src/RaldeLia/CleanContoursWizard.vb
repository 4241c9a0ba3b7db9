' A wizard form that lists the map's line layers, lets the user pick a layer and an output feature
' class, then a tolerance and a numeric field, and runs ET_CleanContoursRun on m_General before
' showing the outcome in a Results dialog. The controls must be filled in order. The constructor
' fills cmbLay. Choosing a layer fills lstFields and shows the output controls. cmdResultShape
' fills resultShape and txtResult. call_scroll_vertical enables Next on the first page and
' call_scroll enables Finish. Finish reads the layer name, resultShape, tolerance and selected
' field together.
Namespace RaldeLia
Public Class CleanContoursWizard
    ''' <summary>
    ''' resultShape is filled only by getDataElement. Next needs txtResult to be non-empty, and txtResult is
    ''' only set when getDataElement returned True, so resultShape is filled by the time Finish runs.
    ''' </summary>
    Dim resultShape As DataElementInfo
    Dim m_General As etgw_100_92.WGTEGeneralFR

    Public Sub New()
        System.Windows.Forms.Application.DoEvents()
        InitializeComponent()
        Dim WS As New Collection
        ' GetCollectionContour2 returns a Collection of layer names that are later looked up
        ' through returnFeatureLayer. Both Nothing and an empty collection lead to the same
        ' message and an early exit.
        WS = GetCollectionContour2(LyFTC_LINE)
        If WS Is Nothing Then
            Dim rtn As MsgBoxResult
            rtn = MsgBox("No line feature class has been detected. Operation cannot be performed", MsgBoxStyle.OkOnly, "Clean Contours")
            Me.Close()
            Exit Sub
        Else
            If WS.Count = 0 Then
                Dim rtn As MsgBoxResult
                rtn = MsgBox("No line feature class has been detected. Operation cannot be performed", MsgBoxStyle.OkOnly, "Clean Contours")
                Me.Close()
                Exit Sub
            Else
                Dim X As Integer
                ' VB Collection items are 1-based, so the loop runs from 1 to Count inclusive.
                For X = 1 To WS.Count
                    Me.cmbLay.Items.Add(WS.Item(X))
                Next 'X
            End If
        End If
        ' m_General is only created after a layer was found, so on either early exit it stays
        ' Nothing. Wizard_FinishClick is its only user.
        m_General = New etgw_100_92.WGTEGeneralFR
        Me.WizardPage1.HelpText = "Field used to remove dangled parts"
        ' Both pages share one help text, which call_scroll copies back into labDescription once
        ' its checks pass.
        Me.WizardPage2.HelpText = Me.WizardPage1.HelpText
    End Sub

    Private Sub CleanContoursWizard_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode
            Case Keys.F1
                Dim MyHWND As Integer
                Dim LinkTopic As String
                ' The form's handle and a topic page are passed to openNewHelp, the same pair as
                ' in Wizard_HelpClick, so F1 and the help button open the same topic.
                MyHWND = Me.Handle.ToInt32
                LinkTopic = "hid_create_a_shortcut_layer_from_a_currently_selected_layer.htm"
                Call openNewHelp(MyHWND, LinkTopic)
        End Select
    End Sub

    Private Sub Wizard_HelpClick() Handles Wizard1.HelpClick
        Dim MyHWND As Integer
        Dim LinkTopic As String
        MyHWND = Me.Handle.ToInt32
        LinkTopic = "hid_create_a_shortcut_layer_from_a_currently_selected_layer.htm"
        Call openNewHelp(MyHWND, LinkTopic)
    End Sub

    Private Sub Wizard_CancelClick() Handles Wizard1.CancelClick
        Dim rtn As MsgBoxResult
        ' Only a Yes answer closes the form; any other answer leaves the wizard where it was.
        rtn = MsgBox("Are you sure that you want to cancel the operation?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Clean contours")
        Select Case rtn
            Case MsgBoxResult.Yes
                Me.Close()
                Exit Sub
            Case Else
                Exit Sub
        End Select
    End Sub

    Private Sub Wizard_OnMoveNext(ByVal currentPage As NorlaTro.WizardPage) Handles Wizard1.OnMoveNext
        ' Finish state is re-evaluated whenever the wizard's current page is WizardPage2, so
        ' values typed earlier are taken into account.
        If currentPage Is WizardPage2 Then
            call_scroll()
        End If
    End Sub
    Private Sub Wizard_FinishClick() Handles Wizard1.FinishClick
        Dim pApp As ESRI.ArcGIS.Framework.IApplication
        pApp = g_oMxApplication
        Dim pMxDocument As ESRI.ArcGIS.ArcMapUI.IMxDocument
        pMxDocument = pApp.Document
        Dim pActiveView As ESRI.ArcGIS.Carto.IMap
        pActiveView = pMxDocument.FocusMap
        Dim TheTAG As String
        TheTAG = Me.Text
        Dim TheLayer As String
        TheLayer = Me.cmbLay.Text
        ' On this branch the description turns red, txtResult is cleared and the run is skipped;
        ' with txtResult empty, call_scroll_vertical keeps Next disabled until a new output is
        ' chosen.
        If resultShape.classReplace Then
            If Not isFCExist(resultShape.locationPath, resultShape.baseName, resultShape.locationCategory) Then
                Me.Wizard1.labDescription.Text = "Target feature class: " & resultShape.fullName & " already exists. Please choose another name"
                Me.Wizard1.labDescription.ForeColor = Color.Red
                Me.txtResult.Text = ""
                Exit Sub
            End If
        End If
        Dim TheTolerance As Double
        ' Both this line and call_scroll's TryParse use the current culture, and Finish is only
        ' enabled after that TryParse succeeded with a non-zero value.
        TheTolerance = Convert.ToDouble(Me.txtTolerance.Text)
        Dim TheField As String
        ' A field must be selected here; call_scroll keeps Finish disabled while lstFields.Text is
        ' empty.
        TheField = Me.lstFields.Items.Item(lstFields.SelectedIndex).ToString
        Dim TheError As String
        TheError = String.Empty
        Dim TheCategory As String
        TheCategory = "Create Contours"
        Call ETGWLog.WriteToLog("CleanContours", TheTAG, True)
        Dim TheRes As Boolean
        ' The layer name, resultShape.fullName as the output, the field, the tolerance and the
        ' focus map go to the run. Its Boolean picks the message and log entries below, and
        ' TheError supplies the failure text.
        TheRes = m_General.ET_CleanContoursRun(TheLayer, resultShape.fullName, TheField, TheTolerance, pActiveView, TheError)
        ' The Results form opens modally at the wizard's top-left corner and is disposed before
        ' the wizard closes.
        Dim FrmT As New VelriVan.Results
        FrmT.Text = TheTAG
        If TheRes Then
            FrmT.Label2.Text = "Done"
            Call ETGWLog.WriteToLog("CleanContoursFin1", TheTAG, True)
            ' Success and failure both end with the same untagged CleanContoursFin2 log entry.
            Call ETGWLog.WriteToLog("CleanContoursFin2", "", False)
        Else
            Select Case TheError
                Case String.Empty
                    FrmT.Label2.Text = "An error occurred while processing."
                Case Else
                    FrmT.Label2.Text = TheError
            End Select
            Call ETGWLog.WriteToLog("CleanContoursFin3", TheTAG, True)
            Call ETGWLog.WriteToLog("CleanContoursFin2", "", False)
        End If
        FrmT.StartPosition = FormStartPosition.Manual
        FrmT.Left = Me.Left
        FrmT.Top = Me.Top
        Dim rtn_value As System.Windows.Forms.DialogResult
        rtn_value = FrmT.ShowDialog
        FrmT.Dispose()
        Me.Close()
        ' The COM references to the document and the map taken at the start are passed to
        ' releaseObject after the dialog and the wizard are closed.
        releaseObject(pMxDocument)
        releaseObject(pActiveView)
    End Sub

    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged
        Dim pFLayer As ESRI.ArcGIS.Carto.IFeatureLayer
        Dim pFClass As ESRI.ArcGIS.Geodatabase.IFeatureClass
        Dim pGeoDataset As ESRI.ArcGIS.Geodatabase.IGeoDataset
        Dim pSpatialRef As ESRI.ArcGIS.Geometry.ISpatialReference
        ' The layer is found by the combo's text, and its spatial reference supplies the linear
        ' unit name shown in lblUnits.
        pFLayer = returnFeatureLayer(cmbLay.Text)
        pFClass = pFLayer.FeatureClass
        pGeoDataset = pFClass
        pSpatialRef = pGeoDataset.SpatialReference
        Me.lblUnits.Text = FindSpatialRefLinearUnits(pSpatialRef)
        ' The output controls appear only after a layer has been chosen.
        cmdResultShape.Visible = True
        txtResult.Visible = True
        labS1.Visible = True
        ' Changing the layer refills lstFields, so any earlier field choice is lost and Finish is
        ' re-checked on the next selection.
        Call fillComboField(Me.cmbLay.Text)
        Call call_scroll_vertical()
    End Sub

    Private Sub cmdResultShape_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdResultShape.Click
        Dim intN As Integer
        intN = cmbLay.SelectedIndex
        Dim rtn As MsgBoxResult
        If intN < 0 Then
            rtn = MsgBox("No destination feature class has been choosen. Please choose a valid feature class", _
            MsgBoxStyle.OkOnly, "Clean contours")
            Exit Sub
        End If
        Dim TheReturn As Boolean
        ' getDataElement gets a title and this form as owner; only a True result copies
        ' resultShape.fullName into txtResult.
        TheReturn = getDataElement("Clean contour line(s)", resultShape, Me)
        If TheReturn Then
            txtResult.Text = resultShape.fullName
        Else
            txtResult.Text = String.Empty
        End If
        Call call_scroll_vertical()
    End Sub
    ''' <summary>
    ''' The first page needs both a chosen layer and a non-empty output name. For example, with a
    ''' layer picked but txtResult empty, Next stays disabled.
    ''' </summary>
    Private Sub call_scroll_vertical()
        Dim intN As Integer
        intN = Me.cmbLay.SelectedIndex
        If intN < 0 Then
            Wizard1.CurrentPage.NextEnabled = False
            Exit Sub
        ElseIf txtResult.Text = String.Empty Then
            Wizard1.CurrentPage.NextEnabled = False
            Exit Sub
        Else
            Wizard1.CurrentPage.NextEnabled = True
        End If
    End Sub

    Private Sub txtTolerance_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtTolerance.KeyPress
        Dim txt As System.Windows.Forms.TextBox
        txt = sender
        ' isNumber's result goes into e.Handled, and a True value suppresses the typed character.
        e.Handled = isNumber(txt, e.KeyChar, False)
    End Sub

    Private Sub txtTolerance_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtTolerance.TextChanged
        call_scroll()
    End Sub

    Private Sub lstFields_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstFields.SelectedIndexChanged
        call_scroll()
    End Sub
    Private Sub call_scroll()
        Dim tol As Double
        ' Worked cases: empty text or "0" disable Finish, and text that does not parse fails
        ' TryParse the same way. "2.5" with a field selected enables Finish.
        If txtTolerance.Text = String.Empty Then
            Wizard1.CurrentPage.FinishEnabled = False
            Exit Sub
        ElseIf Not Double.TryParse(txtTolerance.Text, tol) OrElse tol = 0 Then
            Wizard1.CurrentPage.FinishEnabled = False
            Exit Sub
        ElseIf lstFields.Text = String.Empty Then
            Wizard1.CurrentPage.FinishEnabled = False
            Exit Sub
        Else
            ' This resets the description text and colour, undoing the red message that
            ' Wizard_FinishClick sets for an existing target.
            Me.Wizard1.labDescription.Text = Me.Wizard1.CurrentPage.HelpText
            Me.Wizard1.labDescription.ForeColor = SystemColors.ControlText
            Wizard1.CurrentPage.FinishEnabled = True
        End If
    End Sub
    Private Sub fillComboField(ByVal TheLayer As String)
        Dim Fld As ESRI.ArcGIS.Geodatabase.IField = Nothing
        Dim lNumOfFields As Long
        Dim fld2 As ESRI.ArcGIS.Geodatabase.IFields
        Dim pFLayer As ESRI.ArcGIS.Carto.IFeatureLayer
        pFLayer = returnFeatureLayer(TheLayer)
        Dim Fclass As ESRI.ArcGIS.Geodatabase.IFeatureClass
        Fclass = pFLayer.FeatureClass
        fld2 = Fclass.Fields
        Dim i As Integer
        ' The list is cleared first so switching layers never mixes fields from two feature
        ' classes.
        lstFields.Items.Clear()
        ' Fields are indexed from 0 to FieldCount - 1.
        For i = 0 To (fld2.FieldCount - 1)
            Fld = fld2.Field(i)
            ' Only fields whose type comes before esriFieldTypeString are listed. In the esriFieldType
            ' enumeration these are small integer, integer, single and double, so the sub-divider
            ' field is always numeric.
            If Fld.Type < ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeString Then
                lstFields.Items.Add(Fld.Name)
            End If
        Next
    End Sub
End Class
End Namespace
