' A two-page wizard that collects two map layers, an output file location and a distance
' tolerance, then runs a measure-points analysis through etW against the focus map. The
' constructor fills cmbLay from fcCollectionFromMapPolyOnly and cmbLay1 from
' fcCollectionFromMapPolyLine, and closes the form if either comes back empty or Nothing. checklab
' gates Next from the output path choices, and checklab1 gates Finish from the second layer and
' tolerance. Choosing the second layer proposes a tolerance from both layers' extents.
' Wizard1_OnFinish reads objFileFolder, which only cmdResultShape_Click fills through
' setFileFolder.
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

Namespace RaldeLia
Public Class MeasurePointsWizard

    ''' <summary>
    ''' Filled by setFileFolder in cmdResultShape_Click; its fullName, classReplace and location
    ''' fields are read in Wizard1_OnFinish, so the user must pick an output before Finish.
    ''' </summary>
    Dim objFileFolder As fileFolder
    ''' <summary>
    ''' Created only at the end of the constructor, after both layer lists were found non-empty;
    ''' used once by Wizard1_OnFinish.
    ''' </summary>
    Dim etW As etgw_100_92.WGTEGeneralFR


    Public Sub New()
        MyBase.New()

        Application.DoEvents()
        'This call is required by the Windows Form Designer.
        InitializeComponent()


        Dim i As Integer
        Dim sCol As New Collection

        ' Both Nothing and an empty collection mean there is nothing to offer, so the form closes
        ' and the rest of the constructor, including the creation of etW, is skipped.
        sCol = modGISFrameWork.fcCollectionFromMapPolyOnly(WGHELP)

        If sCol Is Nothing Then
            MsgBox(ERMSG_MAP_WITHOUT_NETWORKS, MsgBoxStyle.OkOnly, STR_NETWORK_CREATION_WIZARDS)
            Me.Close()
            Exit Sub
        End If

        If sCol.Count() = 0 Then 'se il count = 0 non sono presenti layer
            Dim ret As MsgBoxResult = MsgBox(ERMSG_MAP_WITHOUT_NETWORKS, MsgBoxStyle.OkOnly, STR_NETWORK_CREATION_WIZARDS)
            Me.Close()
            Exit Sub
        End If


        ' Collection indexes start at 1, so the loop runs from 1 to Count inclusive.
        For i = 1 To sCol.Count()
            cmbLay.Items.Add(sCol(i))
        Next

        ' The second list gets the same Nothing and empty checks as the first before it fills
        ' cmbLay1.
        sCol = modGISFrameWork.fcCollectionFromMapPolyLine(WGHELP)
        If sCol Is Nothing Then
            MsgBox(ERMSG_MAP_WITHOUT_NETWORKS, MsgBoxStyle.OkOnly, STR_NETWORK_CREATION_WIZARDS)
            Me.Close()
            Exit Sub
        End If

        If sCol.Count() = 0 Then 'se il count = 0 non sono presenti layer
            Dim ret As MsgBoxResult = MsgBox(ERMSG_MAP_WITHOUT_NETWORKS, MsgBoxStyle.OkOnly, STR_NETWORK_CREATION_WIZARDS)
            Me.Close()
            Exit Sub
        End If


        For i = 1 To sCol.Count()
            cmbLay1.Items.Add(sCol(i))
        Next

        etW = New etgw_100_92.WGTEGeneralFRClass

        ' Page two reuses page one's help text, which checklab1 copies back into labDescription.
        Me.WizardPage1.HelpText = WGHELP
        Me.WizardPage2.HelpText = Me.WizardPage1.HelpText

    End Sub

