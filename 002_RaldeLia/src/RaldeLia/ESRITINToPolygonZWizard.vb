' Runs an ArcMap wizard that takes a TIN layer from the current map and an output dataset, lets
' the user tick elevation, slope, aspect, hillshade and area options, and passes them to
' etgwGeneralFR.ET_EsriTIN2TINRun. The constructor fills the layer list and stops when the map has
' no TIN layers. Next is gated by ChangeStatus, which needs a layer and an output path chosen
' through cmdResultShape. Finish is gated by ChangeStatus2, which reruns on every option change.
' Finish reads the shared ESRIOutGDBTIN output description, refuses a name clash, runs the process
' and shows a FinalReport before closing.
Imports System.Windows.Forms
Imports VB = Microsoft.VisualBasic
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.Geodatabase
Imports RaldeLia.VelriVan
Namespace RaldeLia
Public Class ESRITINToPolygonZWizard

#Region "Local declaration"

    ''' <summary>
    ''' Output description filled by prepareDesPathName when the output button is clicked; Finish
    ''' reads its FullName, classReplace, locationPath, BaseName and locationCategory, so it must be
    ''' set before Finish runs.
    ''' </summary>
    Private ESRIOutGDBTIN As IDE
    Private m_desPathName As IDE
    ''' <summary>
    ''' Created once in the constructor and used only by the Finish handler to run the conversion.
    ''' </summary>
    Private etgwGeneralFR As etgw_100_92.WGTEGeneralFR


#End Region

    Public Sub New()
        Application.DoEvents()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        Dim i As Integer
        ' The new Collection is replaced at once by the lookup result, which is checked both for
        ' Nothing and for zero items before use.
        Dim layerList As New Collection
        layerList = GetLayersCollection("TIN")
        If layerList Is Nothing Then
            MsgBox("There are no TIN layers in the current map.", MsgBoxStyle.OkOnly, "Missing input")
            Me.Close()
            Exit Sub
        End If
        If layerList.Count = 0 Then
            MsgBox("There are no TIN layers in the current map.", MsgBoxStyle.OkOnly, "Missing input")
            Me.Close()
            Exit Sub
        End If
        ' VB Collection indexes start at 1, so the loop runs from 1 to Count inclusive.
        For i = 1 To layerList.Count
            cmbLay.Items.Add(layerList(i))
        Next
        etgwGeneralFR = New etgw_100_92.WGTEGeneralFRClass
        WizardPage1.HelpText = "Select the input TIN layer and the output feature class."
        WizardPage2.HelpText = WizardPage1.HelpText
    End Sub

