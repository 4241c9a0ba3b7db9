' Runs a wizard that collects a polygon layer, an output location, a fuzzy tolerance and,
' optionally, a second output for overlaps, and then passes them all to pGP.ET_CleanPolygonRun.
' Choosing a layer computes that layer's default XY tolerance and unit name. The save buttons fill
' etShpClean and etShpOverlaps, which Finish later reads. The Next and Finish buttons live on
' Wizard1.CurrentPage and are set by SetEnableState, FuzzyChange and OverlapShpChange, so
' whichever of these runs last decides them. Finish checks that outputs may be replaced, logs the
' run, executes it, shows the outcome in an ETErrorHandler dialog and closes the wizard.
Imports System.ComponentModel
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.esriSystem
Imports etgw_100_92
Imports ESRI.ArcGIS.Geodatabase
Imports System.Configuration.Install


Namespace RaldeLia
Public Class CleanPolygonWizard
    Dim fuzzy As String
    ''' <summary>
    ''' Holds the default tolerance computed when a layer is chosen; Finish reads the tolerance from
    ''' txtFuzzy instead, so user edits take effect.
    ''' </summary>
    Dim fuzzyTol As Double
    ''' <summary>
    ''' Filled by GetSaveLocation in cmdResultShape_Click; Finish reads fullName, classReplace and
    ''' the location fields from it.
    ''' </summary>
    Dim etShpClean As ETGlobals.ETShapeOut
    Dim etShpOverlaps As ETGlobals.ETShapeOut
    ''' <summary>
    ''' Created at the end of the constructor and used only by Finish to run the clean operation.
    ''' </summary>
    Dim pGP As etgw_100_92.WGTEGeneralFR

    Public Sub New()
        MyBase.New()
        System.Windows.Forms.Application.DoEvents()
        InitializeComponent()

        'Η παρακατω λειτουργια γεμιζει τα comboboxes με τα layers του mxd
        Dim strMXDlaysCol As New Collection
        Dim strMXDlays As String
        strMXDlays = "Polygon"
        strMXDlaysCol = LayerFunctions.SplitToCollection(strMXDlays)
        ' A Nothing collection and an empty one are treated the same: a message, then Close, and
        ' an Exit that skips creating pGP and setting the help texts.
        If strMXDlaysCol Is Nothing Then
            MsgBox("There are no available layers.", vbOKOnly, Title:="ET GeoWizards")
            Me.Close()
            Exit Sub
        Else
            If strMXDlaysCol.Count = 0 Then
                MsgBox("There are no available layers.", vbOKOnly, Title:="ET GeoWizards")
                Me.Close()
                Exit Sub
            Else
                Dim i As Integer
                ' Visual Basic Collection indexes start at 1, so the loop runs from 1 to Count
                ' inclusive.
                For i = 1 To strMXDlaysCol.Count
                    cmbLay.Items.Add(strMXDlaysCol.Item(i))
                Next
            End If
        End If

        pGP = New WGTEGeneralFRClass

        'Ορισμος Help Description
        WizardPage1.HelpText = ETMessages.GetMsg(188155)
        ' Pages 1 and 3 show the same help message, 188155; page 2 shows 188262.
        WizardPage2.HelpText = ETMessages.GetMsg(188262)
        WizardPage3.HelpText = ETMessages.GetMsg(188155)
    End Sub

    Private Sub CleanPolygonWizard_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode
            Case Windows.Forms.Keys.F1
                ' F1 and the wizard's Help button open the same topic, passing the form handle as
                ' a 32-bit integer.
                HelpFunctions.HlpShow(Me.Handle.ToInt32, ETMessages.GetMsg(188067))
        End Select
    End Sub

    Private Sub Wizard1_HelpClick() Handles Wizard1.HelpClick
        HelpFunctions.HlpShow(Me.Handle.ToInt32, ETMessages.GetMsg(188067))
    End Sub

    Private Sub Wizard1_CancelClick() Handles Wizard1.CancelClick
        Dim retBut As MsgBoxResult
        retBut = MsgBox(ETMessages.GetMsg(109046), MsgBoxStyle.Question + MsgBoxStyle.YesNo, Title:=ETMessages.GetMsg(109131))
        ' Only Yes closes the form; No leaves every entry as it was.
        Select Case retBut
            Case MsgBoxResult.Yes
                Me.Close()
        End Select
    End Sub

    Private Sub Wizard1_OnMoveNext(ByVal curPage As NorlaTro.WizardPage) Handles Wizard1.OnMoveNext
        ' FuzzyChange and OverlapShpChange act on Wizard1.CurrentPage, so running them here
        ' re-evaluates Next or Finish when a move starts from page 2 or page 3.
        If curPage Is Me.WizardPage2 Then
            FuzzyChange()
        ElseIf curPage Is Me.WizardPage3 Then
            OverlapShpChange()
        End If
    End Sub

    Private Sub Wizard1_FinishClick() Handles Wizard1.FinishClick
        Dim bCheckMain, bCheckOverlaps, bUpdateOverlapsToAP As Boolean
        Dim υπότιτλοςαποτελέσματος As String
        Dim eh As ETErrorHandler

        'χρειαζεται η συγκεκριμενη δηλωση για να δουλευτει η συναρτηση ET_CleanPolygonRun
        Dim appFinish As ESRI.ArcGIS.Framework.IApplication = ETGlobals.ArcMapApp
        Dim pMap As ESRI.ArcGIS.Carto.IMap
        Dim pMxDoc As ESRI.ArcGIS.ArcMapUI.IMxDocument = appFinish.Document
        pMap = pMxDoc.FocusMap

        Dim cleanPolyTitle As String = Me.Text
        Dim fullNameOverlapsOut As String
        Dim layInputName As String = cmbLay.Text
        Dim μήνυμαΛάθους As String
        ' Finish reads the name from etShpClean rather than from txtResult.
        Dim fullNameOut As String = etShpClean.fullName

        ' If the output would replace an existing class and CanReplaceOutput refuses, the message
        ' turns red, the result box is cleared and the wizard stays open without running.
        If etShpClean.classReplace Then
            If Not ETGlobals.CanReplaceOutput(etShpClean.locationPath, etShpClean.baseName, etShpClean.locationCategory) Then
                Wizard1.labDescription.Text = "Error: runtime error. Please contact technical support. The "
                Wizard1.labDescription.Text = Wizard1.labDescription.Text & etShpClean.fullName & " exists inside the MXD."
                Wizard1.labDescription.ForeColor = Drawing.Color.Red
                txtResult.Text = ""
                Exit Sub
            End If
        End If

        ' The text becomes a Double through Visual Basic's implicit conversion, which follows the
        ' current culture's decimal separator.
        Dim fuzzyTolCleanPoly As Double = Me.txtFuzzy.Text
        ' When overlaps are off, an empty name is passed, so the run gets no second output.
        If Me.chkOverlaps.Checked = True Then
            bCheckOverlaps = True
            fullNameOverlapsOut = etShpOverlaps.fullName
        Else
            bCheckOverlaps = False
            fullNameOverlapsOut = ""
        End If

        ' The replace check applies to the overlaps output only when that output is requested.
        If bCheckOverlaps AndAlso etShpOverlaps.classReplace Then
            If Not ETGlobals.CanReplaceOutput(etShpOverlaps.locationPath, etShpOverlaps.baseName, etShpOverlaps.locationCategory) Then
                Wizard1.labDescription.Text = "Error: runtime error. Please contact technical support. The "
                Wizard1.labDescription.Text = Wizard1.labDescription.Text & etShpOverlaps.fullName & " exists inside the MXD."
                Wizard1.labDescription.ForeColor = Drawing.Color.Red
                txtResult.Text = ""
                Exit Sub
            End If
        End If

        'Αρχικοποίηση
        If Me.chkUpdateAP.Checked Then
            bUpdateOverlapsToAP = True
        Else
            bUpdateOverlapsToAP = False
        End If

        μήνυμαΛάθους = String.Empty
        υπότιτλοςαποτελέσματος = ETMessages.GetMsg(109163)
        ' The start entry is logged under the wizard's title before the run begins.
        ETGWLog.WriteToLog(ETMessages.GetMsg(109206), cleanPolyTitle, True)

        ' Its Boolean result picks the message. On failure, μήνυμαΛάθους is shown if it is no
        ' longer empty after the call; otherwise the generic message 109329 is used.
        bCheckMain = Me.pGP.ET_CleanPolygonRun(layInputName, fullNameOut, fuzzyTolCleanPoly, _
                                               bCheckOverlaps, fullNameOverlapsOut, bUpdateOverlapsToAP, _
                                               υπότιτλοςαποτελέσματος, pMap, μήνυμαΛάθους)
        eh = New ETErrorHandler
        eh.Text = cleanPolyTitle
        If bCheckMain Then
            eh.lblError.Text = ETMessages.GetMsg(53674)
            ETGWLog.WriteToLog(ETMessages.GetMsg(109219), cleanPolyTitle, True)
            ETGWLog.WriteToLog(ETMessages.GetMsg(109238), "", False)
        Else
            If μήνυμαΛάθους = String.Empty Then
                eh.lblError.Text = ETMessages.GetMsg(109329)
            Else
                eh.lblError.Text = μήνυμαΛάθους
            End If
            ETGWLog.WriteToLog(ETMessages.GetMsg(109519), cleanPolyTitle, True)
            ' Both branches close the log with message 109238 and an empty title.
            ETGWLog.WriteToLog(ETMessages.GetMsg(109238), "", False)
        End If

        ' The result dialog opens at the wizard's top-left corner and is modal, so the code below
        ' waits until it is dismissed.
        eh.StartPosition = FormStartPosition.Manual
        eh.Left = Me.Left
        eh.Top = Me.Top
        eh.ShowDialog()
        eh.Dispose()

        Me.Close()

        ' These run only after the result dialog is dismissed and Close has been called.
        SystemFunctions.SysCleaning(pMxDoc)
        SystemFunctions.SysCleaning(pMap)
    End Sub

#Region "Clean Polygon"
    ''' <summary>
    ''' Picking a layer reveals the output controls, fills the layer's default tolerance and units,
    ''' and then recomputes whether Next is enabled.
    ''' </summary>
    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cmbLay.SelectedIndexChanged
        labS1.Visible = True
        txtResult.Visible = True
        cmdResultShape.Visible = True

        'Αρχικά υπολογίζει το προεπιλεγμένο fuzzy tolerance  και το περνάει στο σχετικο TextBox
        Dim pFeatParam As ESRI.ArcGIS.Geodatabase.IFeatureClass
        Dim pFLay As ESRI.ArcGIS.Carto.IFeatureLayer
        Dim pGeoDs As ESRI.ArcGIS.Geodatabase.IGeoDataset
        Dim pSR2 As ESRI.ArcGIS.Geometry.ISpatialReference2

        ' The layer is looked up by its displayed text, so the name in the combo box must match a
        ' layer in the map.
        pFLay = LayerFunctions.GetFeatureLayer(cmbLay.Text)
        pFeatParam = pFLay.FeatureClass

        fuzzyTol = SystemFunctions.GetXYTol_IFC(pFeatParam)
        ' Assigning the text raises txtFuzzy_TextChanged, so FuzzyChange runs against the current
        ' page and can enable Next before an output is chosen. SetEnableState must stay after this
        ' so it has the last word. The format keeps twenty decimals, so a tolerance of 0.00000012
        ' shows as "0.00000012".
        txtFuzzy.Text = fuzzyTol.ToString("0.####################")

        ' The feature class is read through IGeoDataset to get its spatial reference, from which
        ' the unit label for the tolerance is taken.
        pGeoDs = pFeatParam
        pSR2 = pGeoDs.SpatialReference
        lblFuzzyUnits.Text = SystemFunctions.GetUnitNameXY(pSR2)

        'Sets Next/Finish Enabled State for Wizard
        SetEnableState()
    End Sub

    Private Sub cmdResultShape_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdResultShape.Click
        ' An output cannot be chosen before a layer; message 110688 is shown instead.
        If cmbLay.SelectedIndex < 0 Then
            MsgBox(ETMessages.GetMsg(110688), MsgBoxStyle.OkOnly, ETMessages.GetMsg(214))
            Exit Sub
        End If

        ' If the save dialog is cancelled, the result box is emptied, and SetEnableState then
        ' disables Next.
        If ETGlobals.GetSaveLocation(ETMessages.GetMsg(110739), etShpClean, Me) Then
            txtResult.Text = etShpClean.fullName
        Else
            txtResult.Text = String.Empty
        End If

        'Sets Next/Finish Enabled State for Wizard
        SetEnableState()
    End Sub

    ''' <summary>
    ''' Next is enabled only when a layer is selected and an output name is present; for example, a
    ''' selected layer with an empty txtResult gives False.
    ''' </summary>
    Private Sub SetEnableState()
        If cmbLay.SelectedIndex < 0 Then
            Wizard1.CurrentPage.NextEnabled = False
            'Do Not Continue
            Exit Sub
        End If

        If txtResult.Text = String.Empty Then
            Wizard1.CurrentPage.NextEnabled = False
        Else
            Wizard1.CurrentPage.NextEnabled = True
        End If
    End Sub

#End Region

#Region "fuzzy tolerance"
    Private Sub txtFuzzy_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtFuzzy.KeyPress
        Dim txtSender As System.Windows.Forms.TextBox = CType(sender, System.Windows.Forms.TextBox)
        ' ENForceDouble's return value is stored in e.Handled, so a True result keeps the key out
        ' of the box.
        e.Handled = SystemFunctions.ENForceDouble(txtSender, e.KeyChar, False)
    End Sub

    Private Sub txtFuzzy_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFuzzy.TextChanged
        ' Every edit, including ones made from code, re-validates the tolerance, so Next follows
        ' the text as it changes.
        FuzzyChange()
    End Sub

    ''' <summary>
    ''' Assigning the recomputed tolerance already runs FuzzyChange through TextChanged; the
    ''' explicit call below also covers the case where no layer is selected.
    ''' </summary>
    Private Sub btnFuzzyReset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFuzzyReset.Click
        If cmbLay.SelectedIndex <> -1 Then
            Dim e1 As Double
            Dim pFeatParam As ESRI.ArcGIS.Geodatabase.IFeatureClass
            Dim pFLay As ESRI.ArcGIS.Carto.IFeatureLayer

            pFLay = LayerFunctions.GetFeatureLayer(cmbLay.Text)
            pFeatParam = pFLay.FeatureClass

            e1 = SystemFunctions.GetXYTol_IFC(pFeatParam)
            txtFuzzy.Text = e1.ToString("0.####################")
        End If

        FuzzyChange()
    End Sub

    ''' <summary>
    ''' FuzzyToleranceTest returns a pass flag and a message. A pass with a message shows the
    ''' message in red but still enables Next, a fail disables Next, and no selected layer skips the
    ''' test and enables Next.
    ''' </summary>
    Private Sub FuzzyChange()
        Dim errMessage As String = String.Empty
        If cmbLay.SelectedIndex <> -1 Then
            Dim bTolOk As Boolean
            bTolOk = ETGlobals.FuzzyToleranceTest(cmbLay.Text, txtFuzzy.Text, errMessage)
            If bTolOk Then
                If errMessage.Length > 0 Then
                    Wizard1.labDescription.Text = errMessage
                    Wizard1.labDescription.ForeColor = Drawing.Color.Red
                Else
                    ' After a clean pass, the page help text replaces any earlier red message.
                    Wizard1.labDescription.Text = Wizard1.CurrentPage.HelpText
                    Wizard1.labDescription.ForeColor = Drawing.SystemColors.ControlText
                End If
            Else
                Wizard1.labDescription.Text = errMessage
                Wizard1.labDescription.ForeColor = Drawing.Color.Red
                Wizard1.CurrentPage.NextEnabled = False
                Exit Sub
            End If
        End If

        Wizard1.CurrentPage.NextEnabled = True
    End Sub

