' A two-page wizard form in which the user picks a feature layer from the map and an output
' dataset, optionally turns on a tolerance and an attributes flag, and then runs
' etGeneralObj.ET_MeshRun. Page one gates Next through Step2, which needs a selected layer and a
' non-empty output path. Page two gates Finish through Step3, which needs a selected layer and a
' numeric tolerance text. Finish first deletes an output that is to be replaced, then runs the
' mesh call, records the status in the registry and shows a modal result form before closing the
' wizard.
Namespace RaldeLia
Public Class BuildThiessenWizard
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Filled by the output browse dialog; at Finish its classReplace flag decides whether the
    ''' existing dataset is deleted, and its fullName becomes the output path.
    ''' </summary>
    Dim OutputStruct As RaldeLia.Tools.DataSources.DatasetInfo
    Dim InputStruct As RaldeLia.Tools.DataSources.DatasetInfo
    Dim etGeneralObj As etgw_100_92.WGTEGeneralFR


#Region "[ Form Code ]"

    Public Sub New()

        MyBase.New()

        Application.DoEvents()
        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        Dim lc As Integer
        ' If the layer lookup returns Nothing or an empty collection, the form closes and returns
        ' before etGeneralObj and the help texts are set, so the combo box is only filled when at
        ' least one name exists.
        Dim lColAux As New Collection
        lColAux = RaldeLia.Tools.Layers.GetLayerNames(RaldeLia.Tools.Texts.GetText(49181))

        If lColAux Is Nothing Then
            Dim result As MsgBoxResult
            result = MsgBox(RaldeLia.Tools.Texts.GetText(109534), , RaldeLia.Tools.Texts.GetText(109593))
            Me.Close()
            Exit Sub
        Else
            If lColAux.Count = 0 Then
                Dim result As MsgBoxResult
                result = MsgBox(RaldeLia.Tools.Texts.GetText(109534), , RaldeLia.Tools.Texts.GetText(109593))
                Me.Close()
                Exit Sub
            Else
                ' Collection is 1-based, so the loop runs from 1 to Count; with three names it
                ' adds items 1, 2 and 3 in order.
                For lc = 1 To lColAux.Count
                    Me.cmbLay.Items.Add(lColAux.Item(lc))
                Next
            End If
        End If


        'set the general class
        etGeneralObj = New etgw_100_92.WGTEGeneralFRClass

        'help
        Me.WizardPage1.HelpText = RaldeLia.Tools.Texts.GetText(12241)
        Me.WizardPage2.HelpText = Me.WizardPage1.HelpText

    End Sub
#End Region

