' A two-page wizard that collects a source layer, other map layers of the same geometry type and
' an output location, then hands them to f.ET_AppendLayersRun and reports the outcome in a
' FrmStats dialog. The constructor fills cmbLay, and choosing a source refills lst1.
' ValidateNextPage2 gates the Next button, while ValidateFinishPage2 gates Finish on txtResult.
' The output picker stores its choice in m_ET_Loc, which the Finish handler later reads, so Finish
' depends on that picker having run. Start and end entries are written to ETGWLog around the run.
Imports System.Windows.Forms
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports etgw_100_92

Namespace RaldeLia
Public Class MergeLayersWizard

    Private m_ET_Gdb As GdbLocation
    Private f As WGTEGeneralFR
    ''' <summary>
    ''' Output location shared between the picker handlers and the Finish handler; Finish reads its
    ''' fullName, classReplace, locationPath, baseName and locationCategory.
    ''' </summary>
    Private m_ET_Loc As ret
    Public Sub New()

        'This call is required by the Windows Form Designer.
        System.Windows.Forms.Application.DoEvents()
        InitializeComponent()
        'Add any initialization after the InitializeComponent() call.
        Dim j As Integer
        '*****************************
        Dim c As New Collection
        ' When MapLayers.Names returns Nothing or an empty collection, the form closes and construction stops
        ' before the combo is filled.
        c = MapLayers.Names(ResourceText.GetText(49181))
        If c Is Nothing Then
            MsgBox(ResourceText.GetText(109534), MsgBoxStyle.OkOnly, ResourceText.GetText(109593))

            Me.Close()
            Exit Sub
        Else
            If c.Count = 0 Then
                MsgBox(ResourceText.GetText(109534), MsgBoxStyle.OkOnly, ResourceText.GetText(109593))
                Me.Close()
                Exit Sub
            End If
        End If
        ' Collection is 1-based, so the loop runs from 1 to Count.
        For j = 1 To c.Count
            Me.cmbLay.Items.Add(c.Item(j))
        Next
        '****************************************
        'Instantiate the class
        f = New WGTEGeneralFRClass
        ' The early exits above return before this line, so f stays Nothing when no layer names
        ' were found.
        WizardPage1.HelpText = ResourceText.GetText(134361)

    End Sub

    ''' <summary>
    ''' F1 opens the same help topic as the wizard's Help button.
    ''' </summary>
    Private Sub MergeLayersWizard_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Dim cKey As Keys
        cKey = e.KeyCode
        Select Case cKey
            Case Keys.F1
                HtmlHelp(Me.Handle.ToInt32, ResourceText.GetText(134148))
        End Select
    End Sub
    Private Sub wizGral_HelpClick() Handles Wizard1.HelpClick
        HtmlHelp(Me.Handle.ToInt32, ResourceText.GetText(134148))

    End Sub
    Private Sub wizGral_CancelClick() Handles Wizard1.CancelClick

        Dim res As MsgBoxResult
        res = MsgBox(ResourceText.GetText(109046), MsgBoxStyle.Question + MsgBoxStyle.YesNo, ResourceText.GetText(109131))
        ' Any answer other than Yes leaves the wizard open.
        If res = MsgBoxResult.Yes Then
            Me.Close()
        End If
    End Sub
    Private Sub wizGral_OnMoveNext(ByVal nextPage As NorlaTro.WizardPage) Handles Wizard1.OnMoveNext
        ' The Finish state is re-checked only when entering page 2, so it reflects whatever
        ' txtResult already holds from an earlier visit.
        If nextPage Is WizardPage2 Then
            ValidateFinishPage2()
        End If
    End Sub
    Private Sub wizGral_FinishClick() Handles Wizard1.FinishClick

        Dim hr As Boolean
        Dim MsgError As String
        Dim ly As IMxDocument
        Dim m_Map As IMap
        Dim app As IApplication
        Dim frmStat As FrmStats
        Dim m As Integer
        Dim DA As Boolean
        app = GApplication
        ly = app.Document
        m_Map = ly.FocusMap
        '***************************************************
        Dim layer As String
        Dim sWizardName As String
        sWizardName = Me.Text
        sWizardName = Me.Text
        layer = cmbLay.Text
        '******************************************************************
        Dim outl() As String
        Dim sAsgFC, asgFC1 As String

        ' m_ET_Loc is filled by OutputDataset.Choose in the result picker on page 2.
        asgFC1 = m_ET_Loc.fullName
        DA = m_ET_Loc.classReplace
        ' When classReplace is set, the target must already exist. If it does not, a red message
        ' is shown, txtResult is cleared and nothing runs.
        If DA Then
            If ExistsFC(m_ET_Loc.locationPath, m_ET_Loc.baseName, m_ET_Loc.locationCategory) = False Then
                Me.Wizard1.labDescription.Text = ResourceText.GetText(110463) + m_ET_Loc.fullName + ResourceText.GetText(110498)
                Me.Wizard1.labDescription.ForeColor = Drawing.Color.Red
                Me.txtResult.Text = ""
                Exit Sub
            End If
        End If

        ' ReDim takes an upper bound, so the array has one more slot than there are selected
        ' items; with 3 selected, indices 0 to 3 exist, 0 to 2 are filled and 3 stays Nothing.
        ReDim outl(lst1.SelectedItems.Count)
        For m = 0 To lst1.SelectedItems.Count - 1
            outl(m) = lst1.SelectedItems.Item(m)
        Next
        ' sAsgFC may be filled by the run; if it is still empty on success, a default text from
        ' resource 109329 is shown instead.
        sAsgFC = String.Empty
        MsgError = ResourceText.GetText(109163)
        ' A start entry is written before the run and a matching end entry after it, on both
        ' outcomes.
        hr = ETGWLog.WriteToLog(ResourceText.GetText(109206), sWizardName, True)
        ' Only this hr decides which summary text is shown. The hr values from the
        ' log writer calls are not used for that.
        hr = f.ET_AppendLayersRun(outl, layer, asgFC1, MsgError, m_Map, sAsgFC)
        frmStat = New FrmStats
        frmStat.Text = sWizardName
        If hr = False Then
            frmStat.Box.Text = ResourceText.GetText(53674)
            hr = ETGWLog.WriteToLog(ResourceText.GetText(109219), sWizardName, True)
            ETGWLog.WriteToLog(ResourceText.GetText(109238), "", False)
        Else
            If sAsgFC = String.Empty Then
                frmStat.Box.Text = ResourceText.GetText(109329)
            Else
                frmStat.Box.Text = sAsgFC
            End If
            hr = ETGWLog.WriteToLog(ResourceText.GetText(109519), sWizardName, True)
            hr = ETGWLog.WriteToLog(ResourceText.GetText(109238), "", False)
        End If
        ' Manual positioning places the summary dialog at the wizard's top-left corner.
        frmStat.StartPosition = FormStartPosition.Manual
        frmStat.Left = Me.Left
        frmStat.Top = Me.Top
        Dim dlgRes As DialogResult
        ' ShowDialog blocks until the summary is closed, and only then is the wizard closed.
        dlgRes = frmStat.ShowDialog
        frmStat.Dispose()
        '**********************************************
        Me.Close()
        ' The COM references to the document and map are released after the form closes.
        ReleaseObject(CObj(ly))
        ReleaseObject(CObj(m_Map))
    End Sub

    Private Sub cmd1_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        labS1.Visible = True
        txtResult.Visible = True

        cmdResultShape.Visible = True
        ValidateNextPage2()

    End Sub

    Private Sub cmd0_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If cmbLay.SelectedIndex < 0 Then
            MsgBox(ResourceText.GetText(110688), MsgBoxStyle.OkOnly, ResourceText.GetText(214))
            Exit Sub
        End If

        Dim b As Boolean
        b = OutputDataset.Choose(ResourceText.GetText(110739), m_ET_Loc, Me)
        If b = True Then
            txtResult.Text = m_ET_Loc.fullName
        Else
            txtResult.Text = String.Empty
        End If
        '*****************************************
        ValidateNextPage2()
    End Sub
    Private Sub ValidateNextPage2()

        ' Next stays disabled until a source layer is chosen and at least one other layer is
        ' selected.
        If cmbLay.SelectedIndex < 0 Then
            Me.Wizard1.CurrentPage.NextEnabled = False
            Exit Sub
        End If
        If lst1.SelectedItems.Count = 0 Then
            Me.Wizard1.CurrentPage.NextEnabled = False
            Exit Sub
        End If
        Me.Wizard1.CurrentPage.NextEnabled = True
    End Sub

    Private Sub txtN_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim ch As Char
        Dim t As System.Windows.Forms.TextBox
        t = sender
        ch = e.KeyChar
        ' When Asc190 returns True, Handled drops the typed character.
        e.Handled = Asc190(t, ch, False)
    End Sub

    Private Sub ValidateFinishPage2()

        ' txtResult is non-empty only after a picker call returned True, so Finish implies
        ' m_ET_Loc was set.
        If txtResult.Text = String.Empty Then
            Me.Wizard1.CurrentPage.FinishEnabled = False
            Exit Sub
        End If
        Me.Wizard1.CurrentPage.FinishEnabled = True
    End Sub
    Private Sub lst1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lst1.SelectedIndexChanged

        ValidateNextPage2()
    End Sub
    Private Sub cmb1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged
        Dim j As Integer
        Dim colM As Collection
        Dim opIn As IFeatureClass
        Dim laIn As IFeatureLayer
        Dim tTyp As String
        '**********************************************************************
        If cmbLay.SelectedIndex < 0 Then Exit Sub
        ' The list is rebuilt on every source change, so earlier selections are discarded.
        lst1.Items.Clear()
        labS0.Visible = True
        lst1.Visible = True
        laIn = ReturnLayer(cmbLay.Text)
        opIn = laIn.FeatureClass
        tTyp = GeoType(opIn)
        ' Sources whose geometry type matches resource 41516 are rejected, leaving the list
        ' visible but empty.
        If tTyp = ResourceText.GetText(41516) Then
            MsgBox(ResourceText.GetText(134179), MsgBoxStyle.OkOnly, ResourceText.GetText(214))
            Exit Sub
        End If
        colM = New Collection
        colM = MapLayers.Names(tTyp)
        If colM Is Nothing Then
            MsgBox(ResourceText.GetText(134276) + cmbLay.Text, MsgBoxStyle.OkOnly, ResourceText.GetText(109593))
            Exit Sub
        End If
        ' The collection includes the source itself, so a count of 1 means no other layer of this
        ' type exists.
        If colM.Count <= 1 Then
            MsgBox(ResourceText.GetText(134276) + cmbLay.Text, MsgBoxStyle.OkOnly, ResourceText.GetText(109593))
            Exit Sub
        End If
        For j = 1 To colM.Count
            ' Matching is by display text, so every layer sharing the source's name is left out.
            If colM.Item(j).ToString = cmbLay.Text Then Continue For
            Me.lst1.Items.Add(colM.Item(j))
        Next

        ' Clearing the list above already raised SelectedIndexChanged, but Next is re-validated
        ' here against the new contents.
        ValidateNextPage2()
    End Sub


    ''' <summary>
    ''' Same picker as cmd0_Click, but without the source check, and it updates Finish instead of
    ''' Next.
    ''' </summary>
    Private Sub cmd00_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdResultShape.Click

        Dim b As Boolean
        b = OutputDataset.Choose(ResourceText.GetText(110739), m_ET_Loc, Me)
        If b = True Then
            txtResult.Text = m_ET_Loc.fullName
        Else
            txtResult.Text = String.Empty
        End If
        ValidateFinishPage2()
        '***********************************************
    End Sub
End Class
End Namespace