#Region "API"
    Private Sub ESRI_TIN_to_Polygon_Z_Wizard_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Select Case e.KeyCode
            Case System.Windows.Forms.Keys.F1
                ' F1 opens the same help topic as the wizard's Help button.
                ShowWizardHelp(Me.Handle.ToInt32, "TINToPolygonZ")
        End Select
    End Sub

    Private Sub Wizard1_HelpClick() Handles Wizard1.HelpClick
        ShowWizardHelp(Me.Handle.ToInt32, "TINToPolygonZ")
    End Sub
    Private Sub Wizard1_CancelClick() Handles Wizard1.CancelClick
        Dim ret As MsgBoxResult
        ret = MsgBox("Are you sure you want to quit this Wizard?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "Cancel Wizard")

        ' Only a Yes answer closes the form; any other answer leaves the wizard open where it was.
        Select Case ret
            Case MsgBoxResult.Yes
                Call Me.Close()

        End Select
    End Sub
    Private Sub Wizard1_OnMoveNext(ByVal Page As NorlaTro.WizardPage) Handles Wizard1.OnMoveNext
        ' The Finish state is recomputed only when the move-next event reports WizardPage2, so the
        ' options there get checked on arrival and not only when they change.
        If Page Is WizardPage2 Then
            Call ChangeStatus2()
        End If
    End Sub
#End Region

#Region "Final actions for the process"
    Private Sub Wizard1_FinishClick() Handles Wizard1.FinishClick

        Dim pApp As ESRI.ArcGIS.Framework.IApplication
        Dim pMxDocument As ESRI.ArcGIS.ArcMapUI.IMxDocument
        Dim pMap As ESRI.ArcGIS.Carto.IMap
        ' The focus map of the application document is passed to the run and released after the
        ' report closes.
        pApp = AddInID
        pMxDocument = pApp.Document
        pMap = pMxDocument.FocusMap


        Dim msg1 As String = Me.Text
        Dim FileNameStr As String = cmbLay.Text
        Dim FileOutName As String
        Dim outName As String = ESRIOutGDBTIN.FullName
        ' When classReplace is False and a class with this base name already exists in the output
        ' location, the run is refused and the path box is cleared, so Next stays off until a new
        ' output is chosen.
        If ESRIOutGDBTIN.classReplace = False Then
            If GPGeodatabase.isIn(ESRIOutGDBTIN.locationPath, ESRIOutGDBTIN.BaseName, ESRIOutGDBTIN.locationCategory) = True Then
                Wizard1.labDescription.Text = "ArcGIS table named " + ESRIOutGDBTIN.FullName + " already exists. Select a different name"
                Wizard1.labDescription.ForeColor = System.Drawing.Color.Red
                txtResult.Text = ""
                Exit Sub
            End If
        End If
        Dim addz As Boolean
        Dim addv As Boolean
        Dim addu As Boolean
        Dim addh As Boolean
        Dim adda As Boolean
        Dim az As Double
        Dim al As Double
        FileOutName = String.Empty

        ' Path of the VelriVan.ini file under TorvaRiaLibPath, handed to the run as its settings
        ' file.
        Dim sCustFilePathName As String = GetInipathetg(TorvaRiaLibPath, "VelriVan.ini")


        addz = chkElevation.Checked
        addv = chkSlope.Checked
        addu = chkAspect.Checked
        addh = chkHill.Checked
        adda = chkArea.Checked
        ' Azimuth and altitude are parsed only for hillshade and otherwise stay 0. ChangeStatus2
        ' keeps Finish off unless both texts pass IsNumeric, so the conversions here get numeric
        ' text.
        If addh = True Then
            az = CType(txtAzimuth.Text, Double)
            al = CType(txtAltitude.Text, Double)
        End If

        Dim b As Boolean

        ' The form's caption is used as the message title for this and the outcome messages below.
        ShowMessageBox("Module start", msg1, True)
        ' FileOutName goes in empty; a failed run that leaves text in it has that text shown in
        ' the report and message instead of the generic error line.
        b = etgwGeneralFR.ET_EsriTIN2TINRun(FileNameStr, outName, sCustFilePathName,
                                   addz,
                                   addv,
                                   addu,
                                   addh,
                                   az, al,
                                   adda,
                                   pMap, FileOutName)


        Dim finrep1 As FinalReport = New FinalReport
        finrep1.Text = msg1
        If b = True Then
            finrep1.LabelResume.Text = "The TIN feature class was succesfully created."
            ShowMessageBox("The TIN feature class was succesfully created. ", msg1, True)
            ShowMessageBox("Done", "", False)
        Else
            ' Example: the run returns False and FileOutName is still empty, so the report shows
            ' "Errors reported while running the process."
            If FileOutName = String.Empty Then
                finrep1.LabelResume.Text = "Errors reported while running the process."
            Else
                finrep1.LabelResume.Text = FileOutName
            End If
            ShowMessageBox("Errors reported while running the process. See the report form: " + FileOutName, msg1, True)
            ShowMessageBox("Done", "", False)
        End If

        ' Manual start position lets the report open at the wizard's top-left corner instead of
        ' the default location.
        finrep1.StartPosition = FormStartPosition.Manual
        finrep1.Left = Me.Left
        finrep1.Top = Me.Top
        ' The report is modal, so the wizard closes only after the user dismisses it.
        Dim result1 As Windows.Forms.DialogResult = finrep1.ShowDialog()
        finrep1.Dispose()
        Me.Close()
        releaseObject(pMxDocument)
        releaseObject(pMap)


    End Sub
#End Region

#Region "Input and Output names"
    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged
        ' The output label, text box and button stay hidden until a layer is chosen, since picking
        ' an output first is refused.
        labS1.Visible = True
        txtResult.Visible = True
        cmdResultShape.Visible = True
        ChangeStatus()
    End Sub
    Private Sub cmdResultShape_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdResultShape.Click
        If cmbLay.SelectedIndex < 0 Then
            MsgBox("Select an input layer first.", , "Warning")
            Exit Sub
        End If
        Dim btnSelType As String
        btnSelType = "Output TIN Dataset"
        ' When the dialog returns False the text is cleared, and ChangeStatus then keeps Next
        ' disabled.
        If prepareDesPathName(btnSelType, ESRIOutGDBTIN, Me) = True Then
            txtResult.Text = ESRIOutGDBTIN.FullName
        Else
            txtResult.Text = String.Empty
        End If
        ChangeStatus()
    End Sub
    ''' <summary>
    ''' Enables Next only when a layer is selected and the output text is non-empty. Example: with a
    ''' layer chosen but txtResult still empty, Next stays off.
    ''' </summary>
    Private Sub ChangeStatus()
        Dim RES2 As String
        RES2 = String.Empty
        If cmbLay.SelectedIndex < 0 Then
            Wizard1.CurrentPage.NextEnabled = False
            Exit Sub
        End If
        If txtResult.Text = String.Empty Then
            Wizard1.CurrentPage.NextEnabled = False
        Else
            Wizard1.CurrentPage.NextEnabled = True
        End If
    End Sub

    Private Sub txtAltitude_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtAltitude.KeyPress
        ' A True result from AllowOnlyNumber marks the key as handled, which suppresses the
        ' keystroke in the text box.
        e.Handled = AllowOnlyNumber(sender, e.KeyChar, False)
    End Sub
    Private Sub txtAzimuth_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtAzimuth.KeyPress
        e.Handled = AllowOnlyNumber(sender, e.KeyChar, False)
    End Sub
#End Region

#Region "Buttons settings"
    ''' <summary>
    ''' Finish needs a selected layer and at least one property. If hillshade is checked, it also
    ''' needs azimuth and altitude texts that are numbers. Every checkbox and angle text change
    ''' reruns this check.
    ''' </summary>
    Private Sub ChangeStatus2()
        If cmbLay.SelectedIndex < 0 Then
            Wizard1.CurrentPage.FinishEnabled = False
            Exit Sub
        End If

        ' With no option ticked there is nothing to compute, so Finish stays off.
        If chkElevation.Checked = False And chkSlope.Checked = False And chkAspect.Checked = False And chkArea.Checked = False And chkHill.Checked = False Then
            Wizard1.CurrentPage.FinishEnabled = False
            Exit Sub
        End If
        If chkHill.Checked = True Then
            If Not IsNumeric(txtAzimuth.Text) Or Not IsNumeric(txtAltitude.Text) Then
                Wizard1.CurrentPage.FinishEnabled = False
                Exit Sub
            End If
        End If
        Wizard1.CurrentPage.FinishEnabled = True
    End Sub
    Private Sub chkHill_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkHill.CheckedChanged
        ' The azimuth and altitude frame is visible only while hillshade is ticked; the values are
        ' still checked in ChangeStatus2 only in that case.
        If chkHill.Checked = True Then fraHill.Visible = True Else fraHill.Visible = False
        ChangeStatus2()
    End Sub
    Private Sub chkElevation_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkElevation.CheckedChanged
        ChangeStatus2()
    End Sub
    Private Sub chkSlope_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkSlope.CheckedChanged
        ChangeStatus2()
    End Sub
    Private Sub chkAspect_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkAspect.CheckedChanged
        ChangeStatus2()
    End Sub
    Private Sub chkArea_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkArea.CheckedChanged
        ChangeStatus2()
    End Sub
    ''' <summary>
    ''' Text changes catch pasted or deleted text as well as typed characters, keeping the IsNumeric
    ''' check current.
    ''' </summary>
    Private Sub txtAzimuth_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtAzimuth.TextChanged
        ChangeStatus2()
    End Sub
    Private Sub txtAltitude_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtAltitude.TextChanged
        ChangeStatus2()
    End Sub


#End Region

End Class
End Namespace
