' Runs a station-lines operation on a line layer chosen from the current ArcMap map, writes the
' result to an output the user picks, and reports the outcome in a message dialog. The constructor
' fills the layer list and closes the form if there is nothing to list. Choosing a layer sets the
' unit labels and which length modes are allowed. Choosing the output fills newLayer through
' SaveFile. HabilitarUI gates Next on a layer and an output name, VerifFields gates Finish on the
' numeric inputs, and the Finish handler reads both the controls and newLayer.
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

Namespace RaldeLia
Public Class StationLinesWizard
    Dim LineLayer As IDTFeatureLayer
    ''' <summary>
    ''' Output description filled by SaveFile in cmdResultShape_Click; the Finish handler reads its
    ''' full name, replace flag and location from it.
    ''' </summary>
    Dim newLayer As IDTFeatureLayer
    ''' <summary>
    ''' Created once in the constructor and used by the Finish handler to run the station-lines
    ''' operation.
    ''' </summary>
    Dim oWGTEGeneralFR As etgw_100_92.WGTEGeneralFR


    Sub New()
        MyBase.New()

        'Se llama a InitializeComponent
        Application.DoEvents()
        InitializeComponent()
        Dim Layers As Collection

        Dim i As Integer

        Layers = New Collection
        Layers = modLayers.CollectionLayersMap(LayerLinear)
        ' A Nothing result and an empty collection are handled the same way: an error box, then
        ' the form closes.
        If Layers Is Nothing Then
            MsgBox("There aren't polygon layers.", MsgBoxStyle.OkOnly, "Error")
            Me.Close()
            Exit Sub
        Else
            If (Layers.Count = 0) Then
                MsgBox("There aren't polygon layers.", MsgBoxStyle.OkOnly, "Error")
                Me.Close()
                Exit Sub
            End If
        End If
        ' The Collection is 1-based, so the loop runs from 1 to Count.
        For i = 1 To Layers.Count
            cmbLay.Items.Add(Layers.Item(i))
        Next i
        'create general FR to work with
        oWGTEGeneralFR = New etgw_100_92.WGTEGeneralFR
        WizardPage1.HelpText = "Save as new Theme."
        WizardPage2.HelpText = WizardPage1.HelpText
    End Sub

    Private Sub StationLinesWizard_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Dim KeyCode As System.Windows.Forms.Keys = eventArgs.KeyCode
        Select Case KeyCode
            Case vbKeyF1
                modFunctionsWizards.ShowHelp(Me.Handle.ToInt32, "BaseWizards.chm")
        End Select
    End Sub

    Private Sub Wizard1_HelpClick() Handles Wizard1.HelpClick
        modFunctionsWizards.ShowHelp(Me.Handle.ToInt32, "BaseWizards.chm")
    End Sub

    Private Sub Wizard1_CancelClick() Handles Wizard1.CancelClick
        Dim Stat As MsgBoxResult = MsgBox("Stop the Wizards process?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, "Stop process")
        Select Case Stat
            Case MsgBoxResult.Yes
                Me.Close()
        End Select
    End Sub

    Private Sub Wizard1_OnMoveNext(ByVal page As NorlaTro.WizardPage) Handles Wizard1.OnMoveNext
        If page Is WizardPage2 Then
            VerifFields()
        End If
    End Sub

    Private Sub Wizard1_FinishClick() Handles Wizard1.FinishClick
        Dim app As IApplication = ArcMap.Application
        Dim pMxDoc As IMxDocument = CType(app.Document, IMxDocument)
        Dim pMap As IMap = pMxDoc.FocusMap
        Dim NameForm As String = Me.Text

        Dim LayResult As String
        Dim layername As String = cmbLay.Text
        Dim outputName As String = newLayer.fullName

        ' When the chosen output replaces an existing class, that class must still exist. If it
        ' does not, the wizard shows a red message, clears the output box and stays open.
        If newLayer.classReplace Then
            If DataExist(newLayer.locationPath, newLayer.baseName, newLayer.locationCategory) = False Then
                Wizard1.labDescription.Text = "The polygon theme you selected""" & newLayer.fullName & """not exist."
                Wizard1.labDescription.ForeColor = Color.Red
                txtResult.Text = ""
                Exit Sub
            End If
        End If
        ' This is a first value only; the length-mode branch below sets the size again.
        Dim dStationSize As Double
        If IsNumeric(txtLen.Text) Then
            dStationSize = txtLen.Text
        Else
            dStationSize = 0
        End If
        ' Converted implicitly from the text. VerifFields disables Finish while this text is not a
        ' positive number.
        Dim dTickSize As Double = txtStationDist.Text
        Dim sStyle As String
        ' Side style from the radio buttons: opSide0 gives Both, opSide1 gives Left, and anything
        ' else gives Right.
        If opSide0.Checked Then
            sStyle = "Both"
        ElseIf opSide1.Checked Then
            sStyle = "Left"
        Else
            sStyle = "Right"
        End If
        Dim bInverseSide As Boolean
        Dim bVerticalSide As Boolean
        bInverseSide = opLen1.Checked
        bVerticalSide = opLen2.Checked
        Dim sPointStyle As String = String.Empty
        ' Length mode: opLen1 gives INVERSE and opLen2 gives VERTICAL, both with a size of 0.
        ' Otherwise the mode is DIRECTED and needs a numeric length. For example, with opLen0
        ' checked and "25" typed, the run gets DIRECTED and 25.
        If bInverseSide Then
            sPointStyle = "INVERSE"
            dStationSize = 0
        Else
            If bVerticalSide Then
                sPointStyle = "VERTICAL"
                dStationSize = 0
            Else
                sPointStyle = "DIRECTED"
                If IsNumeric(txtLen.Text) = False Then
                    MsgBox("The value in the length textbox must be numeric.", MsgBoxStyle.OkOnly, "Error")
                    Exit Sub
                Else
                    dStationSize = txtLen.Text
                End If
            End If
        End If
        ' The run call fills sError on failure. A non-empty sError replaces the generic
        ' not-completed text in the message form.
        Dim sError As String = String.Empty
        LayResult = "Station_Line"
        setText(" ", NameForm, True)
        'call the Function for station_line
        Dim success As Boolean = oWGTEGeneralFR.ET_StationLinesRun(layername, outputName, dTickSize, sStyle, sPointStyle, dStationSize, pMap, sError)
        'tell user about the process
        Dim oMsgForm As New MsgForm
        oMsgForm.Text = NameForm
        If success Then 'successful
            oMsgForm.rtbMessage.Text = sProcessCompleted
            'show finalize message
            setText("has been successfully created.", NameForm, True)
            'ayuda
            setText("CorrectSides.htm", "", False)
        Else 'Function was not successful
            If sError = String.Empty Then
                oMsgForm.rtbMessage.Text = sProcessNOTCompleted
            Else
                oMsgForm.rtbMessage.Text = sError
            End If
            setText("has not been created.", NameForm, True)
            setText("CorrectSides.htm", "", False)
        End If
        'put away the result form
        oMsgForm.StartPosition = FormStartPosition.Manual
        ' Puts the result dialog at the wizard's top-left corner; StartPosition Manual makes Left
        ' and Top take effect.
        oMsgForm.Left = Me.Left
        oMsgForm.Top = Me.Top
        Dim dlgres As DialogResult = oMsgForm.ShowDialog()
        oMsgForm.Dispose()
        'close the wizard
        Me.Close()
        'liberar memoria
        ReleaseObject(pMxDoc)
        ReleaseObject(pMap)
    End Sub

    ''' <summary>
    ''' Reads the selected layer's spatial reference by treating its feature class as an
    ''' IGeoDataset, then shows the unit name in both unit labels.
    ''' </summary>
    Private Sub cmbLay_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbLay.SelectedIndexChanged
        Dim Wksp As IFeatureClass
        Dim pFeatLay As IFeatureLayer
        Dim pGeoDS As IGeoDataset
        Dim pSpaRef As ISpatialReference2
        pFeatLay = modLayers.GetLineLayer(cmbLay.Text)
        Wksp = pFeatLay.FeatureClass
        pGeoDS = Wksp
        pSpaRef = pGeoDS.SpatialReference
        lblUnits.Text = modGeodatabase.UnitName(pSpaRef)
        labUnits1.Text = lblUnits.Text
        ' Inverse mode is offered only for geographic data and vertical mode only for projected
        ' data. Turning an option off also checks opLen0, so a disabled option is never left
        ' selected. Data that is neither geographic nor projected leaves only opLen0.
        If modGeodatabase.IsGeographic(Wksp) Then
            opLen1.Enabled = True
        Else
            opLen1.Enabled = False
            opLen0.Checked = True
        End If
        If modGeodatabase.IsProjected(Wksp) Then
            opLen2.Enabled = True
        Else
            opLen2.Enabled = False
            opLen0.Checked = True
        End If
        ' The output controls appear only after a layer has been chosen.
        labS1.Visible = True
        txtResult.Visible = True
        cmdResultShape.Visible = True
        HabilitarUI()
    End Sub
    Private Sub cmdResultShape_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdResultShape.Click
        Dim numSelectedIndex As Integer
        numSelectedIndex = cmbLay.SelectedIndex()
        If numSelectedIndex < 0 Then
            MsgBox("First you should select a polygon layer. ", MsgBoxStyle.OkOnly, "Error")
            Exit Sub
        End If
        ' If SaveFile returns False, the output box is cleared, so HabilitarUI turns Next back
        ' off.
        If SaveFile("Save as Station Lines Theme", newLayer, Me) Then
            txtResult.Text = newLayer.fullName
        Else
            txtResult.Text = System.String.Empty
        End If
        HabilitarUI()
    End Sub

    ''' <summary>
    ''' Next is enabled only when a layer is selected and the output box holds a name. Every other
    ''' case disables it.
    ''' </summary>
    Private Sub HabilitarUI()
        Dim numSelectedIndex As Integer
        numSelectedIndex = cmbLay.SelectedIndex()
        If numSelectedIndex < 0 Then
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
    ''' Finish is enabled only when the station distance is numeric and above zero. When opLen0
    ''' (directed) is checked, the length must also be numeric and above zero. For example, a
    ''' distance of "0" disables Finish, while a distance of "10" with opLen1 checked and an empty
    ''' length enables it.
    ''' </summary>
    Private Sub VerifFields()
        If Not IsNumeric(txtStationDist.Text) Then
            Wizard1.CurrentPage.FinishEnabled = False
            Exit Sub
        End If
        ' The text-to-number comparison is reached only after IsNumeric has passed.
        If txtStationDist.Text <= 0 Then
            Wizard1.CurrentPage.FinishEnabled = False
            Exit Sub
        End If
        If opLen0.Checked Then
            If Not IsNumeric(txtLen.Text) Then
                Wizard1.CurrentPage.FinishEnabled = False
                Exit Sub
            End If
            If txtLen.Text <= 0 Then
                Wizard1.CurrentPage.FinishEnabled = False
                Exit Sub
            End If
        End If
        Wizard1.CurrentPage.FinishEnabled = True

    End Sub

    ''' <summary>
    ''' Both text boxes share this handler, so editing either one re-checks Finish.
    ''' </summary>
    Private Sub txtStationDist_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtStationDist.TextChanged, txtLen.TextChanged
        VerifFields()
    End Sub

    Private Sub txtStationDist_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtStationDist.KeyPress, txtLen.KeyPress
        Dim KeyAscii As Char
        KeyAscii = eventArgs.KeyChar
        ' Setting Handled to True stops the key from reaching the text box; modGeodatabase decides
        ' which keys pass.
        eventArgs.Handled = modGeodatabase.KeyPressHandlerMetros(CType(eventSender, TextBox), KeyAscii, False)
    End Sub

    Private Sub opLen0_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles opLen0.CheckedChanged
    End Sub

    ''' <summary>
    ''' Clicking any length mode re-runs the check, because only opLen0 requires a valid length.
    ''' </summary>
    Private Sub opLen1_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles opLen1.Click, opLen2.Click, opLen0.Click
        VerifFields()
    End Sub

End Class
End Namespace
