' Runs a wizard that collects the settings for a polyline clean and then starts the run on Finish.
' The constructor fills the layer list from the map. Picking a layer shows the output controls and
' fills in the tolerance and its units. The output dataset buttons store their choices in the two
' FullNameInfo fields. SetPageRoutine, SetPage2Routine and SetPage3Routine decide when Next and
' Finish are enabled. FinishClick checks the destinations, calls ET_CleanPolylineRun, shows its
' outcome and closes the form.
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

Namespace RaldeLia
Public Class CleanPolylineWizard
    ''' <summary>
    ''' Filled by GetOutputDataset in cmdResultShape_Click and read in FinishClick for the main
    ''' output's path, replace flag and destination checks.
    ''' </summary>
    Private CleanPolylineLayerFullName As FullNameInfo
    ''' <summary>
    ''' Same role for the optional overlap output; FinishClick reads it only when chkOverlaps is
    ''' checked.
    ''' </summary>
    Private CleanPolylineOverlapFullName As FullNameInfo

    Dim et As etgw_100_92.WGTEGeneralFR

    Public Sub New()
        System.Windows.Forms.Application.DoEvents()
        InitializeComponent()

        Dim i As Integer
        Dim colLayers As New Microsoft.VisualBasic.Collection
        colLayers = GetLayerNames("")

        If colLayers Is Nothing Then
            MsgBox("", MsgBoxStyle.OkOnly, "")
            Me.Close()
            Exit Sub
        End If

        If colLayers.Count = 0 Then
            MsgBox("", MsgBoxStyle.OkOnly, "")
            Me.Close()
            Exit Sub
        End If

        ' The VB Collection is 1-based, so the loop runs from 1 to Count inclusive.
        For i = 1 To colLayers.Count
            cmbLay.Items.Add(colLayers(i))
        Next i

        et = New etgw_100_92.WGTEGeneralFRClass()

        ' SetPage2Routine copies the current page's HelpText back into the description label when
        ' validation reports no message.
        WizardPage1.HelpText = "Please, click ""Finish"" button."
        WizardPage2.HelpText = ""
        WizardPage3.HelpText = "Please, click ""Finish"" button."
    End Sub

    Private Sub CleanPolylineWizard_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Select Case e.KeyCode
            Case = System.Windows.Forms.Keys.F1
                modUtil.ShowHelp(Me.Handle.ToInt32, "clean-polyline.htm")
        End Select
    End Sub

    Private Sub CleanPolylineWizard_HelpClick() Handles Wizard1.HelpClick
        modUtil.ShowHelp(Me.Handle.ToInt32, "clean-polyline.htm")
    End Sub


    Private Sub CleanPolylineWizard_CancelClick() Handles Wizard1.CancelClick
        Dim reply As MsgBoxResult
        reply = MsgBox(msgQuitWizard, MsgBoxStyle.Question + MsgBoxStyle.YesNo, msgQuitWizardTitle)
        If reply = MsgBoxResult.Yes Then
            Me.Close()
        Else
            Exit Sub
        End If
    End Sub

    Private Sub CleanPolylineWizard_MoveNext(ByVal page As NorlaTro.WizardPage) Handles Wizard1.OnMoveNext
        ' Next from WizardPage2 revalidates the layer and tolerance, and Next from WizardPage3
        ' re-evaluates Finish; other pages need no work.
        Select Case page Is WizardPage2
            Case True
                SetPage2Routine()
            Case Else
                Select Case page Is WizardPage3
                Case True
                Call SetPage3Routine()
                End Select
        End Select
    End Sub

    Private Sub CleanPolylineWizard_FinishClick() Handles Wizard1.FinishClick
        Dim pApplication As IApplication = CType(g_pApp, IApplication)
        Dim pMxDocument As IMxDocument = CType(pApplication.Document, IMxDocument)
        Dim pMap As IMap = CType(pMxDocument.FocusMap, IMap)

        Dim sWizName As String = Me.Text


        Dim sLayerName As String = Me.cmbLay.Text
        Dim sLayerNamePath As String = CleanPolylineLayerFullName.fullName


        'Are we missing anything
        If (CleanPolylineLayerFullName.classReplace = True) Then
            ' The destination is checked only when the chosen output is flagged to replace an
            ' existing class; a failure shows the path in red, clears txtResult and stops before
            ' anything runs.
            If (CheckDestinationFeatureClass(CleanPolylineLayerFullName.locationPath, CleanPolylineLayerFullName.baseName, CleanPolylineLayerFullName.locationCategory) = False) Then
                Wizard1.labDescription.Text = msgLayer + CleanPolylineLayerFullName.fullName + msgInvalidPath
                Wizard1.labDescription.ForeColor = Color.Red
                'reset the resul box
                Me.txtResult.Text = ""
                Exit Sub
            End If
        End If

        ' The tolerance is the text last placed in txtFuzzy, either from the layer default or
        ' typed by the user.
        Dim fuzzyTol As Double = CDbl(txtFuzzy.Text)
        Dim bCreateOverlaps As Boolean
        Dim sOverlapFullName As String

        ' With overlaps unchecked, an empty name is passed and the overlap FullNameInfo is never
        ' consulted.
        If chkOverlaps.Checked = True Then
            bCreateOverlaps = True
            sOverlapFullName = CleanPolylineOverlapFullName.fullName
        Else
            bCreateOverlaps = False
            sOverlapFullName = ""
        End If


        'If we are loading the output layer, we need to check it
        If (bCreateOverlaps = True AndAlso CleanPolylineOverlapFullName.classReplace = True) Then
            If (CheckDestinationFeatureClass(CleanPolylineOverlapFullName.locationPath, CleanPolylineOverlapFullName.baseName, CleanPolylineOverlapFullName.locationCategory) = False) Then
                Wizard1.labDescription.Text = msgLayer + CleanPolylineOverlapFullName.fullName + msgInvalidPath
                Wizard1.labDescription.ForeColor = Color.Red
                'reset the resul box
                Me.txtResult.Text = ""
                Exit Sub
            End If
        End If

        Dim bUpdateAP As Boolean

        If chkUpdateAP.Checked = True Then
            bUpdateAP = True
        Else
            bUpdateAP = False
        End If


        Dim strReturnValue As String = String.Empty

        Dim sTempFullPathName As String = ""

        AddLogEntry("", sWizName, True)

        ' The Boolean result and strReturnValue together choose the message: True shows
        ' msgEverythingsFine. False with an empty return shows msgJobCancelled. False with, say,
        ' "Layer locked" shows that text as is.
        Dim bWorking As Boolean = et.ET_CleanPolylineRun(sLayerName, sLayerNamePath, fuzzyTol, bCreateOverlaps, sOverlapFullName, bUpdateAP, sTempFullPathName, pMap, strReturnValue)


        'Display the set source message
        Dim oDesForm18a As New MessageForm3
        oDesForm18a.Text = sWizName
        If bWorking = True Then
            oDesForm18a.labDescription.Text = msgEverythingsFine
            AddLogEntry("", sWizName, True)
            AddLogEntry("", "", False)

        Else

            If strReturnValue = String.Empty Then
                oDesForm18a.labDescription.Text = msgJobCancelled
            Else
                oDesForm18a.labDescription.Text = strReturnValue
            End If

            AddLogEntry("", sWizName, True)
            AddLogEntry("", "", False)
        End If

        ' Manual positioning puts the result form at the wizard's top-left corner instead of its
        ' default place.
        oDesForm18a.StartPosition = FormStartPosition.Manual
        oDesForm18a.Left = Me.Left
        oDesForm18a.Top = Me.Top

        Dim x18 As System.Windows.Forms.DialogResult = oDesForm18a.ShowDialog()
        oDesForm18a.Dispose()

        'Clean up
        Me.Close()

        ' The COM references are released only after the modal result form has closed and the
        ' wizard has been closed.
        ReleaseCOMObject(pMxDocument)
        ReleaseCOMObject(pMap)
    End Sub

    ''' <summary>
    ''' Although named Click, this handles SelectedIndexChanged, so it runs on every layer change,
    ''' including changes made from the keyboard.
    ''' </summary>
    Private Sub cmbLay_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles cmbLay.SelectedIndexChanged
        Me.labS1.Visible = True
        Me.txtResult.Visible = True
        Me.cmdResultShape.Visible = True
        Dim v As Double
        Dim pCleanPolylineFeatureClass As IFeatureClass
        Dim pCleanPolylineFLayer As IFeatureLayer
        Dim pGeoDataset As IGeoDataset
        Dim pSpatialRef As ISpatialReference2

        pCleanPolylineFLayer = getFLayer(cmbLay.Text)


        pCleanPolylineFeatureClass = pCleanPolylineFLayer.FeatureClass
        ' The tolerance default is the feature class value from getFeatureClassMeasure, and the
        ' units come from the class's spatial reference.
        v = getFeatureClassMeasure(pCleanPolylineFeatureClass)

        ' Setting Text raises TextChanged, so SetPage2Routine runs here before lblUnits is
        ' updated. The format keeps up to fifteen decimals and drops a leading zero: 0.25 shows as
        ' ".25" and 0.00000012 as ".00000012".
        Me.txtFuzzy.Text = v.ToString("########.###############")

        pGeoDataset = CType(pCleanPolylineFeatureClass, IGeoDataset)
        pSpatialRef = CType(pGeoDataset.SpatialReference, ISpatialReference2)
        Me.lblUnits.Text = GetSpatialReferenceUnits(pSpatialRef)

        ' SetPageRoutine runs last, so it can turn Next off again after SetPage2Routine enabled
        ' it. For example, with a layer picked but txtResult still empty, Next ends disabled.
        SetPageRoutine()
    End Sub


    Private Sub cmdResultShape_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles cmdResultShape.Click
        If Me.cmbLay.SelectedIndex < 0 Then
            Dim reply As MsgBoxResult
            reply = MsgBox(msgChooseInputLayerFeature, MsgBoxStyle.OkOnly, msgWarningTitle)
            Exit Sub
        End If

        ' When the dialog is cancelled or fails, txtResult is cleared, and SetPageRoutine then
        ' disables Next.
        If GetOutputDataset(msgCleanPolyline, CleanPolylineLayerFullName, Me) = True Then
            Me.txtResult.Text = CleanPolylineLayerFullName.fullName
        Else
            Me.txtResult.Text = String.Empty
        End If

        SetPageRoutine()
    End Sub

    ''' <summary>
    ''' Next is enabled only when a layer is selected and txtResult holds an output path.
    ''' </summary>
    Private Sub SetPageRoutine()
        If Me.cmbLay.SelectedIndex < 0 Then
            Me.Wizard1.CurrentPage.NextEnabled = False
            Exit Sub
        End If

        If Me.txtResult.Text = String.Empty Then
            Me.Wizard1.CurrentPage.NextEnabled = False
        Else
            Me.Wizard1.CurrentPage.NextEnabled = True
        End If
    End Sub

    Private Sub txtFuzzy_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtFuzzy.KeyPress
        ' A True result from ValidateCoordInput marks the key as handled, so that character never
        ' reaches the box.
        e.Handled = ValidateCoordInput(CType(sender, TextBox), e.KeyChar, False)
    End Sub


    Private Sub txtFuzzy_TextChanged(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles txtFuzzy.TextChanged
        SetPage2Routine()
    End Sub

    ''' <summary>
    ''' Restores the tolerance to the layer default by the same lookup that cmbLay_Click uses. With
    ''' no layer selected it only revalidates.
    ''' </summary>
    Private Sub btnFuzzyReset_Click() Handles btnFuzzyReset.Click
        If Me.cmbLay.SelectedIndex >= 0 Then
            Dim v As Double
            Dim pCleanPolylineFeatureClass As IFeatureClass
            Dim pCleanPolylineFLayer As IFeatureLayer

            pCleanPolylineFLayer = getFLayer(cmbLay.Text)

            pCleanPolylineFeatureClass = pCleanPolylineFLayer.FeatureClass
            v = getFeatureClassMeasure(pCleanPolylineFeatureClass)

            Me.txtFuzzy.Text = v.ToString("########.###############")
        End If

        SetPage2Routine()
    End Sub


    ''' <summary>
    ''' With no layer selected, validation is skipped and Next is enabled.
    ''' </summary>
    Private Sub SetPage2Routine()
        Dim strMsg As String = String.Empty
        If cmbLay.SelectedIndex >= 0 Then
            ' ValidWorkspace returning True with a message is treated as a warning: the text turns
            ' red but Next stays enabled. A False result shows the message and disables Next.
            If ValidWorkspace(Me.cmbLay.Text, Me.txtFuzzy.Text, strMsg) = True Then
                If strMsg.Length > 0 Then
                    Me.Wizard1.labDescription.Text = strMsg
                    Me.Wizard1.labDescription.ForeColor = Color.Red
                Else
                    Me.Wizard1.labDescription.Text = Me.Wizard1.CurrentPage.HelpText
                    Me.Wizard1.labDescription.ForeColor = SystemColors.ControlText
                End If
            Else
                Me.Wizard1.labDescription.Text = strMsg
                Me.Wizard1.labDescription.ForeColor = Color.Red
                Me.Wizard1.CurrentPage.NextEnabled = False
                Exit Sub
            End If
        End If
        Me.Wizard1.CurrentPage.NextEnabled = True

    End Sub

    ''' <summary>
    ''' Shows or hides the overlap path controls to match the checkbox. SetPage3Routine then
    ''' re-evaluates Finish, since a checked box with no path must block it.
    ''' </summary>
    Private Sub chkOverlaps_Click() Handles chkOverlaps.CheckedChanged
        If Me.chkOverlaps.Checked Then
            Me.txtOverlaps.Visible = True
            Me.cmdOverlapShape.Visible = True
            Me.labOverlaps.Visible = True
        Else
            Me.txtOverlaps.Visible = False
            Me.cmdOverlapShape.Visible = False
            Me.labOverlaps.Visible = False
        End If

        SetPage3Routine()
    End Sub

    Private Sub cmdOverlapShape_Click() Handles cmdOverlapShape.Click
        ' If the dialog is cancelled, txtOverlaps keeps whatever path it held before.
        If GetOutputDataset(msgCleanPolylineOverlap, CleanPolylineOverlapFullName, Me) = True Then
            Me.txtOverlaps.Text = CleanPolylineOverlapFullName.fullName
        End If

        ' This comparison only sets the red description text; whether Finish is enabled is still
        ' decided solely by SetPage3Routine below.
        If Me.txtOverlaps.Text = Me.txtResult.Text Then
            Me.Wizard1.labDescription.Text = msgSameDirectory
            Me.Wizard1.labDescription.ForeColor = Color.Red
        End If

        SetPage3Routine()
    End Sub

    ''' <summary>
    ''' Finish is disabled only in one case: overlaps are requested and txtOverlaps is empty.
    ''' Unchecking the box always re-enables it.
    ''' </summary>
    Private Sub SetPage3Routine()
        Dim strMsg As String = String.Empty
        If Me.chkOverlaps.Checked = True Then
            If Me.txtOverlaps.Text = String.Empty Then
                Me.Wizard1.CurrentPage.FinishEnabled = False
            Else
                Me.Wizard1.CurrentPage.FinishEnabled = True
            End If
        Else
            Me.Wizard1.CurrentPage.FinishEnabled = True
        End If
    End Sub

End Class
End Namespace
