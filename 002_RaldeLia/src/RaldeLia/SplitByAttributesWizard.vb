' A Windows Forms wizard that collects a vector layer, one of its fields, a name prefix, a load
' option and an output shapefile, then passes them to WGTEGeneralFR.ET_SplitByAttributesRun.
' Picking a layer reveals the rest of the page, fills the field list and resets the prefix. The
' output dialog fills pgxObj, whose values are shared by checkW, which gates Finish, and by the
' Finish handler, which reads the output name and category. Finish runs the call, logs the start
' and outcome, shows a TResult form over the wizard and then closes it.
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Namespace RaldeLia
Public Class SplitByAttributesWizard
#Region "System generated code"
	Public Sub New()
        MyBase.New()
        Application.DoEvents()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        ' FORM LOADING......................................................
		'get the vector layer list from ArcMap
		Dim j As Integer
		Dim Layers As New Collection
        ' The list is filtered by QualeZaClass.keyFilter; a Nothing result and an empty collection
        ' both get the same message and close the form.
        Layers = ETUtility.getVectorLayersList(QualeZaClass.keyFilter)
		'Checking there are layers or not
		If Layers Is Nothing Then
			Dim msg As MsgBoxResult = MsgBox(TX.getWStringTk(86), MsgBoxStyle.OkOnly, TX.getWStringTk(183))
			Me.Close()
			Exit Sub
		End If
		If Layers.Count = 0 Then
			Dim msg As MsgBoxResult = MsgBox(TX.getWStringTk(86), MsgBoxStyle.OkOnly, TX.getWStringTk(183))
			Me.Close()
			Exit Sub
		End If
		'fill the combo box with the layers name
		For j = 1 To Layers.Count
			' VB Collection indexes start at 1, so the loop runs from 1 to Count.
			Me.cmbLay.Items.Add(Layers(j))
		Next j

        WGTEGeneralFR = New etgw_100_92.WGTEGeneralFRClass
        Me.WizardPage1.HelpText = ETHelper.hHelp(139338)
    End Sub
#End Region

#Region "Variables"
    ''' <summary>
    ''' Read after the output dialog: wsName is the output name, wsValid gates Finish and wsCategory
    ''' selects the tool category.
    ''' </summary>
    Private pgxObj As g_MyClass.WsObject
    Private WGTEGeneralFR As etgw_100_92.WGTEGeneralFR
#End Region