#Region "[ Form Events ]"
    Private Sub BuildThiessenWizard_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Select Case e.KeyCode
            Case System.Windows.Forms.Keys.F1
                Call RaldeLia.Tools.Help.ShowHelp(Me.Handle.ToInt32, RaldeLia.Tools.Texts.GetText(210042))
        End Select
    End Sub
    Private Sub Wizard_HelpClick() Handles Wizard1.HelpClick
        Call RaldeLia.Tools.Help.ShowHelp(Me.Handle.ToInt32, RaldeLia.Tools.Texts.GetText(210042))
    End Sub
    Private Sub Wizard_CancelClick() Handles Wizard1.CancelClick
        Dim result As MsgBoxResult
        result = MsgBox(RaldeLia.Tools.Texts.GetText(109046), MsgBoxStyle.Question Or MsgBoxStyle.YesNo, RaldeLia.Tools.Texts.GetText(109131))
        If result = MsgBoxResult.Yes Then Me.Close()
    End Sub
    ''' <summary>
    ''' When the wizard moves to the second page, Finish is re-evaluated so it reflects the current
    ''' layer and tolerance text.
    ''' </summary>
    Private Sub Wizard_OnMoveNext(ByVal newPage As NorlaTro.WizardPage) Handles Wizard1.OnMoveNext
        If newPage Is Me.WizardPage2 Then
            Call Step3()
        End If
    End Sub
    Private Sub Wizard_FinishClick() Handles Wizard1.FinishClick
        Dim bVal As Boolean, bVal1 As Boolean, ReturnBoolean As Boolean
        Dim dToler As Double
        Dim sError As String
        Dim lResultForm As RaldeLia.Tools.ResultForm
        Dim lApp As ESRI.ArcGIS.Framework.IApplication
        Dim lMxD As ESRI.ArcGIS.ArcMapUI.IMxDocument
        Dim lMap As ESRI.ArcGIS.Carto.IMap
        Dim lTitle As String, lInputName As String, lOutputName As String
        Dim lOutputFullName As String

        lApp = RaldeLia.Tools.DataSources.ArcApplication
        lMxD = lApp.Document
        lMap = lMxD.FocusMap

        lTitle = Me.Text
        lInputName = cmbLay.Text
        lOutputFullName = OutputStruct.fullName


        ' When replacing, a failed delete paints the description red, clears the output box and
        ' abandons the run before any registry write or mesh call.
        If OutputStruct.classReplace = True Then
            If RaldeLia.Tools.DataSources.DeleteDataset(OutputStruct.locationPath, OutputStruct.baseName, OutputStruct.locationCategory) = False Then
                Me.Wizard1.labDescription.Text = RaldeLia.Tools.Texts.GetText(110463) & OutputStruct.fullName & RaldeLia.Tools.Texts.GetText(110498)
                Me.Wizard1.labDescription.ForeColor = System.Drawing.Color.Red
                txtResult.Text = ""
                Exit Sub
            End If
        End If

        bVal = chkBuffer.Checked
        ' The tolerance text is converted only when the buffer option is on; otherwise 0.0 is
        ' passed, so a hidden tolerance value never reaches the run.
        If chkBuffer.Checked = True Then
            dToler = Convert.ToDouble(txtTolerance.Text)
        Else
            dToler = 0.0
        End If
        bVal1 = chkAttributes.Checked
        sError = String.Empty
        lOutputName = RaldeLia.Tools.Texts.GetText(109163)

        ' The title is written under one registry key before the run, and then under a success key
        ' or a failure key depending on the outcome.
        Call Tools.AppRegistry.SaveValue(RaldeLia.Tools.Texts.GetText(109206), lTitle, True)

        ReturnBoolean = etGeneralObj.ET_MeshRun(lInputName, lOutputFullName, RaldeLia.Tools.Texts.GetText(210083), _
                                                bVal, dToler, bVal1, lOutputName, lMap, sError)

        '================================ Go to Form =======================================================================
        lResultForm = New RaldeLia.Tools.ResultForm
        lResultForm.Text = lTitle

        If ReturnBoolean = True Then
            lResultForm.rtb.Text = RaldeLia.Tools.Texts.GetText(53674)
            Call Tools.AppRegistry.SaveValue(RaldeLia.Tools.Texts.GetText(109219), lTitle, True)  'status ok

            'temporary script to reset to false the initial value
            Call Tools.AppRegistry.SaveValue(RaldeLia.Tools.Texts.GetText(109238), "", False)

        Else
            ' A failed run with no message from the call falls back to a fixed text, so the result
            ' form never shows an empty box.
            If sError = String.Empty Then
                lResultForm.rtb.Text = RaldeLia.Tools.Texts.GetText(109329)
            Else
                lResultForm.rtb.Text = sError
            End If
            Call Tools.AppRegistry.SaveValue(RaldeLia.Tools.Texts.GetText(109519), lTitle, True) 'failure
            Call Tools.AppRegistry.SaveValue(RaldeLia.Tools.Texts.GetText(109238), "", False)
        End If


        ' Manual start position puts the result form at the wizard's top-left corner. It is shown
        ' modally and disposed, and only then does the wizard close.
        lResultForm.StartPosition = FormStartPosition.Manual
        lResultForm.Left = Me.Left
        lResultForm.Top = Me.Top

        Dim lDialogReturn As System.Windows.Forms.DialogResult
        lDialogReturn = lResultForm.ShowDialog()
        lResultForm.Dispose()
        Me.Close()

        ' The document and map interfaces are released after the form has closed, because they are
        ' no longer used past this point.
        RaldeLia.Tools.Utilities.ReleaseObject(lMxD)
        RaldeLia.Tools.Utilities.ReleaseObject(lMap)

        Exit Sub

    End Sub

