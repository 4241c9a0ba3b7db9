' Windows Forms wizard that collects an input feature layer, an output destination and fuzzy and
' dangling tolerances, then runs soutput.ET_CleanDangleRun2 on the focus map. The constructor
' fills the layer combo. Picking a layer or an output calls checklayers, which fills the default
' fuzzy tolerance and unit labels and gates Next. Tolerance edits and the move to page 2 call
' checktols, which gates Finish. Finish reads subarg, which is used after GetOutput returns True,
' and the tolerance boxes, runs the tool, shows the outcome in a progress_dialog2 and closes.
#Region "Imports"
Option Strict Off
Option Explicit On

Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto

Imports etgw_100_92

Imports System.ComponentModel

#End Region
Namespace RaldeLia
Public Class CleanDangleWizard
    Inherits System.Windows.Forms.Form

#Region "Class Members"
    Dim tolmapunits As String
    ''' <summary>
    ''' Set by checklayers from the layer default, then overwritten on Finish from txtFuzzy.
    ''' </summary>
    Dim fuzzymaptol As Double
    Dim makeoutput As Boolean
    ''' <summary>
    ''' Output destination. Finish reads its fullName, classReplace and location fields.
    ''' </summary>
    Dim subarg As OutputArgs
    Dim soutput As WGTEGeneralFR
#End Region
#Region "Initialization"
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        Windows.Forms.Application.DoEvents()

        InitializeComponent()


        'Add any initialization after the InitializeComponent() call
        Dim layers As New Collection, i As Integer
        ' A result that is not a Collection and an empty collection both show the same message and
        ' return early, so soutput and the help texts are only set when layers exist.
        layers = AOUtil.get_FLayers("")

        If Not TypeOf layers Is Microsoft.VisualBasic.Collection Then
            Dim msg As MsgBoxResult = MsgBox(g_pStrings.GetString("_BoxMsg_245"), MsgBoxStyle.OkOnly, g_res.ReturnString("21347"))
            Me.Close()
            Return

        ElseIf layers.Count = 0 Then
            Dim msg As MsgBoxResult = MsgBox(g_pStrings.GetString("_BoxMsg_245"), MsgBoxStyle.OkOnly, g_res.ReturnString("21347"))
            Me.Close()
            Exit Sub
        End If

        ' VB Collection indexes start at 1, hence 1 To Count.
        For i = 1 To layers.Count
            Dim comboIndex As Integer
            comboIndex = Me.cmbLay.Items.Add(layers.Item(i))
        Next

        soutput = New WGTEGeneralFR
        WizardPage1.HelpText = g_pStrings.GetString("Dangle_Clean_intro")
        ' Both pages share the intro text, which checktols puts back into labDescription when
        ' there is no error.
        WizardPage2.HelpText = WizardPage1.HelpText
    End Sub

    Private Sub CleanDangleWizard_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Select Case e.KeyCode
            Case Keys.F1
                modEts_General.ShowETHelp(Me.Handle.ToInt32(), g_pStrings.GetString("Dangle_Clean_intro"))
        End Select
    End Sub


#End Region

#Region "ShowHelp"
    Private Sub Wizard1_HelpClick() Handles Wizard1.HelpClick
        modEts_General.ShowETHelp(Me.Handle.ToInt32(), g_pStrings.GetString("Dangle_Clean_intro"))
    End Sub
#End Region
#Region "CancelWizard"
    Private Sub Wizard1_CancelClick() Handles Wizard1.CancelClick
        ' Only a Yes answer closes the wizard; No leaves every entry in place.
        Dim res As MsgBoxResult = MsgBox(g_pStrings.GetString("_BoxMsg_279P"), CType(MsgBoxStyle.Question + MsgBoxStyle.YesNo, MsgBoxStyle), g_res.ReturnString("21408"))
        If res = MsgBoxResult.Yes Then
            Me.Close()
        End If
    End Sub
#End Region

#Region "Page Control"
    Private Sub Wizard1_OnMovetoNext(ByVal nextpage As NorlaTro.WizardPage) Handles Wizard1.OnMoveNext
        ' Entering page 2 revalidates the tolerances, so the Finish state matches the current
        ' text.
        If nextpage Is Me.WizardPage2 Then
            checktols()
        End If
    End Sub
#End Region