#Region "Form Events Region"
	''' <summary>
	''' F1 opens the same help topic as the wizard's Help button.
	''' </summary>
	Private Sub keyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
		Select Case eventArgs.KeyCode
			Case System.Windows.Forms.Keys.F1
                ETHelper.OpenHelpIndex(Handle.ToInt32, TX.getWStringTk(129))
		End Select
	End Sub
    Private Sub Wizard1_HelpClick() Handles Wizard1.HelpClick
        ETHelper.OpenHelpIndex(Handle.ToInt32, TX.getWStringTk(129))
    End Sub
    Private Sub Wizard1_CancelClick() Handles Wizard1.CancelClick
        ' Cancel asks for confirmation, and only a Yes answer closes the wizard.
        Dim msgreturn As MsgBoxResult = MsgBox(TX.getWStringTk(115), MsgBoxStyle.YesNo + MsgBoxStyle.Question, TX.getWStringTk(116))
        If msgreturn = MsgBoxResult.Yes Then
            Me.Close()
        End If
    End Sub
    Private Sub Wizard1_OnMoveNext(ByVal e As NorlaTro.WizardPage) Handles Wizard1.OnMoveNext
    End Sub
    Private Sub Wizard1_FinishClick() Handles Wizard1.FinishClick
        Dim retVal As Boolean
        Dim res As TResult
        Dim app As ESRI.ArcGIS.Framework.IApplication = CType(g_MyClass.g_AppHk, ESRI.ArcGIS.Framework.IApplication)
        Dim mmap As IMap
        Dim docMxd As ESRI.ArcGIS.ArcMapUI.IMxDocument = CType(app.Document, ESRI.ArcGIS.ArcMapUI.IMxDocument)
        mmap = docMxd.FocusMap

        Dim sStep As String = Me.Text
        Dim sLayTri As String = Me.cmbLay.Text

        Dim speToolCat As String = String.Empty
        ' The output category picks the tool category passed to the run, for example a point
        ' category gives pointsFunctionality, and any unmatched category falls back to
        ' toolsFunctionality.
        If (pgxObj.wsCategory = g_MyClass.g_sePoint) Then
            speToolCat = QualeZaSharedCode.Statistic.pointsFunctionality
        ElseIf (pgxObj.wsCategory = g_MyClass.g_seLine) Then
            speToolCat = QualeZaSharedCode.Statistic.linesFunctionality
        ElseIf (pgxObj.wsCategory = g_MyClass.g_sePoly) Then
            speToolCat = QualeZaSharedCode.Statistic.poligonsFunctionality
        Else
            speToolCat = QualeZaSharedCode.Statistic.toolsFunctionality
        End If

        ' Passed into the run call and read afterwards: on failure, a non-empty value is shown in
        ' place of the generic failure text.
        Dim _summary As String = String.Empty

        'write a Log
        ETLog.manageLog("Start", sStep, True)

        ' The field argument is the list's current text, which fillUniqueValue preselects as the
        ' OID field.
        retVal = WGTEGeneralFR.ET_SplitByAttributesRun(sLayTri, pgxObj.wsName, Me.txtPrefix.Text, Me.lstFields.Text, Me.chkLoad.Checked, speToolCat, mmap, _summary)

        res = New TResult
        res.Text = sStep
        If retVal = True Then
            res.lblResult.Text = TX.getWStringTk(155)
            'write a Log
            ETLog.manageLog(TX.getWStringTk(199), sStep, True)
            ETLog.manageLog("End", "", False)
        Else
            If _summary = String.Empty Then
                res.lblResult.Text = TX.getWStringTk(156)
            Else
                res.lblResult.Text = _summary
            End If
            'write a Log
            ETLog.manageLog(TX.getWStringTk(200), sStep, True)
            ETLog.manageLog("End", "", False)
        End If

        ' Manual start position lets the result form open at the wizard's top-left corner.
        res.StartPosition = FormStartPosition.Manual
        res.Left = Me.Left
        res.Top = Me.Top
        ' The result is modal, so the wizard closes only after the user dismisses it.
        Dim dr As DialogResult = res.ShowDialog
        res.Dispose()
        Me.Close()

        ' The COM references to the document and map are released once the form is closed.
        ComHelper.ReleaseObject(CObj(docMxd))
        ComHelper.ReleaseObject(CObj(mmap))
    End Sub
#End Region

#Region "Controls Events Region"
	Private Sub cmbLay_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbLay.SelectedIndexChanged
		labS1.Visible = True
		Me.labPrefix.Visible = True
		labField.Visible = True
		Me.txtPrefix.Visible = True
		Me.lstFields.Visible = True
		Me.labS2.Visible = True
		Me.txtResult.Visible = True
		Me.cmdResultShape.Visible = True
		chkLoad.Visible = True
		' The prefix defaults to the chosen layer name and can then be edited.
		Me.txtPrefix.Text = Me.cmbLay.Text
        Me.fillUniqueValue(Me.cmbLay.Text)
        checkW()
	End Sub
	Private Sub cmdResultShape_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdResultShape.Click
		'If the Layer combo has to result the dialog is not opened
        If cmbLay.SelectedIndex < 0 Then
            MsgBox(TX.getWStringTk(117), MsgBoxStyle.OkOnly, TX.getWStringTk(39))
			Exit Sub
		End If
		'get the name of the shape file
        If g_MyClass.ETDialog("shp", pgxObj, Me) = True Then
            txtResult.Text = pgxObj.wsName
        Else
            Me.txtResult.Text = String.Empty
        End If
        checkW()
	End Sub
    ''' <summary>
    ''' Finish is enabled only when a layer is selected and pgxObj reports a valid output; it is
    ''' re-evaluated after each layer or output change.
    ''' </summary>
    Private Sub checkW()
        If cmbLay.SelectedIndex >= 0 Then
            If pgxObj.wsValid Then
                Wizard1.CurrentPage.FinishEnabled = True
            Else
                Wizard1.CurrentPage.FinishEnabled = False
            End If
        Else
            Wizard1.CurrentPage.FinishEnabled = False
        End If
    End Sub

#End Region

#Region "Procedures Region"
    Private Sub fillUniqueValue(ByVal _layerName As String)
        Dim pFeatLay As IFeatureLayer
        Dim i As Integer
        Dim pField As IField = Nothing
        pFeatLay = ETUtility.getLayerFromName(_layerName)
        Dim fields As IFields
        Dim pFClass As IFeatureClass = pFeatLay.FeatureClass
        fields = pFClass.Fields
        ' The field list is cleared each time so it reflects only the newly chosen layer.
        Me.lstFields.Items.Clear()
        For i = 0 To fields.FieldCount - 1
            pField = fields.Field(i)
            ' Blob, geometry and date fields are left out; the OID field stays in the list and
            ' becomes the default selection, the last OID field winning if there were several.
            If ((pField.Type <> esriFieldType.esriFieldTypeBlob) And (pField.Type <> esriFieldType.esriFieldTypeGeometry) And (pField.Type <> esriFieldType.esriFieldTypeDate)) Then
                Me.lstFields.Items.Add(pField.Name)
            End If
            If (pField.Type = esriFieldType.esriFieldTypeOID) Then
                Me.lstFields.Text = pField.Name
            End If
        Next
    End Sub
#End Region
End Class
End Namespace
