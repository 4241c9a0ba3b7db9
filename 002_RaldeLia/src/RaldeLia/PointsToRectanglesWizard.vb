' Collects the settings for turning a point layer into rectangles and hands them to
' m_FilterGeneral.ET_PointsToRectanglesRun against the focus map. The constructor lists the point
' layers; choosing one refills the numeric field lists and asks for an output name, which is
' stored in the shared layer field. ActivateNext3, ActivateNext2 and PostDataThirdPage are re-run
' from control events to gate Next and Finish for the layer/output, width/height and angle inputs.
' FinishClick reads every page's controls, runs the operation, shows a CheckResult dialog and
' closes the wizard.
#Region "Imports"
Imports System.Windows.Forms.Form
Imports RaldeLia.ModGeneral
Imports RaldeLia.ModUtilities
Imports ArcGISApplication = ESRI.ArcGIS.Framework.IApplication


#End Region

Namespace RaldeLia
Public Class PointsToRectanglesWizard

    ''' <summary>
    ''' Output target description. It is passed to ShapeFileName in cmdResultShape_Click, and
    ''' FinishClick later reads its fullName, baseName, locationPath, locationCategory and
    ''' classReplace, so Finish depends on an output having been picked there.
    ''' </summary>
    Dim layer As FileNamer
    ''' <summary>
    ''' Runs the actual conversion in FinishClick. It is created only when at least one point layer
    ''' exists, because the constructor exits before this point otherwise.
    ''' </summary>
    Private m_FilterGeneral As etgw_100_92.WGTEGeneralFR


#Region "Windows & Controls"

    Public Sub New()
        MyBase.New()

        ' Processes pending window messages before the designer controls are built.
        System.Windows.Forms.Application.DoEvents()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        Dim c As New Collection
        Dim i As Integer


        ' Only point-geometry layers are offered. A Nothing result and an empty collection get the
        ' same message, then the form closes and Exit Sub skips the rest of setup.
        c = GetLayerNames("esriGeometryPoint")
        If c Is Nothing Then
            Dim msg As MsgBoxResult = MsgBox(ResourceText.GetText(109534), MsgBoxStyle.OkOnly, ResourceText.GetText(109593))
            Me.Close()
            Exit Sub
        ElseIf c.Count = 0 Then
            Dim msg As MsgBoxResult = MsgBox(ResourceText.GetText(109534), MsgBoxStyle.OkOnly, ResourceText.GetText(109593))
            Me.Close()
            Exit Sub

        Else
            ' VB Collection indexes start at 1, so the loop runs 1 to Count.
            For i = 1 To c.Count
                cmbLay.Items.Add(c(i))
            Next
        End If


        m_FilterGeneral = New etgw_100_92.WGTEGeneralFRClass
        '----------------------------------------------------------
        'Set Help Descriptions
        'General Options

        Me.WizardPage1.HelpText = ResourceText.GetText(179012)
        ' All three pages share page 1's help text, which the validators copy back into
        ' labDescription to clear an earlier error.
        Me.WizardPage2.HelpText = WizardPage1.HelpText
        Me.WizardPage3.HelpText = WizardPage1.HelpText

    End Sub

    ''' <summary>
    ''' F1 opens the same help topic as the wizard's Help button.
    ''' </summary>
    Private Sub frmPointsToRectanglesWizard_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Dim eventKeyCode As System.Windows.Forms.Keys = eventArgs.KeyCode
        Select Case eventKeyCode
            Case System.Windows.Forms.Keys.F1
                modUtilities.HtmlHelp(Me.Handle.ToInt32, ResourceText.GetText(178967))
        End Select
    End Sub

    Private Sub Wizard1_HelpClick() Handles Wizard1.HelpClick
        modUtilities.HtmlHelp((Me.Handle.ToInt32), ResourceText.GetText(178967))
    End Sub

    Private Sub Wizard1_CancelClick() Handles Wizard1.CancelClick
        Dim msg As MsgBoxResult


        ' Cancel needs confirmation; answering No leaves every control and value as it was.
        msg = MsgBox(ResourceText.GetText(109046), MsgBoxStyle.YesNo Or MsgBoxStyle.Question, ResourceText.GetText(109131))
        If msg = MsgBoxResult.Yes Then
            '----------------------------------------------------------
            'User selected "YES" to exit
            '----------------------------------------------------------
            Me.Close()
        Else
            '----------------------------------------------------------
            'User selected "NO" to remain in the function
            '----------------------------------------------------------
        End If
    End Sub

    ''' <summary>
    ''' Runs the validator for the page being entered so its Next or Finish button starts in the
    ''' correct state.
    ''' </summary>
    Private Sub Wizard1_OnMoveNext(ByVal nextpage As NorlaTro.WizardPage) Handles Wizard1.OnMoveNext
        If nextpage Is WizardPage2 Then
            ActivateNext2()
        ElseIf nextpage Is WizardPage3 Then
            PostDataThirdPage()
        End If


    End Sub

    ''' <summary>
    ''' Collects all inputs, checks that an existing output is still present, runs the operation,
    ''' reports the result and closes. An exception leaves the wizard open.
    ''' </summary>
    Private Sub Wizard1_FinishClick() Handles Wizard1.FinishClick

        Dim pApp As ArcGISApplication
        Dim pDoc As ESRI.ArcGIS.ArcMapUI.IMxDocument
        Dim pMap As ESRI.ArcGIS.Carto.IMap

        pApp = CType(ModGeneral.m_application, ArcGISApplication)

        pDoc = pApp.Document
        pMap = pDoc.FocusMap

        Try
            Dim success As Boolean
            Dim layerName As String
            Dim sShape As String
            Dim dObjW As Double
            Dim dObjH As Double
            Dim dAngleVal As Double
            Dim bAngleByAttr As Boolean
            Dim sMsg As String
            Dim sTitle As String = Me.Text


            layerName = cmbLay.Text
            ' The output name is taken from layer, not from txtResult.
            sShape = layer.fullName

            ' When classReplace is set and FileExistsCat cannot find the output, the run is
            ' refused with a red message and txtResult is cleared. Exit Sub still passes through
            ' Finally, so pMap is released.
            If layer.classReplace = True Then
                If FileExistsCat(layer.locationPath, layer.baseName, layer.locationCategory) = False Then
                    Me.Wizard1.labDescription.Text = ResourceText.GetText(110463) & layer.fullName & ResourceText.GetText(110498)
                    Me.Wizard1.labDescription.ForeColor = Color.Red
                    Me.txtResult.Text = ""
                    Exit Sub
                End If
            End If



            '-----------------------------------------------
            Dim bbWidth As Boolean
            Dim sWidth As String = String.Empty
            Dim bbHeight As Boolean
            Dim sHeight As String = String.Empty
            Dim sAngle As String = String.Empty
            Dim sLocValue As String = String.Empty
            Dim outputDirPoint As String

            ' Each dimension is either a field name with a numeric value of 0, or a constant with
            ' an empty field name. For example, unchecked with txtWidth "2.5" gives dObjW 2.5 and
            ' sWidth "". The text-to-Double assignment relies on VB's implicit conversion;
            ' ActivateNext2 has already required a number above 0.
            bbWidth = chkWidth.Checked
            If bbWidth = True Then
                sWidth = lstWidth.Text
                dObjW = 0
            Else
                sWidth = String.Empty
                dObjW = txtWidth.Text
            End If


            bbHeight = chkHeight.Checked
            If bbHeight = True Then
                sHeight = lstHeight.Text
                dObjH = 0
            Else
                sHeight = String.Empty
                dObjH = txtHeight.Text
            End If

            ' Same pattern for the angle, except that PostDataThirdPage accepts 0 as well as
            ' positive values.
            bAngleByAttr = chkAngle.Checked
            If bAngleByAttr = True Then
                sAngle = lstAngle.Text
                dAngleVal = 0
            Else
                sAngle = String.Empty
                dAngleVal = txtAngle.Text
            End If

            ' The caption of the first checked location option is passed as the location value. If
            ' none of the five is checked, sLocValue stays empty.
            If opLoc0.Checked = True Then
                sLocValue = opLoc0.Text
            ElseIf opLoc1.Checked = True Then
                sLocValue = opLoc1.Text
            ElseIf opLoc2.Checked = True Then
                sLocValue = opLoc2.Text
            ElseIf opLoc3.Checked = True Then
                sLocValue = opLoc3.Text
            ElseIf opLoc4.Checked = True Then
                sLocValue = opLoc4.Text
            End If


            ' Passed to the run as an empty string.
            outputDirPoint = String.Empty
            '-----------------------------------------------


            sMsg = ResourceText.GetText(109163)
            ' Status messages through ShowMsgBox surround the run. The closing call with an empty
            ' title and False is also made in the error handler, so it runs on both paths.
            ShowMsgBox(ResourceText.GetText(109206), sTitle, True)


            ' Argument order matters: for width, height and angle it is the constant, then the
            ' by-field flag, then the field name, followed by the location, the focus map and the
            ' output directory.
            success = m_FilterGeneral.ET_PointsToRectanglesRun(layerName, sShape, dObjW, bbWidth, _
                                        sWidth, dObjH, bbHeight, sHeight, dAngleVal, _
                                        bAngleByAttr, sAngle, sLocValue, pMap, outputDirPoint)

            ' The result dialog is opened modally at the wizard's top-left corner and disposed
            ' before the wizard closes.
            Dim frm As New CheckResult
            frm.Text = sTitle

            If success = True Then
                frm.lblDesc.Text = ResourceText.GetText(53674)
                ShowMsgBox(ResourceText.GetText(109219), sTitle, True)
                ShowMsgBox(ResourceText.GetText(109238), "", False)

            Else
                frm.lblDesc.Text = ResourceText.GetText(109329)

                ShowMsgBox(ResourceText.GetText(109519), sTitle, True)
                ShowMsgBox(ResourceText.GetText(109238), "", False)

            End If

            frm.StartPosition = FormStartPosition.Manual
            frm.Left = Me.Left
            frm.Top = Me.Top

            Dim d As DialogResult = frm.ShowDialog()
            frm.Dispose()

            Me.Close()

        Catch ex As Exception
            'Error handler
            ShowMsgBox(ResourceText.GetText(109238), "", False)
            MsgBox(ex.Message, MsgBoxStyle.OkOnly Or MsgBoxStyle.Critical, Me.Text)
        Finally
            ' Finally releases the map reference on every path: success, failure, exception and
            ' the early exit for a missing file.
            ReleaseComObject(pMap)
        End Try

    End Sub

    ''' <summary>
    ''' A new layer means new fields, so the three field lists are rebuilt and the page's Next state
    ''' is re-evaluated.
    ''' </summary>
    Private Sub cmbLay_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbLay.SelectedIndexChanged
        cmdResultShape.Visible = True
        txtResult.Visible = True
        labS1.Visible = True
        GetFieldNames(cmbLay.Text)


        ActivateNext3()
    End Sub

    Private Sub cmdResultShape_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdResultShape.Click

        Dim sTitle As String

        ' An output can only be chosen once a source layer is selected.
        If cmbLay.SelectedIndex < 0 Then
            MsgBox(ResourceText.GetText(110688), MsgBoxStyle.OkOnly, ResourceText.GetText(214))
            Exit Sub
        End If

        sTitle = ResourceText.GetText(110739)
        ' A cancelled or failed choice clears txtResult, and ActivateNext3 then disables Next.
        If ShapeFileName(sTitle, layer, Me) = True Then
            txtResult.Text = layer.fullName
        Else
            txtResult.Text = String.Empty
        End If


        ActivateNext3()
    End Sub

    ''' <summary>
    ''' Next is enabled only when a layer is selected and txtResult holds an output name.
    ''' </summary>
    Private Sub ActivateNext3()

        If cmbLay.SelectedIndex < 0 Then
            Wizard1.CurrentPage.NextEnabled = False
            Exit Sub
        End If

        Select Case txtResult.Text = String.Empty
            Case True
                Wizard1.CurrentPage.NextEnabled = False
            Case Else
                Wizard1.CurrentPage.NextEnabled = True
        End Select


    End Sub


    ''' <summary>
    ''' Checking the box switches height from a constant to a field and swaps which control is
    ''' visible. The page is then re-validated because the other input now applies.
    ''' </summary>
    Private Sub chkHeight_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkHeight.CheckedChanged


        If chkHeight.Checked = True Then
            lstHeight.Visible = True
            txtHeight.Visible = False
        Else
            lstHeight.Visible = False
            txtHeight.Visible = True
        End If

        ActivateNext2()

    End Sub

    ''' <summary>
    ''' The return value of GeneralValidateNumericTextKeyPress becomes Handled, so True discards the
    ''' typed character. The width and angle boxes use the same filter.
    ''' </summary>
    Private Sub txtHeight_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtHeight.KeyPress
        Dim KeyChar As Char

        Dim Ctl As System.Windows.Forms.TextBox = CType(eventSender, System.Windows.Forms.TextBox)
        KeyChar = eventArgs.KeyChar
        eventArgs.Handled = GeneralValidateNumericTextKeyPress(Ctl, KeyChar, False)
    End Sub

    Private Sub txtHeight_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtHeight.TextChanged
        ActivateNext2()
    End Sub

    ''' <summary>
    ''' Same switch for width as chkHeight_CheckedChanged.
    ''' </summary>
    Private Sub chkWidth_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkWidth.CheckedChanged

        If chkWidth.Checked = True Then
            lstWidth.Visible = True
            txtWidth.Visible = False
        Else
            lstWidth.Visible = False
            txtWidth.Visible = True
        End If

        ActivateNext2()
    End Sub

    Private Sub txtWidth_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtWidth.KeyPress
        Dim KeyChar As Char

        Dim Ctl As System.Windows.Forms.TextBox = CType(eventSender, System.Windows.Forms.TextBox)
        KeyChar = eventArgs.KeyChar
        eventArgs.Handled = GeneralValidateNumericTextKeyPress(Ctl, KeyChar, False)
    End Sub

    Private Sub txtWidth_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtWidth.TextChanged
        ActivateNext2()
    End Sub

    Private Sub lstHeight_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstHeight.SelectedIndexChanged
        ActivateNext2()
    End Sub

    Private Sub lstWidth_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstWidth.SelectedIndexChanged
        ActivateNext2()
    End Sub

    ''' <summary>
    ''' Width and height are checked in turn, and the first failure disables Next and exits. A
    ''' by-field value must be a non-blank name that FindField locates (-1 means absent). A constant
    ''' must be numeric and strictly positive: "0" passes IsNumeric but fails the &gt; 0 test, so
    ''' Next stays disabled.
    ''' </summary>
    Private Sub ActivateNext2()

        If cmbLay.SelectedIndex < 0 Then
            Wizard1.CurrentPage.NextEnabled = False
            Exit Sub
        End If


        Dim dValue As Double
        Dim pFClass As ESRI.ArcGIS.Geodatabase.IFeatureClass
        Dim pLay As ESRI.ArcGIS.Carto.IFeatureLayer
        Dim sHField As String
        Dim sWField As String


        ' Resolves the selected layer name to its feature layer so field names can be checked
        ' against its feature class.
        pLay = ReturnFeatureLayerCML(cmbLay.Text)
        pFClass = pLay.FeatureClass

        '----------------------------------------------------------
        'User Width By Attribute
        '----------------------------------------------------------
        If chkWidth.Checked = True Then
            sWField = lstWidth.Text
            If Len(Trim(sWField)) = 0 Then
                Wizard1.CurrentPage.NextEnabled = False
                Exit Sub
            End If

            If pFClass.FindField(sWField) = -1 Then
                Wizard1.CurrentPage.NextEnabled = False
                Exit Sub
            End If

        Else
            If IsNumeric(txtWidth.Text) Then
                dValue = txtWidth.Text
                ' Positive values fall through the empty Then branch to the height check.
                If dValue > 0 Then
                Else
                    Wizard1.CurrentPage.NextEnabled = False
                    Exit Sub
                End If
            Else
                Wizard1.CurrentPage.NextEnabled = False
                Exit Sub
            End If
        End If


        '----------------------------------------------------------
        'User Height By Attribute
        '----------------------------------------------------------
        If chkHeight.Checked = True Then
            sHField = lstHeight.Text
            If Len(Trim(sHField)) = 0 Then
                Wizard1.CurrentPage.NextEnabled = False
                Exit Sub
            End If

            If pFClass.FindField(sHField) = -1 Then
                Wizard1.CurrentPage.NextEnabled = False
                Exit Sub
            End If
        Else
            If IsNumeric(txtHeight.Text) Then
                dValue = txtHeight.Text
                If dValue > 0 Then
                Else
                    Wizard1.CurrentPage.NextEnabled = False
                    Exit Sub
                End If
            Else
                Wizard1.CurrentPage.NextEnabled = False
                Exit Sub
            End If

        End If

        ' Reaching this point means every input is valid, so any red error text is replaced by the
        ' page help in the normal colour.
        Wizard1.labDescription.Text = Wizard1.CurrentPage.HelpText
        Wizard1.labDescription.ForeColor = SystemColors.ControlText
        Wizard1.CurrentPage.NextEnabled = True
    End Sub

    ''' <summary>
    ''' Switches the angle between a field and a constant, then re-checks whether Finish may be
    ''' enabled.
    ''' </summary>
    Private Sub chkAngle_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkAngle.CheckedChanged
        If chkAngle.Checked = True Then

            lstAngle.Visible = True
            txtAngle.Visible = False
        Else

            lstAngle.Visible = False
            txtAngle.Visible = True
        End If

        PostDataThirdPage()

    End Sub

    Private Sub txtAngle_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtAngle.KeyPress
        Dim KeyChar As Char

        Dim Ctl As System.Windows.Forms.TextBox = CType(eventSender, System.Windows.Forms.TextBox)
        KeyChar = eventArgs.KeyChar
        eventArgs.Handled = GeneralValidateNumericTextKeyPress(Ctl, KeyChar, False)
    End Sub

    Private Sub txtAngle_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtAngle.TextChanged
        PostDataThirdPage()
    End Sub

    Private Sub lstAngle_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstAngle.SelectedIndexChanged
        PostDataThirdPage()
    End Sub

