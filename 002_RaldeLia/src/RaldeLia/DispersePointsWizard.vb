' A two-page wizard that takes a point layer, an output location and a distance, then calls
' ET_DispersePointsRun and reports the outcome in a modal dialog. The constructor fills cmbLay
' from InitETGClasses and closes the form when there is nothing to offer. Choosing a layer and an
' output path (stored in outpath1) enables Next through SetCommandPath2. When OnMoveNext reports
' WizardPage2, SetCommandPath3 enables Finish if a tolerance is typed. Finish optionally deletes
' the existing output, parses the tolerance, logs, runs the command and closes the wizard.
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.Carto
Imports My.Resources

Namespace RaldeLia
Public Class DispersePointsWizard

    ''' <summary>
    ''' Filled by GetOuputData in cmdResultShape_Click; FinishClick reads its fullName, classReplace
    ''' flag and location fields.
    ''' </summary>
    Private outpath1 As OutputDataInfo
    Private outpath2 As OutputDataInfo
    ''' <summary>
    ''' Created once in the constructor and reused by FinishClick to run the command.
    ''' </summary>
    Private m_WGTEGeneralFR As etgw_100_92.WGTEGeneralFR

#Region "Help shortcut F1"
    Private Sub DispersePointsWizard_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Dim keycode As Windows.Forms.Keys = e.KeyCode
        Select Case keycode
            Case Windows.Forms.Keys.F1
                ' Same help topic as the wizard's Help button below.
                LORBEVANShowHelp(Me.Handle.ToInt32, "Disperse_Points_Tool_Wizard.htm")
        End Select
    End Sub

    Private Sub DispersePointsWizard_HelpClick() Handles Wizard1.HelpClick
        LORBEVANShowHelp(Me.Handle.ToInt32, "Disperse_Points_Tool_Wizard.htm")
    End Sub
#End Region

#Region "Form load events and checking classes and extensions"
    Public Sub New()

        System.Windows.Forms.Application.DoEvents()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Verifs des classes : On verifie si deux classes sont bien initialisees
        Dim etgwClasses As New Collection
        ' Both a Nothing result and an empty collection lead to the same warning and close the
        ' form.
        etgwClasses = ETGClassFunctions.InitETGClasses(LanguagePack.General_msg_42)
        If etgwClasses Is Nothing = True Then
            Dim mesbox As MsgBoxResult = MsgBox(LanguagePack.General_msg_44, , LanguagePack.MsgBoxWarning_1)
            ' Closing here and exiting skips the rest of the constructor, so the combo stays empty
            ' and m_WGTEGeneralFR is never created.
            Me.Close()
            Exit Sub
        Else
            If etgwClasses.Count = 0 Then
                MsgBox(LanguagePack.General_msg_44, , LanguagePack.MsgBoxWarning_1)
                Me.Close()
                Exit Sub
            End If
        End If

        'Start retrieving data layers for each combobox filed
        For i = 1 To etgwClasses.Count
            ' A VB Collection is 1-based, so the loop runs from 1 to Count inclusive.
            Me.cmbLay.Items.Add(etgwClasses(i))
        Next

        m_WGTEGeneralFR = New etgw_100_92.WGTEGeneralFR

        'Set the tooltips text
        WizardPage1.HelpText = LanguagePack.DispersePoints_WP_txt011
        ' Both pages share one help text.
        WizardPage2.HelpText = WizardPage1.HelpText

    End Sub

#End Region

#Region "flexible actions depending on wizard pages"
    Private Sub Wizard1_CancelClick() Handles Wizard1.CancelClick
        Dim res As MsgBoxResult = MsgBox("Do you really want to quit this wizard?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "Confirm cancel")
        If res = MsgBoxResult.Yes Then
            Me.Close()
        End If
    End Sub

    Private Sub Wizard1_OnMoveNext(ByVal wp As NorlaTro.WizardPage) Handles Wizard1.OnMoveNext
        Dim currentwp As NorlaTro.WizardPage = wp
        ' Only this page triggers the Finish check; other pages move on without it.
        If currentwp Is WizardPage2 Then
            SetCommandPath3()
        End If
    End Sub
#End Region

#Region "Run commands according to each wizard page"

    Private Sub Wizard1_FinishClick() Handles Wizard1.FinishClick

        Dim public_class As etgw_100_92.WGTEGeneralFR
        Dim ETDispersePoints As Boolean
        Dim msg As String
        Dim arg As String

        Dim pApp As IApplication = CType(getThisApplication, IApplication)
        Dim mxdoc As IMxDocument = CType(pApp.Document, IMxDocument)
        Dim ipMap As IMap = mxdoc.FocusMap

        Dim FormCaptionName As String = Me.Text

        'Fill arguments from wizard pages 
        Dim outlay As String = Me.cmbLay.Text
        Dim resoutput As String
        ' Next stays disabled until txtResult is filled, and that happens only when GetOuputData
        ' succeeds, so outpath1 is set by this point.
        resoutput = outpath1.fullName

        If outpath1.classReplace = True Then
            ' If replacement was requested but the old data cannot be removed, the run stops
            ' before anything is computed and the output box is cleared.
            If DeleteExistingData(outpath1.locationPath, outpath1.baseName, outpath1.locationCategory) = False Then
                Wizard1.labDescription.Text = "Unable to replace " & outpath1.fullName & " !"
                Wizard1.labDescription.ForeColor = System.Drawing.Color.Red
                Me.txtResult.Text = ""
                Exit Sub
            End If
        End If

        ' Text that does not parse as a number stops the run before anything is computed; the
        ' distance is in the layer's own units.
        Dim Distance As Double
        ' For example, "12.5" gives 12.5 and the run continues, while text that does not parse
        ' shows the red message and leaves the wizard open.
        If Double.TryParse(Me.txtTolerance.Text, Distance) = False Then
            Wizard1.labDescription.Text = "Invalid tolerance value !"
            Wizard1.labDescription.ForeColor = System.Drawing.Color.Red
            Exit Sub
        End If
        Dim msgError As String = String.Empty

        arg = "PointDispersionOutput"
        msg = ETGWLog.WriteToLog("Running", FormCaptionName, True)

        public_class = m_WGTEGeneralFR
        ' msgError is checked afterwards: on failure its text is shown, or a generic message if it
        ' is still empty.
        ETDispersePoints = public_class.ET_DispersePointsRun(outlay, resoutput, Distance, arg, ipMap, msgError)

        Dim frmMsg As New OneTextBox
        frmMsg.Text = FormCaptionName

        If ETDispersePoints = True Then
            frmMsg.txtLogs.Text = "Command Result =  OK"
            arg = LanguagePack.General_msg_55
            msg = ETGWLog.WriteToLog(arg, FormCaptionName, True)
            arg = LanguagePack.General_msg_56
            msg = ETGWLog.WriteToLog(arg, FormCaptionName, False)
        Else
            If msgError = String.Empty Then
                frmMsg.txtLogs.Text = LanguagePack.General_msg_6
            Else
                frmMsg.txtLogs.Text = msgError
            End If
            arg = LanguagePack.General_msg_12
            msg = ETGWLog.WriteToLog(arg, FormCaptionName, True)
            arg = LanguagePack.General_msg_13
            msg = ETGWLog.WriteToLog(arg, FormCaptionName, False)

        End If

        ' The result dialog opens modally at the wizard's top-left corner; the wizard closes only
        ' after it is dismissed.
        frmMsg.StartPosition = FormStartPosition.Manual
        frmMsg.Left = Me.Left
        frmMsg.Top = Me.Top
        frmMsg.ShowDialog()
        frmMsg.Dispose()

        'Then make the wizard disappear
        Me.Close()

        ' COM references to the document and map are released after the form closes.
        ReleaseObject(mxdoc)
        ReleaseObject(ipMap)

    End Sub


#End Region

#Region "fill combos and text boxes in wizard panels"
    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged
        Dim pGeoDataset As IGeoDataset
        Dim psfC As System.Windows.Forms.ComboBox = cmbLay
        ' The layer is looked up by the combo's display text, and its spatial reference name is
        ' shown so the user knows which units the tolerance uses.
        Dim player_in As IFeatureLayer = FindLayer(psfC.Text)
        Dim pFC As IFeatureClass = player_in.FeatureClass
        pGeoDataset = pFC
        Dim pSpRef As ISpatialReference = pGeoDataset.SpatialReference
        Dim SrName As String = getSpatialReferenceName(pSpRef)
        Me.lblUnits.Text = SrName

        ' The output controls appear only once a layer has been chosen.
        Me.labS1.Visible = True
        Me.txtResult.Visible = True
        Me.cmdResultShape.Visible = True
        SetCommandPath2()
    End Sub


    Private Sub cmdResultShape_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdResultShape.Click
        Dim path As Boolean
        ' An output path cannot be picked before a layer is selected.
        If Me.cmbLay.SelectedIndex < 0 Then
            MsgBox(LanguagePack.General_msg_28, , LanguagePack.MsgBoxWarning_214)
            Exit Sub
        End If
        path = GetOuputData(LanguagePack.General_msg_F, outpath1, Me)
        If path = True Then
            Me.txtResult.Text = outpath1.fullName
        Else
            Me.txtResult.Text = String.Empty
        End If
        SetCommandPath2()
    End Sub

    Private Sub SetCommandPath2()
        Dim cmdstring As String = String.Empty
        ' Next is enabled only when a layer is selected and the output text is non-empty; either
        ' check failing disables it.
        If Me.cmbLay.SelectedIndex < 0 Then
            Wizard1.CurrentPage.NextEnabled = False
            Exit Sub
        End If
        If Me.txtResult.Text = String.Empty Then
            Wizard1.CurrentPage.NextEnabled = False
            Exit Sub
        End If
        Wizard1.CurrentPage.NextEnabled = True
    End Sub

    Private Sub txtAmount_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtTolerance.KeyPress
        Dim pTextbox As TextBox
        pTextbox = CType(sender, Windows.Forms.TextBox)
        Dim KeyAscii As Char
        KeyAscii = e.KeyChar
        ' ETranslateKeyPressNumericOnly decides whether to suppress the keystroke; setting Handled
        ' to True drops the character.
        e.Handled = ETranslateKeyPressNumericOnly(pTextbox, KeyAscii, False)
    End Sub


    Private Sub SetCommandPath3()
        ' Only emptiness is checked here; whether the text is a valid number is checked when
        ' Finish is clicked.
        If Me.txtTolerance.Text = String.Empty Then
            Wizard1.CurrentPage.FinishEnabled = False
            Exit Sub
        End If
        Wizard1.CurrentPage.FinishEnabled = True
    End Sub
#End Region
End Class
End Namespace
