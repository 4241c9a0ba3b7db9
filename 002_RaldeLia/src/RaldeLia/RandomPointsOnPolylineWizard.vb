' Runs a wizard that creates random points along the lines of a chosen map layer. The user picks a
' line layer and an output feature class, then either a numeric field of that layer or a fixed
' point count, plus a maximum shift. The constructor fills the layer list. Choosing a layer fills
' the field list and reveals the output controls. The save dialog fills
' PrjNameRandomPointsOnPolyline, which the finish step reads later. SetHelp controls Next and
' SnorlaTroGUI controls Finish. On Finish, etgeowizZ runs the creation, the outcome is logged, and
' a result dialog is shown before the wizard closes.
Option Strict Off
Option Explicit On

Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Framework

Namespace RaldeLia
Public Class RandomPointsOnPolylineWizard
    ''' <summary>
    ''' Filled only by the save dialog in cmdResultShapeI_Click. The finish step reads its fullName,
    ''' classReplace and location fields, so Finish relies on that dialog having returned True.
    ''' </summary>
    Private PrjNameRandomPointsOnPolyline As ET_FN.GeoDataStructureNames
    ''' <summary>
    ''' Created at the end of the constructor and used only in Wizard1_FinishClick to run the point
    ''' creation.
    ''' </summary>
    Private etgeowizZ As etgw_100_92.WGTEGeneralFR

    Public Sub New()
        Application.DoEvents()
        InitializeComponent()

        Dim i As Integer
        Dim ThemeNameCollectionLine As New Collection

        ' The names come back in a VB Collection, which is 1-based, so the loop below runs from 1
        ' to Count.
        ThemeNameCollectionLine = ET_FN_LayerFunctions.ET_ReturnLayerNamesCollection(1)
        ' A missing collection and an empty one both show the no-layer message and close the form.
        ' Exit Sub skips the rest of setup, including the creation of etgeowizZ.
        If ThemeNameCollectionLine Is Nothing Then
            Dim response As MsgBoxResult
            response = MsgBox(modDeclare.aStrNoLayer, MsgBoxStyle.OkOnly,
            modDeclare.aStrNoLayerTitle)
            Me.Close()
            Exit Sub
        End If

        If ThemeNameCollectionLine.Count = 0 Then
            Dim response As MsgBoxResult
            response = MsgBox(modDeclare.aStrNoLayer, MsgBoxStyle.OkOnly,
            modDeclare.aStrNoLayerTitle)
            Me.Close()
            Exit Sub
        End If

        'add input line theme
        For i = 1 To ThemeNameCollectionLine.Count
            Me.cmbLay.Items.Add(ThemeNameCollectionLine.Item(i))
        Next

        etgeowizZ = New etgw_100_92.WGTEGeneralFR
        ' Both pages share one help text. SnorlaTroGUI copies the current page's help text into
        ' labDescription once its checks pass.
        Me.WizardPage1.HelpText = modDeclare.aStrSelOutLine
        Me.WizardPage2.HelpText = Me.WizardPage1.HelpText


    End Sub

    Private Sub AnyWiz_KeyDown(ByVal eventSender As System.Object,
         ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Dim KeyCode As System.Windows.Forms.Keys = eventArgs.KeyCode

        ' Only F1 is acted on; every other key passes through unchanged.
        Select Case KeyCode
            Case System.Windows.Forms.Keys.F1
                modHtmlHelp.ShowHelp(Me.Handle.ToInt32, modDeclare.aStrHTMLHelp)
        End Select
    End Sub

    Private Sub Wizard1_HelpClick() Handles Wizard1.HelpClick
        modHtmlHelp.ShowHelp(Me.Handle.ToInt32, modDeclare.aStrHTMLHelp)
    End Sub

    Private Sub Wizard1_CancelClick() Handles Wizard1.CancelClick
        Dim response As MsgBoxResult
        response = MsgBox(modDeclare.aStrCancel, MsgBoxStyle.Question Or MsgBoxStyle.YesNo,
        modDeclare.aStrCancelTitle)
        ' The wizard closes only on Yes; No leaves every entry as it was.
        If response = MsgBoxResult.Yes Then
            Me.Close()
        End If
    End Sub

    Private Sub Wizard1_OnMoveNext(ByVal PageNext As NorlaTro.WizardPage) Handles Wizard1.OnMoveNext
        ' Entering page 2 re-runs the Finish checks, so FinishEnabled matches the current field or
        ' count before the page is shown.
        If PageNext Is WizardPage2 Then
            SnorlaTroGUI()
        End If

    End Sub
    Private Sub Wizard1_FinishClick() Handles Wizard1.FinishClick

        Dim res As Boolean
        Dim Caption As String
        Dim LayerLine As String
        Dim ClassField As String
        Dim ClassType As String
        Dim MaxNumberPoints As Integer
        Dim MaxAllowedShift As Integer

        Dim pApp As IApplication
        Dim inputLayerLine As IMap

        Dim pDoc As IMxDocument

        pApp = m_application
        pDoc = pApp.Document
        inputLayerLine = pDoc.FocusMap

        Caption = Me.Text
        LayerLine = Me.cmbLay.Text

        ' Unless replacement was chosen in the save dialog, an existing output class stops the run
        ' with a red error. txtResult is also cleared, so the user must choose the output again.
        If PrjNameRandomPointsOnPolyline.classReplace = False Then

            If ET_FN.ET_CheckClassExist(PrjNameRandomPointsOnPolyline.locationPath, PrjNameRandomPointsOnPolyline.baseName, PrjNameRandomPointsOnPolyline.locationCategory) = True Then
                Wizard1.labDescription.Text = Chr(13) & Chr(13) & Chr(13) & "ERROR! feature class " & PrjNameRandomPointsOnPolyline.fullName & " already exists!"
                Wizard1.labDescription.ForeColor = System.Drawing.Color.Red
                txtResult.Text = ""
                Exit Sub
            End If
        End If

        ClassType = String.Empty
        ' In field mode the field name is passed and the count is 0. In count mode the literal
        ' "NUMERIC" is passed with the typed count; for example, "25" gives MaxNumberPoints 25.
        ' Non-numeric count text leaves the count at 0.
        If chkNumField.Checked = True Then
            ClassType = lstFields.Text
            MaxNumberPoints = 0
        Else
            If IsNumeric(txtNumPoints.Text) Then MaxNumberPoints = Convert.ToInt32(txtNumPoints.Text)
            ClassType = "NUMERIC"
        End If

        ' Empty, non-numeric or out-of-range text falls back to 500, the same value the form starts with.
        If Integer.TryParse(txtMax.Text, Nothing) Then
            MaxAllowedShift = Convert.ToInt32(txtMax.Text)
        Else
            MaxAllowedShift = 500
        End If

        Dim ProcessedNumbers As String = String.Empty
        ClassField = "NUM"
        ' The process text is logged before the run. Afterwards label.text is logged on success or
        ' makecheck.text on failure, each followed by output.text.
        ETGWLog.WriteToLog("process.text", Caption, True)
        ' ProcessedNumbers is handed to the run. After a failure, any non-empty value it holds
        ' becomes the message shown; otherwise a fixed "No points were created." is shown.
        res = etgeowizZ.ET_RandomPointsOnPolylinesRun(LayerLine, PrjNameRandomPointsOnPolyline.fullName, ClassType, MaxNumberPoints, inputLayerLine, ProcessedNumbers, MaxAllowedShift)


        Dim ShowDetails As New FinishDisplay
        ShowDetails.Text = Caption
        If res = True Then

            'grafica OK
            ShowDetails.txt1.Text = "Process completed successfully."
            ETGWLog.WriteToLog("label.text", Caption, True)
            ETGWLog.WriteToLog("output.text", "", False)

        Else
            If ProcessedNumbers = String.Empty Then
                ShowDetails.txt1.Text = "No points were created."
            Else
                ShowDetails.txt1.Text = ProcessedNumbers
            End If
            ETGWLog.WriteToLog("makecheck.text", Caption, True)
            ETGWLog.WriteToLog("output.text", "", False)
        End If

        ' The result dialog opens at the wizard's top-left corner and is shown modally. It is
        ' disposed before the wizard itself closes.
        ShowDetails.StartPosition = FormStartPosition.Manual
        ShowDetails.Left = Me.Left
        ShowDetails.Top = Me.Top

        Dim response As Windows.Forms.DialogResult
        response = ShowDetails.ShowDialog()
        ShowDetails.Dispose()

        Me.Close()

        ' The COM references to the document and focus map are released only after the form has
        ' closed.
        ET_Utilities.ET_ReleaseComObject(pDoc)
        ET_Utilities.ET_ReleaseComObject(inputLayerLine)


    End Sub

    ''' <summary>
    ''' Despite its name, this handles the layer selection. It reveals the output controls, rebuilds
    ''' the numeric field list for the new layer, then re-checks Next.
    ''' </summary>
    Private Sub txtResultI_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbLay.SelectedIndexChanged

        Me.cmdResultShape.Visible = True
        Me.txtResult.Visible = True
        Me.labS1.Visible = True

        Call SetNumericField(cmbLay.Text)
        Call SetHelp()


    End Sub

    Private Sub cmdResultShapeI_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdResultShape.Click
        ' A layer must be chosen first; with none selected the save dialog is never opened.
        If Me.cmbLay.SelectedIndex < 0 Then
            Dim response As MsgBoxResult
            response = MsgBox("Select the layer theme first.", MsgBoxStyle.OkOnly, "No Layer Theme")
            Exit Sub
        End If

        ' If the dialog is cancelled, txtResult is emptied, and SetHelp then turns Next off.
        If (ET_FN.ETGW_StandardFeatureClassSaveFileDialog("Choose the Output Theme", PrjNameRandomPointsOnPolyline, Me)) = True Then
            txtResult.Text = PrjNameRandomPointsOnPolyline.fullName
        Else
            txtResult.Text = String.Empty
        End If
        Call SetHelp()

    End Sub

    ''' <summary>
    ''' Next is enabled only when a layer is selected and an output name is present. For example,
    ''' choosing a layer and then cancelling the save dialog leaves Next disabled.
    ''' </summary>
    Private Sub SetHelp()
        If Not Me.cmbLay.SelectedIndex < 0 Then
            If txtResult.Text = String.Empty Then
                Me.Wizard1.CurrentPage.NextEnabled = False
            Else
                Me.Wizard1.CurrentPage.NextEnabled = True
            End If
        Else
            Me.Wizard1.CurrentPage.NextEnabled = False
        End If
    End Sub
    ''' <summary>
    ''' Swaps the field list and the count box so only the active input shows, then re-checks Finish
    ''' for that mode.
    ''' </summary>
    Private Sub chkNumField_CheckedChanged(sender As Object, e As EventArgs) Handles chkNumField.CheckedChanged
        If chkNumField.Checked = True Then
            lstFields.Visible = True
            txtNumPoints.Visible = False
        Else
            lstFields.Visible = False
            txtNumPoints.Visible = True
        End If
        Call SnorlaTroGUI()
    End Sub

    Private Sub txtNumPoints_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtNumPoints.KeyPress
        Dim I As Char
        Dim Tbx As TextBox
        Tbx = CType(sender, TextBox)
        I = e.KeyChar
        ' ET_NumberValidate decides whether to swallow the typed character; setting e.Handled to
        ' True stops it reaching the box.
        e.Handled = ET_Utilities.ET_NumberValidate(Tbx, I, False)
    End Sub

    Private Sub txtNumPoints_TextChanged(sender As Object, e As EventArgs) Handles txtNumPoints.TextChanged
        Call SnorlaTroGUI()
    End Sub

    Private Sub lstFields_TextChanged(sender As Object, e As EventArgs) Handles lstFields.TextChanged, lstFields.SelectedIndexChanged
        Call SnorlaTroGUI()
    End Sub

    ''' <summary>
    ''' Same key filter as the count box. There is no Finish re-check here, because the maximum
    ''' shift never affects FinishEnabled.
    ''' </summary>
    Private Sub txtMax_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtMax.KeyPress
        Dim I As Char
        Dim Tbx As TextBox
        Tbx = CType(sender, TextBox)
        I = e.KeyChar
        e.Handled = ET_Utilities.ET_NumberValidate(Tbx, I, False)
    End Sub

    ''' <summary>
    ''' Finish is enabled only when a layer is chosen and either the chosen field exists in its
    ''' feature class, or the fixed count is a whole number above 0. For example, "0", "-3" or "2.5"
    ''' disables it.
    ''' Passing every check also resets the description colour from the red error text.
    ''' </summary>
    Private Sub SnorlaTroGUI()
        ' Starts at -1, the same value FindField returns when a name is not found.
        Dim res As Integer = -1
        Dim MapNumberToProcess As Double

        If cmbLay.SelectedIndex < 0 Then
            Wizard1.CurrentPage.FinishEnabled = False
        Else
            Dim lay As String = cmbLay.Text
            Dim pFeatL As IFeatureLayer = ET_FN_LayerFunctions.ET_ReturnSelFeatLay(lay)
            cmbLay.Text = lay
            Dim pFeatClass As ESRI.ArcGIS.Geodatabase.IFeatureClass
            pFeatClass = pFeatL.FeatureClass

            If chkNumField.Checked = True Then
                Dim ClassField As String
                Dim ClassType As String
                Dim EdLen As Integer
                ClassType = lstFields.Text
                ' Trim makes a field name of only spaces count as empty.
                EdLen = Len(Trim(ClassType))
                If EdLen = 0 Then
                    Wizard1.CurrentPage.FinishEnabled = False
                    Exit Sub
                End If
                ClassField = ClassType
                ' Text typed into lstFields that does not match a field of the layer's feature
                ' class gives -1 and keeps Finish disabled.
                res = pFeatClass.FindField(ClassField)
                If res = -1 Then
                    Wizard1.CurrentPage.FinishEnabled = False
                    Exit Sub
                End If
            Else
                ' Integer.TryParse rejects empty text and decimals such as "2.5". CDbl is then
                ' used only for the greater-than-zero test.
                If Integer.TryParse(txtNumPoints.Text, Nothing) = True Then
                    MapNumberToProcess = CDbl(txtNumPoints.Text)
                    If MapNumberToProcess <= 0 Then
                        Wizard1.CurrentPage.FinishEnabled = False
                        Exit Sub
                    End If
                Else
                    Wizard1.CurrentPage.FinishEnabled = False
                    Exit Sub
                End If
            End If

            Wizard1.labDescription.Text = Wizard1.CurrentPage.HelpText
            Wizard1.labDescription.ForeColor = System.Drawing.SystemColors.ControlText
            Wizard1.CurrentPage.FinishEnabled = True
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds lstFields with the names of Double, Integer, Single and SmallInteger fields, in the
    ''' feature class's own field order. Fields of every other type are left out.
    ''' </summary>
    Private Sub SetNumericField(ByVal lay As String)
        lstFields.Items.Clear()

        Dim pFeatLayer As ESRI.ArcGIS.Carto.IFeatureLayer
        Dim pFields As ESRI.ArcGIS.Geodatabase.IFields
        Dim pFeatCls As ESRI.ArcGIS.Geodatabase.IFeatureClass
        Dim oField As ESRI.ArcGIS.Geodatabase.IField = Nothing

        Try
            pFeatLayer = ET_FN_LayerFunctions.ET_ReturnSelFeatLay(lay)

            pFeatCls = pFeatLayer.FeatureClass
            pFields = pFeatCls.Fields

            Dim i As Integer
            For i = 0 To pFields.FieldCount - 1
                oField = pFields.Field(i)
                If oField.Type = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeDouble _
                Or oField.Type = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeInteger _
                Or oField.Type = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeSingle _
                Or oField.Type = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeSmallInteger Then
                    'add to combo
                    lstFields.Items.Add(oField.Name)
                End If
            Next i

        Catch
            ' An error while reading the layer leaves lstFields holding whatever was added before
            ' it, possibly nothing.
            Exit Sub
        Finally

        End Try
    End Sub


End Class
End Namespace
