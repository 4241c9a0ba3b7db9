' A wizard form that collects a point layer, a second layer, an output destination, a tolerance, a
' search mode with its matching field choices and a set of extra fields, then passes them all to
' ET_ReverseGeocode and shows the result in a summary dialog. The constructor fills the two layer
' combos and closes the form if either list is missing or empty. Selection and text-change
' handlers rebuild the field lists and then call habActivateNext, paintPage3 or paintPage4. Those
' three methods turn the current page's Next or Finish button on only when that page's inputs are
' complete. The output destination is held in pinfodestino, which is passed to
' saveStandAloneNewClass when the user picks the output and is read again at Finish.
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geoprocessing
Imports System.IO
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.DataSourcesFile


Namespace RaldeLia
Public Class ReverseGeocodeWizard
    ''' <summary>
    ''' Output destination passed to saveStandAloneNewClass; Finish reads its fullName,
    ''' classReplace, locationPath, baseName and locationCategory.
    ''' </summary>
    Dim pinfodestino As infodestino
    ''' <summary>
    ''' Created once in the constructor and used only at Finish, so the constructor must reach its
    ''' creation for Finish to work.
    ''' </summary>
    Dim WGTEGeneralFR As etgw_100_92.WGTEGeneralFR

    Private Sub ReverseGeocode_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode
            Case Keys.F1
                ' F1 opens the same help topic as the wizard's Help button.
                WinHelp(Me.Handle.ToInt32, HelpAddress.GEN_HELP & HelpAddress.WIZARD_LAYERS_FROM_GRAPHICS)
        End Select
    End Sub

    ''' <summary>
    ''' Point layers fill cmbLay and the layers returned by pcolNomLayersOfType fill cmbLay1. A
    ''' Nothing or empty result for either shows msgNoNomenclature, closes the form and returns
    ''' before the helper object is created.
    ''' </summary>
    Sub New()
        ' This call is required by the Windows Form Designer.
        Application.DoEvents()
        InitializeComponent()
        Dim i As Integer
        Dim pcolNomLayer As New Collection
        ' The new Collection is replaced at once by the lookup result, which may be Nothing.
        pcolNomLayer = pcolNomLayers("pointFeatureType")
        If pcolNomLayer Is Nothing Then
            Dim reply As MsgBoxResult
            reply = MsgBox(msgNoNomenclature, MsgBoxStyle.OkOnly, nomErrTitle)
            Me.Close()
            Exit Sub
        End If
        If pcolNomLayer.Count = 0 Then
            Dim reply As MsgBoxResult
            reply = MsgBox(msgNoNomenclature, MsgBoxStyle.OkOnly, nomErrTitle)
            Me.Close()
            Exit Sub
        End If
        'populate combobox
        For i = 1 To pcolNomLayer.Count
            ' Collection indices start at 1, so the loop runs from 1 to Count.
            Dim idx As Integer = cmbLay.Items.Add(pcolNomLayer(i))
        Next i
        '
        pcolNomLayer = pcolNomLayersOfType("posibleFeatureType")
        If pcolNomLayer Is Nothing Then
            Dim reply As MsgBoxResult
            reply = MsgBox(msgNoNomenclature, MsgBoxStyle.OkOnly, nomErrTitle)
            Me.Close()
            Exit Sub
        End If
        If pcolNomLayer.Count = 0 Then
            Dim reply As MsgBoxResult
            reply = MsgBox(msgNoNomenclature, MsgBoxStyle.OkOnly, nomErrTitle)
            Me.Close()
            Exit Sub
        End If
        'populate combobox1
        For i = 1 To pcolNomLayer.Count
            Dim idx As Integer = cmbLay1.Items.Add(pcolNomLayer(i))
        Next i
        '
        '**** inicia generals.dll
        WGTEGeneralFR = New etgw_100_92.WGTEGeneralFRClass
        '****
        WizardPage1.HelpText = nomSpellingOptions
        ' All three pages share the page-one help text; paintPage3 and paintPage4 copy it back
        ' into labDescription when a page is valid, which clears any red warning.
        WizardPage2.HelpText = WizardPage1.HelpText
        WizardPage3.HelpText = WizardPage1.HelpText

    End Sub

    Private Sub Wizard1_HelpClick() Handles Wizard1.HelpClick
        WinHelp(Me.Handle.ToInt32, HelpAddress.GEN_HELP & HelpAddress.WIZARD_LAYERS_FROM_GRAPHICS)
    End Sub

    Private Sub Wizard1_CancelClick() Handles Wizard1.CancelClick
        Dim reply As MsgBoxResult
        reply = MsgBox("", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "")
        If reply = MsgBoxResult.Yes Then
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Leaving page 2 validates page 3 through paintPage3, and leaving page 3 validates page 4
    ''' through paintPage4. Leaving page 1 does nothing here, so page 1's Next state comes only from
    ''' habActivateNext.
    ''' </summary>
    Private Sub WizardPage1_OnMoveNext(ByVal CurrentPage As NorlaTro.WizardPage) Handles Wizard1.OnMoveNext
        Select Case CurrentPage Is Me.WizardPage2
            Case True
                paintPage3()
            Case False
                Select Case CurrentPage Is Me.WizardPage3
                    Case True
                        paintPage4()
                    Case False
                End Select
        End Select
    End Sub

    ''' <summary>
    ''' Gathers every wizard input, runs ET_ReverseGeocode against the focus map, logs the outcome,
    ''' shows a modal summary, then closes the form.
    ''' </summary>
    Private Sub WizardPage1_FinishClick() Handles Wizard1.FinishClick
        Dim application As IApplication = My.ArcMap.Application
        Dim document As IMxDocument = application.Document
        Dim pMap As IMap
        pMap = document.FocusMap
        Dim i As Integer
        Dim strMsgTitle As String = Me.Text
        'get chosen layer
        Dim vFeatureLayer_To_Append As String = cmbLay.Text

        Dim eleCol As Object
        Dim valores As Object
        Dim resu As Boolean
        Dim output As String
        Dim bres As Boolean
        Dim res As String
        Dim search As String
        Dim geocodeLayer1 As String = cmbLay1.Text
        Dim fullName As String = pinfodestino.fullName
        ' When the destination replaces an existing class and IsRouteLayer reports it as a route
        ' layer, the name is rejected in red and txtResult is cleared, which sends the user back
        ' to pick another output.
        If pinfodestino.classReplace Then
            bres = IsRouteLayer(pinfodestino.locationPath, pinfodestino.baseName, pinfodestino.locationCategory)
            If bres Then
                Me.Wizard1.labDescription.Text = nomNotValidName & pinfodestino.fullName & nomNotValidName1
                Me.Wizard1.labDescription.ForeColor = Color.Red
                txtResult.Text = ""
                Exit Sub
            End If
        End If
        ' paintPage3 enables Next only for text that is numeric and not zero, so this conversion
        ' normally receives a valid number.
        Dim tolerance As Double = Convert.ToDouble(txtTolerance.Text)
        eleCol = CreateObject("System.Collections.ArrayList")
        ' Select Case True takes the first checked option. opTyp1 searches by "Zip5" with no field
        ' pairs. opTyp2 pairs Zip5 and City with lstFields1 and lstFields2. Any other case pairs
        ' Street, City, State and Zip5 with lstFields1 to lstFields4.
        Select Case True
            Case opTyp1.Checked()
                search = "Zip5"
            Case opTyp2.Checked()
                search = "Address by fields"
                eleCol.Add("Zip5", lstFields1.Text)
                eleCol.Add("City", lstFields2.Text)
            Case Else
                search = "Full address"
                eleCol.Add("Street", lstFields1.Text)
                eleCol.Add("City", lstFields2.Text)
                eleCol.Add("State", lstFields3.Text)
                eleCol.Add("Zip5", lstFields4.Text)
        End Select

        valores = CreateObject("System.Collections.ArrayList")
        ' Each extra field selected in lstRest is added to valores in selection order.
        For i = 0 To lstRest.SelectedItems.Count - 1
            valores.Add(lstRest.SelectedItems.Item(i).ToString, ",")
        Next i
        output = String.Empty
        ' res starts as constEstadoOK and output starts empty; output is examined after the call
        ' to decide the summary text.
        res = constEstadoOK
        Dim res1 = ETGWLog.WriteToLog(codget_GeneralPath, strMsgTitle, True)
        resu = WGTEGeneralFR.ET_ReverseGeocode(vFeatureLayer_To_Append, _
                                               geocodeLayer1, _
                                               fullName, _
                                               res, tolerance, eleCol, valores, search, pMap, output)
        Dim summary As New messageSelected
        summary.Text = strMsgTitle
        ' A True result shows cabWarning. Otherwise the summary shows the returned output text, or
        ' msgNoFileCreated if output is still empty. Each branch writes a titled log line followed
        ' by msgNoFieldsSelected.
        If resu = True Then
            summary.Box.Text = cabWarning
            Dim nLib As Boolean = ETGWLog.WriteToLog(msgNoFields, strMsgTitle, True)
            Dim res2 = ETGWLog.WriteToLog(msgNoFieldsSelected, "", False)
        Else
            If output = String.Empty Then
                summary.Box.Text = msgNoFileCreated
            Else
                summary.Box.Text = output
            End If
            Dim res5 = ETGWLog.WriteToLog(infoTitle, strMsgTitle, True)
            Dim res4 = ETGWLog.WriteToLog(msgNoFieldsSelected, "", False)
        End If

        ' The summary opens modally at the wizard's top-left corner. After it closes, the form
        ' closes and the document and map COM references are released.
        summary.StartPosition = FormStartPosition.Manual
        summary.Left = Me.Left
        summary.Top = Me.Top
        summary.ShowDialog()
        summary.Dispose()
        Me.Close()
        ComObjects.Release(document)
        ComObjects.Release(pMap)

    End Sub
    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged

        ' Picking a point layer reveals the second-layer combo and the output controls.
        labS1.Visible = True
        cmbLay1.Visible = True
        labS2.Visible = True
        txtResult.Visible = True
        cmdResultShape.Visible = True
        habActivateNext()
    End Sub

    Private Sub cmbLay1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLay1.SelectedIndexChanged
        ' Rebuilds the four field lists from the chosen layer, then rechecks page 1's Next button.
        Call getNomenIntoCombo(Me.cmbLay1.Text)
        habActivateNext()
    End Sub

    ''' <summary>
    ''' Requires a point layer first. On success txtResult shows the destination's fullName, and
    ''' that non-empty text is what habActivateNext tests.
    ''' </summary>
    Private Sub cmdResultShape_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdResultShape.Click
        Dim i As Integer
        Dim resu As Boolean
        i = cmbLay.SelectedIndex
        If i < 0 Then
            Dim reply As MsgBoxResult
            reply = MsgBox(msgNoSource, MsgBoxStyle.OkOnly, formatTitle)
            Exit Sub
        End If
        'save points file
        Dim strCat As String = "0"
        resu = saveStandAloneNewClass(strCat, pinfodestino, Me)
        If resu = True Then
            txtResult.Text = pinfodestino.fullName
        End If
        habActivateNext()
    End Sub

    ''' <summary>
    ''' Page 1's Next needs both combos selected and a non-empty txtResult. For example, with both
    ''' layers chosen but no output saved yet, txtResult is "" and Next stays disabled.
    ''' </summary>
    Sub habActivateNext()
        Dim i As Integer
        Dim j As Integer
        i = cmbLay.SelectedIndex
        If i < 0 Then
            Me.Wizard1.CurrentPage.NextEnabled = False
            Exit Sub
        End If
        j = cmbLay1.SelectedIndex
        If j < 0 Then
            Me.Wizard1.CurrentPage.NextEnabled = False
            Exit Sub
        End If
        Select Case txtResult.Text = ""
            Case True
                Me.Wizard1.CurrentPage.NextEnabled = False
            Case Else
                Me.Wizard1.CurrentPage.NextEnabled = True
        End Select
    End Sub
    'Key event handler for the text box.
    '' Allow only numeric values to be entered in the TextBox.
    Private Sub txtTolerance_KeyPress(ByVal sender As Object, _
                ByVal e As System.Windows.Forms.KeyPressEventArgs) _
                Handles txtTolerance.KeyPress
        ' The validator's result becomes Handled, so a True return swallows the key before it
        ' reaches the box.
        e.Handled() = CBool(Validate_TextBox_For_Numeric_Only _
                (CType(sender, TextBox), (e.KeyChar), False))
    End Sub


    Private Sub txtTolerance_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtTolerance.TextChanged
        ' Re-validates page 3 on every edit, including a paste that bypasses the key filter.
        paintPage3()
    End Sub

    ''' <summary>
    ''' One handler serves all three options. The number of labels and lists shown follows the
    ''' number of fields each mode needs: 0, 2 or 4. Clearing drops any earlier field choices, so
    ''' for modes two and three paintPage3 keeps Next disabled until fields are picked again.
    ''' </summary>
    Private Sub opTyp1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles opTyp1.Click, opTyp2.Click, opTyp3.Click
        Select Case sender Is opTyp1
            Case True
                lbl1.Visible = False
                lbl2.Visible = False
                lbl3.Visible = False
                lbl4.Visible = False
                lstFields1.Visible = False
                lstFields2.Visible = False
                lstFields3.Visible = False
                lstFields4.Visible = False
                lstFields1.Items.Clear()
                lstFields2.Items.Clear()
                lstFields3.Items.Clear()
                lstFields4.Items.Clear()
            Case False
                Select Case sender Is opTyp2
                    Case True
                        lbl1.Text = "Zip5:"
                        lbl2.Text = "City:"
                        lbl1.Visible = True
                        lbl2.Visible = True
                        lbl3.Visible = False
                        lbl4.Visible = False
                        lstFields1.Visible = True
                        lstFields2.Visible = True
                        lstFields3.Visible = False
                        lstFields4.Visible = False
                        lstFields1.Items.Clear()
                        lstFields2.Items.Clear()
                        lstFields3.Items.Clear()
                        lstFields4.Items.Clear()
                    Case False
                        lbl1.Text = "Street:"
                        lbl2.Text = "City:"
                        lbl3.Text = "State:"
                        lbl4.Text = "Zip5:"
                        lbl1.Visible = True
                        lbl2.Visible = True
                        lbl3.Visible = True
                        lbl4.Visible = True
                        lstFields1.Visible = True
                        lstFields2.Visible = True
                        lstFields3.Visible = True
                        lstFields4.Visible = True
                        lstFields1.Items.Clear()
                        lstFields2.Items.Clear()
                        lstFields3.Items.Clear()
                        lstFields4.Items.Clear()
                End Select
        End Select
        ' Refills all four lists from cmbLay1's layer, whether they are visible or not.
        getNomenIntoCombo(Me.cmbLay1.Text)
        paintPage3()
    End Sub
    Private Sub lstFields1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstFields1.SelectedIndexChanged, lstFields2.SelectedIndexChanged, lstFields3.SelectedIndexChanged, lstFields4.SelectedIndexChanged
        ' Any field pick rebuilds lstRest so that it excludes the picked fields; this also drops
        ' any earlier selection in lstRest.
        getFieldsIntoList(Me.cmbLay1.Text)
        paintPage3()
    End Sub

    ''' <summary>
    ''' Page 3 needs a tolerance that is non-empty, numeric and not zero; only zero is rejected, so
    ''' "0.5" and "-1" pass while "0" and "abc" fail. After that, each visible field list for the
    ''' chosen mode must have a value.
    ''' </summary>
    Private Sub paintPage3()
        If txtTolerance.Text = String.Empty Then
            Me.Wizard1.CurrentPage.NextEnabled = False
            Exit Sub
        End If
        If Not IsNumeric(txtTolerance.Text) Then
            Me.Wizard1.CurrentPage.NextEnabled = False
            Exit Sub
        End If
        If CDbl(txtTolerance.Text) = 0.0 Then
            Me.Wizard1.CurrentPage.NextEnabled = False
            Exit Sub
        End If
        Dim blo As Boolean
        ' Zip5 mode needs no field picks and goes straight to enabling Next.
        Select Case opTyp1.Checked
            Case True
            Case Else
                Select Case opTyp2.Checked
                    Case True
                        blo = lstFields1.Text = String.Empty Or lstFields2.Text = String.Empty
                        If blo = True Then
                            Me.Wizard1.CurrentPage.NextEnabled = False
                            Exit Sub
                        End If
                    Case Else
                        If opTyp3.Checked = True Then
                            ' Or evaluates every operand, so any empty list among the four blocks
                            ' Next. If no option is checked at all, the code falls through and
                            ' Next is enabled.
                            blo = lstFields1.Text = String.Empty Or lstFields2.Text = String.Empty Or lstFields3.Text = String.Empty Or lstFields4.Text = String.Empty
                            If blo = True Then
                                Me.Wizard1.CurrentPage.NextEnabled = False
                                Exit Sub
                            End If
                        End If

                End Select
        End Select
        ' Reaching here restores the normal help text in the default color.
        Me.Wizard1.labDescription.Text = Me.Wizard1.CurrentPage.HelpText
        Me.Wizard1.labDescription.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Wizard1.CurrentPage.NextEnabled = True
    End Sub

    Private Sub lstRest_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstRest.SelectedIndexChanged
        paintPage4()
    End Sub

    ''' <summary>
    ''' Finish stays off without a cmbLay1 selection. Otherwise the selected lstRest names that also
    ''' exist in cmbLay's layer are gathered and reported in red; for example, "NAME" and "ZIP"
    ''' give: Fields "NAME,ZIP" is not being used. Finish is enabled whether or not names are
    ''' reported.
    ''' </summary>
    Private Sub paintPage4()
        If cmbLay1.SelectedIndex < 0 Then
            Me.Wizard1.CurrentPage.FinishEnabled = False
            Exit Sub
        End If
        Dim lFname As String
        Dim resu As String
        Dim vFeatureLayer As IFeatureLayer

        ' Names are checked against cmbLay's layer, while lstRest itself is filled from cmbLay1's
        ' layer.
        vFeatureLayer = nomGetFLayer(Me.cmbLay.Text)
        Dim vFeatureClass As IFeatureClass = vFeatureLayer.FeatureClass
        Dim vFields As IFields = vFeatureClass.Fields
        Dim col As New List(Of String)
        Dim i, j As Integer
        For i = 0 To lstRest.SelectedItems.Count - 1
            lFname = lstRest.SelectedItems.Item(i).ToString
            ' The inner loop compares names exactly and adds a name once for each matching field.
            For j = 0 To vFields.FieldCount - 1
                Select Case vFields.Field(j).Name = lFname
                    Case True
                        col.Add(lFname)
                End Select
            Next
        Next i
        If col.Count > 0 Then
            Dim eti() As String
            eti = col.ToArray
            resu = Join(eti, ",")
            If col.Count = 1 Then
                Me.Wizard1.labDescription.Text = " Field """ & resu & """ is not being used."
            Else
                Me.Wizard1.labDescription.Text = "Fields """ & resu & """ is not being used."
            End If
            Me.Wizard1.labDescription.ForeColor = Color.Red
        Else
            Me.Wizard1.labDescription.Text = Me.Wizard1.CurrentPage.HelpText
            Me.Wizard1.labDescription.ForeColor = System.Drawing.SystemColors.ControlText
        End If

        Me.Wizard1.CurrentPage.FinishEnabled = True
    End Sub

    ''' <summary>
    ''' Puts the same eligible field names into all four lists, so any field can fill any role.
    ''' </summary>
    Private Sub getNomenIntoCombo(ByVal strMom As String)
        Dim lFname As String
        Dim i As Integer
        Dim vField As IField
        Dim vFeatureLayer As IFeatureLayer

        vFeatureLayer = nomGetFLayer(strMom)
        Dim vFeatureClass As IFeatureClass = vFeatureLayer.FeatureClass
        Dim vFields As IFields = vFeatureClass.Fields
        lstFields1.Items.Clear()
        lstFields2.Items.Clear()
        lstFields3.Items.Clear()
        lstFields4.Items.Clear()
        For i = 0 To vFields.FieldCount - 1
            vField = vFields.Field(i)
            ' Blob, geometry, OID and date fields are skipped; And evaluates all four tests, and
            ' the field is kept only if every test is True.
            If vField.Type <> esriFieldType.esriFieldTypeBlob And vField.Type <> esriFieldType.esriFieldTypeGeometry And vField.Type <> esriFieldType.esriFieldTypeOID And vField.Type <> esriFieldType.esriFieldTypeDate Then
                lFname = vField.Name
                lstFields1.Items.Add(lFname)
                Dim idx As Integer = lstFields2.Items.Add(lFname)
                idx = lstFields3.Items.Add(lFname)
                idx = lstFields4.Items.Add(lFname)
            End If
        Next


    End Sub

    ''' <summary>
    ''' lstRest receives the same eligible fields minus any name currently shown as chosen in the
    ''' four lists. For example, with fields STREET, CITY, ZIP and POP, choosing ZIP and CITY in
    ''' Zip5-and-City mode leaves STREET and POP.
    ''' </summary>
    Private Sub getFieldsIntoList(ByVal strMom As String)
        Dim lFname As String
        Dim i As Integer
        Dim vField As IField
        Dim vFeatureLayer As IFeatureLayer

        vFeatureLayer = nomGetFLayer(strMom)
        Dim vFeatureClass As IFeatureClass = vFeatureLayer.FeatureClass
        Dim vFields As IFields = vFeatureClass.Fields
        lstRest.Items.Clear()
        For i = 0 To vFields.FieldCount - 1
            vField = vFields.Field(i)
            If vField.Type <> esriFieldType.esriFieldTypeBlob And vField.Type <> esriFieldType.esriFieldTypeGeometry And vField.Type <> esriFieldType.esriFieldTypeOID And vField.Type <> esriFieldType.esriFieldTypeDate Then
                lFname = vField.Name
                Select Case lFname <> lstFields1.Text And lFname <> lstFields2.Text And lFname <> lstFields3.Text And lFname <> lstFields4.Text
                    Case True
                        Dim idx As Integer = lstRest.Items.Add(lFname)
                End Select
            End If
        Next


    End Sub
End Class
End Namespace
