' Drives a two-page ArcMap wizard that exports the nodes of a chosen layer into an output feature
' class. The constructor fills the layer combo and creates the export object. Picking a layer
' fills the field list. Choosing an output through the save dialog stores the target in m_name,
' and Next stays disabled until both a layer and an output exist. The node-type checkboxes keep
' each other and the Finish button in step. FinishClick gathers the layer, output, flags and field
' into one ET_ExportNodesRun call, shows the outcome in a log dialog and closes the wizard.
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.esriSystem

Namespace RaldeLia
Public Class ExportNodesWizard
    ' ''' <summary>
    ' ''' Output feature class chosen by the user.
    ' ''' </summary>
    Dim m_name As clsGeneral.OutputName

    'FEATURECREATIONFRAMEWORK object
    Dim thisgeneralclass As etgw_100_92.WGTEGeneralFR

    Public Sub New()

        MyBase.New()

        ' Handles pending window messages before the designer builds the form's controls.
        Application.DoEvents()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'load the layer definitions of all line layers
        Dim colLayers As New Collection
        ' A Nothing result and an empty collection are handled the same way: the user is told
        ' there are no usable layers and the form is closed before the combo or the export object
        ' is set up.
        colLayers = GisUtility.LoadLayerDefinitions(False)
        If (colLayers Is Nothing) Then
            MsgBox(modDeclarations.m_sSpace1 & modDeclarations.m_sNoPolyLayers _
                    , MsgBoxStyle.OkOnly, _
                    modDeclarations.sWizardName)
            Me.Close()
            Exit Sub
        End If
        If colLayers.Count = 0 Then
            MsgBox(modDeclarations.m_sSpace1 & modDeclarations.m_sNoPolyLayers _
                , MsgBoxStyle.OkOnly, _
                modDeclarations.sWizardName)
            Me.Close()
            Exit Sub

        Else
            'populate combo boxes with layer names
            For i = 1 To colLayers.Count
                cmbLay.Items.Add(colLayers.Item(i))
            Next
        End If

        'FEATURECREATIONFRAMEWORK object
        thisgeneralclass = New etgw_100_92.WGTEGeneralFR

        ' Both pages share this help text, which Check_BeforeFinish puts back into the description
        ' label once the warning no longer applies.
        Me.WizardPage1.HelpText = "Default T"
        Me.WizardPage2.HelpText = Me.WizardPage1.HelpText
    End Sub


    Private Sub ExportNodesWizard_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.F1 Then
            ' F1 opens the same help as the wizard's Help button, using the form's window handle
            ' and m_sHelpPath.
            w32.ShowHelp(Me.Handle.ToInt32, (m_sHelpPath))
        End If
    End Sub


    ''' <summary>
    ''' Allows user to show help in current dialog
    ''' </summary>
    ''' <remarks>Attaches to the Wizard's HelpClick event</remarks>
    Private Sub HelpClick() Handles Wizard1.HelpClick
        w32.ShowHelp((Me.Handle.ToInt32()), (m_sHelpPath))

    End Sub

    ''' <summary>
    ''' Allows user to cancel progress
    ''' </summary>
    ''' <remarks>Attaches to the Wizard's CancelClick event</remarks>
    Private Sub CancelClick() Handles Wizard1.CancelClick
        ' Display a message box that asks the user if they want to exit the dialog.

        Dim result As MsgBoxResult = MsgBox(modDeclarations.m_sSpace1 & modDeclarations.m_sStoppingWizard _
            , MsgBoxStyle.Question + MsgBoxStyle.YesNo, _
            modDeclarations.sWizardName)

        ' Any answer other than Yes leaves the wizard open with its current state untouched.
        If result = MsgBoxResult.Yes Then
            Me.Close()
        End If

    End Sub

    ''' <summary>
    ''' Checks the selected node types when the second page is shown
    ''' </summary>
    ''' <param name="obj"></param>
    ''' <remarks>Attaches to the Wizard's OnMoveNext event</remarks>
    Private Sub Wizard1_OnMoveNext(ByVal obj As NorlaTro.WizardPage) Handles Wizard1.OnMoveNext

        If obj Is Me.WizardPage2 Then
            ' Running the check here makes the Finish button and warning match the checkboxes
            ' before the user can press Finish, even if no checkbox has been clicked yet.
            Call Check_BeforeFinish()
        End If
    End Sub


    ''' <summary>
    ''' Needs to be executed once user clicks on Finish button.
    ''' </summary>
    ''' <remarks>Attaches to the Wizard's FinishClick event</remarks>
    Private Sub FinishClick() Handles Wizard1.FinishClick
        '---------------------------------------------------------
        'called if when the Finish button is clicked
        '---------------------------------------------------------
        Dim pAp As IApplication = clsGeneral.Application

        Dim pMxDoc As IMxDocument
        pMxDoc = pAp.Document

        Dim pFocusMap As IMap
        pFocusMap = pMxDoc.FocusMap

        Dim sCaption As String = Me.Text
        Dim sLayerName As String = Me.cmbLay.Text
        Dim pWizManager As etgw_100_92._WGTEGeneralFR = thisgeneralclass
        Dim sFullName As String = m_name.fullName
        ' classReplace is set by the save dialog. When it is true, the target must already exist,
        ' so its presence is checked before any export work starts.
        Dim bCheckError As Boolean = m_name.classReplace

        If bCheckError = True Then
            If Not clsGeneral.check_TableExists(m_name.locationPath, m_name.baseName, m_name.locationCategory) Then
                ' The wizard stays open after this error. Clearing txtResult forces the user to
                ' pick an output again.
                Me.Wizard1.labDescription.Text = modDeclarations.m_sErrNoTable & m_name.fullName & modDeclarations.m_sErrNoTable2
                Me.Wizard1.labDescription.ForeColor = Color.Red
                Me.txtResult.Text = ""
                Exit Sub
            End If
        End If

        Dim bAllNodes As Boolean
        Dim bDanglers As Boolean
        Dim bPseudo As Boolean
        ' When chkAll is checked, all three flags are set to true whatever the individual boxes
        ' show. Otherwise each flag copies exactly one checkbox.
        If Me.chkAll.Checked Then
            bAllNodes = True
            bDanglers = True
            bPseudo = True
        Else
            If Me.chkDangling.Checked Then
                bAllNodes = True
            Else
                bAllNodes = False
            End If
            If Me.chkPseudo.Checked Then
                bDanglers = True
            Else
                bDanglers = False
            End If
            If Me.chkRegular.Checked Then
                bPseudo = True
            Else
                bPseudo = False
            End If
        End If
        ' The text of the currently selected entry in lstFields is passed as the field argument.
        ' PopulateFields preselects the OID field, so a value is normally present.
        Dim sFieldList As String = Me.lstFields.Items(Me.lstFields.SelectedIndex).ToString

        Dim sLogInfo As String = String.Empty
        Dim sStatusCaption As String = modDeclarations.sWizardName

        ' The caption is logged before the run, and the caption plus an empty line are logged
        ' again afterwards on both the success and the failure paths.
        modLog.WriteToLog(modDeclarations.sWizardName, sCaption, True)

        Dim resu As Boolean = pWizManager.ET_ExportNodesRun(sLayerName, sFullName, bAllNodes, bDanglers, _
                                                        bPseudo, sStatusCaption, sFieldList, pFocusMap, sLogInfo)

        Dim pfrmLogDialog As frmLogDialog = New frmLogDialog
        pfrmLogDialog.Text = sCaption
        If resu = True Then   'normal process
            pfrmLogDialog.Label2.Text = m_sStdStatusMsg1
            modLog.WriteToLog(modDeclarations.sWizardName, sCaption, True)
            modLog.WriteToLog(modDeclarations.sWizardName, "", False)
        Else
            ' On failure, the detail returned through sLogInfo is shown when there is one.
            ' Otherwise a generic message is used.
            If sLogInfo = String.Empty Then
                pfrmLogDialog.Label2.Text = m_sMsgBoxText05
            Else
                pfrmLogDialog.Label2.Text = sLogInfo
            End If
            modLog.WriteToLog(modDeclarations.sWizardName, sCaption, True)
            modLog.WriteToLog(modDeclarations.sWizardName, "", False)

        End If

        ' Manual positioning puts the log dialog's top-left corner at the wizard's own position,
        ' so it appears over the wizard.
        pfrmLogDialog.StartPosition = FormStartPosition.Manual
        pfrmLogDialog.Left = Me.Left
        pfrmLogDialog.Top = Me.Top

        pfrmLogDialog.ShowDialog()
        pfrmLogDialog.Dispose()

        ' The wizard closes only after the modal log dialog has been dismissed and disposed. The
        ' map and document COM references are released last.
        Me.Close()

        modCOM.ReleaseComObject(pMxDoc)

        modCOM.ReleaseComObject(pFocusMap)

    End Sub

    Public Sub cmdResultShape_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdResultShape.Click
        'SaveFileDialog to ask where the output point shapefile should be stored
        If Me.cmbLay.SelectedIndex < 0 Then
            'there is no selected layer in the combo
            MsgBox(m_sMsgBoxText03, MsgBoxStyle.OkOnly, m_sCapErr)
            ' Without a selected layer the save dialog is never opened, so m_name and txtResult
            ' keep their previous values.
            Exit Sub
        End If

        'returns the name of the new layer
        If clsGeneral.SaveFeatureClass(m_sFeatLyr05, m_name, Me) Then
            ' SaveFeatureClass fills m_name, and its fullName is shown. A false return, for
            ' example when the dialog is cancelled, empties txtResult, and that in turn disables
            ' Next below.
            Me.txtResult.Text = m_name.fullName
        Else
            Me.txtResult.Text = String.Empty
        End If

        AddReplacingPage2()

    End Sub


    Public Sub cmbLay_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbLay.SelectedIndexChanged

        ' The output controls are revealed only once a layer has been picked, so an output can
        ' never be chosen before a layer.
        Me.cmdResultShape.Visible = True
        Me.txtResult.Visible = True
        Me.labS1.Visible = True

        PopulateFields(Me.cmbLay.Text)

        ' Changing the layer keeps any output already chosen, so Next may become enabled straight
        ' away.
        AddReplacingPage2()

    End Sub
    ''' <summary>
    ''' Re-evaluates the Next button after every layer or output change. For example, if a layer is
    ''' selected but the save dialog was cancelled, txtResult is empty and Next stays disabled.
    ''' </summary>
    Private Sub AddReplacingPage2()

        'Enable next button only when a layer and an output name have been selected
        Dim iLayer As Integer = Me.cmbLay.SelectedIndex
        If iLayer < 0 Then
            Wizard1.CurrentPage.NextEnabled = False
            Exit Sub
        End If
        If Me.txtResult.Text = String.Empty Then
            Wizard1.CurrentPage.NextEnabled = False
            Exit Sub

        Else
            Wizard1.CurrentPage.NextEnabled = True

        End If
    End Sub

    Private Sub chkAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAll.Click
        ' Checking chkAll ticks all three boxes. Unchecking it leaves them as they are.
        If Me.chkAll.Checked Then
            Me.chkDangling.Checked = True
            Me.chkPseudo.Checked = True
            Me.chkRegular.Checked = True
        End If

        Check_BeforeFinish()
    End Sub
    Private Sub chkOther_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkDangling.Click, _
    chkPseudo.Click, chkRegular.Click
        ' Unchecking any single box clears chkAll. Checking the last of the three unchecked boxes
        ' sets chkAll again, so chkAll always matches the three boxes. Checked is read through
        ' late binding on sender.
        If Not sender.Checked Then
            Me.chkAll.Checked = False
        Else
            If Me.chkDangling.Checked And Me.chkPseudo.Checked And Me.chkRegular.Checked Then
                Me.chkAll.Checked = True
            End If
        End If

        Check_BeforeFinish()
    End Sub
    Private Sub Check_BeforeFinish()

        ' Finish is allowed only when at least one node type is checked. With none checked, a red
        ' warning replaces the help text.
        If Not Me.chkDangling.Checked And Not Me.chkPseudo.Checked And Not Me.chkRegular.Checked Then
            Me.Wizard1.labDescription.Text = m_sWarning05
            Me.Wizard1.labDescription.ForeColor = Color.Red
            Me.Wizard1.CurrentPage.FinishEnabled = False
        Else
            Me.Wizard1.labDescription.Text = Me.Wizard1.CurrentPage.HelpText
            Me.Wizard1.labDescription.ForeColor = SystemColors.ControlText
            Me.Wizard1.CurrentPage.FinishEnabled = True
        End If
    End Sub

    Private Sub PopulateFields(sLayerName As String)
        Dim thisFeatLyr As IFeatureLayer = GetLayerByName(sLayerName)
        Dim pIFieldsIn As IFields = thisFeatLyr.FeatureClass.Fields
        Dim pIField As IField = Nothing

        Me.lstFields.Items.Clear()
        ' Blob, geometry and date fields are left out of the list. Every other field type is added
        ' in field order.
        For i As Integer = 0 To pIFieldsIn.FieldCount - 1
            pIField = pIFieldsIn.Field(i)

            If pIField.Type <> esriFieldType.esriFieldTypeBlob And _
                      pIField.Type <> esriFieldType.esriFieldTypeGeometry And _
                      pIField.Type <> esriFieldType.esriFieldTypeDate Then
                Dim index As Integer = Me.lstFields.Items.Add(pIField.Name)
            End If
            ' Setting Text to the OID field's name selects that entry, so the OID field is the
            ' default choice passed to the export.
            If pIField.Type = esriFieldType.esriFieldTypeOID Then
                Me.lstFields.Text = pIField.Name
            End If

        Next
    End Sub

End Class

End Namespace