#End Region

#Region "FUNCTIONS"

    ''' <summary>
    ''' Same scheme as ActivateNext2 but for the angle, gating Finish instead of Next. A constant
    ''' may be 0: "0" enables Finish, while "-5" or a non-numeric value disables it.
    ''' </summary>
    Private Sub PostDataThirdPage()

        If cmbLay.SelectedIndex < 0 Then
            Wizard1.CurrentPage.FinishEnabled = False
            Exit Sub
        End If

        Dim pLay As ESRI.ArcGIS.Carto.IFeatureLayer
        Dim pFClass As ESRI.ArcGIS.Geodatabase.IFeatureClass
        pLay = ReturnFeatureLayerCML(Me.cmbLay.Text)
        pFClass = pLay.FeatureClass

        If chkAngle.Checked = True Then
            Dim sField As String
            sField = lstAngle.Text
            If Len(Trim(sField)) = 0 Then
                Wizard1.CurrentPage.FinishEnabled = False
                Exit Sub
            End If
            If pFClass.FindField(sField) = -1 Then
                Wizard1.CurrentPage.FinishEnabled = False
                Exit Sub
            End If
        Else
            If IsNumeric(txtAngle.Text) Then
                Dim dValue As Double
                dValue = CDbl(txtAngle.Text)
                If dValue < 0 Then
                    Wizard1.CurrentPage.FinishEnabled = False
                    Exit Sub
                End If
            Else
                Wizard1.CurrentPage.FinishEnabled = False
                Exit Sub
            End If
        End If

        Wizard1.labDescription.Text = Wizard1.CurrentPage.HelpText
        Wizard1.labDescription.ForeColor = SystemColors.ControlText
        Wizard1.CurrentPage.FinishEnabled = True
    End Sub


    ''' <summary>
    ''' Rebuilds the width, height and angle lists from the layer's Integer, SmallInteger, Double
    ''' and Single fields, in feature-class order. Clearing first keeps fields from a previously
    ''' selected layer out of the lists.
    ''' </summary>
    Private Sub GetFieldNames(ByVal fullFeatureClassName As String)
        Dim pFLayer As ESRI.ArcGIS.Carto.IFeatureLayer
        Dim i As Integer
        Dim pFld As ESRI.ArcGIS.Geodatabase.IField = Nothing
        pFLayer = ReturnFeatureLayerCML(fullFeatureClassName)
        Dim pFeatCls As ESRI.ArcGIS.Geodatabase.IFeatureClass = pFLayer.FeatureClass
        Dim pFlds As ESRI.ArcGIS.Geodatabase.IFields = pFeatCls.Fields

        lstWidth.Items.Clear()
        lstHeight.Items.Clear()
        lstAngle.Items.Clear()

        For i = 0 To pFlds.FieldCount - 1
            pFld = pFlds.Field(i)
            ' All three lists receive the same numeric fields, so any numeric field can serve as
            ' width, height or angle.
            If pFld.Type = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeInteger Or pFld.Type = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeSmallInteger Or pFld.Type = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeDouble Or pFld.Type = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeSingle Then
                lstWidth.Items.Add(pFld.Name)
                lstHeight.Items.Add(pFld.Name)
                lstAngle.Items.Add(pFld.Name)
            End If
        Next
    End Sub


#End Region

End Class
End Namespace