#Region "Private Sub Form KeyDown press F1 for Help"

    ''' <summary>
    ''' F1 opens the same help topic as the wizard's Help button.
    ''' </summary>
    Private Sub MeasurePointsWizard_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        Select Case e.KeyCode
            Case Keys.F1
                ShowHelp(Me.Handle.ToInt32(), "NETOT.htm")
        End Select

    End Sub

#End Region

#Region "Private Sub Wizard1_OnHelp: show the right page in help file"

    Private Sub Wizard1_OnHelp() Handles Wizard1.HelpClick

        ShowHelp(Me.Handle.ToInt32(), "NETOT.htm")

    End Sub

#End Region

#Region "Private Sub Wizard1_OnCancel: exit"

    Private Sub Wizard1_OnCancel() Handles Wizard1.CancelClick

        Dim ret As MsgBoxResult

        ' The form closes only when the user answers Yes.
        ret = MsgBox(ASK_CLOSE_FORM, MsgBoxStyle.Question + MsgBoxStyle.YesNo, STR_QUIT_THE_FORM)

        If ret = MsgBoxResult.Yes Then
            Me.Close()
        End If

    End Sub

#End Region

#Region "Private Sub Wizard1_OnMoveNext: drive from page to page"

    ''' <summary>
    ''' Moving on from WizardPage2 re-runs checklab1 so the Finish state matches the current second
    ''' layer and tolerance.
    ''' </summary>
    Private Sub Wizard1_OnMoveNext(ByVal page As NorlaTro.WizardPage) Handles Wizard1.OnMoveNext

        Select Case page Is Me.WizardPage2
            Case True
                checklab1()
        End Select

    End Sub

#End Region

#Region "Private Sub Wizard1_OnFinish: run the analysis with WGTEGeneralFR"

    Private Sub Wizard1_OnFinish() Handles Wizard1.FinishClick

        Dim pApp As ESRI.ArcGIS.Framework.IApplication = m_application
        Dim pMX As ESRI.ArcGIS.ArcMapUI.IMxDocument
        Dim pMA As ESRI.ArcGIS.Carto.IMap
        pMX = pApp.Document
        pMA = pMX.FocusMap

        Dim sWGName As String
        sWGName = Me.Text

        Dim Layer As String = cmbLay.Text
        Dim Layer1 As String = cmbLay1.Text
        ' checklab1 enables Finish only after Double.TryParse succeeds on this text, so the
        ' conversion normally gets a number.
        Dim tolerance As Double = Convert.ToDouble(txtTolerance.Text)

        Dim sError As String
        Dim sShapeResult As String = objFileFolder.fullName

        ' When classReplace is set, the location must pass setVerifyFileFolder; otherwise a red
        ' warning is shown, the result path is cleared and the analysis does not run.
        If objFileFolder.classReplace = True Then
            If setVerifyFileFolder(objFileFolder.locationPath, objFileFolder.baseName, objFileFolder.locationCategory) = False Then
                Me.Wizard1.labDescription.Text = WARNING_FILE_NAME_NOT_EXISTENT & objFileFolder.fullName & WARNING_FILE_BELOW_LOCATION_SET
                Me.Wizard1.labDescription.ForeColor = System.Drawing.Color.Red
                Me.txtResult.Text = ""
                Exit Sub
            End If
        End If

        sError = String.Empty
        Dim sCategory As String = FILES_VECTOR
        Dim sTitle As String = T_NODES
        Dim bIsPrivate As Boolean = True
        ETGWLog.WriteToLog(sTitle, sWGName, bIsPrivate)

        ' On False, sError may hold a message; if it is empty, the generic ERMSG_ANALYSIS_STOPPED
        ' text is shown instead.
        Dim lRes As Boolean = etW.ET_MeasurePointsRun(Layer, Layer1, sShapeResult, sCategory, tolerance, pMA, sError)

        Dim frmResume As New success

        frmResume.Text = sWGName

        If lRes = True Then

            frmResume.labeSuccess.Text = STR_ANALYSIS_DONE
            ETGWLog.WriteToLog(SUMMARY, sWGName, True)
            ETGWLog.WriteToLog(SUMMARY_TXT, "", False)


        Else
            If sError = String.Empty Then
                frmResume.labeSuccess.Text = ERMSG_ANALYSIS_STOPPED
            Else
                frmResume.labeSuccess.Text = sError
            End If
            ETGWLog.WriteToLog(SUMMARY_ERROR, sWGName, True)
            ETGWLog.WriteToLog(SUMMARY_TXT, "", False)

        End If

        ' Places the result dialog at the wizard's top-left corner.
        frmResume.StartPosition = FormStartPosition.Manual
        frmResume.Left = Me.Left
        frmResume.Top = Me.Top
        Dim fres As DialogResult = frmResume.ShowDialog()
        frmResume.Dispose()

        Me.Close()

        ' The COM references to the document and map are released only after the wizard has
        ' closed.
        releaseObjects(pMX)
        releaseObjects(pMA)

    End Sub

#End Region

    ''' <summary>
    ''' Picking the first layer reveals the output-path controls and re-checks Next.
    ''' </summary>
    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged
        Me.cmdResultShape.Visible = True
        Me.txtResult.Visible = True
        Me.labS1.Visible = True
        checklab()
    End Sub

#Region "Private Sub cmdResultShape_Click"

    Private Sub cmdResultShape_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdResultShape.Click

        ' An output file can be chosen only after a first layer is selected.
        If Me.cmbLay.SelectedIndex < 0 Then
            MsgBox(ERMSG_SELECTED_OUTPUT_LAYER, MsgBoxStyle.OkOnly, STR_INTEREST_POINTS)
            Exit Sub
        End If

        ' If the user cancels or setFileFolder fails, txtResult is emptied, and checklab then
        ' disables Next.
        If setFileFolder(ERDESC_GENERATED_LAYER, objFileFolder, Me) = True Then
            Me.txtResult.Text = objFileFolder.fullName
        Else
            Me.txtResult.Text = String.Empty
        End If

        checklab()

    End Sub

    ''' <summary>
    ''' Next is enabled only when a first layer is selected and the result path is non-empty; either
    ''' missing keeps the user on this page.
    ''' </summary>
    Private Sub checklab()

        If Me.cmbLay.SelectedIndex < 0 Then
            Me.Wizard1.CurrentPage.NextEnabled = False
            Exit Sub
        End If

        If Me.txtResult.Text = String.Empty Then
            Me.Wizard1.CurrentPage.NextEnabled = False
            Exit Sub
        End If

        Me.Wizard1.CurrentPage.NextEnabled = True

    End Sub

