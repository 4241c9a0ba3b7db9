' A Windows Forms wizard gathers two point layers from the focus map, an output dataset location
' and a distance tolerance, then runs a point-distance computation through a WGTEGeneralFR object
' and shows the outcome in a GP_Result dialog. The constructor fills both layer combo boxes and
' closes the form if either lookup finds no layers. Choosing the first layer reveals the
' output-path controls, and choosing the second derives a default tolerance from both layers'
' extents. ChkcmdResultShape and CheckFinishButton decide whether Next and Finish are enabled, and
' they run again after each relevant change. m_pcurrLocDs is handed to the save-dialog helper when
' the output is picked and is read again at Finish.
#Region "Imports"
Imports Microsoft.VisualBasic
Imports System
Imports System.Drawing
Imports System.Windows.Forms

Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.esriSystem
#End Region

Namespace RaldeLia
Public Class PointDistanceWizard
    ''' <summary>
    ''' Output dataset descriptor; Finish reads fullName, classReplace, locationPath, baseName and
    ''' locationCategory from it.
    ''' </summary>
    Private m_pcurrLocDs As ET_General.ArcGISCatalogDialog
    ''' <summary>
    ''' Runs the actual point-distance operation; created only after both layer lists were filled
    ''' successfully.
    ''' </summary>
    Private m_pStreamGeneratorImplementation As etgw_100_92.WGTEGeneralFR


    Public Sub New()
        MyBase.new()
        Application.DoEvents()
        Me.InitializeComponent()

        Dim pcol As New Collection
        ' The found layers are added to the first combo box; the Collection is 1-based, so the
        ' loop runs from 1 to Count.
        pcol = modETLayerLib.ET_FindLayersInMap(LocalizeString_Localized(15813))

        ' A Nothing result and an empty collection are treated alike: the same message is shown
        ' and the constructor stops before creating the run object or setting help text.
        If pcol Is Nothing Then
            Dim intAnswer As MsgBoxResult = MsgBox(RaldeLia.modETStringLib.LocalizeString_Localized(109534), MsgBoxStyle.OkOnly, LocalizeString_Localized(109593))
            Me.Close()
            Exit Sub
        ElseIf pcol.Count = 0 Then
            Dim intAnswer As MsgBoxResult = MsgBox(RaldeLia.modETStringLib.LocalizeString_Localized(109534), MsgBoxStyle.OkOnly, LocalizeString_Localized(109593))
            Me.Close()
            Exit Sub
        Else
            For i As Integer = 1 To pcol.Count
                cmbLay.Items.Add(pcol.Item(i))
            Next i
        End If

        ' The second combo box is filled the same way from a different layer search, with the same
        ' early exit.
        pcol = modETLayerLib.ET_FindLayersInMap(LocalizeString_Localized(49181))
        If pcol Is Nothing Then
            Dim intAnswer As MsgBoxResult = MsgBox(RaldeLia.modETStringLib.LocalizeString_Localized(109534), MsgBoxStyle.OkOnly, LocalizeString_Localized(109593))
            Me.Close()
            Exit Sub
        ElseIf pcol.Count = 0 Then
            Dim intAnswer As MsgBoxResult = MsgBox(RaldeLia.modETStringLib.LocalizeString_Localized(109534), MsgBoxStyle.OkOnly, LocalizeString_Localized(109593))
            Me.Close()
            Exit Sub
        Else
            For i As Integer = 1 To pcol.Count
                cmbLay1.Items.Add(pcol.Item(i))
            Next i
        End If

        m_pStreamGeneratorImplementation = New etgw_100_92.WGTEGeneralFR
        WizardPage1.HelpText = LocalizeString_Localized(175541)
        ' Both pages share one help text, which CheckFinishButton copies back into the description
        ' label.
        WizardPage2.HelpText = WizardPage1.HelpText

    End Sub

    '''-----------------------------------------------------------------------------
    ''' <summary>
    ''' Main-Eventhandler, receives Form_KeyDown-message and responds
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    ''' -----------------------------------------------------------------------------
    Private Sub Wizard1_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode
            Case Keys.F1
                ' The form's window handle is passed so the help window belongs to this wizard.
                Dim intHWND As Integer = Me.Handle.ToInt32
                WzHelp(intHWND, LocalizeString_Localized(175506))
        End Select
    End Sub

    ''' <summary>
    ''' Main-Eventhandler, receives HelpClick-message showing HTML-help file
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Wizard1_HelpClick() Handles Wizard1.HelpClick
        Dim intHWND As Integer = Me.Handle.ToInt32
        WzHelp(intHWND, LocalizeString_Localized(175506))
    End Sub

    ''' <summary>
    ''' Main-Eventhandler, receives Cancel-Event und close this wizard when OKClick
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Wizard1_CancelClick() Handles Wizard1.CancelClick
        Dim intAnswer As MsgBoxResult
        ' Only a Yes answer closes the wizard; No leaves every entry as it was.
        intAnswer = MsgBox(LocalizeString_Localized(109046), MsgBoxStyle.Question Or MsgBoxStyle.YesNo, LocalizeString_Localized(109131))
        Select Case intAnswer
            Case MsgBoxResult.Yes
                Me.Close()
        End Select
    End Sub

    ''' <summary>
    ''' Hilfsroutine checks if all data is available on the current wizardpage.
    ''' Actvates the finish button if so
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Wizard1_OnMoveNext(ByVal sender As NorlaTro.WizardPage) Handles Wizard1.OnMoveNext
        ' The Finish state is re-evaluated only when the event's page is WizardPage2.
        If Not sender Is Me.WizardPage2 Then Exit Sub
        CheckFinishButton()
    End Sub

    ''' <summary>
    ''' "Beendet"-Event des Wizards
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Wizard1_FinishClick() Handles Wizard1.FinishClick
        Dim pMxDoc As IMxDocument
        Dim pApp As IApplication = CType(ET_General.gApplication, IApplication)
        pMxDoc = CType(pApp.Document, IMxDocument)
        Dim pMap As IMap
        pMap = pMxDoc.FocusMap

        Dim strTitle As String = Me.Text
        Dim strPtLayer0, strPtLayer1 As String
        strPtLayer0 = cmbLay.Text
        strPtLayer1 = cmbLay1.Text
        Dim dblToleranz As Double = Convert.ToDouble(txtTolerance.Text)

        Dim strResultPath As String = m_pcurrLocDs.fullName
        ' When classReplace is True and the target already exists, the run is refused. The error
        ' is shown in red, the path box is cleared and the wizard stays open so another output can
        ' be chosen.
        If (m_pcurrLocDs.classReplace = True) Then
            If ET_General.doesTableExist(m_pcurrLocDs.locationPath, m_pcurrLocDs.baseName, m_pcurrLocDs.locationCategory) = True Then
                Me.Wizard1.labDescription.Text = LocalizeString_Localized(110463) & m_pcurrLocDs.fullName & LocalizeString_Localized(110498)
                Me.Wizard1.labDescription.ForeColor = Color.Red
                Me.txtResult.Text = ""
                Exit Sub
            End If
        End If

        Dim strResultMessage As String = String.Empty
        Dim strResultTitle As String = LocalizeString_Localized(109163)
        Dim bPtResult As Boolean

        ' A start message goes to the catalog before the run; afterwards a success or failure
        ' message and a closing message follow.
        GP_arcmap.ET_addMessageToCatalog(LocalizeString_Localized(109206), strTitle, True)
        ' strResultMessage is passed in empty and is shown instead of the generic failure text
        ' whenever the run fills it.
        bPtResult = m_pStreamGeneratorImplementation.ET_PointDistanceRun(strPtLayer0, strPtLayer1, strResultPath, strResultMessage, dblToleranz, pMap)

        Dim pForm As New GP_Result

        pForm.Text = strTitle
        If bPtResult = True Then
            pForm.lblResult.Text = LocalizeString_Localized(53674)
            GP_arcmap.ET_addMessageToCatalog(LocalizeString_Localized(109219) & strResultPath, strTitle, True)
            GP_arcmap.ET_addMessageToCatalog(LocalizeString_Localized(109238), "", False)
        Else
            If strResultMessage <> String.Empty Then
                pForm.lblResult.Text = strResultMessage
            Else
                pForm.lblResult.Text = LocalizeString_Localized(109329)
            End If
            GP_arcmap.ET_addMessageToCatalog(LocalizeString_Localized(109519), strTitle, True)
            GP_arcmap.ET_addMessageToCatalog(LocalizeString_Localized(109238), "", False)
        End If


        ' The modal result dialog opens at the wizard's top-left corner and is disposed once the
        ' user closes it.
        pForm.StartPosition = FormStartPosition.Manual
        pForm.Left = Me.Left
        pForm.Top = Me.Top
        pForm.ShowDialog()
        pForm.Dispose()

        ' The wizard closes after the result dialog whether the run succeeded or not, and only
        ' then are the map and document references released.
        Me.Close()

        releaseObject(pMxDoc)
        releaseObject(pMap)

    End Sub

    Private Sub cmdlayer0_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged
        ' Picking the first layer reveals the output-selection controls and re-checks whether Next
        ' may be enabled.
        cmdResultShape.Visible = True
        txtResult.Visible = True
        labS1.Visible = True
        ChkcmdResultShape()
    End Sub

    Private Sub cmdResultShape_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdResultShape.Click
        ' An output can only be chosen after a first layer is selected.
        If cmbLay.SelectedIndex < 0 Then
            Dim intAnswer As MsgBoxResult = MsgBox(LocalizeString_Localized(110688), MsgBoxStyle.OkOnly, LocalizeString_Localized(214))
            Exit Sub
        End If
        ' If the save dialog is cancelled, the path box is emptied, which disables Next in
        ' ChkcmdResultShape.
        If ET_General.ET_UI_SaveFileDialog(LocalizeString_Localized(110739), Me.m_pcurrLocDs, Me) = True Then
            txtResult.Text = Me.m_pcurrLocDs.fullName
        Else
            txtResult.Text = String.Empty
        End If
        ChkcmdResultShape()
    End Sub

    Private Sub ChkcmdResultShape()
        ' Next is enabled only when a first layer is selected and an output path is present.
        If cmbLay.SelectedIndex < 0 Then
            Wizard1.CurrentPage.NextEnabled = False
            Exit Sub
        End If
        If 0 = String.Compare(txtResult.Text, String.Empty) Then
            Wizard1.CurrentPage.NextEnabled = False
            Exit Sub
        Else
            Wizard1.CurrentPage.NextEnabled = True
        End If
    End Sub
    Private Sub cmdResultShapeLayer1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLay1.SelectedIndexChanged
        Dim pSpatialReference0 As ISpatialReference
        Dim pSpatialReference1 As ISpatialReference
        Dim pEnv0 As IEnvelope
        Dim pEnv1 As IEnvelope
        Dim pGeoDataset0 As IGeoDataset
        Dim pGeoDataset1 As IGeoDataset
        Dim pFeatureClass0 As IFeatureClass
        Dim l0 As IFeatureLayer
        Dim l1 As IFeatureLayer
        Dim dblXY As Double
        Dim strUnit As String

        Try
            ' Layers are looked up by the name shown in the combo box, so duplicate layer names
            ' resolve to whatever ET_getLayerByName returns.
            l0 = modETLayerLib.ET_getLayerByName(cmbLay.Text)
            pFeatureClass0 = l0.FeatureClass
            ' The first layer's feature class supplies the reference spatial reference and extent;
            ' for the second layer the layer object itself is cast to IGeoDataset.
            pGeoDataset0 = CType(pFeatureClass0, IGeoDataset)
            pSpatialReference0 = pGeoDataset0.SpatialReference
            pEnv0 = pGeoDataset0.Extent
            ' An empty extent on either layer closes the wizard and shows an information message.
            If pEnv0.IsEmpty Then
                Me.Close()

                MsgBox(LocalizeString_Localized(172661), MsgBoxStyle.Information, LocalizeString_Localized(214))
                Exit Sub
            End If

            l1 = modETLayerLib.ET_getLayerByName(cmbLay1.Text)
            pGeoDataset1 = CType(l1, IGeoDataset)
            pEnv1 = pGeoDataset1.Extent
            If pEnv1.IsEmpty Then
                Me.Close()
                Dim intAnswer As MsgBoxResult = MsgBox(LocalizeString_Localized(172732), MsgBoxStyle.Information, LocalizeString_Localized(214))
                Exit Sub
            End If

            pSpatialReference1 = pGeoDataset0.SpatialReference
            ' The second extent is projected into the first layer's spatial reference before the
            ' union, so the combined envelope and the tolerance are in the first layer's units.
            pEnv1.Project(pSpatialReference0)
            pEnv0.Union(pEnv1)

            ' The default tolerance is one fiftieth of the longer side of the combined extent; for
            ' example, width 10000 and height 4000 give 10000 / 50 = 200.
            If pEnv0.Width > pEnv0.Height Then
                dblXY = pEnv0.Width / 50
            Else
                dblXY = pEnv0.Height / 50
            End If

            strUnit = modETUtilities.getUnitsOfSpatialRef(pSpatialReference0)

            ' The number format string comes from the localized resources.
            txtTolerance.Text = dblXY.ToString(LocalizeString_Localized(52153))
            lblUnits.Text = strUnit

            txtTolerance.Visible = True
            labTolerance.Visible = True
            lblUnits.Visible = True

            Me.CheckFinishButton()

        Catch ex As Exception
            ' Any failure during the lookup or projection is shown as a message, and the tolerance
            ' controls stay hidden.
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, LocalizeString_Localized(214))
        Finally

        End Try
    End Sub
    Private Sub txtTolerance_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtTolerance.KeyPress
        Dim Tolerance As TextBox = CType(sender, TextBox)
        ' Setting Handled to True discards the typed character, so the helper's result decides
        ' which keys reach the box.
        e.Handled = modETUtilities.ET_UI_CheckKeypressForNumberValue(Tolerance, e.KeyChar, False)
    End Sub
    Private Sub txtTolerance_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTolerance.TextChanged
        ' Each edit re-checks Finish, so clearing the box disables it immediately.
        CheckFinishButton()
    End Sub

    Private Sub CheckFinishButton()
        ' Finish requires a selected second layer and a non-empty tolerance. Enabling it also
        ' restores the page help text and normal colour, which undoes the red error set in
        ' Wizard1_FinishClick.
        If cmbLay1.SelectedIndex < 0 Then
            Wizard1.CurrentPage.FinishEnabled = False
            Exit Sub
        Else
            If 0 = String.Compare(txtTolerance.Text, String.Empty) Then
                Wizard1.CurrentPage.FinishEnabled = False
                Exit Sub
            Else
                Me.Wizard1.labDescription.Text = Wizard1.CurrentPage.HelpText
                Me.Wizard1.labDescription.ForeColor = SystemColors.ControlText
                Wizard1.CurrentPage.FinishEnabled = True
            End If
        End If
    End Sub

    '''-----------------------------------------------------------------------------
    ''' <summary>
    ''' NYI
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub PointDistanceWizard_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
    End Sub

End Class
End Namespace