#End Region

#Region "overlaps shape"
    ''' <summary>
    ''' The overlap output controls are shown only while the box is checked; then Finish is
    ''' recomputed.
    ''' </summary>
    Private Sub chkOverlaps_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkOverlaps.CheckedChanged
        If chkOverlaps.Checked Then
            txtOverlaps.Visible = True
            cmdOverlapShape.Visible = True
            labOverlaps.Visible = True
        Else
            txtOverlaps.Visible = False
            cmdOverlapShape.Visible = False
            labOverlaps.Visible = False
        End If

        'Sets Next/Finish Enabled State for Wizard
        OverlapShpChange()
    End Sub

    Private Sub cmdOverlapShape_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOverlapShape.Click
        If ETGlobals.GetSaveLocation(ETMessages.GetMsg(188100), etShpOverlaps, Me) Then
            txtOverlaps.Text = etShpOverlaps.fullName
        End If

        ' The same-name warning only changes the label; OverlapShpChange below still decides
        ' whether Finish is enabled.
        If txtOverlaps.Text = txtResult.Text Then
            Wizard1.labDescription.Text = ETMessages.GetMsg(170202)
            Wizard1.labDescription.ForeColor = Drawing.Color.Red
        End If

        'Sets Next/Finish Enabled State for Wizard
        OverlapShpChange()
    End Sub

    ''' <summary>
    ''' Finish is enabled when overlaps are off, or when they are on and an overlaps path has been
    ''' chosen.
    ''' </summary>
    Private Sub OverlapShpChange()
        Select Case chkOverlaps.Checked
            Case True
                If txtOverlaps.Text = String.Empty Then
                    Wizard1.CurrentPage.FinishEnabled = False
                Else
                    Wizard1.CurrentPage.FinishEnabled = True
                End If
            Case False
                Wizard1.CurrentPage.FinishEnabled = True
        End Select
    End Sub

#End Region

End Class
End Namespace
