' A Windows Forms wizard in which the user picks an area layer, chooses either the opSame option
' or a separate output item, and on Finish runs ET_PolygonCharacteristicsRun on the focus map. The
' constructor fills cmbLay and closes the form when no area layers exist. The layer combo, the
' option buttons and the output picker all call CheckExistence, which decides whether Finish is
' enabled. locCat is shared state: cmdResultShape_Click fills it and Finish reads it. Finish logs
' the start, runs the operation, shows the outcome in an ErrorText dialog, logs completion and
' closes the wizard.
Namespace RaldeLia
Public Class PolygonCharacteristicsWizard
    ''' <summary>
    ''' Holds the output item chosen through SelectOutputItem; Finish reads fullName, classReplace
    ''' and the location fields from it, so they keep their default values when no output was
    ''' picked.
    ''' </summary>
    Private locCat As New CatalogHelper.CatalogItem
    Private wgteGen As etgw_100_92.WGTEGeneralFR
    Sub New()
        System.Windows.Forms.Application.DoEvents()
        InitializeComponent()
        Dim layArr As New Collection
        layArr = LayerHelper.GetLayersByType("Area")
        Dim x As Collection = layArr
        ' GetLayersByType may return Nothing or an empty collection; both cases show the same
        ' message and close the form. Exiting here skips creating wgteGen and setting the help
        ' text.
        If x Is Nothing Then
            MsgBox(StringResources.GetText(109534), MsgBoxStyle.OkOnly, StringResources.GetText(109593))
            Me.Close()
            Exit Sub
        End If
        If layArr.Count = 0 Then
            Dim resA As MsgBoxResult
            resA = MsgBox(StringResources.GetText(109534), MsgBoxStyle.OkOnly, StringResources.GetText(109593))
            Me.Close()
            Exit Sub
        Else
            ' Collection is 1-based, so the loop runs from 1 to Count; with three layers, items 1,
            ' 2 and 3 are added in that order.
            For dim1 As Integer = 1 To layArr.Count
                Dim inty As Integer = Me.cmbLay.Items.Add(layArr.Item(dim1))
            Next dim1
        End If
        ' Created only after the layer check passes, so it exists only when at least one area
        ' layer was found.
        wgteGen = New etgw_100_92.WGTEGeneralFRClass
        Me.WizardPage1.HelpText = StringResources.GetText(195728)

    End Sub

    Private Sub PolygonCharacteristicsWizard_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        Dim keyCode As Windows.Forms.Keys = e.KeyCode
        Select Case keyCode
            Case Keys.F1
                '----------------ET_HELP_START--------------
                'template build by external type
                HelpHelper.ShowHelp(Handle.ToInt32, StringResources.GetText(195675))
                '----------------ET_HELP_END--------------

        End Select

    End Sub
    Private Sub Wizard1_HelpClick() Handles Wizard1.HelpClick
        '----------------ET_HELP_START--------------
        'template build by external type
        HelpHelper.ShowHelp(Handle.ToInt32, StringResources.GetText(195675))
        '----------------ET_HELP_END--------------


    End Sub

    Private Sub Wizard1_CancelClick() Handles Wizard1.CancelClick
        Dim resu As MsgBoxResult
        resu = MsgBox(StringResources.GetText(109046), MsgBoxStyle.YesNo Or _
       MsgBoxStyle.Question, StringResources.GetText(109131))
        Select Case resu
            Case MsgBoxResult.Yes
                Me.Close()
        End Select
    End Sub

    Private Sub Wizard1_OnMoveNext(ByVal nextPage As NorlaTro.WizardPage) Handles Wizard1.OnMoveNext

    End Sub

    Private Sub Wizard1_FinishClick() Handles Wizard1.FinishClick
        Dim outShapeCre As Boolean
        Dim iApp As ESRI.ArcGIS.Framework.IApplication

        iApp = CatalogHelper.m_Application
        Dim pMxDoc As ESRI.ArcGIS.ArcMapUI.IMxDocument
        Dim pMap As ESRI.ArcGIS.Carto.IMap
        pMxDoc = iApp.Document
        pMap = pMxDoc.FocusMap
        Dim formCapCha As String
        formCapCha = Me.Text
        Dim lhCmbText As String
        lhCmbText = cmbLay.Text

        ' outShapeCre mirrors opSame: True when opSame is checked, False when opNew is chosen.
        If Me.opSame.Checked = True Then
            outShapeCre = True
        Else
            outShapeCre = False
        End If

        Dim lhCmbTextFullLine As String
        lhCmbTextFullLine = locCat.fullName

        ' Only for a separate output whose classReplace is True must the item already exist. If it
        ' does not, the description turns red, txtResult is cleared and the run stops with the
        ' wizard still open.
        If outShapeCre = False Then
            If locCat.classReplace = True Then
                If CatalogHelper.CheckItemExistence(locCat.locationPath, locCat.baseName, locCat.locationCategory) = False Then
                    Me.Wizard1.labDescription.Text = StringResources.GetText(110463) & locCat.fullName & StringResources.GetText(110498)
                    Me.Wizard1.labDescription.ForeColor = Drawing.Color.Red
                    Me.txtResult.Text = ""
                    Exit Sub
                End If
            End If
        End If

        Dim ProcessMessage As String = String.Empty

        Dim outFeatCla As String
        outFeatCla = StringResources.GetText(109163)

        Dim labdes As String
        labdes = StringResources.GetText(109206)

        ' A start entry is logged with the form caption; both branches below then write a result
        ' entry with the caption and a closing entry with an empty caption.
        Const bo As Boolean = True
        Dim bornt As Boolean = LogWriter.WriteEntry(labdes, formCapCha, bo)

        Dim RoM As Boolean

        ' Passes the layer text, the output full name, the flag and the focus map. ProcessMessage
        ' starts empty and is read afterwards to explain a failure.
        RoM = wgteGen.ET_PolygonCharacteristicsRun(lhCmbText, lhCmbTextFullLine, outShapeCre, pMap, ProcessMessage)
        Dim showResults As New ErrorText

        showResults.Text = formCapCha
        If RoM Then

            showResults.txtMessage.Text = StringResources.GetText(53674)
            labdes = StringResources.GetText(109219)
            Dim bolx As Boolean = LogWriter.WriteEntry(labdes, formCapCha, True)
            labdes = StringResources.GetText(109238)
            Dim boly As Boolean = LogWriter.WriteEntry(labdes, "", False)
        Else
            ' On failure, an empty ProcessMessage falls back to a generic text; any other text is
            ' shown as it is.
            Select Case ProcessMessage
                Case String.Empty
                    showResults.txtMessage.Text = StringResources.GetText(109329)
                Case Else
                    showResults.txtMessage.Text = ProcessMessage
            End Select
            labdes = StringResources.GetText(109519)
            Dim bolx As Boolean = LogWriter.WriteEntry(labdes, formCapCha, True)
            labdes = StringResources.GetText(109238)
            Dim boly As Boolean = LogWriter.WriteEntry(labdes, "", False)
        End If
        ' Manual positioning places the result dialog at the wizard's top-left corner.
        showResults.StartPosition = FormStartPosition.Manual
        showResults.Left = Me.Left
        showResults.Top = Me.Top
        Dim BB As DialogResult = showResults.ShowDialog
        showResults.Dispose()
        Me.Close()

        ' The COM references are released only after the dialog is dismissed and the form is
        ' closed.
        Utilities.ReleaseComObject(CObj(pMxDoc))
        Utilities.ReleaseComObject(CObj(pMap))

    End Sub

    ''' <summary>
    ''' Any selection reveals the option frame and the output controls, whichever option is checked,
    ''' and then re-evaluates Finish.
    ''' </summary>
    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged
        Dim layArr As New Collection
        Me.fraOption.Visible = True
        Me.labS2.Visible = True
        Me.txtResult.Visible = True
        Me.cmdResultShape.Visible = True

        CheckExistence()


    End Sub
    ''' <summary>
    ''' An output can only be chosen after a layer is selected. A cancelled picker clears txtResult,
    ''' which makes CheckExistence disable Finish while opNew is in effect.
    ''' </summary>
    Private Sub cmdResultShape_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdResultShape.Click
        Dim intA As Integer
        intA = Me.cmbLay.SelectedIndex

        If intA < 0 Then
            Dim res As MsgBoxResult
            res = MsgBox(StringResources.GetText(110688), MsgBoxStyle.OkOnly, StringResources.GetText(214))
            Exit Sub

        End If

        If CatalogHelper.SelectOutputItem(StringResources.GetText(110739), locCat, Me) Then
            Me.txtResult.Text = locCat.fullName

        Else
            Me.txtResult.Text = String.Empty
        End If

        Me.CheckExistence()
    End Sub

    Private Sub txtResult_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        With CType(sender, System.Windows.Forms.TextBox)
            ' FilterKeyPress decides whether the character is suppressed; a True result marks the
            ' key as handled.
            e.Handled = Utilities.FilterKeyPress(CType(sender, System.Windows.Forms.TextBox), e.KeyChar, False)
        End With
    End Sub
    ''' <summary>
    ''' Finish is enabled only when a layer is selected and either opSame is checked or txtResult is
    ''' non-empty. For example, with a selected layer, opNew checked and txtResult empty, Finish is
    ''' disabled.
    ''' </summary>
    Private Sub CheckExistence()
        Dim messageCheckExistence As String
        messageCheckExistence = String.Empty
        Dim intA As Integer
        intA = Me.cmbLay.SelectedIndex

        If intA < 0 Then
            Me.Wizard1.CurrentPage.FinishEnabled = False
            Exit Sub
        End If

        If Me.opSame.Checked = True Then

        Else
            If Me.txtResult.Text = String.Empty Then
                Me.Wizard1.CurrentPage.FinishEnabled = False
                Exit Sub
            End If
        End If

        Me.Wizard1.CurrentPage.FinishEnabled = True


    End Sub

    ''' <summary>
    ''' Choosing a new output reveals the output controls and rechecks Finish, because txtResult may
    ''' still be empty.
    ''' </summary>
    Private Sub opNew_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles opNew.CheckedChanged
        Me.labS2.Visible = True
        Me.txtResult.Visible = True
        Me.cmdResultShape.Visible = True
        Me.CheckExistence()
    End Sub

    ''' <summary>
    ''' opSame needs no output item, so the output controls are hidden and Finish depends only on
    ''' the layer selection.
    ''' </summary>
    Private Sub opSame_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles opSame.Click
        Me.labS2.Visible = False
        Me.txtResult.Visible = False
        Me.cmdResultShape.Visible = False
        Me.CheckExistence()
    End Sub
End Class
End Namespace
