' Runs one of three polygon overlay operations: clip, erase or symmetrical difference. The
' constructor's caller string picks which one, and it is kept in strCallerFunction to drive
' titles, help topics and the run call at Finish. Choosing the input layer fills the second-layer
' list, computes a default fuzzy tolerance and shows its units. The output chooser fills stData.
' CheckNextFinish and CheckFuzzyTolerance enable Next and Finish as inputs change. At Finish the
' output name is checked, the run is logged and performed on pWGTEGeneralFR, a result dialog is
' shown, and the form closes.
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Namespace RaldeLia
Public Class ClipEraseWizard

    Private strOutputName As String
    ''' <summary>
    ''' Default tolerance computed from the input layer's feature class each time the input layer
    ''' changes.
    ''' </summary>
    Private dblFuzzyTolerance As Double
    ''' <summary>
    ''' Output feature class details filled by OpenForm in cmdResultShape_Click; FinishClick reads
    ''' fullName, classReplace and the location fields from it.
    ''' </summary>
    Private stData As FeatureClassInfo
    Private stClipData As FeatureClassInfo
    ''' <summary>
    ''' Created only after the constructor finds at least one layer; it performs the chosen
    ''' operation at Finish.
    ''' </summary>
    Private pWGTEGeneralFR As etgw_100_92.WGTEGeneralFR
    ''' <summary>
    ''' Compared against cKey("IDS_Clip"), cKey("IDS_Erase") and CStr(23035); with any other value
    ''' the titles stay unset and Finish calls no run method, so vRetVal stays False and the failure
    ''' text is shown.
    ''' </summary>
    Private strCallerFunction As String

    Public Sub New(ByVal sFun As String)

        MyBase.New()

        Application.DoEvents()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        strCallerFunction = sFun
        Dim strLayNames As New Collection
        ' Symmetrical difference fills the input list using one resource key; clip and erase use
        ' another.
        If strCallerFunction = CStr(23035) Then
            strLayNames = LayerChooser(CStr(cnSN("IDS_PolyFC2000010")))
        Else 'Clip or Erase
            strLayNames = LayerChooser(CStr(cnSN("IDS_PolyFC2000022")))
        End If
        ' A Nothing or empty result shows an error and closes the form; Exit Sub skips creating
        ' pWGTEGeneralFR and setting the labels.
        If strLayNames Is Nothing Then ' If it returns nothing
            MsgBox(cnErr("err20001"), MsgBoxStyle.OkOnly, cnERR("err2000Nothing")) 'Give out error message
            Me.Close() 'close form
            Exit Sub
        End If

        If strLayNames.Count <= 0 Then 'if there are no layers
            MsgBox(cnErr("err20001"), MsgBoxStyle.OkOnly, cnERR("err2000Nothing")) 'Give out error message
            Me.Close() ' Close form
            Exit Sub
        Else
            ' Collection is 1-based, so items run from 1 to Count.
            For i As Integer = 1 To strLayNames.Count
                Me.cmbLay.Items.Add(strLayNames(i))
            Next
        End If

        pWGTEGeneralFR = New etgw_100_92.WGTEGeneralFR

        If strCallerFunction = cKey("IDS_Clip") Then
            Me.Text = cnSN("IDS_ClipWizardForm")
            Me.Wizard1.HelpTitle = cKey("IDS_Clip")
            Me.labS0.Text = cnSN("IDS_SelectInput")
            Me.labClipLayer.Text = cnSN("IDS_SelectClipLayer")
            Me.WizardPage1.HelpText = CGeneralFormHelp(26901) 'clip
        ElseIf strCallerFunction = cKey("IDS_Erase") Then
            Me.Text = cnSN("IDS_EraseWizardForm")
            Me.Wizard1.HelpTitle = cKey("IDS_Erase")
            Me.labS0.Text = cnSN("IDS_SelectInput")
            Me.labClipLayer.Text = cnSN("IDS_SelectEraseLayer")
            Me.WizardPage1.HelpText = CGeneralFormHelp(26956) 'erase
        ElseIf strCallerFunction = CStr(23035) Then
            Me.Text = cnERR("IDS_SymmDiffWizardFormTitle")
            Me.Wizard1.HelpTitle = cnERR("IDS_SymmDiffWizardFormTitle")
            Me.labS0.Text = cnERR("IDS_SymmDiffWizardFormInputLayer")
            Me.labClipLayer.Text = cnERR("IDS_SymmDiffWizardFormClipLayer")
            Me.WizardPage1.HelpText = cnERR("IDS_SymmDiffWizardFormClipLayerDescription")
        End If
        ' Page two starts with the same help text as page one.
        WizardPage2.HelpText = WizardPage1.HelpText

    End Sub
    Private Sub ClipEraseWizard_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Select Case e.KeyCode
            ' F1 opens the help topic for the current operation, the same mapping as
            ' Wizard1_HelpClick.
            Case Keys.F1
                If strCallerFunction = cKey("IDS_Clip") Then
                    HtmlHelp(Me.Handle.ToInt32, "clip.htm")
                ElseIf strCallerFunction = cKey("IDS_Erase") Then
                    HtmlHelp(Me.Handle.ToInt32, "erase.htm")
                ElseIf strCallerFunction = CStr(23035) Then
                    HtmlHelp(Me.Handle.ToInt32, "symmetrical_difference.htm")
                End If
        End Select
    End Sub
    Private Sub Wizard1_HelpClick() Handles Wizard1.HelpClick
        If strCallerFunction = cKey("IDS_Clip") Then
            HtmlHelp(Me.Handle.ToInt32, "clip.htm")
        ElseIf strCallerFunction = cKey("IDS_Erase") Then
            HtmlHelp(Me.Handle.ToInt32, "erase.htm")
        ElseIf strCallerFunction = CStr(23035) Then
            HtmlHelp(Me.Handle.ToInt32, "symmetrical_difference.htm")
        End If
    End Sub


    Private Sub Wizard1_CancelClick() Handles Wizard1.CancelClick
        Dim dr As MsgBoxResult
        ' Cancel needs confirmation; only Yes closes the wizard.
        dr = MsgBox(cnErr("err4003"), MsgBoxStyle.YesNo Or MsgBoxStyle.Question, cnERR("err4003DT"))
        If dr = MsgBoxResult.Yes Then
            Me.Close()
        End If
    End Sub

    Private Sub Wizard1_OnMoveNext(ByVal newPage As NorlaTro.WizardPage) Handles Wizard1.OnMoveNext
        ' Entering page two re-runs the tolerance check so that page's Next and Finish reflect the
        ' current tolerance text and second-layer choice.
        If newPage Is Me.WizardPage2 Then
            CheckFuzzyTolerance()
        End If

    End Sub

    Private Sub Wizard1_FinishClick() Handles Wizard1.FinishClick

        'The type of task to do is determined by the strCallerFunction variable
        Dim vRetVal As Boolean
        Dim dblFuzzy As Double
        Dim pMxDoc As ESRI.ArcGIS.ArcMapUI.IMxDocument
        Dim pApp As ESRI.ArcGIS.Framework.IApplication
        ' The focus map of the running ArcMap document is handed to the run method and released
        ' after the form closes.
        pApp = CType(cmruDAO.Application_Renamed, ESRI.ArcGIS.Framework.IApplication)
        pMxDoc = CType(pApp.Document, ESRI.ArcGIS.ArcMapUI.IMxDocument)
        Dim map As IMap
        map = pMxDoc.FocusMap
        Dim sTitle As String
        Dim sTargetLayer As String
        Dim sClipLayer As String
        sTitle = Me.Text
        sTargetLayer = Me.cmbLay.Text
        sClipLayer = Me.cmbLay2.Text
        Dim s2 As String
        Dim sNewFC As String = stData.fullName

        ' When an existing class is to be replaced, the name must pass FC_NAME_IS_OK; otherwise a
        ' red message is shown, txtResult is cleared and Finish returns with the wizard still
        ' open.
        If stData.classReplace = True Then
            If Not FC_NAME_IS_OK(stData.locationPath, stData.baseName, stData.locationCategory) Then
                Me.Wizard1.labDescription.Text = CGeneralForm(20003) & stData.fullName & cnERR("err2001Exist")
                Me.Wizard1.labDescription.ForeColor = Color.Red
                Me.txtResult.Text = ""
                Exit Sub
            End If
        End If

        ' The tolerance text has already passed FuzzyToleranceOK, because Finish is only enabled
        ' after CheckFuzzyTolerance succeeds.
        dblFuzzy = CDbl(Me.txtFuzzy.Text)
        Dim sDescriptionError As String = String.Empty
        Dim InputKey As String = "ETClip"
        ' All three operations log under the same "ETClip" key with the form title.
        Dim vCheckRecorderStarted As Boolean = ETGWLog.WriteToLog(InputKey, sTitle, True)

        'Define what type of task to perform, defined by strCallerFunction.

        If strCallerFunction = cKey("IDS_Clip") Then
            vRetVal = pWGTEGeneralFR.ET_ClipRun(sTargetLayer, sClipLayer, sNewFC, s2, dblFuzzy, map, sDescriptionError)
        ElseIf strCallerFunction = cKey("IDS_Erase") Then 'Erase
            vRetVal = pWGTEGeneralFR.ET_EraseRun2(sTargetLayer, sClipLayer, sNewFC, s2, dblFuzzy, map, sDescriptionError)
        ElseIf strCallerFunction = CStr(23035) Then 'Symmetrical difference
            vRetVal = pWGTEGeneralFR.ET_SymmDiffRun(sTargetLayer, sClipLayer, sNewFC, s2, dblFuzzy, map, sDescriptionError)
        End If

        'Setup the ProgressDialog and FinalProgress
        Dim FinalProgress As New ProgressDialog2
        FinalProgress.Text = sTitle
        ' On failure both the dialog and the log get PDES1002; on success the dialog shows
        ' sDescriptionError if the run filled it, else PDES1004, while the message log records
        ' PDES1004 either way.
        If Not (vRetVal) Then
            FinalProgress.ResultText.Text = cnLog("PDES1002")
            UpdateWithError(cnLog("PDES1002"), sTitle)
        Else
            If sDescriptionError = String.Empty Then
                FinalProgress.ResultText.Text = cnLog("PDES1004")
            Else
                FinalProgress.ResultText.Text = sDescriptionError
            End If
            UpdateMessages(cnLog("PDES1004"), sTitle)
        End If

        'Show the final progress Form
        FinalProgress.StartPosition = FormStartPosition.Manual
        ' Places the result dialog at the wizard's top-left corner.
        FinalProgress.Left = Me.Left
        FinalProgress.Top = Me.Top
        Dim result As DialogResult = FinalProgress.ShowDialog
        FinalProgress.Dispose()

        ' The wizard closes once the result dialog is dismissed, then the COM references to the
        ' document and map are released.
        Me.Close()

        'release memory
        ComObjects.Release(pMxDoc)
        ComObjects.Release(map)
    End Sub

    Private Sub cmbLay_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbLay.SelectedIndexChanged
        'Give the list of Polygon feature classes for the user to select

        Me.labS1.Visible = True
        Me.txtResult.Visible = True
        Me.cmdResultShape.Visible = True

        Dim x As Integer
        Dim strLayNames As New Collection
        ' Rebuilds the second-layer list from scratch with every polygon layer except the chosen
        ' input, so the two layers always differ.
        Me.cmbLay2.Items.Clear()
        Me.cmbLay2.Text = String.Empty
        strLayNames = LayerChooser(CStr(cnSN("IDS_PolyFC2000010")))

        For x = 1 To strLayNames.Count
            If Me.cmbLay.Text <> CStr(strLayNames(x)) Then
                Me.cmbLay2.Items.Add(strLayNames(x))
            End If
        Next x

        Dim pLayer2 As IFeatureLayer
        pLayer2 = LayerByName(Me.cmbLay.Text)
        Dim pFC As IFeatureClass
        pFC = pLayer2.FeatureClass
        dblFuzzyTolerance = FuzzyTolerance(pFC)
        ' Format keeps up to ten decimals without trailing zeros, e.g. 1.23456789012 shows as
        ' "1.2345678901" and 0.5 as "0.5"; setting Text also fires txtFuzzy_TextChanged and so
        ' CheckFuzzyTolerance.
        Me.txtFuzzy.Text = dblFuzzyTolerance.ToString("0.##########")
        'Get the spatial reference of the input feature class to show its units
        Dim pDataSet1 As IGeoDataset
        pDataSet1 = CType(pFC, IGeoDataset)

        Dim pSpatialReference2 As ISpatialReference2
        ' Units label comes from the input feature class's spatial reference, so the tolerance is
        ' read in those units.
        pSpatialReference2 = CType(pDataSet1.SpatialReference, ISpatialReference2)
        Me.lblFuzzyUnits.Text = CStr(UnitName(pSpatialReference2))
        CheckNextFinish()
    End Sub


    Private Sub cmdResultShape_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdResultShape.Click
        ' The output chooser needs the input layer first.
        If cmbLay.SelectedIndex < 0 Then  'must select the input layer first
            Dim dr As MsgBoxResult
            dr = MsgBox(cnErr("err4012"), MsgBoxStyle.OkOnly, cnERR("err4012DT"))
            Exit Sub
        End If
        ' On success OpenForm has filled stData and its name is shown; otherwise the box is
        ' cleared, which keeps Next disabled.
        If OpenForm(cnERR("err4013"), stData, Me) Then 'if form open successfully, put the result in txtResult for disp
            Me.txtResult.Text = stData.fullName
        Else
            Me.txtResult.Text = String.Empty
        End If
        CheckNextFinish()
    End Sub

    ''' <summary>
    ''' Next on the current page is enabled only when an input layer is selected and an output name
    ''' is present.
    ''' </summary>
    Private Sub CheckNextFinish()
        If cmbLay.SelectedIndex < 0 Then
            Me.Wizard1.CurrentPage.NextEnabled = False
            Exit Sub
        End If
        If Me.txtResult.Text = String.Empty Then
            Me.Wizard1.CurrentPage.NextEnabled = False
            Exit Sub
        Else
            Me.Wizard1.CurrentPage.NextEnabled = True
        End If
    End Sub


    Private Sub txtFuzzy_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtFuzzy.KeyPress
        Dim chKey As Char
        Dim obj As System.Windows.Forms.TextBox
        obj = CType(eventSender, System.Windows.Forms.TextBox)
        chKey = eventArgs.KeyChar
        ' AllowOnlyNumeric's result becomes Handled, so a True return drops the typed character.
        eventArgs.Handled = AllowOnlyNumeric(obj, chKey, False)
    End Sub

    Private Sub txtFuzzy_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtFuzzy.TextChanged
        CheckFuzzyTolerance()
    End Sub

    Private Sub btnFuzzyReset_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnFuzzyReset.Click
        ' Reset recomputes the default from the input layer; with no input layer it only re-runs
        ' the check.
        If Me.cmbLay.SelectedIndex <> -1 Then
            Dim dblFuzzy As Double
            Dim pFC As IFeatureClass
            Dim pLayer As IFeatureLayer
            pLayer = LayerByName(Me.cmbLay.Text)
            pFC = pLayer.FeatureClass
            dblFuzzy = FuzzyTolerance(pFC)
            Me.txtFuzzy.Text = dblFuzzy.ToString("0.##########")
        End If
        CheckFuzzyTolerance()
    End Sub

    ''' <summary>
    ''' A failed check shows the message in red, disables Next and Finish, and returns.
    ''' A passing check with a message shows it as a red warning but still lets the user go on.
    ''' Finish is enabled only when a second layer is selected.
    ''' </summary>
    Private Sub CheckFuzzyTolerance()
        Dim s As String = String.Empty
        ' Tolerance is validated only once an input layer is selected; without one, only the
        ' second-layer test below sets Finish.
        If Me.cmbLay.SelectedIndex <> -1 Then
            If FuzzyToleranceOK(Me.cmbLay.Text, Me.txtFuzzy.Text, s) Then
                ' FuzzyToleranceOK may pass and still return a message, which is shown in red as a
                ' warning without blocking.
                If s.Length > 0 Then
                    Me.Wizard1.labDescription.Text = s
                    Me.Wizard1.labDescription.ForeColor = Color.Red
                Else
                    Me.Wizard1.labDescription.Text = Me.Wizard1.CurrentPage.HelpText
                    Me.Wizard1.labDescription.ForeColor = SystemColors.ControlText
                End If
            Else
                Me.Wizard1.labDescription.Text = s
                Me.Wizard1.labDescription.ForeColor = Color.Red
                Me.Wizard1.CurrentPage.NextEnabled = False
                Me.Wizard1.CurrentPage.FinishEnabled = False
                Exit Sub
            End If
        End If
        ' Finish also needs a second layer; Next is left as it was on a passing check.
        If Me.cmbLay2.SelectedIndex < 0 Then
            Me.Wizard1.CurrentPage.FinishEnabled = False
        Else
            Me.Wizard1.CurrentPage.FinishEnabled = True
        End If
    End Sub

    Private Sub cmbLay2_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbLay2.SelectedIndexChanged
        CheckFuzzyTolerance()
    End Sub

    ''' <summary>
    ''' These handlers carry no Handles clause; each writes fixed English text into page two's help
    ''' rather than a resource lookup.
    ''' </summary>
    Private Sub WizardPage2_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs)
        WizardPage2.HelpText = "Select the layer to use as cookie-cutter."
    End Sub

    Private Sub WizardPage1_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs)
        WizardPage2.HelpText = "Select the layer whose areas will be removed from the input layer."
    End Sub

    Private Sub WizardPage1_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs)
        WizardPage2.HelpText = "Select the layer to compare with the input layer."
    End Sub

    Private Sub WizardPage2_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs)
        WizardPage2.HelpText = "Set the fuzzy tolerance in the units of the input layer."
    End Sub
End Class
End Namespace
