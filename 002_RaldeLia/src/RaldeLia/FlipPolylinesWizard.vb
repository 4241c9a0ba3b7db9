' A wizard form that flips the lines of a chosen polyline layer. The user picks a source line
' layer listed by FindWSPGFCs, names an output feature class through cmdResultShape, and checks
' one of eight start positions. On Finish the source class, output name and position label go to
' WGTEGeneralFR.ET_FlipBasedOnPoint; any returned class is added to the focus map, and the outcome
' is logged and shown in a frmTable dialog. polyFC is the state shared across steps:
' cmdResultShape_Click fills it and the Finish handler reads it.
Option Strict Off
Option Explicit On
Namespace RaldeLia
Public Class FlipPolylinesWizard
    ''' <summary>
    ''' Output feature class description, filled by FindFeatureClassByString in cmdResultShape_Click
    ''' and read only by the Finish handler.
    ''' </summary>
    Dim polyFC As ClsMain.udtFeatureClass
    Private WGTEGeneralFR As etgw_100_92.WGTEGeneralFR
    Sub New()

        ' This method is required by the Windows Form Designer.
        ' Do not modify the contents of this method with the code editor.
        Application.DoEvents()
        InitializeComponent()

        Dim cTmp As Collection
        Dim i As Integer

        'GET LINE FC LIST
        cTmp = New Collection
        ' Both a Nothing result and an empty collection end in the same message and close.
        cTmp = FindWSPGFCs("Polyline")
        If cTmp Is Nothing Then
            MsgBox("No eligible line featureclasses found in the TOC!  Exiting...", vbOKOnly, "IxmeLix")
            Me.Close()
            Exit Sub
        Else
            If cTmp.Count = 0 Then
                Dim resp As MsgBoxResult = MsgBox("No eligible line featureclasses found in the TOC!  Exiting...", vbOKOnly, "IxmeLix")
                Me.Close()
                Exit Sub
            Else
                'Populate Layer Lists
                For i = 1 To cTmp.Count
                    ' Collection items are indexed from 1, so the loop runs from 1 to Count.
                    cmbLay.Items.Add(cTmp.Item(i))
                Next i
            End If
        End If
        '
        WGTEGeneralFR = New etgw_100_92.WGTEGeneralFR
        '
        WizardPage1.HelpText = "Select A line layer for the polyline layer you want to flip."
        ' Both wizard pages show the same help text.
        WizardPage2.HelpText = WizardPage1.HelpText
    End Sub

    Private Sub FlipPolylinesWizard_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.F1 Then
            ' F1 opens the same help topic as the wizard's Help button.
            ReplyHtmlHelp(Me.Handle.ToInt32(), "WGTEgen.chm::/LN_to_Stream/HarvesterTool.htm")
        End If
    End Sub

    Private Sub wzStream_HelpClick() Handles Wizard1.HelpClick
        ReplyHtmlHelp(Me.Handle.ToInt32(), "WGTEgen.chm::/LN_to_Stream/HarvesterTool.htm")
    End Sub

    Private Sub wzFlow_CancelClick() Handles Wizard1.CancelClick
        ' The form closes only on Yes; No leaves the wizard where it was.
        Dim response As MsgBoxResult = MsgBox("Are you sure you want to cancel the tool?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Cancel")
        If response = MsgBoxResult.Yes Then
            Me.Close()
        End If
    End Sub

    Private Sub wzFlow_OnMoveNext(ByVal pCurPage As NorlaTro.WizardPage) Handles Wizard1.OnMoveNext
        ' Finish becomes available only after the user moves on from WizardPage2.
        If pCurPage Is WizardPage2 Then ' We are moving to exe page
            EnableFinished()
        End If
    End Sub

    Private Sub wzFlow_FinishClick() Handles Wizard1.FinishClick
        Dim pDEFC As ESRI.ArcGIS.Geodatabase.IFeatureClass = Nothing
        Dim pFlippedFC As ESRI.ArcGIS.Geodatabase.IFeatureClass = Nothing
        Dim pFrmTbl As frmTable
        Dim pApp As ESRI.ArcGIS.Framework.IApplication
        Dim pMxDoc As ESRI.ArcGIS.ArcMapUI.IMxDocument
        pApp = ClsMain.m_application
        pMxDoc = CType(pApp.Document, ESRI.ArcGIS.ArcMapUI.IMxDocument)
        Dim pMap As ESRI.ArcGIS.Carto.IMap = pMxDoc.FocusMap

        Dim pagetitle As String = Me.Text
        Dim pstr1 As String, pstr2 As String, pstr3 As String
        Dim srcpFlayer As ESRI.ArcGIS.Carto.IFeatureLayer

        ' The source layer is found from the name currently shown in cmbLay.
        srcpFlayer = GetLayerByString(cmbLay.Text)
        pDEFC = srcpFlayer.FeatureClass

        pstr1 = polyFC.fullName
        ' If the chosen output replaces an existing class, that class must still exist at its
        ' location. Otherwise the run stops, shows a red message and clears txtResult so the user
        ' must pick again.
        If polyFC.classReplace AndAlso (FileOrPGDBExists(polyFC.locationPath, polyFC.baseName, polyFC.locationCategory) = False) Then
            Wizard1.labDescription.Text = "The layer, " & polyFC.fullName & ", is invalid. Please go back and select a new output layer."
            Wizard1.labDescription.ForeColor = System.Drawing.Color.Red
            txtResult.Text = ""
            Exit Sub
        End If

        pstr2 = String.Empty
        ' Each option maps to a position label in the same order as the images in
        ' opStart0_CheckedChanged. If none is checked, an empty label is passed.
        If opStart0.Checked Then
            pstr2 = "Upper Left"
        ElseIf opStart1.Checked Then
            pstr2 = "Lower Left"
        ElseIf opStart2.Checked Then
            pstr2 = "Upper Right"
        ElseIf opStart3.Checked Then
            pstr2 = "Lower Right"
        ElseIf opStart4.Checked Then
            pstr2 = "Top"
        ElseIf opStart5.Checked Then
            pstr2 = "Bottom"
        ElseIf opStart6.Checked Then
            pstr2 = "Left"
        ElseIf opStart7.Checked Then
            pstr2 = "Right"
        End If
        ' pstr3 starts empty. After the call, any text in it is treated as the message to show and
        ' log.
        pstr3 = String.Empty
        WriteLogLine("Input Polyline Features", pagetitle, True)
        pFlippedFC = WGTEGeneralFR.ET_FlipBasedOnPoint(pDEFC, pstr1, pstr2, pstr3)

        pFrmTbl = New frmTable
        pFrmTbl.Text = pagetitle
        If Not (pFlippedFC Is Nothing) Then
            pFrmTbl.Box.Text = "Flipping segments complete." + vbNewLine

            WriteLogLine("Flip Layer =" & vbTab, pagetitle, True)
            WriteLogLine(String.Empty, "", False)
            ' The flipped class is added to the focus map only when the call returned one.
            FC_AddFCToMap(pFlippedFC, pMap)
        Else
            ' When no class comes back, an empty pstr3 gives "There are no segments to flip." Any
            ' other pstr3 text is shown and logged as it stands.
            If pstr3 = String.Empty Then
                pFrmTbl.Box.Text = "There are no segments to flip." + vbNewLine
                WriteLogLine("NO LINES NEED TO BE FLIPPED" & vbTab, pagetitle, True)
            Else
                pFrmTbl.Box.Text = pstr3
                WriteLogLine(pstr3 & vbTab, pagetitle, True)
            End If
            WriteLogLine(String.Empty, "", False)
        End If
        '
        pFrmTbl.StartPosition = FormStartPosition.Manual
        ' The result dialog opens at the wizard's top-left corner.
        pFrmTbl.Left = Me.Left
        pFrmTbl.Top = Me.Top
        Dim dlgresult As System.Windows.Forms.DialogResult
        ' ShowDialog blocks until the dialog is dismissed. Only then is it disposed, the wizard
        ' closed and the COM references released.
        dlgresult = pFrmTbl.ShowDialog()
        pFrmTbl.Dispose()
        Me.Close()
        ReleaseComObject(pMxDoc)
        ReleaseComObject(pMap)
    End Sub

    Private Sub cmbLay_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbLay.SelectedIndexChanged
        ' Choosing a layer reveals the output controls, but Next still waits until an output name
        ' is set.
        cmdResultShape.Visible = True
        txtResult.Visible = True
        labS1.Visible = True
        EnableNext()
    End Sub

    Private Sub cmdResultShape_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdResultShape.Click
        If cmbLay.SelectedIndex >= 0 Then
            ' On success polyFC holds the output and its full name is shown. On failure the text
            ' is cleared, which keeps Next disabled.
            If FindFeatureClassByString("Output Flipped Polylines", polyFC, Me) Then
                txtResult.Text = polyFC.fullName
            Else
                txtResult.Text = String.Empty
            End If
            EnableNext()
        Else
            Dim resp As MsgBoxResult = MsgBox("No layer selected!", MsgBoxStyle.OkOnly, "Error")
        End If
    End Sub
    ''' <summary>
    ''' Next is enabled only when a layer is selected and txtResult is non-empty; otherwise it is
    ''' disabled.
    ''' </summary>
    Private Sub EnableNext()
        If cmbLay.SelectedIndex >= 0 Then
            If txtResult.Text <> String.Empty Then
                Wizard1.CurrentPage.NextEnabled = True
            Else
                Wizard1.CurrentPage.NextEnabled = False
            End If
        Else
            Wizard1.CurrentPage.NextEnabled = False
        End If
    End Sub

    ''' <summary>
    ''' One handler serves the Click of all eight options, so the preview image always follows
    ''' whichever option is checked.
    ''' </summary>
    Private Sub opStart0_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles opStart0.Click, opStart1.Click, opStart2.Click, opStart3.Click, opStart4.Click, _
        opStart5.Click, opStart6.Click, opStart7.Click
        If opStart0.Checked Then
            picFlip.Image = My.Resources.flip_ul
        ElseIf opStart1.Checked Then
            picFlip.Image = My.Resources.flip_ll
        ElseIf opStart2.Checked Then
            picFlip.Image = My.Resources.flip_ur
        ElseIf opStart3.Checked Then
            picFlip.Image = My.Resources.flip_lr
        ElseIf opStart4.Checked Then
            picFlip.Image = My.Resources.flip_t
        ElseIf opStart5.Checked Then
            picFlip.Image = My.Resources.flip_b
        ElseIf opStart6.Checked Then
            picFlip.Image = My.Resources.flip_l
        ElseIf opStart7.Checked Then
            picFlip.Image = My.Resources.flip_r
        End If
    End Sub
    '
    Private Sub EnableFinished()
        ' Finish is only ever switched on here and is never turned off again.
        Wizard1.CurrentPage.FinishEnabled = True
    End Sub
End Class
End Namespace
