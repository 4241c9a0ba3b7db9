' Runs a two-page wizard that smooths the polygons of a chosen shape polygon layer in the ArcMap
' focus map and writes them to a new output class. The constructor fills the layer list and the
' two parameter combos, or closes the form when there are no shape polygon layers. Picking a layer
' and then an output through cmdResultShape fills resultPolygons, and VerifyIfReadyToRun enables
' Next only when both are set. Moving to the second page calls setFinishEnabled. Finish reads
' every option, passes them to ET_SmoothPolygonsRun on oETFunctions, logs the outcome, shows
' EndDlg and closes the wizard.
Imports ESRI.ArcGIS.Geodatabase
Imports System.IO
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports etgw_100_92

Namespace RaldeLia
Public Class SmoothPolygonsWizard
    Dim inputShapePolygon As Ret
    ''' <summary>
    ''' Filled by GetShapePolygonOutput in cmdResultShape_Click and read at Finish for its full
    ''' name, replace flag and location parts. Next stays disabled while txtResult is empty, so
    ''' Finish is reached only after this has been set.
    ''' </summary>
    Dim resultPolygons As Ret
    ''' <summary>
    ''' Created once in the constructor and used only at Finish to run the smoothing.
    ''' </summary>
    Dim oETFunctions As WGTEGeneralFR

    Public Sub New()
        System.Windows.Forms.Application.DoEvents()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' The new Collection is replaced at once by ShapePolygonLayers. Both a Nothing result and
        ' an empty collection end with the same message and close the form before any combo is
        ' filled.
        Dim layerNames As New Collection
        layerNames = ShapePolygonLayers

        '------------------------------------------------------
        'check the number of layers
        '-----------------------------------------------------
        If layerNames Is Nothing Then
            Dim response As MsgBoxResult
            response = MsgBox(START_MESSAGE_NO_SHAPE_LAYERS, MsgBoxStyle.OkOnly, WIZARD_TITLE)
            Me.Close()
            Exit Sub
        Else
            If layerNames.Count = 0 Then
                Dim response As MsgBoxResult
                response = MsgBox(START_MESSAGE_NO_SHAPE_LAYERS, MsgBoxStyle.OkOnly, WIZARD_TITLE)
                Me.Close()
                Exit Sub
            End If
        End If

        '------------------------------------------------------------
        'filling the combobox with numbers
        '------------------------------------------------------------
        Dim i As Integer

        cmbPar1.Items.Clear()
        ' cmbPar1 offers the whole numbers 2 to 20, with 5 set as the default through Text. Finish
        ' reads the text with Convert.ToInt16, so its entries must stay integer strings.
        For i = 2 To 20
            cmbPar1.Items.Add(CStr(i))
        Next

        cmbPar1.Text = CStr(5)

        ' cmbPar2 offers 3 to 10 with a default of 3. Unlike cmbPar1, it is not cleared before the
        ' items are added.
        For i = 3 To 10
            cmbPar2.Items.Add(CStr(i))
        Next

        cmbPar2.Text = CStr(3)

        '--------------------------------------------------------
        'filling the layer combobox
        '--------------------------------------------------------
        For i = 1 To layerNames.Count
            Me.cmbLay.Items.Add(layerNames.Item(i))
        Next i

        oETFunctions = New WGTEGeneralFR

        'help
        Me.WizardPage1.HelpText = "Smooths the polygons of a Shape Polygon layer."
        ' Both pages show the same help text.
        Me.WizardPage2.HelpText = Me.WizardPage1.HelpText

    End Sub

#Region "private events"

#Region "help"
    Private Sub Form_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode
            Case System.Windows.Forms.Keys.F1
                ShowHTMLHelp(Me.Handle.ToInt32, HELP_FILE_NAME)
        End Select
    End Sub
    Private Sub Wizard1_HelpClick() Handles Wizard1.HelpClick
        ShowHTMLHelp(Me.Handle.ToInt32, HELP_FILE_NAME)
    End Sub
