' Runs a connect-points operation on a point layer picked from the current map and writes the
' result to a chosen output dataset, with an optional cutoff distance. The constructor fills the
' layer list. Choosing a layer shows the output and cutoff controls and the layer's units. The
' output button fills SaveResults and the output text box. CheckFinishEnabled turns Finish on only
' once both a layer and an output are set. FinishClick hands the layer name, output name, map and
' cutoff to the worker, then shows a report and closes the wizard.
Imports RaldeLia.modETAddInDefault, RaldeLia.modETGlobal, RaldeLia.modETEditor, RaldeLia.modUtilities, RaldeLia.modVelriVan
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI

Namespace RaldeLia
Public Class ConnectPointsWizard
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Filled by GetOutputDataset in cmdResultShape_Click; FinishClick reads its full name, its
    ''' replace flag and its location fields from here.
    ''' </summary>
    Private SaveResults As RaldeLia.modETGlobal.typeETCreatedOutput
    ''' <summary>
    ''' Created only when the map has point layers, so FinishClick can rely on it.
    ''' </summary>
    Private objETWorker As etgw_100_92.WGTEGeneralFR
    Sub New()
        System.Windows.Forms.Application.DoEvents()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Check if point layers exist
        Dim TabLayers As New Collection
        ' A missing collection and an empty one are handled the same way: the message is shown and
        ' the form closes.
        TabLayers = modUtilities.GetLayersFromMap("PointFeatureLayer")
        If TabLayers Is Nothing Then
            Dim Answer As MsgBoxResult = MsgBox(modETGlobal.msgRes46, MsgBoxStyle.OkOnly, modETGlobal.msgCap46)
            Me.Close()
            Exit Sub
        End If
        If TabLayers.Count = 0 Then
            Dim Answer As MsgBoxResult = MsgBox(modETGlobal.msgRes46, MsgBoxStyle.OkOnly, modETGlobal.msgCap46)
            Me.Close()
        Else
            ' Collection is 1-based, so the loop runs from 1 to Count inclusive.
            For i As Integer = 1 To TabLayers.Count
                Me.cmbLay.Items.Add(TabLayers.Item(i))
            Next i

            'Init help message
            objETWorker = New etgw_100_92.WGTEGeneralFR
            Me.WizardPage1.HelpText = modETGlobal.msgRes608
        End If
    End Sub

    Private Sub ConnectPointsWizard_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode
            Case Keys.F1
                ' F1 opens the same help topic as the wizard's Help button.
                ShowHelpTopic(Me.Handle.ToInt32, "ConnectPoints")
        End Select
    End Sub

    Private Sub Wizard1_HelpClick() Handles Wizard1.HelpClick
        ShowHelpTopic(Me.Handle.ToInt32, "ConnectPoints")
    End Sub

    Private Sub Wizard1_CancelClick() Handles Wizard1.CancelClick
        Dim Answer As MsgBoxResult = MsgBox("Do you want to cancel the operation?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "Cancel")
        ' Any answer other than Yes leaves the wizard open with its current inputs.
        If Answer = MsgBoxResult.Yes Then
            Close()
        End If
    End Sub

    Private Sub Wizard1_OnMoveNext(ByVal CurrentPage As NorlaTro.WizardPage) Handles Wizard1.OnMoveNext
    End Sub

    Private Sub Wizard1_FinishClick() Handles Wizard1.FinishClick
        Dim bResult As Boolean
        Dim dCutOff As Double
        Dim sMessage As String
        Dim frmResult As frmReport
        Dim pApp As IApplication = CType(m_pApplication, IApplication)
        Dim pMap As IMap
        Dim pMxDoc As IMxDocument = CType(pApp.Document, IMxDocument)
        pMap = pMxDoc.FocusMap
        Dim sCaption As String = Me.Text
        Dim sLayerName As String = cmbLay.Text
        Dim sErrorMsg As String
        Dim sOutputName As String = SaveResults.fullName

        ' An existing dataset chosen for replacement is deleted before the run. If deletion fails,
        ' the output text is cleared, so CheckFinishEnabled turns Finish off until a new output is
        ' picked.
        If SaveResults.classReplace Then
            If Not DeleteOutputDataset(SaveResults.locationPath, SaveResults.baseName, SaveResults.locationCategory) Then
                Wizard1.labDescription.Text = "Cannot replace " & SaveResults.fullName & ". Please select another output."
                Wizard1.labDescription.ForeColor = System.Drawing.Color.Red
                txtResult.Text = ""
                CheckFinishEnabled()
                Exit Sub
            End If
        End If

        ' An empty or unparsable cutoff becomes 0; for example "abc" gives 0 and "12.5" gives
        ' 12.5.
        If txtCutOff.Text <> String.Empty Then
            If Not Double.TryParse(txtCutOff.Text, dCutOff) Then
                dCutOff = 0
            End If
        Else
            dCutOff = 0
        End If

        sErrorMsg = String.Empty
        sMessage = "Processing..."
        WriteToLog("Started: ", sCaption, True)
        ' The worker returns a success flag and may set sErrorMsg by reference. If it fails and
        ' leaves the message empty, a generic failure text is reported instead.
        bResult = objETWorker.ET_ConnectPointsRun(sLayerName, sOutputName, pMap, sErrorMsg, dCutOff)
        frmResult = New frmReport
        frmResult.Text = sCaption
        If bResult Then
            frmResult.txtReport.Text = "Done"
            WriteToLog("Completed: ", sCaption, True)
            WriteToLog("----------", "", False)
        Else
            If sErrorMsg = String.Empty Then
                frmResult.txtReport.Text = "The operation failed."
            Else
                frmResult.txtReport.Text = sErrorMsg
            End If
            WriteToLog("Failed: ", sCaption, True)
            WriteToLog("----------", "", False)
        End If
        ' The report opens at the wizard's top-left corner and is shown modally. It is disposed
        ' before the wizard closes.
        frmResult.StartPosition = FormStartPosition.Manual
        frmResult.Left = Me.Left
        frmResult.Top = Me.Top
        frmResult.ShowDialog()
        frmResult.Dispose()
        Close()
        ReleaseObject(pMxDoc)
        ReleaseObject(pMap)
    End Sub

    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged
        Dim pFClass As IFeatureClass
        Dim pFLayer As IFeatureLayer
        Dim pGeoDataset As IGeoDataset
        Dim pSpatialRef As ISpatialReference
        ' The units label follows the selected layer's spatial reference, so the cutoff is typed
        ' in those units.
        pFLayer = modUtilities.GetFeatureLayer(cmbLay.Text)
        pFClass = pFLayer.FeatureClass
        pGeoDataset = CType(pFClass, IGeoDataset)
        pSpatialRef = pGeoDataset.SpatialReference
        lblUnits.Text = GetSpatialRefUnits(pSpatialRef)
        ' The output and cutoff controls only become visible after a layer is chosen.
        labS1.Visible = True
        txtResult.Visible = True
        cmdResultShape.Visible = True
        labS2.Visible = True
        txtCutOff.Visible = True
        lblUnits.Visible = True
        CheckFinishEnabled()
    End Sub

    Private Sub cmdResultShape_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdResultShape.Click
        If cmbLay.SelectedIndex < 0 Then
            Dim Answer As MsgBoxResult = MsgBox("Please select a layer first.", MsgBoxStyle.OkOnly, "Information")
            Exit Sub
        End If
        ' Cancelling or failing the output choice clears the text, which disables Finish.
        If GetOutputDataset("Save results as", SaveResults, Me) Then
            txtResult.Text = SaveResults.fullName
        Else
            txtResult.Text = String.Empty
        End If
        CheckFinishEnabled()
    End Sub

    Private Sub txtCutOff_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtCutOff.KeyPress
        Dim KeyChar As Char
        Dim txtBox As TextBox = CType(sender, TextBox)
        KeyChar = e.KeyChar
        ' Setting Handled to True drops the typed key, so CheckNumericKey decides which characters
        ' reach the box.
        e.Handled = CheckNumericKey(txtBox, KeyChar, False)
    End Sub

    ''' <summary>
    ''' Called after each change to the layer or output. Both a selected layer and non-empty output
    ''' text are needed for Finish.
    ''' </summary>
    Private Sub CheckFinishEnabled()
        If cmbLay.SelectedIndex < 0 Then
            Wizard1.CurrentPage.FinishEnabled = False
            Exit Sub
        End If
        If txtResult.Text = String.Empty Then
            Wizard1.CurrentPage.FinishEnabled = False
            Exit Sub
        End If
        Wizard1.CurrentPage.FinishEnabled = True
    End Sub
End Class
End Namespace