#End Region

    Private Sub cmbLay1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLay1.SelectedIndexChanged
        Dim pFCLayer As IFeatureLayer
        Dim pFCThat1 As IFeatureClass

        ' The first layer's extent and spatial reference come from cmbLay's current text, not from
        ' cmbLay1.
        pFCLayer = modGISFrameWork.fclGetFeatureLayerByName(cmbLay.Text)

        pFCThat1 = pFCLayer.FeatureClass
        Dim pGDS1 As IGeoDataset
        pGDS1 = pFCThat1

        Dim pSR1 As ISpatialReference
        Dim pEnv1 As IEnvelope
        pSR1 = pGDS1.SpatialReference
        pEnv1 = pGDS1.Extent
        Dim pFCLayer1 As IFeatureLayer
        Dim pGDS As IGeoDataset
        Dim pSR As ISpatialReference
        Dim pEnv As IEnvelope
        Try
            ' On any exception below, the tolerance is cleared, its controls hidden and Finish
            ' disabled.
            If pEnv1.IsEmpty Then
                Me.Close()
                MsgBox(ERMSG_LAYERS_DESELECT, MsgBoxStyle.Information, STR_INTEREST_POINTS)
                Exit Sub
            End If

            pFCLayer1 = modGISFrameWork.fclGetFeatureLayerByName(cmbLay1.Text)

            pGDS = pFCLayer1
            pEnv = pGDS.Extent

            If pEnv.IsEmpty Then
                Me.Close()
                MsgBox(ERMSG_LAYERS_DESELECT, MsgBoxStyle.Information, STR_INTEREST_POINTS)
                Exit Sub
            End If

            pSR = pGDS1.SpatialReference
            ' The second extent is projected into the first layer's spatial reference and merged
            ' into pEnv1, so the tolerance reflects the area covered by both layers.
            pEnv.Project(pSR1)
            pEnv1.Union(pEnv)

            Dim lung As Double
            ' The default tolerance is one fiftieth of the longer side of the combined extent; for
            ' example, 5000 by 2000 gives 5000 / 50 = 100.
            If pEnv1.Width > pEnv1.Height Then
                lung = pEnv1.Width / 50
            Else
                lung = pEnv1.Height / 50
            End If

            Dim uniMeasure As String = getUnitication(pSR1)

            'tolerance
            Me.txtTolerance.Text = lung.ToString("###0.00")

            Me.lblUnits.Text = uniMeasure

            Me.labTolerance.Visible = True
            Me.txtTolerance.Visible = True
            Me.lblUnits.Visible = True

            'Finish button is enable
            checklab1()

            Exit Sub

        Catch
            Me.txtTolerance.Text = String.Empty
            Me.labTolerance.Visible = False
            Me.txtTolerance.Visible = False
            Me.lblUnits.Visible = False
            Me.Wizard1.CurrentPage.FinishEnabled = False
        End Try
    End Sub

    Private Sub txtTolerance_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtTolerance.KeyPress
        Dim txtBox As System.Windows.Forms.TextBox = CType(sender, System.Windows.Forms.TextBox)
        Dim keyPressValue As Char = e.KeyChar
        ' Setting e.Handled to isNotNumeric's result drops the keystroke whenever that call
        ' returns True.
        e.Handled = isNotNumeric(txtBox, keyPressValue, False)
    End Sub

    Private Sub txtTolerance_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtTolerance.TextChanged
        ' Every edit, including pasted text, re-evaluates Finish.
        checklab1()
    End Sub

    Private Sub checklab1()

        ' Finish needs a second layer and a numeric tolerance; the value itself is not
        ' range-checked here.
        If Me.cmbLay1.SelectedIndex < 0 Then
            Me.Wizard1.CurrentPage.FinishEnabled = False
            Exit Sub
        End If

        Dim tol As Double
        ' A tolerance of zero or a negative number still parses, so it still enables Finish.
        If Not Double.TryParse(Me.txtTolerance.Text, tol) Then
            Me.Wizard1.CurrentPage.FinishEnabled = False
            Exit Sub
        Else
            ' A valid tolerance also resets the description label from the red warning set in
            ' Wizard1_OnFinish back to the page help text in the normal colour.
            Me.Wizard1.labDescription.Text = Wizard1.CurrentPage.HelpText
            Me.Wizard1.labDescription.ForeColor = System.Drawing.SystemColors.ControlText
            Me.Wizard1.CurrentPage.FinishEnabled = True
        End If
    End Sub
End Class
End Namespace
