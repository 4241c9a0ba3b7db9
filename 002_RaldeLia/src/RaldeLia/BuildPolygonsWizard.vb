' Collects the inputs for one geoprocessing run in a wizard form: a layer listed by
' GetPolygonLayers, an output feature class, a fuzzy tolerance and a clean-input flag. Choosing a
' layer fills in a default tolerance and its units, and choosing an output stores it in pOutputBP.
' Every such change goes through verifyFuzzyTolerance, which alone switches the Finish button on
' or off. Finish re-checks a replaced output and passes the collected values with the focus map to
' ET_BuildPolygonRun. It then logs the outcome and shows it in a modal result form before closing
' the wizard.
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Editor
Imports etgw_100_92
Imports RaldeLia.modUtilities
Imports RaldeLia.clsGpUtilities
Imports RaldeLia.modDialogUtilities
Imports RaldeLia.modGeneral
Imports RaldeLia.clsUIComponentsUtilities

Namespace RaldeLia
Public Class BuildPolygonsWizard

    ''' <summary>
    ''' Output target filled by _SetResultAsPolyFeatClass in cmdResultShape_Click. Finish reads its
    ''' full name, replace flag and location parts, so an output must have been chosen before Finish
    ''' runs.
    ''' </summary>
    Private pOutputBP As SelectedOutput
    ''' <summary>
    ''' Created once in the constructor and used by Finish for the single call to
    ''' ET_BuildPolygonRun.
    ''' </summary>
    Private pETWGRun As WGTEGeneralFR

    ''' <summary>
    ''' Default tolerance computed for the layer last selected in cmbLay.
    ''' </summary>
    Private dTolerance As Double


    Public Sub New()
        MyBase.New()

        Application.DoEvents()
        
        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.
        Dim pColl As New Collection

        ' GetPolygonLayers may return Nothing or an empty Collection. Both cases show the same
        ' message and close the form, so the layer list is only filled when there is something to
        ' choose.
        pColl = GetPolygonLayers("")

        If pColl Is Nothing Then
            MsgBox(eLanguage.GetString("frmDefaultMsg4A"), vbOKOnly, eLanguage.GetString("FrmMainTitle"))
            Me.Close()
            Exit Sub
        End If

        If pColl.Count = 0 Then
            MsgBox(eLanguage.GetString("frmDefaultMsg4A"), vbOKOnly, eLanguage.GetString("FrmMainTitle"))
            Me.Close()
            Exit Sub
        End If

        ' VB Collection indexes start at 1, so the loop runs from 1 to Count inclusive.
        For k As Integer = 1 To pColl.Count
            cmbLay.Items.Add(pColl.Item(k))
        Next

        'Initializing the GP Utility
        pETWGRun = New WGTEGeneralFRClass

        'Assigning HELP Text
        WizardPage1.HelpText = eLanguage.GetString("frmBuildPolygons")

    End Sub

    Private Sub BuildPolygonsWizard_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown

        'Provide Help when the F1 (Help) key is pressed
        Select Case e.KeyCode
            Case Keys.F1
                Call ShowHtmlHelp(Me.Handle.ToInt32, eLanguage.GetString("ETHelpFileName"))
            Case Else
        End Select

    End Sub

    Private Sub Wizard1_HelpClick() Handles Wizard1.HelpClick
        'Provide Help when the Help button of the wizard is clicked.
        Call ShowHtmlHelp(Me.Handle.ToInt32, eLanguage.GetString("ETHelpFileName"))
    End Sub

    ''' <summary>
    ''' The form closes only when the user answers Yes; any other answer leaves the wizard and its
    ''' inputs as they are.
    ''' </summary>
    Private Sub Wizard1_CancelClick() Handles Wizard1.CancelClick

        '*****************************************************************************************
        'Terminating the wizard before running the GPTool
        '*****************************************************************************************

        If MsgBox(eLanguage.GetString("frmDefaultMsg3"), MsgBoxStyle.YesNo + MsgBoxStyle.Question, eLanguage.GetString("frmDefaultMsg3Title")) = MsgBoxResult.Yes Then

            'Closing the wizard
            Me.Close()

        End If


    End Sub

    Private Sub Wizard1_MoveNext(ByVal WizardPage As NorlaTro.WizardPage) Handles Wizard1.OnMoveNext

    End Sub

    Private Sub Wizard1_FinishClick() Handles Wizard1.FinishClick

        '*****************************************************************
        'Running the GP function
        '*****************************************************************

        'Declaration of the variables
        Dim pApp As IApplication            'ArcGIS Application
        Dim pMxdoc As IMxDocument           'MxDocument
        Dim pMap As IMap                    'ESRI Carto Map

        Dim sToolName As String             'Tool Name
        Dim sFormTitle As String
        Dim sLayerName As String
        Dim sErrorString As String
        Dim sResultString As String

        Dim bCleanInput As Boolean
        Dim pBuildPolyForm As TransposeLineSegmentsProgress
        Dim dFuzzyTolerance As Double

        Dim bLORBEVANRun As Boolean

        pApp = CType(m_application, IApplication)
        pMxdoc = pApp.Document
        pMap = pMxdoc.FocusMap

        sFormTitle = Me.Text

        'Defining the layer to build polygons
        sLayerName = cmbLay.Text
        ' The output path comes from pOutputBP rather than txtResult.Text, so the text box only
        ' mirrors the chosen output.
        sResultString = pOutputBP.fullName

        ' When the output replaces an existing class, that class must be found as a layer in the
        ' map by path, name and category. Otherwise the description turns red and txtResult is
        ' cleared. verifyFuzzyTolerance then disables Finish because the result text is empty, so
        ' the user has to pick the output again.
        If pOutputBP.classReplace Then

            If CheckLayerInMapbyPath(pOutputBP.locationPath, pOutputBP.baseName, pOutputBP.locationCategory) = False Then
                Wizard1.labDescription.Text = eLanguage.GetString("frmBuildPolygons_MSG") & pOutputBP.fullName & eLanguage.GetString("frmBuildPolygons_MSG1")
                Wizard1.labDescription.ForeColor = Color.Red
                txtResult.Text = ""
                Call verifyFuzzyTolerance()
                Exit Sub
            End If

        End If

        ' The text was accepted by _VerifyFuzzyTolerance before Finish was enabled. It may hold
        ' group separators from the "#,##0.###" style format, for example 2500 shown as "2,500",
        ' and CDbl parses it with the current culture.
        dFuzzyTolerance = CDbl(txtFuzzy.Text)

        If chkClean.Checked Then
            bCleanInput = True
        Else
            bCleanInput = False
        End If

        'Defining variables for the progress form
        sErrorString = String.Empty
        sToolName = eLanguage.GetString("MNCIP_CMD7")

        Call AddToLog(eLanguage.GetString("frmOutputInfo_Msg1"), sFormTitle, True)

        'Calling the GP function: 
        bLORBEVANRun = pETWGRun.ET_BuildPolygonRun(sLayerName, sResultString, sToolName, bCleanInput, dFuzzyTolerance, pMap, sErrorString)

        'Showing the results form
        pBuildPolyForm = New TransposeLineSegmentsProgress

        pBuildPolyForm.Text = sFormTitle

        ' The run result decides the message. Success shows the finish text. Failure prefers the
        ' error text filled in by the run routine and falls back to a generic message when that
        ' string is still empty.
        If bLORBEVANRun Then
            pBuildPolyForm.lblMessage.Text = eLanguage.GetString("frmProgress_MsgFinish")

            Call AddToLog(eLanguage.GetString("frmTransposeDLines_FLayerInfo"), sFormTitle, True)
            Call AddToLog("", "", False)

        Else

            If sErrorString = String.Empty Then
                pBuildPolyForm.lblMessage.Text = eLanguage.GetString("frmTransposeDLines_Msg3")

            Else
                pBuildPolyForm.lblMessage.Text = sErrorString
            End If

            Call AddToLog("", sFormTitle, True)
            Call AddToLog("", "", False)

        End If

        ' A manual start position lets the result form open at the wizard's top-left corner
        ' instead of a default location.
        pBuildPolyForm.StartPosition = FormStartPosition.Manual
        pBuildPolyForm.Left = Me.Left
        pBuildPolyForm.Top = Me.Top

        'Showing the form
        Dim DResult As DialogResult = pBuildPolyForm.ShowDialog()
        ' ShowDialog blocks until the result form closes, so the wizard closes and the map objects
        ' are released only after the user has seen the outcome.
        pBuildPolyForm.Dispose()

        Me.Close()

        'ESRI.ArcGIS.ArcMapUI.IMxDocument
        Call DeleteObject(pMxdoc)

        'ESRI.ArcGIS.Carto.Map
        Call DeleteObject(pMap)

    End Sub

    ''' <summary>
    ''' Selecting a layer reveals the output and tolerance controls. It then derives a default
    ''' tolerance from the layer's feature class and shows the unit abbreviation of its spatial
    ''' reference.
    ''' </summary>
    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cmbLay.SelectedIndexChanged

        labS1.Visible = True
        txtResult.Visible = True
        cmdResultShape.Visible = True
        labTol.Visible = True
        txtFuzzy.Visible = True
        lblFuzzyUnits.Visible = True
        btnFuzzyReset.Visible = True
        chkClean.Visible = True

        Dim pFeatCl As IFeatureClass
        Dim pFeatLayer As IFeatureLayer
        Dim pGeoDS As IGeoDataset
        Dim pSpatRef As ISpatialReference2

        pFeatLayer = GetLayerByName(cmbLay.Text)
        pFeatCl = pFeatLayer.FeatureClass

        'Fuzzy tolerance default value
        dTolerance = CalculateFuzzyTolerance(pFeatCl)
        'Initial value
        txtFuzzy.Text = dTolerance.ToString("#,##0.###############")

        pGeoDS = CType(pFeatCl, IGeoDataset)
        pSpatRef = CType(pGeoDS.SpatialReference, ISpatialReference2)
        lblFuzzyUnits.Text = GetUnitsAbbreviation(pSpatRef)

        Call verifyFuzzyTolerance()

    End Sub

    Private Sub cmdResultShape_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdResultShape.Click

        ' Without a selected layer, no output dialog opens.
        If cmbLay.SelectedIndex < 0 Then
            MsgBox("", vbOKOnly, "")
            Exit Sub
        End If

        ' On a cancelled or failed choice, the result text is cleared, which disables Finish
        ' through verifyFuzzyTolerance.
        If _SetResultAsPolyFeatClass("", pOutputBP, Me) Then
            txtResult.Text = pOutputBP.fullName
        Else
            txtResult.Text = String.Empty
        End If

        Call verifyFuzzyTolerance()

    End Sub

    Private Sub txtArea_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim pTxtBox As System.Windows.Forms.TextBox
        Dim pKeyChar As Char

        pTxtBox = CType(sender, System.Windows.Forms.TextBox)
        pKeyChar = e.KeyChar

        'Use this if you only want to accept numbers
        If IsNumeric(e.KeyChar) And e.KeyChar <> "." Then
            e.Handled = Not IsNumeric(pTxtBox.Text & e.KeyChar)

        ElseIf e.KeyChar = "." Then
            'Only allow one period
            If pTxtBox.SelectedText = "." Or IsNumeric(pTxtBox.Text & e.KeyChar) Then
                'Handle it - do nothing
            Else
                e.Handled = True
            End If

        ElseIf Char.IsControl(e.KeyChar) = False Then
            e.Handled = True

        End If


    End Sub

    ''' <summary>
    ''' Decides whether Finish is enabled: it needs a selected layer, a non-empty result path and a
    ''' tolerance that _VerifyFuzzyTolerance accepts. A message returned with True is shown in red
    ''' as a warning, but Finish stays enabled. False shows the message and disables Finish. With no
    ''' message, the description returns to the page help text in the normal colour.
    ''' </summary>
    Private Sub verifyFuzzyTolerance()

        If cmbLay.SelectedIndex < 0 Then
            Wizard1.CurrentPage.FinishEnabled = False
            Exit Sub
        End If

        If txtResult.Text = String.Empty Then
            Wizard1.CurrentPage.FinishEnabled = False
            Exit Sub
        End If

        Dim sMssg As String = String.Empty

        If cmbLay.SelectedIndex <> -1 Then
            Dim bFuzzyTolerance As Boolean
            bFuzzyTolerance = _VerifyFuzzyTolerance(cmbLay.Text, txtFuzzy.Text, sMssg)

            If bFuzzyTolerance Then
                If sMssg.Length > 0 Then
                    Wizard1.labDescription.Text = sMssg
                    Wizard1.labDescription.ForeColor = Color.Red
                Else
                    Wizard1.labDescription.Text = Wizard1.CurrentPage.HelpText
                    Wizard1.labDescription.ForeColor = SystemColors.ControlText
                End If
            Else
                Wizard1.labDescription.Text = sMssg
                Wizard1.labDescription.ForeColor = Color.Red
                Wizard1.CurrentPage.FinishEnabled = False
                Exit Sub

            End If
        End If

        Wizard1.CurrentPage.FinishEnabled = True

    End Sub

    Private Sub txtFuzzy_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtFuzzy.KeyPress
        Dim pTxtBox As System.Windows.Forms.TextBox
        Dim pKeyChar As Char = e.KeyChar

        pTxtBox = CType(sender, System.Windows.Forms.TextBox)

        ' AppendNumberValueToTextBox decides whether to reject the key; setting Handled to True
        ' drops the character before it reaches the box.
        e.Handled = AppendNumberValueToTextBox(pTxtBox, pKeyChar, False)

    End Sub

    Private Sub txtFuzzy_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtFuzzy.TextChanged

        Call verifyFuzzyTolerance()

    End Sub

    ''' <summary>
    ''' Recomputes the default tolerance for the selected layer into a local variable, so the
    ''' dTolerance field is not changed. With no layer selected, only the Finish check runs.
    ''' </summary>
    Private Sub btnFuzzyReset_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnFuzzyReset.Click

        If cmbLay.SelectedIndex <> -1 Then
            Dim pFeatCl As IFeatureClass
            Dim pFeatLayer As IFeatureLayer
            Dim dTolerance As Double
            pFeatLayer = GetLayerByName(cmbLay.Text)
            pFeatCl = pFeatLayer.FeatureClass

            dTolerance = CalculateFuzzyTolerance(pFeatCl)
            txtFuzzy.Text = dTolerance.ToString("#,##0.###############")

        End If

        Call verifyFuzzyTolerance()

    End Sub


End Class
End Namespace
