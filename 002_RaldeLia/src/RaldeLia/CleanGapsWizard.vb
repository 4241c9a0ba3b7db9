' A one-page wizard lets the user pick a polygon layer from the map and an output feature class,
' then runs a gap-cleaning routine on them and reports the outcome. The constructor fills the
' layer combo box. The output-selection button fills cPath and the output text box. checkFinish
' enables Finish only when both a layer and an output are set. The Finish handler passes the layer
' name, cPath's full name, a prompt and the focus map to FR, shows and logs the result, then
' closes the wizard.
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Editor
Imports RaldeLia.VelriVan.TorvaRiaWizUtilities
Imports RaldeLia.VelriVan.TorvaRiaWizInline
Imports RaldeLia.VelriVan.TorvaRiaWizDisplayMXD

Namespace RaldeLia
Public Class CleanGapsWizard
    ''' <summary>
    ''' Finish reads fullName, classReplace, locationPath, baseName and locationCategory from this
    ''' object, so it must be set through cmdResultShape_Click before Finish runs.
    ''' </summary>
    Dim cPath As VelriVan.TorvaRiaWizInline.clsPathInfo
    Dim FR As etgw_100_92.WGTEGeneralFR

    Public Sub New()
        System.Windows.Forms.Application.DoEvents()
        InitializeComponent()
        Dim i As Integer
        Dim lays As New Collection
        lays = modLayers.GetLayerNames("Polygon")
        ' With no layer names or an empty collection the form closes before FR is created, so FR
        ' stays Nothing on that path.
        If lays Is Nothing Then
            MsgBox("There are no suitable layers in the map.", MsgBoxStyle.OkOnly, "ET:No layers!")
            Me.Close()
            Exit Sub
        End If
        If lays.Count = 0 Then
            Dim res As MsgBoxResult = MsgBox("There are no suitable layers in the map.", MsgBoxStyle.OkOnly, "ET:No layers!")
            Me.Close()
            Exit Sub
        End If
        ' Collection indices start at 1, so the loop runs from 1 to Count.
        For i = 1 To lays.Count
            cmbLay.Items.Add(lays(i))
        Next
        FR = New etgw_100_92.WGTEGeneralFRClass
        WizardPage1.HelpText = "Select the polygon feature class and the output, then click Finish."
    End Sub

    Private Sub CleanGapsWizard_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown  '"HELP"
        Select Case e.KeyCode
            Case Keys.F1
                modUtilities.ShowChmHelp(Me.Handle.ToInt32, gsTitle)
        End Select
    End Sub

    Private Sub CleanGapsWizard_HelpClick() Handles Wizard1.HelpClick
        modUtilities.ShowChmHelp(Me.Handle.ToInt32, gsTitle)
    End Sub
    Private Sub CleanGapsWizard_CancelClick() Handles Wizard1.CancelClick
        ' Only a Yes answer closes the wizard; No leaves every entry as it was.
        Dim result As MsgBoxResult = MsgBox("Are you sure you want to cancel the wizard?", MsgBoxStyle.OkOnly Or MsgBoxStyle.Question Or MsgBoxStyle.YesNo, "ET:Cancel wizard!")
        Select Case result
            Case MsgBoxResult.Yes
                Me.Close()
            Case MsgBoxResult.No
                Exit Sub
        End Select
    End Sub
    Private Sub CleanGapsWizard_OnMoveNext(ByVal NewPage As NorlaTro.WizardPage) Handles Wizard1.OnMoveNext
    End Sub
    Private Sub CleanGapsWizard_FinishClick() Handles Wizard1.FinishClick
        Dim pApp As IApplication
        pApp = My.ArcMap.Application
        Dim pMxDoc As IMxDocument = pApp.Document
        Dim pMap As IMap
        pMap = pMxDoc.FocusMap
        Dim curTitle As String = Me.Text
        Dim OnlyLayerName As String = Me.cmbLay.Text
        Dim FullLayerName As String = cPath.fullName 'for FR
        Dim curShape As String
        ' When the output is flagged to replace an existing class, that class must exist.
        ' Otherwise the message turns red, the output box is cleared and checkFinish disables
        ' Finish, so the user has to pick again.
        If cPath.classReplace = True Then
            If modShapefile.Exists(cPath.locationPath, cPath.baseName, cPath.locationCategory) = False Then
                Wizard1.labDescription.Text = "" & cPath.fullName & " file does not exist.  Please select another file name."
                Wizard1.labDescription.ForeColor = System.Drawing.Color.Red
                Me.txtResult.Text = ""
                checkFinish()
                Exit Sub
            End If
        End If
        Dim result As Boolean
        ' curShape starts empty and goes to the run. After a failed run, a non-empty value is
        ' shown as the message in place of "Failed."
        curShape = String.Empty
        Dim theMsg As String = "Do you want to continue?" & vbCrLf & "This may take a while."
        ETGWLog.WriteToLog(" Start", curTitle, True)
        ' A True result means the run succeeded; theMsg is passed in as the prompt text.
        result = FR.ET_CleanGapsRun(OnlyLayerName, FullLayerName, theMsg, pMap, curShape)
        Dim rh As New frmResultsWrapper
        rh.Text = curTitle
        If result = True Then
            rh.labMsg.Text = "Completed successfully."
            ETGWLog.WriteToLog(" Result", curTitle, True)
            ETGWLog.WriteToLog(" Result", "", False)
        Else
            If curShape = String.Empty Then
                rh.labMsg.Text = "Failed."
            Else
                rh.labMsg.Text = curShape
            End If
            ETGWLog.WriteToLog(" Result", curTitle, True)
            ETGWLog.WriteToLog(" Result", "", False)
        End If
        ' The results form opens at the wizard's top-left corner and is modal, so the wizard
        ' closes and its COM references are released only after the user dismisses it.
        rh.StartPosition = FormStartPosition.Manual
        rh.Left = Me.Left
        rh.Top = Me.Top
        Dim r As DialogResult = rh.ShowDialog()
        rh.Dispose()
        Me.Close()
        modAO.ReleaseComObject(pMxDoc)
        modAO.ReleaseComObject(pMap)
    End Sub
    'When the combo box's selection changes, enable to show the "Feature output name."
    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged
        ' The output label, box and button stay hidden until a layer is chosen.
        labS1.Visible = True
        txtResult.Visible = True             'Make the text box appear
        cmdResultShape.Visible = True
        checkFinish()                       'Set "Finish" enabled status
    End Sub
    Private Sub cmdResultShape_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdResultShape.Click       'The Selection Button of an output shape
        ' Without a selected layer the output dialog is not opened.
        If cmbLay.SelectedIndex < 0 Then
            Dim result As MsgBoxResult = MsgBox("Please specify the following obligatory conditions." & vbCrLf & _
                                                "✔   The layer", MsgBoxStyle.OkOnly, "ET:Specify the layer!")
            Exit Sub
        End If
        If modGXDialog.SelectPolygonFeatureClassET("Clean gaps cleaned shape  ", cPath, Me) = True Then
            txtResult.Text = cPath.fullName                           'Put the selected file name in the text box.
        Else
            txtResult.Text = String.Empty
        End If
        checkFinish()                                           'Set "Finish" enabled status
    End Sub
    ''' <summary>
    ''' Finish is enabled only when a layer is selected and the output box is non-empty. For
    ''' example, choosing a layer before an output leaves Finish disabled.
    ''' </summary>
    Private Sub checkFinish()
        If cmbLay.SelectedIndex < 0 Then
            Me.Wizard1.CurrentPage.FinishEnabled = False
            Exit Sub
        End If
        If txtResult.Text = String.Empty Then                       'Result Shape is Empty
            Me.Wizard1.CurrentPage.FinishEnabled = False
        Else
            Me.Wizard1.CurrentPage.FinishEnabled = True
        End If
    End Sub
End Class
End Namespace
