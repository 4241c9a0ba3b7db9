' Runs a COGO inverse operation on a line layer through a two-page wizard. The constructor fills
' the layer combo with line layers, or warns and closes the form when there are none. Picking a
' layer reveals the output and option controls, and picking an output class fills pClassStruct;
' CheckNextString enables Next only once both are set. Moving on from the second page enables
' Finish. Finish turns the option buttons, check boxes and numeric fields into arguments for
' UpdClass.ET_CogoInverseRun, shows the outcome in a LinearReport dialog and then closes the
' wizard.
#Region "Imports"
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
#End Region


Namespace RaldeLia
Partial Public Class CogoInverseWizard

    'used for classname
    Private pClassStruct As WizardStCtrlClasses.stClassSelect
    Private stAttributeInfo As WizardStCtrlClasses.stClassSelect
    ''' <summary>
    ''' Created once in the constructor and used only by Finish to run the operation.
    ''' </summary>
    Private UpdClass As etgw_100_92.WGTEGeneralFR

    Public Sub New()
        ' Processes pending window messages before the designer controls are built.
        DoEvents()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        Dim pColl As New Collection
        ' The returned collection replaces the one created above, so a Nothing result is possible
        ' and is checked separately from an empty one.
        pColl = GetLayers("line")

        ' Both the Nothing case and the empty case show the same message and close, so the combo
        ' is never filled with zero layers.
        If pColl Is Nothing Then
            Dim vbm As MsgBoxResult = MsgBox(ID_NO_LINELAYER, MsgBoxStyle.OkOnly, ID_UTILITYNETWORKEDITING)
            Me.Close()
            Exit Sub
        ElseIf pColl.Count = 0 Then
            Dim vbm As MsgBoxResult = MsgBox(ID_NO_LINELAYER, MsgBoxStyle.OkOnly, ID_UTILITYNETWORKEDITING)
            Me.Close()
            Exit Sub
        End If

        'Inizialize combos
        Dim i As Integer

        ' Collection is 1-based, so the loop runs from 1 to Count inclusive.
        For i = 1 To pColl.Count
            Me.cmbLay.Items.Add(pColl.Item(i))
        Next i

        UpdClass = New etgw_100_92.WGTEGeneralFRClass

        ' Both pages share the same help text.
        Me.WizardPage1.HelpText = ID_LABS0_CogoInverse
        Me.WizardPage2.HelpText = Me.WizardPage1.HelpText


    End Sub

    ''' <summary>
    ''' F1 opens the same help topic as the wizard's Help button.
    ''' </summary>
    Private Sub CogoInverse(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Dim KeyCode As System.Windows.Forms.Keys = eventArgs.KeyCode
        Select Case KeyCode
            Case System.Windows.Forms.Keys.F1 : LoadHTMLHelp(Me.Handle.ToInt32, ID_IDH_GUID_CogoInvWiz)
        End Select
    End Sub

    Private Sub Wizard1_HelpClick() Handles Wizard1.HelpClick
        LoadHTMLHelp(Me.Handle.ToInt32, ID_IDH_GUID_CogoInvWiz)
    End Sub

    Private Sub Wizard1_CancelClick() Handles Wizard1.CancelClick
        Dim result As MsgBoxResult = MsgBox(ID_CON_CANC_DIALOG, MsgBoxStyle.YesNo + MsgBoxStyle.Question, ID_CON_OPER_CANC)

        ' Any answer other than Yes leaves the wizard open.
        If result = MsgBoxResult.Yes Then
            Me.Close()
        End If
    End Sub

    Private Sub wizard1_OnMovenext(ByVal Page As NorlaTro.WizardPage) Handles Wizard1.OnMoveNext
        ' Only leaving the second page enables Finish.
        If Page Is WizardPage2 Then
            Call NextStepActivation()
        End If
    End Sub

    Private Sub Wizard1_FinishClick() Handles Wizard1.FinishClick

        Dim lWarning As Boolean
        Dim direction, directionType As String
        Dim lFLayer As IFeatureLayer
        Dim pApp As IApplication = m_pApp
        Dim pMxDoc As IMxDocument
        Dim pMap As IMap
        Dim pFClass As IFeatureClass


        pMxDoc = pApp.Document
        pMap = pMxDoc.FocusMap

        ' The layer is looked up by the combo's display text, so the text must match a layer in
        ' the map.
        lFLayer = GetLayerByName(cmbLay.Text)
        pFClass = lFLayer.FeatureClass

        'caption of the message boxes
        Dim frmCaption As String = Me.Text

        'point layer
        Dim stClassJoined As String = pClassStruct.fullName

        Dim bClassReplace As Boolean = pClassStruct.classReplace


        ' The mandatory-field check runs only when the chosen output class is flagged for
        ' replacement. A failure shows a red message, clears txtResult and returns before anything
        ' runs.
        Select Case bClassReplace
            Case True
                Dim bMandatory As Boolean = CheckMandatoryFields(pClassStruct.locationPath, pClassStruct.baseName, pClassStruct.locationCategory)
                Select Case bMandatory
                    Case True

                    Case Else
                        Wizard1.labDescription.Text = ID_NO_MANDATORY_OBJECT & pClassStruct.fullName & ID_NO_MANDATORY_OBJECT_TO_MISSFIELDS
                        Wizard1.labDescription.ForeColor = System.Drawing.Color.Red
                        txtResult.Text = ""
                        Exit Sub
                End Select
        End Select

        ' The last option is the fallback: if none of opType0 to opType2 is checked, for example
        ' when opType3 is checked, the direction becomes gcQUADBEARINGW.
        If opType0.Checked Then
            direction = gcAZIMUTH
        ElseIf opType1.Checked Then
            direction = gcQUADAZIMUTH
        ElseIf opType2.Checked Then
            direction = gcQUADBEARINGE
        Else
            direction = gcQUADBEARINGW
        End If

        ' If none of opUnit0 to opUnit4 is checked, gcDEFAULTUNIT is used.
        If opUnit0.Checked Then
            directionType = gcDMS
        ElseIf opUnit1.Checked Then
            directionType = gcRADS
        ElseIf opUnit2.Checked Then
            directionType = gcDEGR
        ElseIf opUnit3.Checked Then
            directionType = gcMILS
        ElseIf opUnit4.Checked Then
            directionType = gcGRAD
        Else
            directionType = gcDEFAULTUNIT
        End If

        Dim lXY, lZM As String
        ' The flags are passed as the string constants gcTRUE and gcFALSE, not as Booleans.
        If chkXY.Checked Then
            lXY = gcTRUE
        Else
            lXY = gcFALSE
        End If
        If chkZM.Checked Then
            lZM = gcTRUE
        Else
            lZM = gcFALSE
        End If

        Dim linearUnits As Integer
        Dim angularUnits As Integer
        ' A non-numeric field gets focus and Finish silently returns. CInt rounds to the nearest
        ' even integer, so "2.6" gives 3 and "2.5" gives 2.
        If Not IsNumeric(txtLinear.Text) Then
            txtLinear.Focus()
            Exit Sub
        End If
        If Not IsNumeric(txtAngular.Text) Then
            txtAngular.Focus()
            Exit Sub
        End If
        linearUnits = CInt(txtLinear.Text)
        angularUnits = CInt(txtAngular.Text)

        ' HELPPARAM is passed to the run and read afterwards: if it is still empty, the report
        ' shows ID_NO_ACTION.
        Dim HELPPARAM As String = String.Empty
        Dim EXECPARAM As String = "true"

        WriteLogFile(ID_LOGSTART, frmCaption, True)
        ' A True return means only warnings were produced; the report then shows ID_ONLYWARNING
        ' and the backup message is logged.
        lWarning = UpdClass.ET_CogoInverseRun(pFClass, stClassJoined, lXY, lZM, direction, directionType, linearUnits, angularUnits, EXECPARAM, pMap, HELPPARAM)

        Dim frmLinReport As New LinearReport

        frmLinReport.Text = frmCaption
        If lWarning = True Then
            frmLinReport.txtReport.Text = ID_ONLYWARNING
            WriteLogFile(ID_SAVEBACKUP, frmCaption, True)
            WriteLogFile(ID_LOGFILEFULL, "", False)
        Else
            If HELPPARAM = String.Empty Then
                frmLinReport.txtReport.Text = ID_NO_ACTION
            Else
                frmLinReport.txtReport.Text = HELPPARAM
            End If
            WriteLogFile(ID_LOGFILEEMPTY, frmCaption, True)
            WriteLogFile(ID_LOGFILEFULL, "", False)
        End If

        ' Places the report at the wizard's top-left corner.
        frmLinReport.StartPosition = FormStartPosition.Manual
        frmLinReport.Left = Me.Left
        frmLinReport.Top = Me.Top
        ' ShowDialog blocks, so the wizard closes only after the report is dismissed.
        Dim oRes As System.Windows.Forms.DialogResult = frmLinReport.ShowDialog()
        frmLinReport.Dispose()
        Me.Close()

        ' The COM references to the document and the map are released after the form closes.
        ComObjects.Release(pMxDoc)
        ComObjects.Release(pMap)

    End Sub

    ''' <summary>
    ''' Choosing a layer shows the output and coordinate-option controls, then re-evaluates whether
    ''' Next can be enabled.
    ''' </summary>
    Private Sub cmbLay_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbLay.SelectedIndexChanged
        Dim pFClass As IFeatureClass
        Dim pFLayer As IFeatureLayer
        Dim pGeoDataset As IGeoDataset
        Dim pSpatialReference As ISpatialReference2
        pFLayer = GetLayerByName(cmbLay.Text)
        'layer selected ---> read params
        pFClass = pFLayer.FeatureClass
        pGeoDataset = pFClass
        pSpatialReference = pGeoDataset.SpatialReference

        labS1.Visible = True
        txtResult.Visible = True
        cmdResultShape.Visible = True

        labS2.Visible = True
        chkXY.Visible = True
        chkZM.Visible = True
        'check if Next has to be enabled
        CheckNextString()
    End Sub

    Private Sub cmdResultShape_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdResultShape.Click

        ' With no layer chosen, the class picker is not opened and pClassStruct stays as it was.
        If cmbLay.SelectedIndex < 0 Then
            Dim vbm As MsgBoxResult = MsgBox(ID_NO_SHAPE, MsgBoxStyle.OkOnly, ID_SELECT_CHOOSE_LAYER)
            Exit Sub
        End If

        ' On success the chosen class's full name is shown. Otherwise the text is cleared, which
        ' keeps Next disabled.
        If ListOutObjects(ID_HELP_RESULT, pClassStruct, Me) = True Then
            Me.txtResult.Text = pClassStruct.fullName
        Else
            Me.txtResult.Text = String.Empty
        End If

        'check if Next has to be enabled
        CheckNextString()


    End Sub
    ''' <summary>
    ''' Next is enabled only when a layer is selected and an output class name is present; either
    ''' missing disables it.
    ''' </summary>
    Private Sub CheckNextString()
        If cmbLay.SelectedIndex < 0 Then
            Wizard1.CurrentPage.NextEnabled = False

        ElseIf txtResult.Text = String.Empty Then
            Wizard1.CurrentPage.NextEnabled = False
        Else
            Wizard1.CurrentPage.NextEnabled = True
        End If
    End Sub

    Private Sub txtPrec_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs)
        Dim KeyAscii As Char
        KeyAscii = eventArgs.KeyChar
        ' Setting Handled to True suppresses the key, so the validator's result decides whether
        ' the character is accepted.
        eventArgs.Handled = Validate_Field(CType(eventSender, TextBox), KeyAscii, False)
    End Sub

    Private Sub WizardPage1_BackClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        NextStepActivation()
    End Sub

    Private Sub NextStepActivation()
        Wizard1.CurrentPage.FinishEnabled = True
    End Sub

    ''' <summary>
    ''' Each direction option shows its own Tag text in labDirType; the Finish handler reads the
    ''' Checked states, not this label.
    ''' </summary>
    Private Sub opType0_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles opType0.Click
        labDirType.Text = opType0.Tag.ToString()
    End Sub

    Private Sub opType1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles opType1.Click
        labDirType.Text = opType1.Tag.ToString()
    End Sub

    Private Sub opType2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles opType2.Click
        labDirType.Text = opType2.Tag.ToString()
    End Sub

    Private Sub opType3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles opType3.Click
        labDirType.Text = opType3.Tag.ToString()
    End Sub

    ''' <summary>
    ''' Shared by both numeric text boxes to reject keys at typing time. The IsNumeric check in
    ''' Finish still catches pasted or incomplete values.
    ''' </summary>
    Private Sub txtLinear_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtAngular.KeyPress, txtLinear.KeyPress
        Dim KeyAscii As Char
        KeyAscii = eventArgs.KeyChar
        eventArgs.Handled = Validate_Field_Numeric(CType(eventSender, TextBox), KeyAscii)
    End Sub
End Class
End Namespace
