' Runs a two-page wizard that exports a chosen feature layer of the focused map through an
' external ungenerate routine. The constructor fills the layer combo and creates the worker
' object. Choosing a layer or an output name re-runs the first-page check that gates Next, and
' moving to the second page runs the check that gates Finish. Finish reads the form's options,
' logs a start entry, calls the worker with the layer name, output name, flags, separator and map,
' then shows the outcome in a report dialog, logs the result and closes the form.
Imports System.Runtime.InteropServices
Imports System.Resources
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.DataSourcesGDB
Namespace RaldeLia
Public Class UngenerateWizard
    Private VelriVan_General As esriTools.esriToolsFR
    Private VelriVan_ESRI As esriTools.esriToolsFR

    ''' <summary>
    ''' Set only after the combo is filled, so the Finish handler relies on the constructor having
    ''' run to its end.
    ''' </summary>
    Private TorvaRiaWizard As etgw_100_92.WGTEGeneralFR

    Public Sub New()
        MyBase.New()
        Application.DoEvents()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' The names come back in a 1-based Collection, which is why the fill loop below runs from
        ' 1 to Count.
        Dim LayersNames As Collection = GetAllFeatLayersCollection(esriTools.esriTranslatorStrFR(49181))

        ' A missing or empty layer collection shows the same message and leaves before the combo
        ' is filled and before TorvaRiaWizard is created.
        If LayersNames Is Nothing Then
            Dim RTAnswer As MsgBoxResult = MsgBox(esriTools.esriTranslatorStrFR(109534), MsgBoxStyle.OkOnly, esriTools.esriTranslatorStrFR(109593))
            Me.Close()
            Exit Sub
        End If
        If LayersNames.Count = 0 Then
            Dim RTAnswer As MsgBoxResult = MsgBox(esriTools.esriTranslatorStrFR(109534), MsgBoxStyle.OkOnly, esriTools.esriTranslatorStrFR(109593))
            Me.Close()
            Exit Sub
        End If

        'FILL INPUT LAYER'S COMBO
        Dim i As Integer
        ' With three names, the collection items 1 to 3 become combo indexes 0 to 2 in the same
        ' order.
        For i = 1 To LayersNames.Count
            cmbLay.Items.Add(LayersNames.Item(i))
        Next i

        TorvaRiaWizard = New etgw_100_92.WGTEGeneralFRClass

        ' Both pages share one help text.
        WizardPage1.HelpText = esriTools.esriTranslatorStrFR(155142)
        WizardPage2.HelpText = WizardPage1.HelpText

    End Sub

    ''' <summary>
    ''' F1 and the wizard's Help button open the same help topic against this form's window handle.
    ''' </summary>
    Private Sub UngenerateWizard_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode
            Case Keys.F1
                esriTools.ETHtmlHelp.Showhelp(Me.Handle.ToInt32, esriTools.esriTranslatorStrFR(155066))
        End Select
    End Sub

    Private Sub Wizard1_HelpClick() Handles Wizard1.HelpClick
        esriTools.ETHtmlHelp.Showhelp(Me.Handle.ToInt32, esriTools.esriTranslatorStrFR(155066))
    End Sub

    ''' <summary>
    ''' The form closes only on a Yes answer; No leaves every choice on the wizard as it was.
    ''' </summary>
    Private Sub Wizard1_CancelClick() Handles Wizard1.CancelClick
        Dim RTAnswer As MsgBoxResult = MsgBox(esriTools.esriTranslatorStrFR(109046), MsgBoxStyle.Question + MsgBoxStyle.YesNo, esriTools.esriTranslatorStrFR(109131))
        If RTAnswer = MsgBoxResult.Yes Then 'UNLOAD HIMSELF
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Only the move to the second page is checked; the output name was already required on the
    ''' first page before Next could be enabled.
    ''' </summary>
    Private Sub Wizard1_OnMoveNext(ByVal NextPage As NorlaTro.WizardPage) Handles Wizard1.OnMoveNext
        If NextPage Is WizardPage2 Then
            InsideValidationFinishPage()
        End If
    End Sub

    Private Sub Wizard1_FinishClick() Handles Wizard1.FinishClick
        'DEFINE MAIN VARIABLES
        Dim blnRes As Boolean
        Dim pApp As IApplication
        Dim pMxDoc As IMxDocument
        Dim pMap As IMap

        Dim EnvelopeFlag As Boolean
        Dim AttFlag As Boolean
        Dim IsData As Boolean

        Dim inLayerName As String
        Dim outName As String

        Dim DefaultNameSpace As String
        Dim Sep As String
        ' The application is read when Finish is clicked, so the map passed to the worker is
        ' whichever map has focus at that moment.
        pApp = TheApplication
        pMxDoc = pApp.Document
        pMap = pMxDoc.FocusMap

        Dim ReminderCaption As String = Me.Text 'TOOL NAME

        'DO IT
        inLayerName = cmbLay.Text
        ' The output name is taken as the text box holds it, with no further check here.
        outName = txtResult.Text

        AttFlag = Me.chkAtt.Checked
        EnvelopeFlag = Me.chkEnvelope.Checked
        If Me.opComma.Checked = True Then
            Sep = vbTab
        ElseIf Me.opSpace.Checked = True Then
            Sep = ","
        Else
            Sep = " "
        End If
        ' IsData follows opData alone; any other option gives False.
        If Me.opData.Checked = True Then
            IsData = True
        Else
            IsData = False
        End If

        Dim outPath As String 'Return path
        outPath = String.Empty

        DefaultNameSpace = esriTools.esriTranslatorStrFR(109163)

        Dim ReminderID As String = esriTools.esriTranslatorStrFR(109206)
        ' The start entry is written before the worker runs, so a failed run still leaves its
        ' start in the log.
        ETGWLog.WriteToLog(ReminderID, ReminderCaption, True)

        ' The worker's Boolean result alone decides which report text and which log entries
        ' follow.
        blnRes = TorvaRiaWizard.ET_Ungenerate(inLayerName, outName, EnvelopeFlag, AttFlag, IsData, DefaultNameSpace, Sep, pMap)

        'SHOW RESULTS
        Dim RTAnswer As DialogResult
        Dim formRep As ReportDialog
        formRep = New ReportDialog
        formRep.Text = ReminderCaption

        If blnRes = True Then
            formRep.RichTextBox1.Text = esriTools.esriTranslatorStrFR(53674)
            ReminderID = esriTools.esriTranslatorStrFR(109219)
            ETGWLog.WriteToLog(ReminderID, ReminderCaption, True)
            ReminderID = esriTools.esriTranslatorStrFR(109238)
            Dim ResultDef As String = ""
            ETGWLog.WriteToLog(ReminderID, ResultDef, False)
        Else
            If outPath = String.Empty Then
                formRep.RichTextBox1.Text = esriTools.esriTranslatorStrFR(109329)
            Else
                formRep.RichTextBox1.Text = outPath
            End If
            ReminderID = esriTools.esriTranslatorStrFR(109519)
            ETGWLog.WriteToLog(ReminderID, ReminderCaption, True)
            ReminderID = esriTools.esriTranslatorStrFR(109238)
            Dim ResultDef As String = ""
            ETGWLog.WriteToLog(ReminderID, ResultDef, False)
        End If
        ' Manual start position lets Left and Top place the report exactly over the wizard.
        formRep.StartPosition = FormStartPosition.Manual
        formRep.Left = Me.Left
        formRep.Top = Me.Top
        ' ShowDialog blocks until the report is closed; only then is it disposed and the wizard
        ' closed.
        RTAnswer = formRep.ShowDialog() 'SHOW REPORT FORM
        formRep.Dispose()
        'UNLOAD
        Me.Close()
        ReleaseObject(pMxDoc)
        ReleaseObject(pMap)
        'FIN
    End Sub

    ''' <summary>
    ''' The output label, text box and button become visible only once a layer has been picked.
    ''' </summary>
    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As Object, _
    ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged
        'SHOWS IDFIELDS LABELS AND COMBOS
        labS1.Visible = True
        txtResult.Visible = True
        cmdResultShape.Visible = True

        'GET SHAPEFIELD NAME
        Dim pFClass As IFeatureClass
        Dim pFLayer As IFeatureLayer
        Dim pGeoDataset As IGeoDataset
        Dim pSpatRef As ISpatialReference2

        ' The combo text must name a layer GetFeatLayer can find, since its FeatureClass is read
        ' straight away.
        pFLayer = GetFeatLayer(cmbLay.Text)
        pFClass = pFLayer.FeatureClass
        pGeoDataset = pFClass
        pSpatRef = pGeoDataset.SpatialReference

        InsideValidationEnterPage()
    End Sub

    Private Sub cmdResultShape_Click(ByVal sender As Object, _
    ByVal e As System.EventArgs) Handles cmdResultShape.Click
        Dim Index As Integer
        Index = Me.cmbLay.SelectedIndex
        ' Without a selected layer the save-as dialog is not offered and the message is shown
        ' instead.
        If Index < 0 Then
            Dim useless As MsgBoxResult
            useless = MsgBox(esriTools.esriTranslatorStrFR(110688), MsgBoxStyle.OkOnly, esriTools.esriTranslatorStrFR(214))
            Exit Sub
        End If
        Me.txtResult.Text = GetFileNameToSaveAs(esriTools.esriTranslatorStrFR(155109), Me)
        InsideValidationEnterPage()
    End Sub

    ''' <summary>
    ''' Next is enabled only when a layer is selected and the output text is non-empty; either one
    ''' missing disables it and leaves early.
    ''' </summary>
    Private Sub InsideValidationEnterPage()
        Dim strline As String
        strline = String.Empty
        Dim Index As Integer
        Index = Me.cmbLay.SelectedIndex
        If Index < 0 Then
            Me.Wizard1.CurrentPage.NextEnabled = False
            Exit Sub
        End If
        If Me.txtResult.Text = String.Empty Then
            Me.Wizard1.CurrentPage.NextEnabled = False
            Exit Sub
        End If
        Me.Wizard1.CurrentPage.NextEnabled = True
    End Sub

    ''' <summary>
    ''' Finish depends on the layer selection alone.
    ''' </summary>
    Private Sub InsideValidationFinishPage()
        Dim Index As Integer
        Index = Me.cmbLay.SelectedIndex
        If Index < 0 Then
            Me.Wizard1.CurrentPage.FinishEnabled = False
            Exit Sub
        End If
        Me.Wizard1.CurrentPage.FinishEnabled = True
    End Sub

End Class
End Namespace
