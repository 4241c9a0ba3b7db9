' Runs a two-page wizard that cleans a point layer from the working data set into an output shape,
' with an optional second shape for overlaps. The constructor fills the layer list and closes the
' form if there are no layers. On page one, LoadInfoPage1 enables Next only when a layer is
' selected and an output name is set. On page two, LoadInfoPage2 enables Finish unless overlaps is
' checked without a name. FinishClick refuses outputs to be replaced that are still loaded in the
' map, calls ET_CleanPointRun, logs the outcome and shows it in frmReport before closing.
Imports etgw_100_92
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing
Imports RaldeLia.ETGlobal10
Imports RaldeLia.TorvaRiaWExtension10

Namespace RaldeLia
Public Class CleanPointWizard

    ''' <summary>
    ''' Target for the overlaps shape, filled by GetOutputShapeName when the overlap button is
    ''' clicked and read in FinishClick only when chkOverlaps is checked.
    ''' </summary>
    Private sLayS0 As ETClassMapping
    ''' <summary>
    ''' Target for the cleaned output, filled by GetOutputShapeName. txtResult becomes non-empty
    ''' only after that call succeeds, and Next needs that text, so FinishClick can read fullName.
    ''' </summary>
    Private sLayS1 As ETClassMapping
    Private GeneralFunctionsTools As WGTEGeneralFR

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        System.Windows.Forms.Application.DoEvents()
        Call InitializeComponent()

        'Add any initialization after the InitializeComponent() call


        Dim pFeatureLayerCol As New Collection
        Dim pFeatureLayerName As String
        Dim i As Integer
        pFeatureLayerName = TorvaRiaWAddInName & ETGWSepLev1 & TorvaRiaWorkDataSetNT
        ' The data set name joins the add-in name, a separator and the working data set name. A
        ' Nothing result and an empty collection both close the form with the same message.
        pFeatureLayerCol = ETStandAloneFunctions10.TorvaRiaWGetFeatLayerFromDsCol(pFeatureLayerName)
        If pFeatureLayerCol Is Nothing Then
            Me.Close()
            MsgBox("There are no point layers in the working data set.", _
                    MsgBoxStyle.OkOnly, "No point layers")
            Exit Sub
        End If
        If pFeatureLayerCol.Count = 0 Then
            Me.Close()
            MsgBox("There are no point layers in the working data set.", MsgBoxStyle.OkOnly, _
                   "No point layers")
            Exit Sub
        End If
        ' VB Collection indexes start at 1, so the loop runs from 1 to Count inclusive.
        For i = 1 To pFeatureLayerCol.Count
            cmbLay.Items.Add(pFeatureLayerCol(i))
        Next

        GeneralFunctionsTools = New WGTEGeneralFR()

        WizardPage1.HelpText = ""
        WizardPage2.HelpText = WizardPage1.HelpText
    End Sub
    Private Sub CleanPointWizard_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Select Case e.KeyCode
            Case Keys.F1
                Call ETAboutGeoWizard10(Me.Handle.ToInt32(), "help")
        End Select
    End Sub

    Private Sub Wizard1_HelpClick() Handles Wizard1.HelpClick

        Call ETAboutGeoWizard10(Me.Handle.ToInt32(), "help")

    End Sub

    Private Sub Wizard1_CancelClick() Handles Wizard1.CancelClick

        Dim bdel As MsgBoxResult
        bdel = MsgBox(ETPluginUserRsc10(16001), MsgBoxStyle.Question + MsgBoxStyle.YesNo, ETPluginUserRsc10(16002))
        Select Case bdel
            Case MsgBoxResult.No
                Exit Sub
        End Select
        Me.Close()

    End Sub

    ''' <summary>
    ''' Finish is recomputed only on entering page two, so that page starts with the current
    ''' overlaps choice applied.
    ''' </summary>
    Private Sub Wizard1_OnMoveNext(ByVal n As NorlaTro.WizardPage) Handles Wizard1.OnMoveNext
        If n Is WizardPage2 Then
            Call LoadInfoPage2()
        End If
    End Sub

    Private Sub Wizard1_FinishClick() Handles Wizard1.FinishClick

        Dim prjTitle As String
        Dim logfile As String

        Dim ExecResult As Boolean
        Dim bOverlaps As Boolean
        Dim sOverlapsLayer As String
        Dim sAppendMsg As String

        ' *****************************
        ' Get instance of ArcMap
        ' *****************************
        Dim application As IApplication
        application = CType(ETClass10.ArcMapApplication, IApplication)

        Dim mxdoc As IMxDocument = CType(application.Document, IMxDocument)
        Dim map As IMap
        map = mxdoc.FocusMap

        prjTitle = Me.Text
        Dim sLayerToClean As String = cmbLay.Text
        Dim sOutputShape As String = sLayS1.fullName
        ' When the mapping is set to replace an existing class that is already loaded in the map,
        ' the run stops. A red warning names the class and txtResult is cleared, so the user must
        ' pick another output.
        If sLayS1.classReplace = True Then
            If ETClass10.clLayAlreadyInMap(sLayS1.locationPath, sLayS1.baseName, sLayS1.locationCategory) = True Then
                Wizard1.labDescription.Text = ETPluginUserRsc10(16017) & sLayS1.fullName & ETPluginUserRsc10(16018)
                Wizard1.labDescription.ForeColor = System.Drawing.Color.Red
                txtResult.Text = ""
                Exit Sub
            End If
        End If

        ' The overlaps branch repeats the same in-map check for the overlaps target. When
        ' unchecked, an empty layer name is passed so the run has no overlaps output.
        If chkOverlaps.Checked = True Then bOverlaps = True Else bOverlaps = False

        If bOverlaps = True Then
            sOverlapsLayer = sLayS0.fullName
            If sLayS0.classReplace = True Then
                If ETClass10.clLayAlreadyInMap(sLayS0.locationPath, sLayS0.baseName, sLayS0.locationCategory) = True Then
                    Wizard1.labDescription.Text = ETPluginUserRsc10(16017) & sLayS0.fullName & ETPluginUserRsc10(16018)
                    Wizard1.labDescription.ForeColor = System.Drawing.Color.Red
                    txtResult.Text = ""
                    Exit Sub
                End If
            End If
        Else
            bOverlaps = False
            sOverlapsLayer = ""
        End If

        sAppendMsg = String.Empty

        logfile = ETLog10File
        ETUserLogApp10("Clean Point Wizard started", prjTitle, True)

        ' The logfile, the map and the collected options all go to the cleaning routine. If it
        ' fails, a non-empty sAppendMsg afterwards replaces the generic failure text in the
        ' report.
        ExecResult = GeneralFunctionsTools.ET_CleanPointRun(sLayerToClean, sOutputShape, bOverlaps, sOverlapsLayer, logfile, map, sAppendMsg)
        Dim frmReport As New frmReport
        frmReport.Text = prjTitle
        If ExecResult = True Then
            frmReport.Label1.Text = ETPluginUserRsc10(56002) ' Succesfull execution
            ETUserLogApp10(ETPluginUserRsc10(56005), prjTitle, True)
            ETUserLogApp10(ETPluginUserRsc10(54004), "", False)
        Else
            If sAppendMsg = String.Empty Then
                frmReport.Label1.Text = ETPluginUserRsc10(56003)
            Else
                frmReport.Label1.Text = sAppendMsg
            End If
            ETUserLogApp10(ETPluginUserRsc10(56006), prjTitle, True)
            ETUserLogApp10(ETPluginUserRsc10(54004), "", False)
        End If

        ' Manual start position places the report at the wizard's own top-left corner.
        frmReport.StartPosition = FormStartPosition.Manual
        frmReport.Left = Me.Left
        frmReport.Top = Me.Top
        Dim dResult As System.Windows.Forms.DialogResult
        dResult = frmReport.ShowDialog()
        frmReport.Dispose()
        Me.Close()

        'Release
        ETReleaseObject(mxdoc)
        ETReleaseObject(map)


    End Sub
    ''' <summary>
    ''' Choosing a layer reveals the output controls and rechecks whether Next may be enabled.
    ''' </summary>
    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged
        cmdResultShape.Visible = True
        txtResult.Visible = True
        labS1.Visible = True
        Call LoadInfoPage1()
    End Sub

    Private Sub cmdResultShape_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdResultShape.Click

        'Fomulario para pedir el nombre y la carperta del feature q se va a crear
        If cmbLay.SelectedIndex < 0 Then
            MsgBox(ETPluginUserRsc10(56-1), MsgBoxStyle.OkOnly, ExtName)
            Exit Sub
        End If
        ' A cancelled or failed name dialog empties txtResult, which makes LoadInfoPage1 disable
        ' Next.
        If GetOutputShapeName("Output Shape", sLayS1, Me) = True Then
            txtResult.Text = sLayS1.fullName
        Else
            txtResult.Text = String.Empty
        End If
        Call LoadInfoPage1()
    End Sub

    ''' <summary>
    ''' The checks run in order, layer first and then output name, and Next is enabled only if both
    ''' pass.
    ''' </summary>
    Private Sub LoadInfoPage1()
        If cmbLay.SelectedIndex < 0 Then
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
    ''' Toggling overlaps shows or hides the overlap controls and rechecks Finish, since checking
    ''' the box without a name must disable it.
    ''' </summary>
    Private Sub chkOverlaps_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkOverlaps.CheckedChanged
        If chkOverlaps.Checked = True Then
            txtOverlaps.Visible = True
            cmdOverlapShape.Visible = True
            labOverlaps.Visible = True

        Else
            txtOverlaps.Visible = False
            cmdOverlapShape.Visible = False
            labOverlaps.Visible = False
        End If
        LoadInfoPage2()
    End Sub
    Private Sub cmdOverlapShape_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOverlapShape.Click

        If GetOutputShapeName("Overlap Shape", sLayS0, Me) = True Then
            txtOverlaps.Text = sLayS0.fullName
        End If

        ' Matching overlap and output names only trigger a warning and do not stop LoadInfoPage2
        ' from enabling Finish.
        If txtOverlaps.Text = txtResult.Text Then
            Wizard1.labDescription.Text = ETPluginUserRsc10(56022)
            Wizard1.labDescription.ForeColor = System.Drawing.Color.Red
        End If
        LoadInfoPage2()
    End Sub

    ''' <summary>
    ''' Finish is blocked only when overlaps is checked and no overlap name has been chosen; in
    ''' every other case it is enabled.
    ''' </summary>
    Private Sub LoadInfoPage2()
        If chkOverlaps.Checked = True Then
            If txtOverlaps.Text = String.Empty Then
                Wizard1.CurrentPage.FinishEnabled = False
                Exit Sub

            End If

        End If
        Wizard1.CurrentPage.FinishEnabled = True
    End Sub


End Class
End Namespace
