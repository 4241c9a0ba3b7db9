' Runs a two-page wizard that takes a layer, an output location, a base and an interval, then
' calls an external contour interpolation routine and reports whether it worked. The constructor
' fills the layer list and closes the form when no layers are found. FinishEnabled controls Next
' on the current page from the chosen layer and result, and DataPage_FinishEnabled controls Finish
' from the base and interval. Finish reads aResultInfo, which only cmdResultShape_Click fills, so
' an output must be chosen first. It then logs the start and the outcome, shows a result dialog
' and closes the wizard.
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geometry
Imports System.Math
Imports etgw_100_92

Namespace RaldeLia
Partial Public Class InterpolateContoursWizard

    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Filled by ResultWizardInit in cmdResultShape_Click; Finish reads its full name, replace flag
    ''' and location from it.
    ''' </summary>
    Dim aResultInfo As AddItemInfo
    Dim aBoundsInfo As AddItemInfo
    ''' <summary>
    ''' Created in the constructor and used only in Finish to run the interpolation.
    ''' </summary>
    Dim pWGTEGeneralFR As WGTEGeneralFR

    Public Sub New()

        MyBase.New()
        Application.DoEvents()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        Dim pGeodatasets As New Collection
        pGeodatasets = GetFCListWidthDatasets("")

        ' A Nothing result and an empty result show the same message, and the form is closed
        ' before the remaining setup runs.
        If pGeodatasets Is Nothing Then
            Dim Response As MsgBoxResult = MsgBox(LocalizeString(90177), MsgBoxStyle.OkOnly, LocalizeString(90176))
            Me.Close()
            Exit Sub
        End If

        If pGeodatasets.Count = 0 Then
            MsgBox(LocalizeString(90177), MsgBoxStyle.OkOnly, LocalizeString(90176))
            Me.Close()
            Exit Sub
        End If

        Dim i As Integer
        ' A VB Collection is 1-based, hence 1 To Count.
        For i = 1 To pGeodatasets.Count
            Me.cmbLay.Items.Add(pGeodatasets(i))
        Next

        pWGTEGeneralFR = New WGTEGeneralFRClass

        Me.WizardPage1.HelpText = LocalizeString(18255)
        ' Both pages share one help text.
        Me.WizardPage2.HelpText = Me.WizardPage1.HelpText

    End Sub

    ''' <summary>
    ''' F1 opens the same help as the wizard's Help button.
    ''' </summary>
    Private Sub InterpolateContoursWizard_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Dim KeyCode As Integer = eventArgs.KeyCode
        If KeyCode = System.Windows.Forms.Keys.F1 Then
            ShowWizardHelp(Me.Handle.ToInt32, "")
        End If
    End Sub

    Private Sub Wizard1_HelpClick() Handles Wizard1.HelpClick
        ShowWizardHelp(Me.Handle.ToInt32, "")
    End Sub


    Private Sub Wizard1_CancelClick() Handles Wizard1.CancelClick
        Dim response As MsgBoxResult = MsgBox(LocalizeString(90019), MsgBoxStyle.Question + MsgBoxStyle.YesNo, LocalizeString(90018))
        If response = MsgBoxResult.Yes Then
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' When the page passed is WizardPage2, Finish is checked again so it matches any base and
    ''' interval already typed.
    ''' </summary>
    Private Sub Wizard1_OnMoveNext(ByVal anItem As NorlaTro.WizardPage) Handles Wizard1.OnMoveNext
        If anItem Is WizardPage2 Then
            DataPage_FinishEnabled()
        End If
    End Sub

    Private Sub Wizard1_FinishClick() Handles Wizard1.FinishClick
        Dim pApp As ESRI.ArcGIS.Framework.IApplication
        Dim pMxDoc As IMxDocument

        Dim pMap As IMap

        pApp = p_application
        pMxDoc = pApp.Document
        pMap = pMxDoc.FocusMap

        Dim aFrmCaption As String = Me.Text


        Dim aLayer As String = cmbLay.Text
        Dim aOutput2 As String = aResultInfo.FullName

        Dim bReplace As Boolean = aResultInfo.ClassReplace
        ' If replacement is requested but GeoDBItemExist reports the target missing, a red message
        ' is shown and the result box is cleared, so the user must pick the output again. The
        ' wizard stays open.
        If bReplace AndAlso Not GeoDBItemExist(aResultInfo.LocationPath, aResultInfo.BaseName, aResultInfo.LocationCategory) Then
            Me.Wizard1.labDescription.Text = LocalizeString(90014) & aResultInfo.FullName & LocalizeString(90015)
            Me.Wizard1.labDescription.ForeColor = Color.Red
            txtResult.Text = ""
            Exit Sub
        End If

        Dim nBase As Double = Convert.ToDouble(Me.txtBase.Text)
        Dim nInterval As Double = Convert.ToDouble(Me.txtInterval.Text)

        Dim aOutput As String = String.Empty
        Dim nZGridMode As String = LocalizeString(90188)
        Dim bStarted As Boolean = ETGWLog.WriteToLog("", aFrmCaption, True)
        Dim iRslt As Boolean
        ' Returns True on success. On failure aOutput may carry a message from the routine.
        iRslt = pWGTEGeneralFR.ET_InterpolateContoursRun(aLayer, aOutput2, nZGridMode, nBase, nInterval, pMap, aOutput)

        Dim aDialog As New ProgressDialog2
        aDialog.Text = aFrmCaption
        If iRslt = True Then
            aDialog.labAction.Text = LocalizeString(90197)
            Dim bDone As Boolean = ETGWLog.WriteToLog(90179, aFrmCaption, True)
            ETGWLog.WriteToLog(90180, "", False)
        Else
            ' The routine's own message is preferred, and the generic failure text is used only
            ' when it returned none.
            If aOutput = String.Empty Then
                aDialog.labAction.Text = LocalizeString(90198)
            Else
                aDialog.labAction.Text = aOutput
            End If
            Dim bFailed As Boolean = ETGWLog.WriteToLog(90220, aFrmCaption, True)
            ETGWLog.WriteToLog(90180, "", False)
        End If

        ' The dialog is placed at the wizard's top-left corner rather than centred.
        aDialog.StartPosition = FormStartPosition.Manual
        aDialog.Left = Me.Left
        aDialog.Top = Me.Top
        Dim dr As DialogResult = aDialog.ShowDialog
        aDialog.Dispose()
        Me.Close()

        ' The COM references are released only after the modal dialog is dismissed and the form
        ' has closed.
        ReleaseComObject(pMxDoc)
        ReleaseComObject(pMap)

    End Sub

    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged
        Me.labS1.Visible = True
        Me.txtResult.Visible = True
        Me.cmdResultShape.Visible = True

        Dim pFeatureClass As IFeatureClass
        Dim pFeatureLayer As IFeatureLayer
        Dim pGeoDataset As IGeoDataset
        Dim pSpatRef As ISpatialReference2
        ' The layer is looked up by its displayed name, and both unit labels show the units of its
        ' spatial reference for the base and interval fields.
        pFeatureLayer = GetFeatureLayerFromName(Me.cmbLay.Text)
        pFeatureClass = pFeatureLayer.FeatureClass
        pGeoDataset = pFeatureClass
        pSpatRef = pGeoDataset.SpatialReference

        Me.labUnits.Text = UnitAbbreviation(pSpatRef)
        Me.labUnits2.Text = UnitAbbreviation(pSpatRef)
        FinishEnabled()
    End Sub


    Private Sub cmdResultShape_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdResultShape.Click
        ' An output can only be chosen after a layer is selected.
        If cmbLay.SelectedIndex < 0 Then
            Dim Response As MsgBoxResult = MsgBox(LocalizeString(90190), MsgBoxStyle.OkOnly, LocalizeString(90000))
            Exit Sub
        End If

        ' On success the chosen full name is shown. Otherwise the box is cleared, which turns Next
        ' off in FinishEnabled.
        If ResultWizardInit(90191, aResultInfo, Me) Then
            txtResult.Text = aResultInfo.FullName
        Else
            txtResult.Text = String.Empty
        End If
        FinishEnabled()
    End Sub


    Private Sub FinishEnabled()

        Dim aResultPath As String = String.Empty

        ' Next is enabled only when a layer is selected and a result path is shown.
        If cmbLay.SelectedIndex < 0 Then
            Wizard1.CurrentPage.NextEnabled = False
        ElseIf txtResult.Text = String.Empty Then
            Wizard1.CurrentPage.NextEnabled = False
        Else
            Wizard1.CurrentPage.NextEnabled = True
        End If

    End Sub

    Private Sub InputRealValue(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtBase.KeyPress
        Dim Keyascii As Char
        Dim aText As System.Windows.Forms.TextBox
        aText = CType(sender, System.Windows.Forms.TextBox)
        Keyascii = e.KeyChar
        ' Setting Handled to True discards the keystroke. The base field passes True and the
        ' interval field passes False to the same validator.
        e.Handled = Validate_A_Number(aText, Keyascii, True)
    End Sub

    Private Sub InputWholeNumber(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtInterval.KeyPress
        Dim Keyascii As Char
        Dim aText As System.Windows.Forms.TextBox
        aText = CType(sender, System.Windows.Forms.TextBox)
        Keyascii = e.KeyChar
        e.Handled = Validate_A_Number(aText, Keyascii, False)
    End Sub
    Private Sub DataPage_FinishEnabled()
        Dim intIndex As Integer = Me.cmbLay.SelectedIndex
        If intIndex < 0 Then
            Wizard1.CurrentPage.FinishEnabled = False
            Exit Sub
        End If

        Dim nBase, nInterval As Double
        ' Or, not OrElse, so both TryParse calls always run. Finish needs both values to parse and
        ' the interval to be nonzero. For example, base "100" with interval "0" stays disabled,
        ' while "100" with "25" enables it.
        If Not Double.TryParse(Me.txtBase.Text, nBase) Or Not Double.TryParse(Me.txtInterval.Text, nInterval) Then
            Wizard1.CurrentPage.FinishEnabled = False
            Exit Sub
        End If

        If nInterval = 0 Then
            Wizard1.CurrentPage.FinishEnabled = False
            Exit Sub
        End If

        Wizard1.CurrentPage.FinishEnabled = True
    End Sub
    ''' <summary>
    ''' Each edit to either number re-checks whether Finish is enabled.
    ''' </summary>
    Private Sub txtBase_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtBase.TextChanged
        DataPage_FinishEnabled()
    End Sub
    Private Sub txtInterval_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtInterval.TextChanged
        DataPage_FinishEnabled()
    End Sub

End Class
End Namespace