#Region "FinishWizard"
    Private Sub Wizard1_FinishClick() Handles Wizard1.FinishClick
        Dim result As Boolean
        Dim tol As Double
        Dim toolname As String
        Dim pDialog As progress_dialog2
        Dim pApp As IApplication = CType(g_application, IApplication)
        Dim pMap As IMap
        Dim pMxDoc As IMxDocument = CType(pApp.Document, IMxDocument)
        pMap = pMxDoc.FocusMap

        Dim caption, inputlayername, ErrorMsg As String
        caption = Me.Text
        inputlayername = Me.cmbLay.Text
        Dim outputname As String = subarg.fullName

        'If the output layers class is set to replace and the layer exists in TOC then cancel close
        If subarg.classReplace = True Then
            ' When replace is requested and ExistLayer_showerror returns False, Finish stops with
            ' a red message and clears txtResult, so an output has to be chosen again.
            If ExistLayer_showerror(subarg.locationPath, subarg.baseName, subarg.locationCategory) = False Then
                Me.Wizard1.labDescription.Text = g_pStrings.GetString("_TxtMsg_278") & subarg.fullName & g_pStrings.GetString("_TxtMsg_277")
                Me.Wizard1.labDescription.ForeColor = Color.Red
                Me.txtResult.Text = ""
                Exit Sub
            End If
        End If


        ' Non-numeric fuzzy text falls back to the layer's default tolerance rather than failing.
        If IsNumeric(txtFuzzy.Text) Then
            fuzzymaptol = CDbl(txtFuzzy.Text)
        Else
            fuzzymaptol = fuzzytol_mu(cmbLay.Text)
        End If
        ' checktols enables Finish only for positive numeric text, so "2.5" here becomes 2.5.
        tol = CDbl(txtDanglingTol.Text)


        ErrorMsg = ""
        toolname = ""

        ' Status text is set before the run, then set to a result message and reset with False
        ' afterwards.
        settextevents("Progress Status", caption, True)
        ' ErrorMsg is filled by the run and read below; toolname is passed empty.
        result = soutput.ET_CleanDangleRun2(inputlayername, outputname, tol, toolname, chkNode.Checked, chkNearest.Checked, fuzzymaptol, pMap, ErrorMsg)

        pDialog = New progress_dialog2
        pDialog.Text = caption
        If result = True Then
            pDialog.labProcess.Text = g_pStrings.GetString("_Prg_538")
            Dim foo As Boolean = settextevents(g_pStrings.GetString("_Prg_539"), caption, True)
            settextevents("", "", False)
        Else
            ' The run's own error text is preferred, and the generic failure string is used only
            ' when it is empty.
            If ErrorMsg = String.Empty Then
                pDialog.labProcess.Text = g_pStrings.GetString("_Prg_540")
            Else
                pDialog.labProcess.Text = ErrorMsg
            End If

            Dim foo As Boolean = settextevents(g_pStrings.GetString("_Prg_543"), caption, True)
            foo = settextevents("", "", False)
        End If

        ' The modal result dialog opens at the wizard's top-left corner; the wizard closes only
        ' after it is dismissed.
        pDialog.StartPosition = FormStartPosition.Manual

        pDialog.Left = Me.Left
        pDialog.Top = Me.Top
        Dim diares As DialogResult = pDialog.ShowDialog
        pDialog.Dispose()


        Me.Close()

        ' Releases the COM references for the document and map once the run is over.
        ReleaseComObject(pMxDoc)
        ReleaseComObject(pMap)

    End Sub

#End Region

