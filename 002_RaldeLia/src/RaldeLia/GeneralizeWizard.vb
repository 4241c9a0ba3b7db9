' Runs a two-page wizard that simplifies the features of a chosen line or polygon layer with a
' user-set tolerance and writes the result to a chosen dataset. The constructor fills the layer
' list and creates m_clsGen. Picking a layer shows its units, enables the selected-only option
' when features are selected, and reveals the output controls. Choosing an output fills
' m_resultShape. CheckNext enables Next and CheckFinish enables Finish. Finish calls ET_Generalize
' with the layer name, output name, tolerance and map, logs the outcome, shows a report and
' closes.
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Namespace RaldeLia
Public Class GeneralizeWizard
    ''' <summary>
    ''' Filled by cGetSaveShape when the user picks an output. cmdOK_Click reads its full name, its
    ''' replace flag and its location from here.
    ''' </summary>
    Private m_resultShape As ShapeInfo
    Private m_sourceShape As ShapeInfo
    ''' <summary>
    ''' Created in the constructor only after at least one layer is found. cmdOK_Click uses it to
    ''' run the generalization.
    ''' </summary>
    Private m_clsGen As etgw_100_92.WGTEGeneralFR

    Private Sub GeneralizeWizard_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        ' F1 opens the same help topic as the wizard's Help button.
        Select Case e.KeyCode
            Case Keys.F1

                ShowHelpTopic(Me.Handle.ToInt32(), "Generalize.htm")

        End Select

    End Sub
    Public Sub New()

        System.Windows.Forms.Application.DoEvents()
        InitializeComponent()

        'start with shapefile
        Dim Lays As New Collection
        Lays = cFeatureLayers("PolygonPolyline")
        ' A missing collection and an empty one both show the same message and close the form
        ' before m_clsGen is created.
        If Lays Is Nothing Then
            MsgBox("There are no line or polygon layers in the map.", MsgBoxStyle.OkOnly, "Generalize")
            Me.Close()
            Exit Sub
        End If
        If Lays.Count = 0 Then
            Dim intAnswer As MsgBoxResult
            intAnswer = MsgBox("There are no line or polygon layers in the map.", MsgBoxStyle.OkOnly, "Generalize")
            Me.Close()
            Exit Sub
        End If
        Dim s As Integer
        ' A VB Collection is indexed from 1, so the loop runs from 1 to Count.
        For s = 1 To Lays.Count
            cmbLay.Items.Add(Lays(s))
        Next s

        m_clsGen = New etgw_100_92.WGTEGeneralFR()


        WizardPage1.HelpText = "Generalizes polygon and line features."
        ' CheckFinish copies the current page's help text into labDescription. Both pages share the
        ' same text, so the message stays the same on either page.
        WizardPage2.HelpText = WizardPage1.HelpText

    End Sub

    Private Sub Wizard1_HelpClick() Handles Wizard1.HelpClick

        ShowHelpTopic(Me.Handle.ToInt32(), "Generalize.htm")

    End Sub

    Private Sub cmdCancel_Click() Handles Wizard1.CancelClick

        Dim Answer As MsgBoxResult

        Answer = MsgBox("Are you sure you want to exit the wizard?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Exit")

        If Answer = MsgBoxResult.Yes Then
            ' User chose Yes.

            Me.Close()
        End If

    End Sub

    ''' <summary>
    ''' Only arriving on page 2 runs CheckFinish, so a tolerance typed earlier is checked again
    ''' against the new page's Finish button.
    ''' </summary>
    Private Sub Wizard1_OnMoveNext(ByVal NewPage As NorlaTro.WizardPage) Handles Wizard1.OnMoveNext

        If NewPage Is WizardPage2 Then
            CheckFinish()

        End If
    End Sub

    Private Sub cmdOK_Click() Handles Wizard1.FinishClick

        Dim pApplication As IApplication
        pApplication = gApplication
        Dim pMxDoc As IMxDocument
        pMxDoc = pApplication.Document
        Dim pMap As ESRI.ArcGIS.Carto.IMap
        pMap = pMxDoc.FocusMap

        Dim strForm As String = Me.Text
        Dim lcmb As String = cmbLay.Text
        Dim msgOutput As String
        ' The output name goes to ET_Generalize as the target dataset.
        Dim ltxt As String = m_resultShape.fullName
        ' When the chosen output is marked for replacement, that dataset must already exist. If it
        ' does not, a red message is shown, the output box is cleared and nothing runs.
        If m_resultShape.classReplace Then
            'check if generalized exists
            If cDataSetExists(m_resultShape.locationPath, m_resultShape.baseName, m_resultShape.locationCategory) = False Then
                Wizard1.labDescription.Text = "The dataset " & m_resultShape.fullName & " does not exist."
                Wizard1.labDescription.ForeColor = Color.Red
                txtResult.Text = ""
                Exit Sub
            End If
        End If

        Dim dblTolerance As Double
        Dim Selected_Only As Boolean
        ' CheckFinish only enables Finish for text that parses to a value above zero, so this
        ' conversion sees a positive number.
        dblTolerance = CDbl(txtTolerance.Text)

        Selected_Only = chkSel.Checked
        msgOutput = String.Empty
        Dim ltime As String = "Time"
        Dim v As Boolean = True
        ' Each run logs an opening "Generalize" entry. It then logs either "Success" or "Error",
        ' followed by a separator line written with the flag set to False.
        writeLogFile("Generalize", strForm, v)
        Dim success As Boolean
        ' The layer is passed by its combo text, and the selected-only flag comes from chkSel. The
        ' Boolean result picks which report text is shown.
        success = m_clsGen.ET_Generalize(lcmb, ltxt, dblTolerance, ltime, Selected_Only, pMap)

        Dim dlg As New Form_Report
        dlg.Text = strForm
        If success = True Then
            dlg.txtSummary.Text = "The operation completed successfully."
            v = True
            writeLogFile("Success", strForm, v)
            v = False
            writeLogFile("--------------------", "", v)
        Else
            If msgOutput = String.Empty Then
                dlg.txtSummary.Text = "The operation failed."
            Else
                dlg.txtSummary.Text = msgOutput
            End If
            v = True
            writeLogFile("Error", strForm, v)
            v = False
            writeLogFile("--------------------", "", v)
        End If
        ' Manual start position puts the report at the wizard's top-left corner.
        dlg.StartPosition = FormStartPosition.Manual
        dlg.Left = Me.Left
        dlg.Top = Me.Top
        Dim result As Windows.Forms.DialogResult
        result = dlg.ShowDialog()
        dlg.Dispose()
        Me.Close()

        ' The document and map COM references are released only after the report closes and the
        ' wizard is closed.
        ReleaseComObj(pMxDoc)
        ReleaseComObj(pMap)

    End Sub

    ''' <summary>
    ''' Looks up the layer by its displayed name and reads its dataset's spatial reference to fill
    ''' the units label. It then checks the layer's current selection to decide whether the
    ''' selected-only option is available.
    ''' </summary>
    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged
        Dim pFeatLayer As ESRI.ArcGIS.Carto.IFeatureLayer
        pFeatLayer = cFeatureLayer(cmbLay.Text)
        Dim pFeatClass As ESRI.ArcGIS.Geodatabase.IFeatureClass
        pFeatClass = pFeatLayer.FeatureClass()
        Dim pGeoDataset As ESRI.ArcGIS.Geodatabase.IGeoDataset
        pGeoDataset = pFeatClass
        Dim pSR As ESRI.ArcGIS.Geometry.ISpatialReference2
        pSR = pGeoDataset.SpatialReference
        lblUnits.Text = getUsableUnits(pSR)
        'check for selection
        Dim pFeatSel As ESRI.ArcGIS.Carto.IFeatureSelection
        pFeatSel = pFeatLayer
        Dim pSelectionSet As ESRI.ArcGIS.Geodatabase.ISelectionSet
        pSelectionSet = pFeatSel.SelectionSet

        ' Disabling the box does not clear Checked, and cmdOK_Click reads Checked directly, so a
        ' disabled box is unchecked.
        chkSel.Enabled = pSelectionSet.Count > 0
        If Not chkSel.Enabled Then chkSel.Checked = False

        ' Output controls stay hidden until a layer is picked, so the output button cannot be used
        ' without an input.
        labS1.Visible = True

        txtResult.Visible = True
        cmdResultShape.Visible = True

        CheckNext()
    End Sub
    Private Sub cmdResultShape_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdResultShape.Click

        Dim Index As Integer = cmbLay.SelectedIndex
        If Index < 0 Then

            Dim intAnswer As MsgBoxResult
            intAnswer = MsgBox("Select an input layer first.", MsgBoxStyle.OkOnly, "Option")
            Exit Sub

        End If
        ' cGetSaveShape fills m_resultShape. A cancelled or failed save empties the output text,
        ' and CheckNext then keeps Next off.
        If cGetSaveShape("Save generalized shape as", m_resultShape, Me) Then
            txtResult.Text = m_resultShape.fullName
        Else
            txtResult.Text = String.Empty
        End If

        CheckNext()

    End Sub

    ''' <summary>
    ''' Next is enabled only when both a layer and an output name are present. For example, a picked
    ''' layer with an empty output box leaves Next off.
    ''' </summary>
    Private Sub CheckNext()
        'checks if there is input(layer or table) and output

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

    ''' <summary>
    ''' ValidateDecimalInput's result becomes Handled, so a True result discards the keystroke
    ''' before it reaches the box.
    ''' </summary>
    Private Sub txtTolerance_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtTolerance.KeyPress
        Dim txtBox As System.Windows.Forms.TextBox = CType(eventSender, System.Windows.Forms.TextBox)
        Dim KeyChar As Char = eventArgs.KeyChar
        eventArgs.Handled = ValidateDecimalInput(txtBox, KeyChar, False)

    End Sub

    ''' <summary>
    ''' Each edit of the tolerance rechecks whether Finish may be enabled.
    ''' </summary>
    Private Sub txtTolerance_TextChanged(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles txtTolerance.TextChanged

        CheckFinish()

    End Sub
    ''' <summary>
    ''' For example, "0.5" enables Finish and restores the page help text. "0", "-2" or "" leave
    ''' Finish off, and any red message from cmdOK_Click stays visible.
    ''' </summary>
    Private Sub CheckFinish()

        If txtTolerance.Text = String.Empty Then
            Wizard1.CurrentPage.FinishEnabled = False
            Exit Sub
        End If
        Dim dblTolerance As Double
        ' Zero, a negative value or text that does not parse keeps Finish off. Any other parsed
        ' value turns Finish on and replaces any red message with the page help.
        If Not Double.TryParse(txtTolerance.Text, dblTolerance) OrElse dblTolerance <= 0 Then
            Wizard1.CurrentPage.FinishEnabled = False
        Else
            Wizard1.labDescription.Text = Wizard1.CurrentPage.HelpText
            Wizard1.labDescription.ForeColor = System.Drawing.SystemColors.ControlText
            Wizard1.CurrentPage.FinishEnabled = True
        End If

    End Sub

End Class
End Namespace