#End Region

    Private Sub Wizard1_CancelClick() Handles Wizard1.CancelClick
        Dim result As DialogResult
        ' MsgBox returns a MsgBoxResult, and that value is compared with DialogResult.Yes. The
        ' comparison holds because Yes has the value 6 in both enums.
        result = MsgBox(CONFIRM_WIZARD_LEAVE, MsgBoxStyle.Question + MsgBoxStyle.YesNo, TITLE_WARNING)
        If result = Windows.Forms.DialogResult.Yes Then Me.Close()
    End Sub

    Private Sub Wizard1_OnMoveNext(ByVal newpage As NorlaTro.WizardPage) Handles Wizard1.OnMoveNext

        ' Finish is re-evaluated only on entering the second page, using the choices made up to
        ' that point.
        If newpage Is WizardPage2 Then
            '------------------------------------------------------
            'final results
            '-------------------------------------------------------
            Call setFinishEnabled()
        End If

    End Sub

    ''' <summary>
    ''' Builds every run argument from the controls, stops early if the output check fails, then
    ''' runs, reports and closes.
    ''' </summary>
    Private Sub Wizard1_FinishClick() Handles Wizard1.FinishClick

        Dim runPassed As Boolean
        Dim passedCheck As Boolean
        Dim errorMessage As String
        Dim algorithm As String
        Dim aDensifyMaxOffset As Double
        Dim aGeneralizeMaxOffset As Double

        Dim aMinorVersion As Short
        Dim numPars As Short

        '-------------------------------------------------------
        'access the map
        '-------------------------------------------------------
        Dim aApplication As ESRI.ArcGIS.Framework.IApplication
        aApplication = My.ArcMap.Application

        Dim aMxDocument As ESRI.ArcGIS.ArcMapUI.IMxDocument
        aMxDocument = aApplication.Document
        Dim aMap As ESRI.ArcGIS.Carto.IMap
        aMap = aMxDocument.FocusMap

        '--------------------------------------------------------
        'run the function
        '--------------------------------------------------------
        Dim aTitle As String = Me.Text
        Dim FeatureClassName As String = cmbLay.Text
        ' The full output name chosen in cmdResultShape_Click becomes the output argument of the
        ' run.
        Dim outPoints As String = resultPolygons.fullName
        Dim overWrite As Boolean = resultPolygons.classReplace
        '-----------------------------------------------------------
        'check if the output exists
        '-----------------------------------------------------------
        If overWrite = True Then
            If checkOutput(resultPolygons.locationPath, resultPolygons.baseName, resultPolygons.locationCategory) = False Then
                Me.Wizard1.labDescription.Text = END_MSG_CLASS_ALREADY_EXISTS & resultPolygons.fullName & ". " & END_MSG_CLASS_NOT_CREATED
                Me.Wizard1.labDescription.ForeColor = Color.Red
                Me.txtResult.Text = ""
                Exit Sub
            End If
        End If

        ' Each of the first three option buttons maps to a fixed algorithm string. The fourth
        ' string is used when none of those three is checked.
        If opBezier.Checked = True Then
            algorithm = "TAndrea_1985"
        ElseIf opB.Checked = True Then
            algorithm = "B-String"
        ElseIf opT.Checked = True Then
            algorithm = "Bezier"
        Else
            algorithm = "Andrea_Shatter"
        End If

        passedCheck = False

        ' Convert.ToInt16 throws on text that is not a whole number in Int16 range, so a typed
        ' value such as 5.5 would raise an exception here.
        numPars = Convert.ToInt16(cmbPar1.Text)
        aMinorVersion = Convert.ToInt16(cmbPar2.Text)

        ' An offset is 0 when its box is unchecked or empty. TryParse also sets 0 when parsing
        ' fails, so "abc" gives 0, while "12.5" gives 12.5 under the current culture.
        If chkDensify.Checked = True Then
            If txtDensify.Text = String.Empty Then
                aDensifyMaxOffset = 0
            Else
                Double.TryParse(txtDensify.Text, aDensifyMaxOffset)
            End If
        Else
            aDensifyMaxOffset = 0
        End If

        If chkGeneralize.Checked = True Then
            If txtGeneralize.Text = String.Empty Then
                aGeneralizeMaxOffset = 0
            Else
                Double.TryParse(txtGeneralize.Text, aGeneralizeMaxOffset)
            End If
        Else
            aGeneralizeMaxOffset = 0
        End If

        errorMessage = ""
        Dim aComments As String = "clean_cookies="
        ' The log gets "Started" before the run, then either "Completed" or "Failed", each
        ' followed by an outputs line.
        Call ETGWLog.WriteToLog("Started", aTitle, True)
        runPassed = oETFunctions.ET_SmoothPolygonsRun(FeatureClassName, outPoints, algorithm, numPars, aMinorVersion, passedCheck, aComments, aMap, errorMessage, aDensifyMaxOffset, aGeneralizeMaxOffset)

        '-------------------------------------------------------
        'report the results
        '-------------------------------------------------------
        Dim endForm As New EndDlg
        endForm.Text = aTitle
        If runPassed = True Then
            endForm.lblMessage.Text = SUCCESS_MSG
            Call ETGWLog.WriteToLog("Completed", aTitle, True)
            Call ETGWLog.WriteToLog(END_MSG_OUTPUTS_CREATED, "", False)
        Else

            ' When the run fails without returning a message, the generic failure text is shown
            ' instead.
            If errorMessage = String.Empty Then
                endForm.lblMessage.Text = FAILED_JOB
            Else
                endForm.lblMessage.Text = errorMessage
            End If
            Call ETGWLog.WriteToLog("Failed", aTitle, True)
            Call ETGWLog.WriteToLog(END_MSG_OUTPUTS_NOT_CREATED, "", False)
        End If
        ' Manual positioning puts the end dialog at the wizard's top-left corner.
        endForm.StartPosition = FormStartPosition.Manual
        endForm.Left = Me.Left
        endForm.Top = Me.Top
        '
        Dim dsw As DialogResult = endForm.ShowDialog()
        ' The dialog is modal, so it is disposed only after the user closes it.
        endForm.Dispose()
        '-------------------------------------------------------------

        Me.Close()
        ' The document and map COM references are released only after the wizard has closed.
        ReleaseComObject(aMxDocument)
        ReleaseComObject(aMap)

    End Sub

    ''' <summary>
    ''' Choosing a layer shows the output controls and sets labUnits to the layer's spatial
    ''' reference description, the units that the offset boxes are expressed in.
    ''' </summary>
    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged

        Me.labS1.Visible = True
        Me.txtResult.Visible = True
        Me.cmdResultShape.Visible = True

        '------------------------------------------------
        'this is a polygon layer
        '-----------------------------------------------
        Dim aFeatureLayer As IFeatureLayer
        ' The layer is found by its displayed name. Its feature class is then cast to IGeoDataset
        ' to reach the spatial reference.
        aFeatureLayer = cGetFeatureLayer(cmbLay.Text)
        Dim aFeatureClass As IFeatureClass
        aFeatureClass = aFeatureLayer.FeatureClass

        Dim aDataset As IGeoDataset
        aDataset = aFeatureClass
        Dim aSpatialRef As ISpatialReference2
        aSpatialRef = aDataset.SpatialReference
        Me.labUnits.Text = ESRISpatialReferenceDescription(aSpatialRef)

        VerifyIfReadyToRun()

    End Sub

    Private Sub cmdResultShape_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdResultShape.Click
        ' An output can only be chosen once a layer is selected.
        If cmbLay.SelectedIndex < 0 Then
            MsgBox(WARNING_MSG_NO_OUTPUT, MsgBoxStyle.OkOnly, TITLE_WARNING)
            Exit Sub
        End If
        Dim titleStr As String
        titleStr = "Select the output polygons name and path location"
        ' GetShapePolygonOutput fills resultPolygons. On success the full name is shown. On
        ' failure txtResult is emptied, which keeps Next disabled.
        If GetShapePolygonOutput(titleStr, Me.resultPolygons, Me) = True Then
            txtResult.Text = resultPolygons.fullName
        Else
            txtResult.Text = String.Empty
        End If
        VerifyIfReadyToRun()

    End Sub

    ''' <summary>
    ''' Next is enabled only when a layer is selected and txtResult holds an output name.
    ''' </summary>
    Private Sub VerifyIfReadyToRun()
        Dim Warning As String = String.Empty

        If Me.cmbLay.SelectedIndex < 0 Then
            Me.Wizard1.CurrentPage.NextEnabled = False
            Exit Sub
        End If

        If Me.txtResult.Text = String.Empty Then
            Me.Wizard1.CurrentPage.NextEnabled = False
        Else
            Me.Wizard1.CurrentPage.NextEnabled = True
        End If

    End Sub

    Private Sub NumericOnly(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim key As System.Windows.Forms.TextBox
        Dim KeyPressed As Char
        key = CType(sender, TextBox)
        KeyPressed = e.KeyChar
        ' Setting e.Handled to True suppresses the typed character. EnhanceTextboxDoubleKeypress
        ' decides which keys are kept.
        e.Handled = EnhanceTextboxDoubleKeypress(key, KeyPressed, False)

    End Sub
    ''' <summary>
    ''' Finish is enabled only when a layer is selected and each checked offset option has non-empty
    ''' text.
    ''' </summary>
    Private Sub setFinishEnabled()
        If Me.cmbLay.SelectedIndex < 0 Then
            Me.Wizard1.CurrentPage.FinishEnabled = False
            Exit Sub
        End If

        If Me.chkDensify.Checked = True Then
            If Me.txtDensify.Text = String.Empty Then
                Me.Wizard1.CurrentPage.FinishEnabled = False
                Exit Sub
            End If
        End If

        If Me.chkGeneralize.Checked = True Then
            If Me.txtGeneralize.Text = String.Empty Then
                Me.Wizard1.CurrentPage.FinishEnabled = False
                Exit Sub
            End If
        End If


        Me.Wizard1.CurrentPage.FinishEnabled = True


    End Sub

    ''' <summary>
    ''' The Bezier option hides the second parameter, but Finish still reads cmbPar2 and passes its
    ''' value to the run.
    ''' </summary>
    Private Sub opBezier_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles opBezier.Click
        Me.cmbPar2.Visible = False
        Me.labPar2.Visible = False
    End Sub

    Private Sub opB_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles opB.Click
        ' With this option the second parameter is labelled as a distance.
        Me.labPar2.Text = "Distance"
        Me.cmbPar2.Visible = True
        Me.labPar2.Visible = True

    End Sub
    Private Sub opT_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles opT.Click
        ' With this option the second parameter is labelled as a factor.
        Me.labPar2.Text = "Factor"
        Me.cmbPar2.Visible = True
        Me.labPar2.Visible = True
    End Sub

    Private Sub generalizeKeypress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtGeneralize.KeyPress
        Dim key As System.Windows.Forms.TextBox
        Dim KeyPressed As Char
        key = CType(sender, TextBox)
        KeyPressed = e.KeyChar
        ' The generalize offset box keeps only the keystrokes that EnhanceTextboxDoubleKeypress
        ' accepts.
        e.Handled = EnhanceTextboxDoubleKeypress(key, KeyPressed, False)

    End Sub


    Private Sub densifyKeypress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtDensify.KeyPress
        Dim key As System.Windows.Forms.TextBox
        Dim KeyPressed As Char
        key = CType(sender, TextBox)
        KeyPressed = e.KeyChar
        ' The densify offset box uses the same key filter as the generalize box.
        e.Handled = EnhanceTextboxDoubleKeypress(key, KeyPressed, False)

    End Sub

    ''' <summary>
    ''' labUnits is shared by both offset boxes. It is hidden only when both the generalize and
    ''' densify boxes are unchecked.
    ''' </summary>
    Private Sub chkGen_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkGeneralize.CheckedChanged
        If Me.chkGeneralize.Checked = True Then
            Me.labGeneralize.Visible = True
            Me.txtGeneralize.Visible = True
            Me.labUnits.Visible = True
        Else
            Me.labGeneralize.Visible = False
            Me.txtGeneralize.Visible = False
            If Me.chkDensify.Checked = False Then
                Me.labUnits.Visible = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Mirrors the generalize handler, with the same shared rule for labUnits.
    ''' </summary>
    Private Sub chkDensify_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkDensify.CheckedChanged
        If Me.chkDensify.Checked = True Then
            Me.labDensify.Visible = True
            Me.txtDensify.Visible = True
            Me.labUnits.Visible = True
        Else
            Me.labDensify.Visible = False
            Me.txtDensify.Visible = False
            If Me.chkGeneralize.Checked = False Then
                Me.labUnits.Visible = False
            End If
        End If
    End Sub

#End Region

#Region "private sub"
#End Region

End Class
End Namespace
