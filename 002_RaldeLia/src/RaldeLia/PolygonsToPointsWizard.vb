' Runs a polygon-to-point conversion on a layer picked from the current map and writes the result
' to a destination chosen by the user. The constructor fills the layer combo box, or shows a
' message and closes the form when no layer names come back. Choosing a layer and choosing a
' destination both call EnableNext, which gates the Next button. Leaving the second page calls
' ENDF to enable Finish. Finish uses the shared savedfile state to optionally delete the old
' output, runs the conversion, logs the outcome and shows it in a result dialog.
Imports System.Windows.Forms
Imports VelriVan.RefSysUtil
Imports VelriVan.BaseUtil
Imports VelriVan.LayerUtil
Imports VelriVan.ControlsUtil
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports VelriVan.DataUtil
Imports VelriVan.GeoprocessingUtil
Imports VelriVan.UIUtil


Namespace RaldeLia
Public Class PolygonsToPointsWizard

    ''' <summary>
    ''' Set only by the save dialog in cmdResultShape_Click; Finish reads its fullName, classReplace
    ''' and location fields. Next stays disabled until txtResult holds a path, which happens only
    ''' after the dialog succeeded.
    ''' </summary>
    Private savedfile As VelriVan.DataUtil.browseFromListColl
    Private Thesaurus As VelriVan.DataUtil.browseFromListColl
    ''' <summary>
    ''' Created in the constructor and used by Finish to run the conversion.
    ''' </summary>
    Private WGTEGeneralObj As etgw_100_92.WGTEGeneralFR

    Public Sub New()
        MyBase.new()
        System.Windows.Forms.Application.DoEvents()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        Dim c As Integer
        Dim col As New Collection
        ' A Nothing result and an empty collection are handled the same way: a message, Close, and
        ' an early exit, so the combo box is never filled.
        col = VelriVan.LayerUtil.MyGetLayerName(VelriVan.RefSysUtil.MyStringsIDs(7513))
        If col Is Nothing Then
            Dim fatto As MsgBoxResult = MsgBox(VelriVan.BaseUtil.MyMessagesStrings(109534), MsgBoxStyle.OkOnly, VelriVan.BaseUtil.MyMessagesStrings(109593))
            Me.Close()
            Exit Sub
        End If
        If col.Count = 0 Then
            MsgBox(VelriVan.BaseUtil.MyMessagesStrings(109534), MsgBoxStyle.OkOnly, VelriVan.BaseUtil.MyMessagesStrings(109593))
            Me.Close()
            Exit Sub
        End If

        ' A VB Collection is 1-based, so the loop runs from 1 to Count inclusive.
        For c = 1 To col.Count
            cmbLay.Items.Add(col(c))
        Next

        Me.WGTEGeneralObj = New etgw_100_92.WGTEGeneralFR
        ' Set the help text description for the tool.
        WizardPage1.HelpText = VelriVan.BaseUtil.MyHelpstrings(125005)
        ' Both pages show the same help text.
        WizardPage2.HelpText = WizardPage1.HelpText
    End Sub

    ''' <summary>
    ''' F1 opens the same help topic as the wizard's Help button.
    ''' </summary>
    Private Sub PolygonsToPointsWizard_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        'Specifies the pressed key
        Dim KeyCode As Short = eventArgs.KeyCode
        'Checks that F1 key is pressed
        If KeyCode = System.Windows.Forms.Keys.F1 Then
            'F1=help; open the help topic
            VelriVan.UIUtil.ShowHelp(Me.Handle.ToInt32, VelriVan.BaseUtil.MyHelpstrings(124970))
        End If
    End Sub

    Private Sub Wizard1_HelpClick() Handles Wizard1.HelpClick
        VelriVan.UIUtil.ShowHelp(Me.Handle.ToInt32, VelriVan.BaseUtil.MyHelpstrings(124970))
    End Sub

    Private Sub Wizard1_CancelClick() Handles Wizard1.CancelClick
        ' Only Yes closes the wizard; No returns the user to the current page unchanged.
        Dim response As MsgBoxResult = MsgBox(VelriVan.BaseUtil.MyMessagesStrings(109046), MsgBoxStyle.Question + MsgBoxStyle.YesNo, VelriVan.BaseUtil.MyMessagesStrings(109131))
        Select Case response
            Case MsgBoxResult.Yes
                Me.Close()
            Case MsgBoxResult.No

        End Select
    End Sub

    ''' <summary>
    ''' Only leaving page 2 is acted on, and there ENDF decides whether Finish is enabled.
    ''' </summary>
    Private Sub Wizard1_OnMoveNext(ByVal fromPage As NorlaTro.WizardPage) Handles Wizard1.OnMoveNext
        Select Case fromPage Is WizardPage2
            Case True
                Call ENDF()
        End Select
    End Sub


    Private Sub Wizard1_FinishClick() Handles Wizard1.FinishClick
        Dim joinfieldName As String

        Dim app As ESRI.ArcGIS.Framework.IApplication
        Dim pMxDoc As ESRI.ArcGIS.ArcMapUI.IMxDocument
        Dim pMap As ESRI.ArcGIS.Carto.IMap
        app = CType(VelriVan.DataUtil.m_application, ESRI.ArcGIS.Framework.IApplication)
        pMxDoc = CType(app.Document, ESRI.ArcGIS.ArcMapUI.IMxDocument)
        pMap = pMxDoc.FocusMap


        Dim val As Boolean
        Dim errStr As String
        Dim Test_LogFile As Object
        Dim TableName As String
        Dim sNameWizard As String
        sNameWizard = Me.Text
        TableName = cmbLay.Text
        Dim styleField As String
        Dim sdestShapeName As String
        sdestShapeName = savedfile.fullName

        'Check for Replace original layer 
        If savedfile.classReplace = True Then
            ' When replacement was requested, the existing class is deleted before the run. If
            ' deletion fails, the wizard shows the error in red, clears the result path and
            ' returns without converting.
            Dim res As Boolean = VelriVan.DataUtil.MyDeleteClass(savedfile.locationPath, savedfile.baseName, savedfile.locationCategory)
            If res = False Then
                Me.Wizard1.labDescription.Text = VelriVan.BaseUtil.MyMessagesStrings(110463) & savedfile.fullName & VelriVan.BaseUtil.MyMessagesStrings(110498)
                Me.Wizard1.labDescription.ForeColor = Color.Red
                Me.txtResult.Text = ""
                Exit Sub
            End If
        End If

        ' Maps the radio buttons to the style keyword: opVerices gives ALL, opLabels gives LABEL
        ' and opCenters gives CENTROID. When none of the three is checked, the style falls back to
        ' INSIDE.
        If opVerices.Checked = True Then
            styleField = "ALL"
        ElseIf opLabels.Checked = True Then
            styleField = "LABEL"
        ElseIf opCenters.Checked = True Then
            styleField = "CENTROID"
        Else
            styleField = "INSIDE"
        End If

        ' val first carries the duplicates checkbox into the run, then is overwritten with the
        ' run's success flag.
        val = chkDuplicates.Checked
        ' Starts empty. On failure, text left here by the run is shown instead of the generic
        ' message.
        joinfieldName = String.Empty
        errStr = VelriVan.RefSysUtil.MyStringsIDs(109163)
        Test_LogFile = VelriVan.RefSysUtil.MyStringsIDs(109206)
        ' A log entry is written with the wizard's name before the run. After the run, an outcome
        ' entry is written, then one more entry with an empty name and False.
        VelriVan.BaseUtil.MyCreateFileLogGeoWizards(Test_LogFile, sNameWizard, True)

        val = WGTEGeneralObj.ET_PolygonToPointRun(TableName, sdestShapeName, styleField, val, errStr, pMap, joinfieldName)
        Dim showresultform As New resulterrordlg
        showresultform.Text = sNameWizard
        If val = True Then
            showresultform.textresult.Text = VelriVan.RefSysUtil.MyStringsIDs(53674)
            Test_LogFile = VelriVan.RefSysUtil.MyStringsIDs(109219)
            VelriVan.BaseUtil.MyCreateFileLogGeoWizards(Test_LogFile, sNameWizard, True)
            'write result into log file
            Test_LogFile = VelriVan.RefSysUtil.MyStringsIDs(109238)
            VelriVan.BaseUtil.MyCreateFileLogGeoWizards(Test_LogFile, "", False)
        Else

            If joinfieldName = String.Empty Then
                showresultform.textresult.Text = (VelriVan.BaseUtil.MyMessagesStrings(109329))
            Else
                showresultform.textresult.Text = joinfieldName
            End If

            Test_LogFile = VelriVan.RefSysUtil.MyStringsIDs(109519)
            VelriVan.BaseUtil.MyCreateFileLogGeoWizards(Test_LogFile, sNameWizard, True)
            'write result into log file
            Test_LogFile = VelriVan.RefSysUtil.MyStringsIDs(109238)
            VelriVan.BaseUtil.MyCreateFileLogGeoWizards(Test_LogFile, "", False)
        End If
        ' The result dialog opens at the wizard's top-left corner. The wizard closes only after
        ' that dialog is dismissed.
        showresultform.StartPosition = FormStartPosition.Manual
        showresultform.Left = Me.Left
        showresultform.Top = Me.Top
        Dim asul As DialogResult = showresultform.ShowDialog
        showresultform.Dispose()
        Me.Close()
        ' The document and map references are released once the form is closed.
        ComObjects.Release(CType(pMxDoc, Object))
        ComObjects.Release(CType(pMap, Object))
    End Sub

    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged
        ' The output label, path box and browse button appear only after a layer is picked.
        labS1.Visible = True
        txtResult.Visible = True
        cmdResultShape.Visible = True

        Dim pFLayer As ESRI.ArcGIS.Carto.IFeatureLayer = getFeatureLayersFromTOCByString(cmbLay.Text)
        Dim pFClass As IFeatureClass = pFLayer.FeatureClass
        Dim pGeoDataset As IGeoDataset = CType(pFClass, IGeoDataset)
        Dim pSpatialRef As ISpatialReference2 = CType(pGeoDataset.SpatialReference, ISpatialReference2)
        EnableNext()

    End Sub

    Private Sub cmdResultShape_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdResultShape.Click
        Dim K As Integer = cmbLay.SelectedIndex
        ' Without a selected layer the user is warned and the save dialog is not opened.
        If K < 0 Then
            Dim risp1 As MsgBoxResult = MsgBox(VelriVan.BaseUtil.MyMessagesStrings(110688), MsgBoxStyle.OkOnly, VelriVan.BaseUtil.MyMessagesStrings(214))
            Exit Sub
        End If
        ' A cancelled or failed dialog clears the path, which makes EnableNext disable Next.
        If VelriVan.DataUtil.saveFileDialog(VelriVan.BaseUtil.MyMessagesStrings(110739), savedfile, Me) = True Then
            txtResult.Text = savedfile.fullName
        Else
            txtResult.Text = String.Empty
        End If
        Me.EnableNext()
    End Sub

    ''' <summary>
    ''' Next is enabled only when a layer is selected and the path is non-empty. For example,
    ''' SelectedIndex 2 with an empty txtResult leaves Next disabled.
    ''' </summary>
    Private Sub EnableNext()
        Dim K As String = String.Empty
        Dim indice As Integer = cmbLay.SelectedIndex
        If indice < 0 Then
            Wizard1.CurrentPage.NextEnabled = False
            Exit Sub
        End If
        If txtResult.Text = String.Empty Then
            Wizard1.CurrentPage.NextEnabled = False
            Exit Sub
        End If
        Wizard1.CurrentPage.NextEnabled = True
    End Sub

    ''' <summary>
    ''' Finish depends only on a layer being selected. The output path was already checked by
    ''' EnableNext before page 2 could be left.
    ''' </summary>
    Private Sub ENDF()
        Dim indice As Integer = cmbLay.SelectedIndex
        If indice < 0 Then
            Wizard1.CurrentPage.FinishEnabled = False
            Exit Sub
        End If
        Wizard1.CurrentPage.FinishEnabled = True
    End Sub

End Class
End Namespace