#Region "InputLayers"
    ''' <summary>
    ''' Selecting a layer reveals the output controls, but checklayers keeps Next disabled until an
    ''' output name is in txtResult.
    ''' </summary>
    Private Sub Findoutputs(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged
        Me.cmdResultShape.Visible = True
        Me.txtResult.Visible = True
        Me.labS1.Visible = True
        makeoutput = True
        checklayers()
    End Sub

    Private Sub cmdResultShape_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdResultShape.Click
        ' An output can only be chosen after a layer is selected.
        If Me.cmbLay.SelectedIndex < 0 Then
            Dim msg As MsgBoxResult = MsgBox(g_pStrings.GetString("_BoxMsg_250P"), MsgBoxStyle.OkOnly, g_res.ReturnString("120"))
            Exit Sub
        End If
        ' A failed or cancelled GetOutput clears txtResult, which makes checklayers disable Next.
        If GetOutput("_TxtMsg_262", subarg, Me) Then
            Me.txtResult.Text = subarg.fullName
        Else
            Me.txtResult.Text = String.Empty
        End If
        checklayers()
    End Sub

    ''' <summary>
    ''' Enables Next only when both a layer and an output are set, then loads that layer's default
    ''' fuzzy tolerance and coordinate units.
    ''' </summary>
    Private Sub checklayers()
        Dim tlayer As IFeatureLayer
        Dim tfeaturec As IFeatureClass
        Dim geominfo As IGeoDataset
        Dim knownspatialR As ISpatialReference2

        'get tolerance default
        Dim tolmapunits As String = String.Empty
        If Me.cmbLay.SelectedIndex < 0 Then
            Me.Wizard1.CurrentPage.NextEnabled = False
            Exit Sub
        End If
        If Me.txtResult.Text = String.Empty Then
            Me.Wizard1.CurrentPage.NextEnabled = False
            Exit Sub
        End If
        tlayer = AOUtil.getFLayerfromFLNameUI(Me.cmbLay.Text)
        tfeaturec = tlayer.FeatureClass
        fuzzymaptol = fuzzytol_mu(tfeaturec)
        ' Writing txtFuzzy fires txtFuzzy_TextChanged, so checktols runs with the new default.
        txtFuzzy.Text = fuzzymaptol.ToString(g_strFormat)
        'get the map units for this layer
        geominfo = tfeaturec
        ' The feature class is read as an IGeoDataset to reach its spatial reference. Both
        ' tolerances are entered in these units, so both labels get the same text.
        knownspatialR = geominfo.SpatialReference
        Dim coordunits As String
        coordunits = GetMapUnits(knownspatialR)
        lblFuzzyUnits.Text = coordunits
        lblDanglingUnits.Text = coordunits
        Me.Wizard1.CurrentPage.NextEnabled = True
    End Sub

#End Region
#Region "Tolerance"
    Private Sub txtFuzzy_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtFuzzy.KeyPress
        ' A True result from TolKeyPress marks the key handled, so that character is not typed.
        e.Handled = analystools.TolKeyPress(CType(sender, TextBox), e.KeyChar, False)
    End Sub

    Private Sub txtFuzzy_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtFuzzy.TextChanged
        checktols()
    End Sub
#End Region
#Region "Fuzzy Default"
    Private Sub btnFuzzyReset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFuzzyReset.Click
        ' Restores the layer default. The explicit checktols call below also covers the case with
        ' no layer selected, where the text is not changed.
        If Not Me.cmbLay.SelectedIndex = -1 Then
            Dim defaulttol As Double
            Dim tfeaturec As IFeatureClass
            Dim tlayer As IFeatureLayer
            tlayer = AOUtil.getFLayerfromFLNameUI(Me.cmbLay.Text)
            tfeaturec = tlayer.FeatureClass
            defaulttol = fuzzytol_mu(tfeaturec)
            txtFuzzy.Text = defaulttol.ToString(g_strFormat)
        End If
        checktols()
    End Sub
#End Region
#Region "Dangling checkbox"
    Private Sub txtDanglingTol_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtDanglingTol.KeyPress
        e.Handled = analystools.TolKeyPress(CType(sender, TextBox), e.KeyChar, False)
    End Sub

    Private Sub txtDanglingTol_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtDanglingTol.TextChanged
        checktols()
    End Sub

    Private Sub chkNode_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkNode.CheckedChanged
        ' Clearing the node option also clears the nearest option.
        If chkNode.Checked = False Then
            chkNearest.Checked = False
        End If
    End Sub

    Private Sub chkNearest_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkNearest.CheckedChanged
        ' Checking nearest forces node on, so nearest is never on without node.
        If chkNearest.Checked = True Then
            chkNode.Checked = True
        End If
    End Sub
#End Region

#Region "More private Subs"
    ''' <summary>
    ''' Gates Finish in two stages: the fuzzy tolerance is checked against the selected layer, then
    ''' the dangling tolerance must be present, numeric and above zero.
    ''' </summary>
    Private Sub checktols()
        Dim ErrorMsg As String = String.Empty
        If Not Me.cmbLay.SelectedIndex = -1 Then
            ' A True result with a non-empty ErrorMsg is a warning, shown in red without disabling
            ' Finish. A False result disables Finish and stops here. This stage is skipped when no
            ' layer is selected.
            If checkinputparam(Me.cmbLay.Text, Me.txtFuzzy.Text, ErrorMsg) = True Then
                If ErrorMsg.Length > 0 Then
                    Me.Wizard1.labDescription.Text = ErrorMsg
                    Me.Wizard1.labDescription.ForeColor = Color.Red
                Else
                    Me.Wizard1.labDescription.Text = Me.Wizard1.CurrentPage.HelpText
                    Me.Wizard1.labDescription.ForeColor = SystemColors.ControlText
                End If
            Else
                Me.Wizard1.labDescription.Text = ErrorMsg
                Me.Wizard1.labDescription.ForeColor = Color.Red
                Me.Wizard1.CurrentPage.FinishEnabled = False
                Exit Sub
            End If
        End If
        ' For example, "", "abc", "0" and "-1" all disable Finish, while "0.5" enables it.
        If Len(txtDanglingTol.Text) > 0 Then
            If IsNumeric(txtDanglingTol.Text) Then
                If CDbl(txtDanglingTol.Text) > 0 Then
                    Me.Wizard1.CurrentPage.FinishEnabled = True
                Else
                    Me.Wizard1.CurrentPage.FinishEnabled = False
                    Exit Sub
                End If
            Else
                Me.Wizard1.CurrentPage.FinishEnabled = False
                Exit Sub
            End If
        Else
            Me.Wizard1.CurrentPage.FinishEnabled = False
            Exit Sub
        End If
        Me.Wizard1.CurrentPage.FinishEnabled = True
    End Sub

#End Region
End Class
End Namespace
