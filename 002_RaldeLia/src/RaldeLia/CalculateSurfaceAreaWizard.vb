' Runs a wizard that takes a layer from the list supplied by clsGP.ET_GetLayers("Polygon") and
' either updates that layer in place or writes to a new output class. It then hands the choice to
' WGTEGeneralFR.ET_CalcAreaZRun. The constructor fills the layer combo and closes at once when no
' layers come back. The control handlers show or hide the output-path controls and call
' ENableFinish after each change. FinishClick is the only place the run happens: it logs the
' start, calls the run, logs success or failure, shows a ResultMessageForm and closes the wizard.
Namespace RaldeLia
Public Class CalculateSurfaceAreaWizard
    ''' <summary>
    ''' Filled by ET_TRS in cmdResultShape_Click, and read again in FinishClick for the output name,
    ''' location and replace flag.
    ''' </summary>
    Dim pInput As New clsFileGeoDatabaseUtil.structFullPathName
    Dim pWGTEGeneralFR As etgw_100_92.WGTEGeneralFR
    Public Sub New()
        MyBase.New()
        Application.DoEvents()
        InitializeComponent()

        Dim pColl As New Collection
        pColl = clsGP.ET_GetLayers("Polygon")
        ' A Nothing result and an empty collection both show the same message and close the form
        ' before any items are added.
        If pColl Is Nothing Then
            Dim i As MsgBoxResult
            i = MsgBox(gResourceManager.GetString("GP_No_Layer"), MsgBoxStyle.OkOnly, g_sGeoNorlaTroName)
            Me.Close()
            Exit Sub
        End If
        If pColl.Count = 0 Then
            Dim i As MsgBoxResult
            i = MsgBox(gResourceManager.GetString("GP_No_Layer"), MsgBoxStyle.OkOnly, g_sGeoNorlaTroName)
            Me.Close()
            Exit Sub
        End If
        ' The VB Collection is 1-based, so the loop runs from 1 to Count.
        For i As Integer = 1 To pColl.Count
            Me.cmbLay.Items.Add(pColl.Item(i))
        Next
        ' Created only after the layer check passes, so a form that closes early never builds this
        ' object.
        pWGTEGeneralFR = New etgw_100_92.WGTEGeneralFRClass()
        Me.WizardPage1.HelpText = gResourceManager.GetString("TOOLS_CalculateSurfaceAreaMSGWIdx1")
    End Sub


    Private Sub CalculateSurfaceAreaWizard_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Dim KeyCode As System.Windows.Forms.Keys = eventArgs.KeyCode
        Select Case KeyCode
            Case System.Windows.Forms.Keys.F1
                Call ShowHelp(Me.Handle.ToInt32, "Calculate_Surface_Area_Help.htm")

        End Select
    End Sub



#Region "Wizard Interactions"
    Private Sub Wizard1_CancelClick() Handles Wizard1.CancelClick
        Dim result As MsgBoxResult = MsgBox(gResourceManager.GetString("Message_cliking_Cancel"), MsgBoxStyle.YesNo Or MsgBoxStyle.Question, gResourceManager.GetString("Message_Caption"))
        If result = MsgBoxResult.Yes Then
            Me.Close()
        End If
    End Sub
    Private Sub Wizard1_HelpClick() Handles Wizard1.HelpClick
        Call ShowHelp(Me.Handle.ToInt32, "Calculate_Surface_Area_Help.htm")
    End Sub

    Private Sub Wizard1_OnMoveNext(ByVal pageToMoveInto As NorlaTro.WizardPage) Handles Wizard1.OnMoveNext

    End Sub

    Private Sub Wizard1_FinishClick() Handles Wizard1.FinishClick
        Dim pApp As ESRI.ArcGIS.Framework.IApplication
        pApp = g_pApp
        Dim pMap As ESRI.ArcGIS.Carto.IMap
        Dim pMxDoc As ESRI.ArcGIS.ArcMapUI.IMxDocument
        pMxDoc = pApp.Document
        pMap = pMxDoc.FocusMap()
        Dim pCaption As String = Me.Text

        Dim pOutLayer As String
        pOutLayer = Me.cmbLay.Text
        Dim strOutputOption As String
        ' The option text is passed to the run and compared again below, so the two literals must
        ' stay the same.
        If Me.opSame.Checked Then
            strOutputOption = "Update same"
        Else
            strOutputOption = "Create new"
        End If

        Dim strOutClassName As String
        ' In "Update same" mode pInput may never have been filled, so whatever fullName holds is
        ' passed on unchanged.
        strOutClassName = Me.pInput.fullName
        If strOutputOption = "Create new" Then
            If Me.pInput.classReplace = True Then
                ' When the replace flag is set but ClassExist returns False, the run is skipped.
                ' txtResult is cleared, so ENableFinish turns Finish off until a new output is
                ' picked.
                If Not clsFileGeoDatabaseUtil.ClassExist(Me.pInput.locationPath, Me.pInput.baseName, Me.pInput.locationCategory) Then
                    Wizard1.labDescription.Text = gResourceManager.GetString("TOOLS_ExportFeatureLayerMSGWIdx4") & Me.pInput.fullName & gResourceManager.GetString("TOOLS_ExportFeatureLayerMSGWIdx5")
                    Wizard1.labDescription.ForeColor = Color.Red
                    Me.txtResult.Text = ""
                    ENableFinish()
                    Exit Sub
                End If
            End If
        End If

        Dim strOutName As String = String.Empty
        Dim strInput As String = gResourceManager.GetString("GP_Input")
        ' The start entry is written before the run, and each outcome entry below is followed by a
        ' separator line.
        Call AppendFile(gResourceManager.GetString("Message_Log_Start"), pCaption, True)
        Dim bExist1 As Boolean = pWGTEGeneralFR.ET_CalcAreaZRun(pOutLayer, strOutClassName, strOutputOption, strInput, pMap, strOutName)
        Dim enText As New ResultMessageForm
        enText.Text = pCaption
        If bExist1 = True Then
            enText.labMessage.Text = gResourceManager.GetString("Message_Process_Successfully")
            Call AppendFile(gResourceManager.GetString("Message_Log_Success"), pCaption, True)
            Call AppendFile(gResourceManager.GetString("Message_Log_Separator"), "", False)
        Else
            ' A non-empty strOutName after the call replaces the generic failure text.
            If strOutName = String.Empty Then
                enText.labMessage.Text = gResourceManager.GetString("Message_Process_Failure")
            Else
                enText.labMessage.Text = strOutName
            End If
            Call AppendFile(gResourceManager.GetString("Message_Log_Failure"), pCaption, True)
            Call AppendFile(gResourceManager.GetString("Message_Log_Separator"), "", False)
        End If
        ' Manual positioning puts the result dialog over the wizard's top-left corner.
        enText.StartPosition = FormStartPosition.Manual
        enText.Left = Me.Left
        enText.Top = Me.Top
        Dim nRC As System.Windows.Forms.DialogResult = enText.ShowDialog
        enText.Dispose()
        Me.Close()
        ' The COM references are released after the form is closed.
        Call ReleaseObject(pMxDoc)
        Call ReleaseObject(pMap)

    End Sub

