' A two-page wizard collects an input vector layer, an output class, a fuzzy factor, a second
' layer and an operator, then passes them to etgwGeneralFR.ET_AdvancedMergeRun against the focused
' map. The constructor fills cmbLay. Picking an input layer refills cmbLay2 without that layer and
' suggests a fuzzy factor with its units. DisplayNScenario enables Next once both an input layer
' and an output name exist, while DisplayFields re-checks the input layer and fuzzy text and
' enables Finish once a second layer is chosen. pTemplateLayer1 carries the chosen output into
' FinishClick, which shows the outcome in a WzResult dialog and closes the wizard.
Imports NorlaTro
Imports etgw_100_92

Namespace RaldeLia
Public Class AdvancedMergeWizard
    Dim nomcommand As String
    ''' <summary>
    ''' Set to the suggested value when an input layer is picked; FinishClick overwrites it with the
    ''' number parsed from txtFuzzy before the run.
    ''' </summary>
    Dim fuzzyFactor As Double
    ''' <summary>
    ''' Set through the output dialog on page 1; FinishClick reads its fullName, classReplace and
    ''' location fields. Next stays disabled until txtResult shows its name.
    ''' </summary>
    Private pTemplateLayer1 As TemplateLayerInfo
    Private pTemplateLayer2 As TemplateLayerInfo

    ''' <summary>
    ''' Created only after the layer list has loaded; used once, in FinishClick, to run the merge.
    ''' </summary>
    Private etgwGeneralFR As etgw_100_92.WGTEGeneralFR

    Public Sub New()
        Application.DoEvents()

        'On crée les composants
        InitializeComponent()

        Dim i As Integer
        Dim listComboLayers As New Collection
        Dim layType As String
        layType = ET_100_92_Constants.c_wLayAllvectorFeature
        ' The returned Collection is read 1 To Count below, as VB Collection indices start at 1.
        listComboLayers = cf_GetLayerNames(layType)
        'Vérifie si collection null
        If listComboLayers Is Nothing = True Then
            Dim msgBack As MsgBoxResult = MsgBox(ModuleMsgText(29), vbOKOnly, ModuleMsgText(30))
            Me.Close()
            Exit Sub
        End If
        'Vérifie si collection empty
        If listComboLayers.Count = 0 Then
            MsgBox(ModuleMsgText(29), vbOKOnly, ModuleMsgText(30))
            Me.Close()
            Exit Sub
        End If
        For i = 1 To listComboLayers.Count
            cmbLay.Items.Add(listComboLayers.Item(i))
        Next i

        etgwGeneralFR = New etgw_100_92.WGTEGeneralFR
        WizardPage1.HelpText = ModuleMsgText(137)
        ' Page 2 starts on the same help text that opLow_Click sets; the option handlers below
        ' swap it.
        WizardPage2.HelpText = ModuleMsgText(217)
    End Sub

    Private Sub AdvancedMergeWizard_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        'declaration des variables 
        Dim p As Integer
        Select Case e.KeyCode
            ' F1 opens the same help topic as the wizard's Help button.
            Case Keys.F1
                p = Me.Handle.ToInt32
                ET_HTMLHelp(p, ModuleMsgText(125))
        End Select
    End Sub


    Private Sub Wizard1_HelpClick() Handles Wizard1.HelpClick
        Dim p As Integer
        p = Me.Handle.ToInt32
        ET_HTMLHelp(p, ModuleMsgText(125))
    End Sub

    Private Sub Wizard1_CancelClick() Handles Wizard1.CancelClick
        ' The form closes only on Yes; any other answer leaves the wizard as it was.
        Dim msgCancel As MsgBoxResult = MsgBox(ModuleMsgText(107), vbYesNo + vbQuestion, ModuleMsgText(59))
        Select Case msgCancel
            Case MsgBoxResult.Yes

                Me.Close()
        End Select
    End Sub

    Private Sub Wizard1_OnMoveNext(ByVal currentPage As NorlaTro.WizardPage) Handles Wizard1.OnMoveNext
        ' Reaching page 2's move-next event reruns the field checks so the description and the
        ' Finish button match the current entries.
        If currentPage Is WizardPage2 Then
            DisplayFields()
        End If
    End Sub

    Private Sub Wizard1_FinishClick() Handles Wizard1.FinishClick
        Dim pApp As ESRI.ArcGIS.Framework.IApplication
        pApp = My.ArcMap.Application
        Dim pDoc As ESRI.ArcGIS.ArcMapUI.IMxDocument
        pDoc = pApp.Document

        Dim pMap As ESRI.ArcGIS.Carto.IMap
        pMap = pDoc.FocusMap

        Dim gpPDName As String = Me.Text ' nom de la fonction
        Dim gplayerName As String = cmbLay.Text 'couche à généraliser 
        Dim gplayerName2 As String = cmbLay2.Text 'couche employée dans le decoupage


        'variable declarée pour le passage
        Dim gpName2path As String
        Dim gpName2 As String = pTemplateLayer1.fullName
        Dim gpName2replace As Boolean = pTemplateLayer1.classReplace

        ' When an existing class is to be replaced, it must be found at its location. Otherwise
        ' the description turns red with the class name, the result box is cleared and nothing
        ' runs.
        If gpName2replace = True Then
            If cf_IsClassInExtension(pTemplateLayer1.locationPath, pTemplateLayer1.baseName, pTemplateLayer1.locationCategory) = False Then
                Me.Wizard1.labDescription.Text = ModuleMsgText(134) + pTemplateLayer1.fullName + ModuleMsgText(135)
                Me.Wizard1.labDescription.ForeColor = Color.Red
                Me.txtResult.Text = "" ' on efface ce qui est dans le champ test result
                Exit Sub
            End If
        End If

        ' CDbl uses the current culture; text it cannot read as a number leaves the wizard open
        ' with its checks redone. The value set when the input layer was picked is replaced here by
        ' whatever the box holds now.
        If Not IsNumeric(txtFuzzy.Text) Then
            DisplayFields()
            Exit Sub
        End If
        fuzzyFactor = CDbl(txtFuzzy.Text)
        Dim gpOperator As Short

        ' The branches are checked in order; if no option is checked, gpOperator keeps its Short
        ' default of 0.
        If opErase.Checked = True Then
            gpOperator = etgwGENERALfrOperatorEnum.mgOperatorNoChange
        ElseIf opLow.Checked = True Then
            gpOperator = etgwGENERALfrOperatorEnum.mgOperatorLow
        ElseIf opSame.Checked = True Then
            gpOperator = etgwGENERALfrOperatorEnum.mgOperatorSame
        ElseIf opHigh.Checked = True Then
            gpOperator = etgwGENERALfrOperatorEnum.mgOperatorHigh
        End If

        Dim gpErrorMsg As String = String.Empty
        'variables à utiliser pour les attributes

        Dim gpName1ModuleType As String = ModuleMsgText(97) + ModuleMsgText(61) 'module
        ' A start line goes to the status window before the run; success or failure lines follow
        ' it.
        Call ET_WriteToStatusWindow(ModuleMsgText(98), gpPDName, True)

        ' v reports success. On failure gpErrorMsg may hold a reason; when it is still empty, a
        ' generic failure text is shown instead.
        Dim v As Boolean = etgwGeneralFR.ET_AdvancedMergeRun(gplayerName, gplayerName2, gpName2, gpName1ModuleType, fuzzyFactor, gpOperator, pMap, gpErrorMsg)

        Dim formResult As New WzResult
        formResult.Text = gpPDName

        If v = True Then
            formResult.labDescription.Text = ModuleMsgText(46)
            Call ET_WriteToStatusWindow(ModuleMsgText(99), gpPDName, True)
            Call ET_WriteToStatusWindow(ModuleMsgText(100), "", False)
        Else
            If gpErrorMsg = String.Empty Then
                formResult.labDescription.Text = ModuleMsgText(101)
            Else
                formResult.labDescription.Text = gpErrorMsg
            End If
            Call ET_WriteToStatusWindow(ModuleMsgText(102), gpPDName, True)
            Call ET_WriteToStatusWindow(ModuleMsgText(100), "", False)
        End If

        ' The result dialog opens at the wizard's top-left corner. ShowDialog blocks until it is
        ' closed, after which it is disposed and the wizard closes.
        formResult.StartPosition = FormStartPosition.Manual
        formResult.Left = Me.Left
        formResult.Top = Me.Top
        formResult.ShowDialog()
        formResult.Dispose()

        Me.Close()
        'libération des memoires
        ReleaseComObject(pDoc)
        ReleaseComObject(pMap)
    End Sub

    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged
        labS1.Visible = True
        txtResult.Visible = True
        cmdResultShape.Visible = True
        Dim i As Integer
        Dim listComboLayers As New Collection
        ' Clearing first stops repeated selections from piling up entries and drops any earlier
        ' second-layer choice.
        cmbLay2.Items.Clear()
        cmbLay2.Text = String.Empty
        Dim pobjectclass As ESRI.ArcGIS.Geodatabase.IFeatureClass
        Dim pFeatLay As ESRI.ArcGIS.Carto.IFeatureLayer
        Dim pGeoDataset As ESRI.ArcGIS.Geodatabase.IGeoDataset
        Dim pSpatialRef As ESRI.ArcGIS.Geometry.ISpatialReference2
        listComboLayers = cf_GetLayerNames(ET_100_92_Constants.c_wLayAllvectorFeature)
        'la couche d'entrée n'est pas proposée comme seconde couche
        For i = 1 To listComboLayers.Count
            ' Entries are compared by name, so every entry whose text equals the input layer's
            ' name is left out.
            If cmbLay.Text <> CStr(listComboLayers.Item(i)) Then
                cmbLay2.Items.Add(listComboLayers.Item(i))
            End If
        Next i

        'suggested fuzzy factor and its units
        pFeatLay = ET_GetFeatureLayer(Me.cmbLay.Text)
        pobjectclass = pFeatLay.FeatureClass
        fuzzyFactor = cf_CalculateDefaultFuzzyFactor(pobjectclass)
        ' Setting the text raises txtFuzzy_TextChanged, so DisplayFields runs here as well.
        txtFuzzy.Text = fuzzyFactor.ToString(EngineString8)
        ' The feature class is read through IGeoDataset to get the spatial reference whose units
        ' label the fuzzy factor.
        pGeoDataset = pobjectclass
        pSpatialRef = pGeoDataset.SpatialReference
        lblFuzzyUnits.Text = cf_GetSpatialReferenceUnits(pSpatialRef)
        DisplayNScenario()
    End Sub

    Private Sub cmdResultShape_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdResultShape.Click
        ' The output dialog needs an input layer first; without one, a message is shown and
        ' nothing else changes.
        If cmbLay.SelectedIndex < 0 Then
            MsgBox(ModuleMsgText(137), vbOKOnly, Application.ProductName)
            Exit Sub
        End If

        Dim gpName As String = ModuleMsgText(110) 'table of content name 
        Dim v As Boolean = ET_GetGxDialog(gpName, pTemplateLayer1, Me)

        'Update the result shape textbox in the page 1 if the input has been  selected
        If (v = True) Then
            txtResult.Text = pTemplateLayer1.fullName
        Else
            txtResult.Text = String.Empty
        End If

        'update the control buttons
        DisplayNScenario()
    End Sub

    ''' <summary>
    ''' Next needs both an input layer and an output name. For example, a picked layer with a
    ''' cancelled output dialog leaves txtResult empty, so Next stays off.
    ''' </summary>
    Private Sub DisplayNScenario()
        If Me.cmbLay.SelectedIndex < 0 Then
            Wizard1.CurrentPage.NextEnabled = False
        ElseIf Me.txtResult.Text = String.Empty Then
            Wizard1.CurrentPage.NextEnabled = False
        Else
            Wizard1.CurrentPage.NextEnabled = True
        End If
    End Sub

    Private Sub txtFuzzy_KeyPress(ByVal sender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtFuzzy.KeyPress
        'user can only type in valid characters
        Dim KeyAscii As Char = eventArgs.KeyChar
        ' Handled = True drops the keystroke; ET_CheckUserString decides which characters pass.
        ' KeyPress does not see pasted text, so FinishClick still checks IsNumeric.
        eventArgs.Handled = ET_CheckUserString(CType(sender, TextBox), KeyAscii, False)
    End Sub

    Private Sub txtFuzzy_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFuzzy.TextChanged
        DisplayFields()
    End Sub

    Private Sub btnFuzzyReset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFuzzyReset.Click
        ' Without an input layer there is no suggestion to restore; DisplayFields still refreshes
        ' the Finish state.
        If Me.cmbLay.SelectedIndex <> -1 Then
            Dim fuzzyValue As Double
            Dim pobjectclass As ESRI.ArcGIS.Geodatabase.IFeatureClass
            Dim pFeatLay As ESRI.ArcGIS.Carto.IFeatureLayer

            'reset fuzzy factor with suggested value
            pFeatLay = ET_GetFeatureLayer(Me.cmbLay.Text)
            pobjectclass = pFeatLay.FeatureClass
            fuzzyValue = cf_CalculateDefaultFuzzyFactor(pobjectclass)
            txtFuzzy.Text = fuzzyValue.ToString(EngineString8)
        End If
        DisplayFields()
    End Sub

    ''' <summary>
    ''' When ET_CheckFields fails, its message shows in red, Next is disabled and Finish is left
    ''' untouched. When it passes with a message, that message shows in red and the Finish check
    ''' still runs. When it passes with no message, the current page's help text is restored. With
    ''' no input layer, only the Finish check runs.
    ''' </summary>
    Private Sub DisplayFields()
        Dim msg As String = String.Empty
        If Me.cmbLay.SelectedIndex <> -1 Then
            If ET_CheckFields(Me.cmbLay.Text, Me.txtFuzzy.Text, msg) = True Then
                ' on vérifie si la longueur du message est egale à 0 ou non
                ' si le message est vide alors on enleve l'erreur apparaite dans le msg du wizard
                If msg.Length > 0 Then
                    Wizard1.labDescription.Text = msg
                    Wizard1.labDescription.ForeColor = System.Drawing.Color.Red
                    'sinon on affiche le help des tools
                Else
                    Wizard1.labDescription.Text = Wizard1.CurrentPage.HelpText
                    Wizard1.labDescription.ForeColor = System.Drawing.SystemColors.ControlText
                End If
            Else
                Wizard1.labDescription.Text = msg
                Wizard1.labDescription.ForeColor = System.Drawing.Color.Red
                Wizard1.CurrentPage.NextEnabled = False
                Exit Sub
            End If
        End If

        ' In this method, Finish depends only on whether a second layer is selected.
        If Me.cmbLay2.SelectedIndex < 0 Then
            Wizard1.CurrentPage.FinishEnabled = False
        Else
            Wizard1.CurrentPage.FinishEnabled = True
        End If
    End Sub

    Private Sub cmbLay2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLay2.SelectedIndexChanged
        DisplayFields()
    End Sub

    ''' <summary>
    ''' DisplayFields copies the page's HelpText into the description, so a new text appears the
    ''' next time it runs.
    ''' </summary>
    Private Sub opErase_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles opErase.Click
        WizardPage2.HelpText = ModuleMsgText(216)
    End Sub

    Private Sub opLow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles opLow.Click
        WizardPage2.HelpText = ModuleMsgText(217)
    End Sub

    Private Sub opSame_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles opSame.Click
        WizardPage2.HelpText = ModuleMsgText(218)
    End Sub

    ''' <summary>
    ''' CheckedChanged fires on both checking and unchecking, unlike the Click handlers above.
    ''' </summary>
    Private Sub opHigh_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles opHigh.CheckedChanged
        WizardPage2.HelpText = ModuleMsgText(219)
    End Sub
End Class
End Namespace