#End Region
#Region "[ Step1 ]"

    ''' <summary>
    ''' Choosing a layer reveals the output controls and labels the tolerance units from the layer's
    ''' spatial reference. The feature class is cast to IGeoDataset to read that reference.
    ''' </summary>
    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged
        Me.labS1.Visible = True
        Me.txtResult.Visible = True
        Me.cmdResultShape.Visible = True
        Dim pFeatLayer As ESRI.ArcGIS.Carto.IFeatureLayer
        Dim pFeatClass As ESRI.ArcGIS.Geodatabase.IFeatureClass
        Dim pGeoDataset As ESRI.ArcGIS.Geodatabase.IGeoDataset
        Dim pFeatSref As ESRI.ArcGIS.Geometry.ISpatialReference2
        With cmbLay
            pFeatLayer = RaldeLia.Tools.Layers.GetFeatureLayer(.Text)
            pFeatClass = pFeatLayer.FeatureClass
            pGeoDataset = pFeatClass
            pFeatSref = pGeoDataset.SpatialReference
            Me.labUnits.Text = Tools.Utilities.GetUnitsName(pFeatSref)
        End With
        ' Next depends on both the layer and the output, so both handlers re-run this check.
        Step2()
    End Sub
    Private Sub cmdResultShape_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdResultShape.Click
        Dim mm As Integer
        mm = Me.cmbLay.SelectedIndex
        ' Browsing is refused until a layer is chosen (SelectedIndex is -1 when nothing is
        ' selected), so an output cannot be set without an input.
        If mm < 0 Then
            Dim result As MsgBoxResult
            result = MsgBox(RaldeLia.Tools.Texts.GetText(110688), , "ET GeoWizards")
            Exit Sub
        End If
        ' A cancelled or failed browse blanks the output box, which makes Step2 disable Next.
        If RaldeLia.Tools.DataSources.BrowseOutput(RaldeLia.Tools.Texts.GetText(110739), OutputStruct, Me) = True Then
            Me.txtResult.Text = OutputStruct.fullName
        Else
            Me.txtResult.Text = String.Empty
        End If
        Step2()
    End Sub
    ''' <summary>
    ''' Both conditions must hold for Next to be enabled; whichever check fails first disables it
    ''' and exits.
    ''' </summary>
    Private Sub Step2()
        Dim pt As String
        pt = String.Empty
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
    Private Sub txtTolerance_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtTolerance.KeyPress
        ' Setting Handled to the filter's result drops the keystroke when the filter returns True,
        ' so only accepted characters reach the tolerance box.
        e.Handled = RaldeLia.Tools.Utilities.FilterNumericKey(DirectCast(sender, System.Windows.Forms.TextBox), e.KeyChar, False)
    End Sub
#End Region
#Region "[ Step3 ]"
    'verifica se o vbuffer foi preenchido corretamente para aparecer o botao finish
    Private Sub Step3()
        ' Finish needs a layer and a number as tolerance text, even while the tolerance box is
        ' hidden.
        If Me.cmbLay.SelectedIndex < 0 Then
            Me.Wizard1.CurrentPage.FinishEnabled = False
            Exit Sub
        End If
        If Not IsNumeric(Me.txtTolerance.Text) Then
            Me.Wizard1.CurrentPage.FinishEnabled = False
            Exit Sub
        End If
        Me.Wizard1.CurrentPage.FinishEnabled = True
    End Sub
    Private Sub txtTolerance_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTolerance.TextChanged
        Step3()
    End Sub
    Private Sub txtBuffer_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        e.Handled = RaldeLia.Tools.Utilities.FilterNumericKey(DirectCast(sender, System.Windows.Forms.TextBox), e.KeyChar, False)
    End Sub

    Private Sub chkBuffer_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkBuffer.CheckedChanged
        ' Only unchecking re-runs Step3 here; checking shows the box, whose current text is
        ' already covered by the TextChanged handler.
        If chkBuffer.Checked = True Then
            Me.labBuffer.Visible = True
            Me.labUnits.Visible = True
            Me.txtTolerance.Visible = True
        Else
            Me.labBuffer.Visible = False
            Me.labUnits.Visible = False
            Me.txtTolerance.Visible = False
            Me.Step3()
        End If
    End Sub
#End Region
End Class
End Namespace
