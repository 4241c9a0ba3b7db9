' Runs a two-page wizard that turns the polylines of a chosen map layer into a point output. The
' constructor fills the layer list from the current map, or closes the form when the map has none.
' On page one the user picks a layer and an output name. Next is enabled only once both are set,
' and Finish on page two only once a layer is chosen. The finish handler maps the option controls
' to the arguments of myLORBEVAN.ET_PolylineToPointRun, logs the start and the outcome, and shows
' the result in a modal ResultForm.
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Framework
Namespace RaldeLia
Public Class PolylinesToPointsWizard
    ''' <summary>
    ''' Filled by DoSaveFeature in save_result_shapefileName; the finish handler reads its fullName,
    ''' classReplace and location fields.
    ''' </summary>
    Dim myOutShapefileName As RaldeLia.Module.Module.OutputName
    Dim myOtherShapefileName As RaldeLia.Module.Module.OutputName
    Dim myLORBEVAN As etgw_100_92.WGTEGeneralFR
    Sub New()
        ' Processes pending window messages before the form's controls are built.
        System.Windows.Forms.Application.DoEvents()
        ' Cet appel est requis par le concepteur.
        InitializeComponent()
        ' Exits before myLORBEVAN is created when the map holds no usable layer.
        Dim lstLayer As New Collection
        Dim strMess As String = CStr(RaldeLia.Module.Module.GetSystemMessage(7680))
        lstLayer = RaldeLia.Module.Module.CollectStandardFeatureLayerFromCurrentMap(strMess)
        If lstLayer Is Nothing Then
            Dim rep As MsgBoxResult
            rep = MsgBox(CStr(RaldeLia.Module.Module.GetSystemMessage(109534)), MsgBoxStyle.OkOnly, CStr(RaldeLia.Module.Module.GetSystemMessage(109593)))
            Me.Close()
            Exit Sub
        End If
        If lstLayer.Count = 0 Then
            MsgBox(CStr(RaldeLia.Module.Module.GetSystemMessage(109534)), MsgBoxStyle.OkOnly, CStr(RaldeLia.Module.Module.GetSystemMessage(109593)))
            Me.Close()
            Exit Sub
        End If
        ' The VB Collection is 1-based, so the loop runs from 1 to Count inclusive.
        For i As Integer = 1 To lstLayer.Count
            cmbLay.Items.Add(lstLayer.Item(i))
        Next i

        myLORBEVAN = New etgw_100_92.WGTEGeneralFRClass
        ' Page two reuses page one's help text.
        Me.WizardPage1.HelpText = CStr(RaldeLia.Module.Module.GetSystemMessage(126093))
        Me.WizardPage2.HelpText = Me.WizardPage1.HelpText
    End Sub

    Private Sub PolylinesToPoints_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode
            Case Keys.F1
                ' Opens the same help topic as the wizard's Help button.
                Call showHelp(Me.Handle.ToInt32, CStr(RaldeLia.Module.Module.GetSystemMessage(126053)))
        End Select
    End Sub

    Private Sub PolylinesToPoints_F1HelpRequested() Handles Wizard1.HelpClick
        Call showHelp(Me.Handle.ToInt32, CStr(RaldeLia.Module.Module.GetSystemMessage(126053)))
    End Sub
    Private Sub PolylinesToPoints_quit() Handles Wizard1.CancelClick
        Dim rep As MsgBoxResult
        ' The form closes only on Yes; No leaves the wizard open with its state intact.
        rep = MsgBox(CStr(RaldeLia.Module.Module.GetSystemMessage(109046)), MsgBoxStyle.YesNo Or MsgBoxStyle.Question, CStr(RaldeLia.Module.Module.GetSystemMessage(109131)))
        If rep = MsgBoxResult.Yes Then
            Me.Close()
        End If

    End Sub

    Private Sub PolylinesToPoints_OnMoveNext(ByVal NextPage As NorlaTro.WizardPage) Handles Wizard1.OnMoveNext
        ' Finish is re-evaluated only when moving onto page two.
        If NextPage Is Me.WizardPage2 Then
            setfinishbutton1()
        End If

    End Sub
    Private Sub PolylinesToPoints_finish() Handles Wizard1.FinishClick

        Dim bDel As Boolean
        Dim bUniqueByAngle As Boolean
        Dim bReturn As Boolean
        Dim sOnlyOne As String
        Dim sGeneAngles As String
        Dim strResult As String
        Dim pApp As IApplication = CType(RaldeLia.Module.Module.thisApplication, IApplication)
        Dim pDoc As IMxDocument = CType(pApp.Document, IMxDocument)
        Dim pMap As IMap
        pMap = pDoc.FocusMap
        Dim sFormName As String = Me.Text
        Dim InFCSName As String = cmbLay.Text
        Dim OutFCSName As String = myOutShapefileName.fullName
        Dim bGeneAngles As Boolean
        ' When an existing output is to be replaced, it must be empty. Otherwise a red message is
        ' shown, the output box is cleared, and the handler returns without running, so the wizard
        ' stays open.
        If myOutShapefileName.classReplace Then
            If Not RaldeLia.Module.Module.checkOutShapeISempty(myOutShapefileName.locationPath, myOutShapefileName.baseName, myOutShapefileName.locationCategory) Then
                Wizard1.labDescription.Text = CStr(RaldeLia.Module.Module.GetSystemMessage(110463)) & myOutShapefileName.fullName & CStr(RaldeLia.Module.Module.GetSystemMessage(110498))
                Wizard1.labDescription.ForeColor = Color.Red
                txtResult.Text = ""
                Exit Sub
            End If
        End If
        bDel = Me.chkDuplicates.Checked

        ' Maps the option buttons to the generation mode string: opVerices gives "START_END",
        ' opNodes gives "Nodes", opMiddle gives "ALL", and no selection also falls back to
        ' "START_END".
        If Me.opVerices.Checked Then
            sGeneAngles = "START_END"
        ElseIf Me.opNodes.Checked Then
            sGeneAngles = "Nodes"
        ElseIf Me.opMiddle.Checked Then
            sGeneAngles = "ALL"
        Else
            sGeneAngles = "START_END"
        End If

        bUniqueByAngle = Me.chkAngle.Checked
        ' With chkAngle checked, angles are generated and the uniqueness message depends on
        ' opStart. Unchecked, angles are off and a third message is passed.
        If bUniqueByAngle Then
            bGeneAngles = True
            If Me.opStart.Checked Then
                sOnlyOne = CStr(RaldeLia.Module.Module.GetSystemMessage(112857))
            Else
                sOnlyOne = CStr(RaldeLia.Module.Module.GetSystemMessage(112837))
            End If
        Else
            bGeneAngles = False
            sOnlyOne = CStr(RaldeLia.Module.Module.GetSystemMessage(126088))
        End If

        strResult = String.Empty
        Dim strOutOID As String = CStr(RaldeLia.Module.Module.GetSystemMessage(109163))
        Dim sCST As String
        sCST = CStr(RaldeLia.Module.Module.GetSystemMessage(109206))
        ' A start entry is logged before the run, and each branch below logs its own outcome plus
        ' a closing entry.
        Call RaldeLia.Module.Module.WriteRTlogFile(sCST, sFormName, True)
        ' strResult is passed in empty; on failure its content, if any, becomes the label text
        ' shown to the user.
        bReturn = myLORBEVAN.ET_PolylineToPointRun(InFCSName, OutFCSName, sGeneAngles, bGeneAngles, sOnlyOne, bDel, strOutOID, pMap, strResult)
        Dim ResultForm As New RaldeLia.ResultForm
        ResultForm.Text = sFormName
        If bReturn Then
            ResultForm.lblOutLayer.Text = CStr(RaldeLia.Module.Module.GetSystemMessage(53674))
            sCST = CStr(RaldeLia.Module.Module.GetSystemMessage(109219))
            Call RaldeLia.Module.Module.WriteRTlogFile(sCST, sFormName, True)
            sCST = CStr(RaldeLia.Module.Module.GetSystemMessage(109238))
            Call RaldeLia.Module.Module.WriteRTlogFile(sCST, "", False)
        Else

            ' An empty strResult after a failed run falls back to a generic message.
            If strResult = String.Empty Then
                ResultForm.lblOutLayer.Text = CStr(RaldeLia.Module.Module.GetSystemMessage(109329))
            Else
                ResultForm.lblOutLayer.Text = strResult
            End If
            sCST = CStr(RaldeLia.Module.Module.GetSystemMessage(109519))
            Call RaldeLia.Module.Module.WriteRTlogFile(sCST, sFormName, True)
            sCST = CStr(RaldeLia.Module.Module.GetSystemMessage(109238))
            Call RaldeLia.Module.Module.WriteRTlogFile(sCST, "", False)
        End If
        ' Opens the result form at the wizard's top-left corner. After it is dismissed, it is
        ' disposed, the wizard closes, and the document and map references are released.
        ResultForm.StartPosition = FormStartPosition.Manual
        ResultForm.Left = Me.Left
        ResultForm.Top = Me.Top
        Dim rep As System.Windows.Forms.DialogResult
        rep = ResultForm.ShowDialog()
        ResultForm.Dispose()
        Me.Close()
        RaldeLia.Module.Module.ReleaseCOMObject(pDoc)
        RaldeLia.Module.Module.ReleaseCOMObject(pMap)

    End Sub

    ''' <summary>
    ''' Reveals the output-name controls once a layer is chosen. It resolves the layer by its combo
    ''' text and reads its feature class and spatial reference, then refreshes Next.
    ''' </summary>
    Private Sub chooselayer(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged
        labS1.Visible = True
        txtResult.Visible = True
        cmdResultShape.Visible = True
        Dim pFDS As ESRI.ArcGIS.Geodatabase.IFeatureClass
        Dim pFL As ESRI.ArcGIS.Carto.IFeatureLayer
        Dim pDataset As ESRI.ArcGIS.Geodatabase.IGeoDataset
        Dim pSPRef As ESRI.ArcGIS.Geometry.ISpatialReference2

        pFL = RaldeLia.Module.Module.ProcessSelectLayerFromComboBox(Me.cmbLay.Text)
        pFDS = pFL.FeatureClass
        pDataset = CType(pFDS, ESRI.ArcGIS.Geodatabase.IGeoDataset)
        pSPRef = CType(pDataset.SpatialReference, ESRI.ArcGIS.Geometry.ISpatialReference2)

        setfinishbutton()
    End Sub

    Private Sub save_result_shapefileName(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdResultShape.Click
        ' An output name can only be chosen after a layer; otherwise a message is shown and
        ' nothing changes.
        If Me.cmbLay.SelectedIndex < 0 Then
            MsgBox(CStr(RaldeLia.Module.Module.GetSystemMessage(110688)), MsgBoxStyle.OkOnly, CStr(RaldeLia.Module.Module.GetSystemMessage(214)))
            Exit Sub
        End If
        ' A cancelled or failed save clears the output box, which in turn disables Next.
        If RaldeLia.Module.Module.DoSaveFeature(CStr(RaldeLia.Module.Module.GetSystemMessage(110739)), myOutShapefileName, Me) Then
            txtResult.Text = myOutShapefileName.fullName
        Else
            txtResult.Text = String.Empty
        End If
        setfinishbutton()

    End Sub
    Private Sub setfinishbutton()
        Dim strtxt As String
        strtxt = String.Empty
        ' In these single-line Ifs, both the assignment and Exit Sub run only when the condition
        ' holds. Next is therefore enabled only when a layer is selected and the output path is
        ' non-empty.
        If Me.cmbLay.SelectedIndex < 0 Then Me.Wizard1.CurrentPage.NextEnabled = False : Exit Sub
        If Me.txtResult.Text = String.Empty Then Me.Wizard1.CurrentPage.NextEnabled = False : Exit Sub
        Me.Wizard1.CurrentPage.NextEnabled = True

    End Sub
    Private Sub setfinishbutton1()
        ' Finish depends only on a layer being selected; the output name was already required to
        ' leave page one.
        If Me.cmbLay.SelectedIndex < 0 Then Me.Wizard1.CurrentPage.FinishEnabled = False : Exit Sub
        Me.Wizard1.CurrentPage.FinishEnabled = True
    End Sub

    Private Sub PolylinesToPoints_AngleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkAngle.CheckedChanged
        ' The angle options frame is shown only while chkAngle is checked, matching the finish
        ' handler, which reads opStart only in that case.
        If Me.chkAngle.Checked Then
            Me.fraAng.Visible = True
        Else
            Me.fraAng.Visible = False
        End If
    End Sub

End Class
End Namespace