#End Region

    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged
        Dim pColl As New Collection
        ' Picking any layer shows the output controls even when opSame is checked.
        fraOption.Visible = True
        labS2.Visible = True
        txtResult.Visible = True
        cmdResultShape.Visible = True
        ENableFinish()
    End Sub
    Private Sub cmdResultShape_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdResultShape.Click
        If cmbLay.SelectedIndex < 0 Then
            Dim i As MsgBoxResult
            i = MsgBox(gResourceManager.GetString("TOOLS_MODELBUILDER_FIELDSCALC_STRING_NOLAYERSELECTED"), MsgBoxStyle.OkOnly, gResourceManager.GetString("CommonConst_CommonConst51"))
            Exit Sub
        End If
        ' A True result shows the chosen full name. Otherwise the box is cleared, which disables
        ' Finish in new-output mode.
        If clsFileGeoDatabaseUtil.ET_TRS("Save result to Shapefile/Personal Geodatabase", pInput, Me) = True Then
            txtResult.Text = pInput.fullName
        Else
            txtResult.Text = String.Empty
        End If
        ENableFinish()
    End Sub
    Private Sub txtResult_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs)

        ' Handled takes the result of CheckKeyPress, so rejected keys are dropped.
        If CheckKeyPress(CType(eventSender, System.Windows.Forms.TextBox), eventArgs.KeyChar, False) Then
            eventArgs.Handled = True
        Else
            eventArgs.Handled = False
        End If
    End Sub
    ''' <summary>
    ''' Finish needs a selected layer, plus a non-empty txtResult unless opSame is checked. For
    ''' example, with a layer selected, opNew checked and an empty box, Finish stays off.
    ''' </summary>
    Private Sub ENableFinish()
        Dim illegal As String = String.Empty
        If cmbLay.SelectedIndex < 0 Then
            Me.Wizard1.CurrentPage.FinishEnabled = False
            Exit Sub
        End If
        If opSame.Checked = False Then
            If txtResult.Text = String.Empty Then
                Me.Wizard1.CurrentPage.FinishEnabled = False
                Exit Sub
            End If
        End If
        Me.Wizard1.CurrentPage.FinishEnabled = True
    End Sub

    Private Sub opSame_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles opSame.Click
        ' Updating in place needs no output path, so those controls are hidden.
        labS2.Visible = False
        txtResult.Visible = False
        cmdResultShape.Visible = False
        Call ENableFinish()
    End Sub

    Private Sub opNew_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles opNew.CheckedChanged
        ' CheckedChanged fires on both checking and unchecking, so this also runs when opSame is
        ' chosen; opSame_Click hides the controls again.
        labS2.Visible = True
        txtResult.Visible = True
        cmdResultShape.Visible = True
        Call ENableFinish()
    End Sub
End Class
End Namespace
