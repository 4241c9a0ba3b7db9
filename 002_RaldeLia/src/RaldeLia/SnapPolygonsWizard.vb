' A two-page wizard form that snaps the polygons of one layer to a polyline layer and writes the
' result to a new dataset. The constructor fills both layer combo boxes and closes the form if
' either list is missing or empty. Choosing layers and a save location runs UpdateFinish, which
' controls Next. The tolerance box runs UpdateFinish_CheckResult, which controls Finish. The save
' target chosen in cmdResultShape_Click is kept in g_SaveData and read again in
' Wizard1_FinishClick, which removes an existing target if needed, calls ET_PolygonGlobalSnap and
' reports the outcome in a dialog and the message log.
Imports NorlaTro
Imports etgw_100_92
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Framework
Namespace RaldeLia
Public Class SnapPolygonsWizard
    ''' <summary>
    ''' Filled by GetSaveLocation in cmdResultShape_Click; Finish reads fullName, classReplace and
    ''' the location fields from it, so the save dialog must have succeeded before Finish runs.
    ''' </summary>
    Dim g_SaveData As WVars.SaveData

    'Geoprocessor
    Dim WGTEGeneralFR As WGTEGeneralFR

    Public Sub New()
        MyBase.New()

        Application.DoEvents()
        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        Dim i As Integer

        'List polygon layers in cmbLay
        Dim pColl As New Collection
        ' A Nothing result and an empty collection are handled alike: show a message, close the
        ' form and leave the constructor, skipping the rest of initialization.
        pColl = WUtilities.GetVectorLayers(WConstants.PolygonEdit)
        If pColl Is Nothing Then
            MsgBox(RaldeLia.WConstants.EmptyVectorLayer, MsgBoxStyle.OkOnly, RaldeLia.WConstants.VelriVan)
            Me.Close()
            Exit Sub
        End If
        If pColl.Count = 0 Then
            MsgBox(RaldeLia.WConstants.EmptyVectorLayer, MsgBoxStyle.OkOnly, RaldeLia.WConstants.VelriVan)
            Me.Close()
            Exit Sub
        End If
        For i = 1 To pColl.Count
            cmbLay.Items.Add(pColl.Item(i))
        Next

        'List layers in cmbLay1
        pColl = WUtilities.GetVectorLayers("Polyline")
        ' The polyline list gets the same guard; if it fails here, cmbLay has already been filled.
        If pColl Is Nothing Then
            MsgBox(RaldeLia.WConstants.EmptyVectorLayer, MsgBoxStyle.OkOnly, RaldeLia.WConstants.VelriVan)
            Me.Close()
            Exit Sub
        End If
        If pColl.Count = 0 Then
            MsgBox(RaldeLia.WConstants.EmptyVectorLayer, MsgBoxStyle.OkOnly, RaldeLia.WConstants.VelriVan)
            Me.Close()
            Exit Sub
        End If
        For i = 1 To pColl.Count
            cmbLay1.Items.Add(pColl.Item(i))
        Next

        ' This is reached only when both layer lists loaded; on any early exit above, the field
        ' stays Nothing.
        WGTEGeneralFR = New WGTEGeneralFR

        WizardPage1.HelpText = "Description"

        ' Both pages share one help text, which UpdateFinish_CheckResult copies back into
        ' labDescription.
        WizardPage2.HelpText = WizardPage1.HelpText

    End Sub

    Private Sub SnapPolygonsWizard_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        'If User presses F1, show the help.
        Select Case e.KeyCode
            Case Windows.Forms.Keys.F1
                ' F1 and the Help button open the same help page, passing the window handle as an
                ' Int32.
                WHelp.ShowHelp(Me.Handle.ToInt32, RaldeLia.WConstants.GetHelpHTML)
        End Select

    End Sub

    Private Sub Wizard1_HelpClick() Handles Wizard1.HelpClick

        WHelp.ShowHelp(Me.Handle.ToInt32, RaldeLia.WConstants.GetHelpHTML)
    End Sub

    Private Sub Wizard1_CancelClick() Handles Wizard1.CancelClick

        Dim mResp As MsgBoxResult = MsgBox("Are you sure you want to cancel?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, "ET GeoWizards")
        Select Case mResp
            Case MsgBoxResult.Yes
                ' Only Yes closes the form; No leaves the wizard as it was.
                Me.Close()
        End Select
    End Sub

    Private Sub Wizard1_OnMoveNext(ByVal NewPage As WizardPage) Handles Wizard1.OnMoveNext
        ' Finish is re-evaluated on entering page 2, because the tolerance may already hold a
        ' valid number.
        If NewPage Is WizardPage2 Then UpdateFinish_CheckResult()
    End Sub

    Private Sub Wizard1_FinishClick() Handles Wizard1.FinishClick
        Dim bSuccess As Boolean
        Dim overwriteOutput As Boolean
        Dim PLine As Boolean
        Dim pBoolean As Boolean
        Dim pPoint As Boolean
        Dim edit As String
        Dim frm As wNotification

        Dim pApp As IApplication = RaldeLia.WVars.g_pMxApplication
        Dim pMap As IMap
        Dim pMxDoc As IMxDocument = CType(pApp.Document, IMxDocument)
        pMap = pMxDoc.FocusMap

        Dim strTitle As String = Me.Text
        Dim inputLineLayer As String = Me.cmbLay.Text
        Dim retStringOutput As String
        Dim strResultPolygonsFC As String
        Dim featureLayer_Target As String = Me.cmbLay1.Text
        Dim snapTolerance As Double = Convert.ToDouble(Me.txtTolerance.Text)
        strResultPolygonsFC = g_SaveData.fullName

        'If the result dataset exists and must be replaced, delete it first
        If g_SaveData.classReplace Then
            ' If the old dataset cannot be deleted, the error is shown in red, the result path is
            ' cleared and the handler returns without closing, so the user can pick another name.
            If Not WVars.DeleteDataset(g_SaveData.locationPath, g_SaveData.baseName, g_SaveData.locationCategory) Then
                Wizard1.labDescription.Text = "Save name '" & g_SaveData.fullName & "' already exists in current workspace and could not be deleted. Choose another name and try again."
                Wizard1.labDescription.ForeColor = Drawing.Color.Red
                Me.txtResult.Text = ""
                Exit Sub
            End If
        End If

        ' Three option buttons map to two flags: vertex gives point only, edge gives line only,
        ' and the remaining option sets both.
        If opV1.Checked = True Then 'Vertex snap
            pPoint = True
            PLine = False
        ElseIf opE1.Checked = True Then 'Edge snap
            pPoint = False
            PLine = True
        Else 'Vertex and edge snap
            pPoint = True
            PLine = True
        End If

        ' chkSel can be checked only while the input layer has selected features; the cmbLay1
        ' handler enforces this.
        If chkSel.Checked = True Then
            pBoolean = True
        Else
            pBoolean = False
        End If

        Dim currentDS As String = " "
        ' overwriteOutput stays False because any existing target was already handled above; edit
        ' is passed as the string "true" and currentDS as a single space.
        overwriteOutput = False
        retStringOutput = String.Empty
        edit = "true"

        WMessages.WriteText("We turn off overwriting 132", strTitle, True)

        ' The argument named inputLineLayer carries the polygon layer from cmbLay, and
        ' featureLayer_Target carries the polyline layer from cmbLay1.
        bSuccess = WGTEGeneralFR.ET_PolygonGlobalSnap(inputLineLayer,
                                                     featureLayer_Target,
                                                     strResultPolygonsFC,
                                                     edit,
                                                     snapTolerance,
                                                     pPoint,
                                                     PLine,
                                                     pBoolean,
                                                     overwriteOutput,
                                                     currentDS,
                                                     pMap,
                                                     retStringOutput)

        frm = New wNotification
        frm.Text = strTitle
        If bSuccess Then
            frm.txtInfo.Text = ET_Support53 & ET_Support54
            WMessages.WriteText(ET_Support63, strTitle, True)
            WMessages.WriteText(ET_Support55, "", False)
        Else
            ' If retStringOutput is still empty, a generic message is shown; otherwise its text is
            ' used.
            If retStringOutput = String.Empty Then
                frm.txtInfo.Text = ET_Support2
            Else
                frm.txtInfo.Text = retStringOutput
            End If
            WMessages.WriteText(ET_Support57, strTitle, True)
            WMessages.WriteText(ET_Support55, "", False)
        End If

        ' With manual positioning, the dialog opens at the wizard's top-left corner. ShowDialog
        ' blocks until it is dismissed, and only then is it disposed and the wizard closed.
        frm.StartPosition = FormStartPosition.Manual
        frm.Left = Me.Left
        frm.Top = Me.Top
        frm.ShowDialog()
        frm.Dispose()

        Me.Close()

        'Free resources
        WTools.ReleaseObject(pMxDoc)
        ' The map and document obtained at the start are released after the form closes.
        WTools.ReleaseObject(pMap)
    End Sub

    ''' <summary>
    ''' The first input choice reveals the target and output controls. It then runs the cmbLay1
    ''' handler so the selection check and the unit label update at once.
    ''' </summary>
    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged

        labS1.Visible = True
        cmbLay1.Visible = True
        cmdResultShape.Visible = True
        txtResult.Visible = True
        labS2.Visible = True
        cmbLay1_SelectedIndexChanged(sender, e)
    End Sub

    Private Sub cmbLay1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLay1.SelectedIndexChanged
        'Selected feature layer
        Dim pFeatLayer As IFeatureLayer
        Dim pGeoDataset As IGeoDataset
        Dim pSpatRef As ISpatialReference
        Dim pFc As IFeatureClass
        Dim pFeatSelection As IFeatureSelection
        Dim pSelectionSet As ISelectionSet
        Dim strFeat As String
        ' The layer is looked up by the name in cmbLay, not cmbLay1, so the units and the
        ' selection state always describe the input polygon layer.
        pFeatLayer = WUtilities.FindFeatureLayer(cmbLay.Text)
        pFc = pFeatLayer.FeatureClass
        ' Assigning the feature class to an IGeoDataset variable queries that interface to reach
        ' its spatial reference.
        pGeoDataset = pFc
        'Obtain the spatial reference
        pSpatRef = pGeoDataset.SpatialReference
        strFeat = WTools.getSpatRefInfo(pSpatRef)

        ' chkSel is enabled only if the layer named in cmbLay has selected features. The check
        ' runs when either cmbLay or cmbLay1 changes.
        pFeatSelection = pFeatLayer
        pSelectionSet = pFeatSelection.SelectionSet

        'Test whether layer has or has no selected features
        chkSel.Enabled = (pSelectionSet.Count > 0)
        ' Unchecking when the box is disabled stops a leftover check from reaching Finish after
        ' the new layer has no selection.
        If Not chkSel.Enabled Then chkSel.Checked = False

        lblUnits.Text = strFeat
        UpdateFinish()
    End Sub
    Private Sub cmdResultShape_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdResultShape.Click
        ' A save location can be chosen only after an input layer is selected.
        If cmbLay.SelectedIndex < 0 Then
            MsgBox(ET_Support19, MsgBoxStyle.OkOnly, RaldeLia.WConstants.VelriVan)
            Exit Sub
        End If
        'Save dialog box

        If WVars.GetSaveLocation(ET_Support20, g_SaveData, Me) Then
            ' Cancelling the save dialog clears the path, and the UpdateFinish call below then
            ' disables Next.
            Me.txtResult.Text = g_SaveData.fullName
        Else
            Me.txtResult.Text = String.Empty
        End If

        UpdateFinish()
    End Sub
    Private Sub Control_KeyPress(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtTolerance.KeyPress
        Dim keyChar As Char
        Dim txtBox As TextBox = CType(eventSender, TextBox)
        keyChar = eventArgs.KeyChar
        ' ValidateKeyPress decides Handled; a True result discards the keystroke before it reaches
        ' the box.
        eventArgs.Handled = WTools.ValidateKeyPress(txtBox, keyChar, False)
    End Sub

    Private Sub txtTolerance_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtTolerance.TextChanged
        UpdateFinish_CheckResult()
    End Sub


    ''' <summary>
    ''' Next is enabled only when the input layer, the target layer and the result path are all set.
    ''' Any missing one disables Next and returns early.
    ''' </summary>
    Private Sub UpdateFinish()
        If cmbLay.SelectedIndex < 0 Then
            Wizard1.CurrentPage.NextEnabled = False
            Exit Sub
        End If

        If cmbLay1.SelectedIndex < 0 Then
            Wizard1.CurrentPage.NextEnabled = False
            Exit Sub
        End If

        If txtResult.Text = String.Empty Then
            Wizard1.CurrentPage.NextEnabled = False
            Exit Sub
        End If

        Wizard1.CurrentPage.NextEnabled = True
    End Sub


    Private Sub UpdateFinish_CheckResult()
        'If the tolerance is still empty or no number do not enable Finish button
        Dim snapTolerance As Double
        ' For example, "0.5" parses and lets Finish be enabled, while "" or "abc" fails and
        ' disables Finish on whichever page is current.
        If Not Double.TryParse(Me.txtTolerance.Text, snapTolerance) Then
            Wizard1.CurrentPage.FinishEnabled = False
            Exit Sub
        End If
        ' This restores the help text and the default colour, replacing the red message left by a
        ' failed delete.
        Wizard1.labDescription.Text = Wizard1.CurrentPage.HelpText
        Wizard1.labDescription.ForeColor = System.Drawing.SystemColors.ControlText

        Wizard1.CurrentPage.FinishEnabled = True
    End Sub

End Class
End Namespace
