' Drives a wizard that builds a point grid over a chosen extent in the ArcMap focus map. Picking
' the map extent or a polygon layer in cmbLay makes GetSelectedFeatureExtent fill the shared
' fields pSpatialReference and pExtent and reset pTargetSpatialRef. Later handlers read these
' fields for the unit labels, the extent boxes and the visibility of the unit-picker buttons. The
' user also picks an output class (mdta) and may pick an output coordinate system, while
' MatchUpValue gates Finish on WizardPage3 by checking the extent and cell sizes. FinishClick
' builds an envelope from the boxes, passes everything to ET_PointGrid and shows the outcome in a
' modal label form.
Option Strict Off
Option Explicit On
Imports System.Math
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Framework
Namespace RaldeLia
Public Class PointGridWizard
    ''' <summary>
    ''' Output class description filled by clsETGlobal.CreateNewLayer; fullName becomes the output
    ''' name given to ET_PointGrid, and classReplace triggers an existence check at Finish.
    ''' </summary>
    Dim mdta As clsETGlobal.OutputClassInfo
    ''' <summary>
    ''' Spatial reference of the chosen source, either the focus map or the selected layer's feature
    ''' class, set in GetSelectedFeatureExtent.
    ''' </summary>
    Dim pSpatialReference As ISpatialReference
    ''' <summary>
    ''' Output spatial reference; it is reset to the source reference whenever the source changes,
    ''' and btnOutCS_Click replaces it.
    ''' </summary>
    Dim pTargetSpatialRef As ISpatialReference
    ''' <summary>
    ''' Source extent, always kept in source coordinates; opInput_Click projects a clone of it when
    ''' output units are shown.
    ''' </summary>
    Dim pExtent As IEnvelope
    ''' <summary>
    ''' Grid generator created in the constructor; its ET_PointGrid does the actual work at Finish.
    ''' </summary>
    Dim pETGPTCls As etgw_100_92.WGTEGeneralFR

    Sub New()
        ' This call is required by the Windows Form Designer.
        System.Windows.Forms.Application.DoEvents()
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        Dim pColVol As New Collection
        Dim strName As String = ""

        ' The polygon layer collection fills cmbLay; Nothing or an empty collection means there is
        ' nothing to grid over, so the user is told and the form closes before the combo or the
        ' generator is set up.
        pColVol = clsTopLgyUtil.GetPolygonLayer(strName)
        If pColVol Is Nothing Then
            Dim vbmessage As MsgBoxResult = MsgBox(clsETGlobal.GetResString("msgApplicationNoLayerCreatePG"), MsgBoxStyle.OkOnly, clsETGlobal.GetResString("msgApplicationName"))
            Me.Close()
            Exit Sub
        End If
        If pColVol.Count = 0 Then
            Dim vbmessage As MsgBoxResult = MsgBox(clsETGlobal.GetResString("msgApplicationNoLayerCreatePG"), MsgBoxStyle.OkOnly, clsETGlobal.GetResString("msgApplicationName"))
            Me.Close()
            Exit Sub
        End If
        ' Item 0 is the map-extent entry, which GetSelectedFeatureExtent recognises by comparing
        ' against the same resource string, so layers follow from item 1. The index returned by
        ' Add is overwritten by the loop, which runs from 1 because a VB Collection is 1-based.
        Dim i As Integer = cmbLay.Items.Add(clsETGlobal.GetResString("msgApplicationMapExtent"))
        For i = 1 To pColVol.Count
            cmbLay.Items.Add(pColVol.Item(i))
        Next i
        pETGPTCls = New etgw_100_92.WGTEGeneralFR
        WizardPage1.HelpText = clsETGlobal.GetResString("HthWzPointGrid")
        WizardPage2.HelpText = clsETGlobal.GetResString("HthWzPointGrid")
        WizardPage3.HelpText = clsETGlobal.GetResString("HthWzPointGrid")
    End Sub
    ''' <summary>
    ''' F1 opens the same help topic as the wizard's Help button.
    ''' </summary>
    Private Sub PointGridWizard_KeyDown(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Dim KeyCode As System.Windows.Forms.Keys = eventArgs.KeyCode

        Select Case KeyCode
            Case System.Windows.Forms.Keys.F1
                modHelp.ShowHelpTopic(Me.Handle.ToInt32, "HthWzPointGrid")
        End Select
    End Sub

    Private Sub Wizard1_HelpClick() Handles Wizard1.HelpClick
        modHelp.ShowHelpTopic(Me.Handle.ToInt32, "HthWzPointGrid")
    End Sub

    Private Sub Wizard1_CancelClick() Handles Wizard1.CancelClick
        ' Only Yes closes the form; No leaves every choice made so far untouched.
        Dim vbmessage As MsgBoxResult = MsgBox(clsETGlobal.GetResString("msgApplicationCancelOp"), CType(MsgBoxStyle.Question + MsgBoxStyle.YesNo, MsgBoxStyle), clsETGlobal.GetResString("msgApplicationHint"))
        If vbmessage = MsgBoxResult.Yes Then Me.Close()
    End Sub

    ''' <summary>
    ''' Leaving WizardPage2 re-runs the source check that enables Next, and leaving WizardPage3
    ''' re-runs the extent and cell-size validation.
    ''' </summary>
    Private Sub Wizard1_MoveNext(ByVal CurrentPage As NorlaTro.WizardPage) Handles Wizard1.OnMoveNext
        If CurrentPage Is WizardPage2 Then
            Call SetAvailableCS()
        ElseIf CurrentPage Is WizardPage3 Then
            Call MatchUpValue()
        End If
    End Sub

    Private Sub Wizard1_FinishClick() Handles Wizard1.FinishClick
        Dim dblCellHeight As Double, dblCellWidth As Double
        Dim bolReturnCode As Boolean, bolUniformXandY As Boolean
        Dim pShowLabel As frmShowLabel
        Dim pMxApp As IApplication = CType(gApp, IApplication)
        Dim pEvn As IEnvelope
        Dim pMap As IMap
        Dim pMxDoc As IMxDocument = CType(pMxApp.Document, IMxDocument)
        pMap = pMxDoc.FocusMap
        Dim strTitle As String = Me.Text
        Dim strLayer As String = cmbLay.Text
        '
        'Envelopeを作成
        pEvn = New EnvelopeClass
        ' The text is converted to Double implicitly. On page 3, Finish is enabled only after
        ' MatchUpValue has parsed these boxes as numbers.
        pEvn.XMin = txtXmin.Text
        pEvn.XMax = txtXmax.Text
        pEvn.YMin = txtYmin.Text
        pEvn.YMax = txtYmax.Text

        Dim strTempLayerOutput As String, strFillShapeSelect As String
        ' The output class name chosen through cmdResultShape is the name the generator writes to.
        Dim strName As String = mdta.fullName

        ' When the output replaces an existing class, that class must still exist; if it does not,
        ' a red message is shown, the result box is cleared and generation is aborted with the
        ' wizard left open.
        If mdta.classReplace Then
            If Not clsETGlobal.CheckClsExist(mdta.locationPath, mdta.baseName, mdta.locationCategory) Then
                Wizard1.labDescription.Text = clsETGlobal.GetResString("msgApplicationNofeatureX0Y") & mdta.fullName & clsETGlobal.GetResString("msgApplicationXnofeatureY")
                Wizard1.labDescription.ForeColor = System.Drawing.Color.Red
                Me.txtResult.Text = ""
                Exit Sub
            End If
        End If
        strFillShapeSelect = String.Empty
        ' Square and Triangle read only txtX as the cell size and pass height 0; Rectangle also
        ' reads txtY. With no shape checked, the shape string stays empty and both sizes stay 0.
        If opSquare.Checked Then
            strFillShapeSelect = "Square"
            dblCellWidth = txtX.Text
            dblCellHeight = 0
        ElseIf opRectangle.Checked Then
            strFillShapeSelect = "Rectangle"
            dblCellWidth = txtX.Text
            dblCellHeight = txtY.Text
        ElseIf opTriangle.Checked Then
            strFillShapeSelect = "Triangle"
            dblCellWidth = txtX.Text
            dblCellHeight = 0
        End If
        '
        bolUniformXandY = False
        ' The flag is True only when the output system differs by name from the source and input
        ' units were chosen. Example: source named A, target named B, opInput checked gives True;
        ' with equal names it is False whatever option is set.
        If pSpatialReference.Name <> pTargetSpatialRef.Name Then
            If Me.opInput.Checked Then
                bolUniformXandY = True
            End If
        End If
        strTempLayerOutput = String.Empty

        ' Log line marking the start of the run under the form title.
        clsLog.WriteLog("", strTitle, True)
        ' strTempLayerOutput is passed in empty and is read afterwards as a failure message.
        bolReturnCode = pETGPTCls.ET_PointGrid(pEvn, _
                                   strName, _
                                   pSpatialReference, _
                                   pTargetSpatialRef, _
                                   bolUniformXandY, _
                                   strFillShapeSelect, _
                                   dblCellWidth, _
                                   dblCellHeight, _
                                   strTempLayerOutput, _
                                   pMap)
        pShowLabel = New frmShowLabel
        pShowLabel.Text = strTitle
        If bolReturnCode = True Then
            pShowLabel.lblMessage.Text = clsETGlobal.GetResString("msgApplicationCalculationOK")
            clsLog.WriteLog("", strTitle, True)
            clsLog.WriteLog("", "", False)
        Else
            ' On failure, a non-empty text returned by the generator replaces the generic failure
            ' message.
            If strTempLayerOutput = String.Empty Then
                pShowLabel.lblMessage.Text = clsETGlobal.GetResString("msgApplicationCalculationNG")
            Else
                pShowLabel.lblMessage.Text = strTempLayerOutput
            End If
            clsLog.WriteLog("", strTitle, True)
            clsLog.WriteLog("", "", False)
        End If

        ' The result form opens at the wizard's top-left corner and is modal, so the wizard closes
        ' only after it is dismissed.
        pShowLabel.StartPosition = FormStartPosition.Manual
        pShowLabel.Left = Me.Left
        pShowLabel.Top = Me.Top
        Dim er As DialogResult = pShowLabel.ShowDialog()
        pShowLabel.Dispose()

        Me.Close()
        '
        ET.ReleaseCOMObject(pMxDoc)
        ET.ReleaseCOMObject(pMap)
        '
    End Sub

    ''' <summary>
    ''' Choosing a source reloads the spatial reference and extent and resets the target to the
    ''' source, so any earlier output system is dropped and lblOut is made equal to lblIn.
    ''' </summary>
    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged
        cmdResultShape.Visible = True
        txtResult.Visible = True
        labS1.Visible = True
        Call GetSelectedFeatureExtent(cmbLay.Text)

        Dim tmpUnits As String = ET.LinearUnitNames(pSpatialReference)
        lblIn.Text = pSpatialReference.Name + clsETGlobal.GetResString("msgApplicationCoordinateUnit") + tmpUnits
        lblOut.Text = lblIn.Text
        lblUnits.Text = tmpUnits
        lblCellUnits.Text = tmpUnits

        'Set the extends
        txtXmin.Text = pExtent.XMin.ToString("0.000000")
        txtXmax.Text = pExtent.XMax.ToString("0.000000")
        txtYmin.Text = pExtent.YMin.ToString("0.000000")
        txtYmax.Text = pExtent.YMax.ToString("0.000000")

        ' The unit-picker button for the cell width is offered only when the source is not a
        ' projected coordinate system.
        If TypeOf pSpatialReference Is IProjectedCoordinateSystem Then
            btnX.Visible = False
        Else
            btnX.Visible = True
        End If
        ' Re-evaluates Next now that a source is selected.
        CreateResultName()

    End Sub

    ''' <summary>
    ''' A source must be chosen first. A successful CreateNewLayer fills mdta and shows its full
    ''' name; on failure the box is cleared, which disables Next through CreateResultName.
    ''' </summary>
    Private Sub cmdOutCS_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdResultShape.Click
        If cmbLay.SelectedIndex < 0 Then
            Dim vbmessage As MsgBoxResult = MsgBox(clsETGlobal.GetResString("msgApplicationSelectLayer"), MsgBoxStyle.OkOnly, clsETGlobal.GetResString("msgApplicationName"))
            Exit Sub
        End If
        If clsETGlobal.CreateNewLayer(clsETGlobal.GetResString("UiLabelPointGrid"), mdta, Me) Then
            txtResult.Text = mdta.fullName
        Else
            txtResult.Text = String.Empty
        End If
        CreateResultName()
    End Sub

    ''' <summary>
    ''' Next is enabled only when both a source is selected and an output name is present.
    ''' </summary>
    Private Sub CreateResultName()
        If cmbLay.SelectedIndex < 0 Then
            Wizard1.CurrentPage.NextEnabled = False
            Exit Sub
        End If
        If txtResult.Text = String.Empty Then
            Wizard1.CurrentPage.NextEnabled = False
        Else
            Wizard1.CurrentPage.NextEnabled = True
        End If
    End Sub

    Private Sub btnOutCS_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOutCS.Click
        ' The dialog starts from the source system. When it returns Nothing, the previous target
        ' is kept at the Else branch below.
        Dim pPrevTargetRef As ISpatialReference = pTargetSpatialRef
        pTargetSpatialRef = ET.Call_SpatialReferenceDialog(pSpatialReference, pSpatialReference.HasXYPrecision, pSpatialReference.HasZPrecision, pSpatialReference.HasMPrecision, Me.Handle.ToInt32)
        Dim strNowUnits As String
        Dim strTargetUnits As String
        If Not pTargetSpatialRef Is Nothing Then
            ' If the two systems cannot be converted, the target reverts to the source, a red
            ' message is shown and Next is disabled. SetAvailableCS is skipped here, so Next stays
            ' off until another action enables it again.
            If Not ET.CheckCanConvert(pSpatialReference, pTargetSpatialRef) Then
                pTargetSpatialRef = pSpatialReference
                Wizard1.labDescription.Text = clsETGlobal.GetResString("msgApplicationCannotChangeCS")
                Wizard1.labDescription.ForeColor = System.Drawing.Color.Red
                Wizard1.CurrentPage.NextEnabled = False
                Exit Sub
            Else
                Wizard1.labDescription.Text = Wizard1.CurrentPage.HelpText
                Wizard1.labDescription.ForeColor = System.Drawing.SystemColors.ControlText

                strNowUnits = ET.LinearUnitNames(pSpatialReference)
                strTargetUnits = ET.LinearUnitNames(pTargetSpatialRef)
                lblOut.Text = pTargetSpatialRef.Name + clsETGlobal.GetResString("msgApplicationCoordinateUnit") + strTargetUnits
                ' The input/output unit choice appears only when the linear unit names differ.
                ' Example: source in metres and target in feet shows it, while the same units hide
                ' it.
                If strNowUnits <> strTargetUnits Then
                    lblOutUnits.Visible = True
                    opInput.Visible = True
                    opOutput.Visible = True
                Else
                    lblOutUnits.Visible = False
                    opInput.Visible = False
                    opOutput.Visible = False
                End If
            End If
        Else
            pTargetSpatialRef = pPrevTargetRef
        End If
        ' Restores the help text and enables Next, including when the dialog was cancelled.
        Call SetAvailableCS()
    End Sub

    ''' <summary>
    ''' Shared by both unit options. Input shows the source extent and units, and output shows the
    ''' extent projected into the target system, with the unit buttons following whichever system
    ''' applies.
    ''' </summary>
    Private Sub opInput_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles opOutput.Click, opInput.Click
        If Me.opInput.Checked = True Then
            Dim tmpUnits As String = ET.LinearUnitNames(pSpatialReference)
            lblUnits.Text = tmpUnits
            lblCellUnits.Text = tmpUnits
            'Set the extends
            txtXmin.Text = pExtent.XMin.ToString("0.000000")
            txtXmax.Text = pExtent.XMax.ToString("0.000000")
            txtYmin.Text = pExtent.YMin.ToString("0.000000")
            txtYmax.Text = pExtent.YMax.ToString("0.000000")

            If TypeOf pSpatialReference Is IProjectedCoordinateSystem Then
                btnX.Visible = False
                btnY.Visible = False
            Else
                btnX.Visible = True
                If Me.opRectangle.Checked = True Then
                    Me.btnY.Visible = True
                End If
            End If
        Else
            Dim tmpUnits As String = ET.LinearUnitNames(pTargetSpatialRef)

            lblUnits.Text = tmpUnits
            lblCellUnits.Text = tmpUnits
            'Set the extends
            Dim tmpEnvelop As ESRI.ArcGIS.esriSystem.IClone = pExtent
            Dim pNewEnvelop As IEnvelope = tmpEnvelop.Clone
            pNewEnvelop.Project(pTargetSpatialRef)
            txtXmin.Text = pNewEnvelop.XMin.ToString("0.000000")
            txtXmax.Text = pNewEnvelop.XMax.ToString("0.000000")
            txtYmin.Text = pNewEnvelop.YMin.ToString("0.000000")
            txtYmax.Text = pNewEnvelop.YMax.ToString("0.000000")

            If TypeOf pTargetSpatialRef Is IProjectedCoordinateSystem Then
                btnX.Visible = False
                btnY.Visible = False
            Else
                btnX.Visible = True
                If Me.opRectangle.Checked = True Then
                    Me.btnY.Visible = True
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Rectangle reveals the second size box and its button. Button visibility follows the target
    ''' system when output units are chosen, otherwise the source system, and the buttons are hidden
    ''' for projected systems.
    ''' </summary>
    Private Sub opShape_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles opSquare.Click, opRectangle.Click, opTriangle.Click
        If Me.opRectangle.Checked = True Then
            lblX.Visible = True
            lblY.Visible = True
            txtY.Visible = True
            If Me.opOutput.Checked = True Then
                If TypeOf pTargetSpatialRef Is IProjectedCoordinateSystem Then
                    btnX.Visible = False
                    btnY.Visible = False
                Else
                    btnX.Visible = True
                    btnY.Visible = True
                End If
            Else
                If TypeOf pSpatialReference Is IProjectedCoordinateSystem Then
                    btnX.Visible = False
                    btnY.Visible = False
                Else
                    btnX.Visible = True
                    btnY.Visible = True
                End If
            End If
        Else
            lblX.Visible = False
            lblY.Visible = False
            txtY.Visible = False
            btnY.Visible = False
            If Me.opOutput.Checked = True Then
                If TypeOf pTargetSpatialRef Is IProjectedCoordinateSystem Then
                    btnX.Visible = False
                Else
                    btnX.Visible = True
                End If
            Else
                If TypeOf pSpatialReference Is IProjectedCoordinateSystem Then
                    btnX.Visible = False
                Else
                    btnX.Visible = True
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Once a source is selected, this clears any red message and enables Next; it does not check
    ''' the output name.
    ''' </summary>
    Private Sub SetAvailableCS()
        If cmbLay.SelectedIndex < 0 Then
            Wizard1.CurrentPage.NextEnabled = False
            Exit Sub
        End If
        Wizard1.labDescription.Text = Wizard1.CurrentPage.HelpText
        Wizard1.labDescription.ForeColor = System.Drawing.SystemColors.ControlText
        Wizard1.CurrentPage.NextEnabled = True
    End Sub

    ''' <summary>
    ''' The extent boxes are editable only while chkChange is checked; otherwise they keep the
    ''' values filled from the source.
    ''' </summary>
    Private Sub chkChange_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkChange.CheckedChanged
        If chkChange.Checked = True Then
            txtXmin.Enabled = True
            txtXmax.Enabled = True
            txtYmin.Enabled = True
            txtYmax.Enabled = True
        Else
            txtXmin.Enabled = False
            txtXmax.Enabled = False
            txtYmin.Enabled = False
            txtYmax.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' ET.NumericFormatText decides per key, and its result goes to Handled, so True discards the
    ''' typed character.
    ''' </summary>
    Private Sub txtExtentFormat_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtXmax.KeyPress, txtXmin.KeyPress, txtYmax.KeyPress, txtYmin.KeyPress
        Dim KeyAscii As Char
        Dim FormatText As System.Windows.Forms.TextBox = eventSender
        KeyAscii = eventArgs.KeyChar
        eventArgs.Handled = ET.NumericFormatText(FormatText, KeyAscii)
    End Sub

    ''' <summary>
    ''' Every edit revalidates, so Finish follows the extent boxes as they are typed.
    ''' </summary>
    Private Sub txtExtentFormat_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtXmax.TextChanged, txtXmin.TextChanged, txtYmax.TextChanged, txtYmin.TextChanged
        Call MatchUpValue()
    End Sub

    ''' <summary>
    ''' Cell-size keys go through ET.NumericNotZeroAndNegativeFormatText, whose result likewise
    ''' decides whether the character is discarded.
    ''' </summary>
    Private Sub txtOutWid_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtX.KeyPress, txtY.KeyPress
        Dim KeyAscii As Char
        Dim FormatText As System.Windows.Forms.TextBox = eventSender
        KeyAscii = eventArgs.KeyChar
        eventArgs.Handled = ET.NumericNotZeroAndNegativeFormatText(FormatText, KeyAscii, False)
    End Sub

    Private Sub txtOutWid_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtX.TextChanged, txtY.TextChanged
        Call MatchUpValue()
    End Sub

    ''' <summary>
    ''' Shared by both unit buttons: the value from frmSelectUnit goes to txtX or txtY depending on
    ''' the sender. Cancel leaves the box as it was, and setting the text fires TextChanged, which
    ''' revalidates.
    ''' </summary>
    Private Sub SelExtent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnY.Click, btnX.Click
        Dim pfrmSelectUnitWiz As New frmSelectUnit
        If pfrmSelectUnitWiz.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            If sender Is btnX Then
                txtX.Text = pfrmSelectUnitWiz.ReturnedValue
            Else
                txtY.Text = pfrmSelectUnitWiz.ReturnedValue
            End If
        End If
    End Sub

    ''' <summary>
    ''' Checks run in a fixed order, and the first failure disables Finish and exits. Checks apply
    ''' only while WizardPage3 is current.
    ''' </summary>
    Private Sub MatchUpValue()
        If Wizard1.CurrentPage Is WizardPage3 Then

            ' All four boxes must parse before any CDbl is attempted.
            If Not IsNumeric(txtXmin.Text) Or Not IsNumeric(txtXmax.Text) Or Not IsNumeric(txtYmin.Text) Or Not IsNumeric(txtYmax.Text) Then
                Wizard1.CurrentPage.FinishEnabled = False
                Exit Sub
            End If
            '
            Dim x_min, x_max, y_min, y_max As Double
            x_min = CDbl(txtXmin.Text)
            x_max = CDbl(txtXmax.Text)
            y_min = CDbl(txtYmin.Text)
            y_max = CDbl(txtYmax.Text)
            ' Zero or inverted ranges are rejected. Example: xmin 10 and xmax 10 fails, while xmin
            ' 10 and xmax 20 passes.
            If x_min >= x_max Or y_min >= y_max Then
                Wizard1.labDescription.Text = clsETGlobal.GetResString("msgApplicationErrorExtent")
                Wizard1.labDescription.ForeColor = System.Drawing.Color.Red
                Wizard1.CurrentPage.FinishEnabled = False
                Exit Sub
            Else
                Wizard1.labDescription.Text = Wizard1.CurrentPage.HelpText
                Wizard1.labDescription.ForeColor = System.Drawing.SystemColors.ControlText
            End If
            ' When the units label shows the unknown-system text, values are treated as degrees
            ' and limited to ±180 in X and ±90 in Y. Example: xmax 181 is rejected.
            If Me.lblUnits.Text = clsETGlobal.GetResString("msgApplicationUnknownCoordinateSystem") Then
                If x_min < -180 Or x_max > 180 Or y_min < -90 Or y_max > 90 Then
                    Wizard1.labDescription.Text = clsETGlobal.GetResString("msgApplicationExtentDegreeError")
                    Wizard1.labDescription.ForeColor = System.Drawing.Color.Red
                    Wizard1.CurrentPage.FinishEnabled = False
                    Exit Sub
                End If
            Else
                Wizard1.labDescription.Text = Wizard1.CurrentPage.HelpText
                Wizard1.labDescription.ForeColor = System.Drawing.SystemColors.ControlText
            End If
            ' An empty, non-numeric or non-positive width disables Finish without a message.
            If Not IsNumeric(Me.txtX.Text) Then
                Wizard1.CurrentPage.FinishEnabled = False
                Exit Sub
            Else
                If CDbl(Me.txtX.Text) <= 0 Then
                    Wizard1.CurrentPage.FinishEnabled = False
                    Exit Sub
                Else
                    ' The cell width must be strictly smaller than the X range. Example: xmin 0
                    ' and xmax 100 rejects a size of 100 but accepts 99.5. Square and Triangle are
                    ' checked only against X.
                    If Abs(x_min - x_max) <= CDbl(Me.txtX.Text) Then
                        Wizard1.labDescription.Text = clsETGlobal.GetResString("msgApplicationExtentError")
                        Wizard1.labDescription.ForeColor = System.Drawing.Color.Red
                        Wizard1.CurrentPage.FinishEnabled = False
                        Exit Sub
                    Else
                        Wizard1.labDescription.Text = Wizard1.CurrentPage.HelpText
                        Wizard1.labDescription.ForeColor = System.Drawing.SystemColors.ControlText
                    End If
                End If
            End If
            '
            If Me.opRectangle.Checked = True Then
                If Not IsNumeric(Me.txtY.Text) Then
                    Wizard1.CurrentPage.FinishEnabled = False
                    Exit Sub
                Else
                    If CDbl(Me.txtY.Text) <= 0 Then
                        Wizard1.CurrentPage.FinishEnabled = False
                        Exit Sub
                    Else
                        If Abs(y_min - y_max) <= CDbl(Me.txtY.Text) Then
                            Wizard1.labDescription.Text = clsETGlobal.GetResString("msgApplicationExtentError")
                            Wizard1.labDescription.ForeColor = System.Drawing.Color.Red
                            Wizard1.CurrentPage.FinishEnabled = False
                            Exit Sub
                        Else
                            Wizard1.labDescription.Text = Wizard1.CurrentPage.HelpText
                            Wizard1.labDescription.ForeColor = System.Drawing.SystemColors.ControlText
                        End If
                    End If
                End If
            End If
            ' All checks passed, so any message is cleared and Finish is enabled.
            Wizard1.labDescription.Text = Wizard1.CurrentPage.HelpText
            Wizard1.labDescription.ForeColor = System.Drawing.SystemColors.ControlText
            Wizard1.CurrentPage.FinishEnabled = True
        End If
    End Sub

    ''' <summary>
    ''' Map extent uses the map's spatial reference and the active view's current visible extent. A
    ''' layer uses its feature class's spatial reference and the whole dataset extent.
    ''' </summary>
    Private Sub GetSelectedFeatureExtent(ByVal strLayer As String)
        Dim pMxApp As IApplication
        Dim pActiveView As IActiveView
        Dim pMxDoc As IMxDocument
        Dim pMap As IMap
        Dim pFeatureLayer As IFeatureLayer
        Dim pGeoDataset As IGeoDataset
        pMxApp = CType(gApp, IApplication)
        pMxDoc = CType(pMxApp.Document, IMxDocument)
        pMap = pMxDoc.FocusMap

        Try
            If strLayer = clsETGlobal.GetResString("msgApplicationMapExtent") Then
                pSpatialReference = pMap.SpatialReference
                pActiveView = pMap
                pExtent = pActiveView.Extent
            Else
                pFeatureLayer = clsTopLgyUtil.GetLayerByName(strLayer)
                pGeoDataset = pFeatureLayer.FeatureClass
                pSpatialReference = pGeoDataset.SpatialReference
                pExtent = pGeoDataset.Extent
            End If
            '
            pTargetSpatialRef = pSpatialReference
            Exit Sub
        Catch
            Exit Sub
        Finally
            ' The document reference is released on every path, including after an exception.
            ET.ReleaseCOMObject(pMxDoc)
        End Try
    End Sub
End Class
End Namespace
