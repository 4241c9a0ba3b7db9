' A two-page wizard where the user picks a layer, chooses between writing a new output dataset or
' keeping the same layer, and then picks one of that layer's fields. The constructor fills cmbLay
' with the available layers and attaches every event handler. Each change on page 1 calls
' CheckNext to decide whether Next is allowed. Reaching page 2 lists the chosen layer's fields,
' and selecting a field enables Finish. Finish closes the form with DialogResult.OK, and the
' caller reads the user's choices back from the controls.
Namespace VelriVan
Partial Class frmWizard

    Private m_Param As Common.WizardParam
    Private m_GeneralFR As etgw_100_92.WGTEGeneralFR

    Public Sub New()
        Application.DoEvents()
        InitializeComponent()
        Dim i As Integer
        Dim colLayers As New Collection
        Dim sLayerType As String = ""
        colLayers = ComFun.GetLayerCollection(sLayerType)
        ' Whether no collection comes back or an empty one does, a message is shown and the form
        ' closes.
        If colLayers Is Nothing Then
            MsgBox("", MsgBoxStyle.OkOnly, "")
            Close()
        ElseIf colLayers.Count = 0 Then
            MsgBox("", MsgBoxStyle.OkOnly, "")
            Close()
        Else
            ' A VB Collection is indexed from 1, so the loop runs from 1 to Count.
            For i = 1 To colLayers.Count
                cmbLay.Items.Add(colLayers(i))
            Next
            m_GeneralFR = New etgw_100_92.WGTEGeneralFRClass
            WizardPage1.HelpText = ""
            WizardPage2.HelpText = WizardPage1.HelpText
        End If
        ' Handlers are attached after the If block, so they are wired on every branch, including
        ' the ones that close the form.
        AddHandler Me.KeyDown, AddressOf frmWizard_KeyDown
        AddHandler Wizard1.CancelClick, AddressOf Wizard1_CancelClick
        AddHandler Wizard1.HelpClick, AddressOf Wizard1_HelpClick
        AddHandler Wizard1.FinishClick, AddressOf Wizard1_FinishClick
        AddHandler Wizard1.OnMoveNext, AddressOf Wizard1_OnMoveNext
        AddHandler cmdResultShape.Click, AddressOf cmdResultShape_Click
        AddHandler cmbLay.SelectedIndexChanged, AddressOf cmbLay_SelectedIndexChanged
        AddHandler opNew.CheckedChanged, AddressOf opNew_CheckedChanged
        AddHandler opSame.Click, AddressOf opSame_Click
        AddHandler lstFields.SelectedIndexChanged, AddressOf lstFields_SelectedIndexChanged
    End Sub

    Private Sub frmWizard_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
        ' F1 opens the same help topic as the wizard's Help button.
        If e.KeyCode = Keys.F1 Then Wizard1_HelpClick()
    End Sub

    Private Sub Wizard1_CancelClick()
        Me.Close()
    End Sub

    Private Sub Wizard1_HelpClick()
        ShowHelpTopic(Me.Handle.ToInt32, "")
    End Sub

    ''' <summary>The choices are made: the dialog ends with OK, its controls holding them for the caller.</summary>
    Private Sub Wizard1_FinishClick()
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>Coming to the second page lists the chosen layer's fields there.</summary>
    Private Sub Wizard1_OnMoveNext(ByVal page As NorlaTro.WizardPage)
        If page IsNot WizardPage2 Then Exit Sub
        RaldeLia.DialogLists.ListFields(lstFields, cmbLay.Text)
    End Sub

    Private Sub cmdResultShape_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim record As RaldeLia.OutputDataset = Nothing
        ' txtResult changes only when Choose returns True, so cancelling the picker keeps the
        ' earlier text; CheckNext runs either way.
        If RaldeLia.OutputDataset.Choose("", record, Me) Then txtResult.Text = record.fullName
        CheckNext()
    End Sub

    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)
        CheckNext()
    End Sub

    ''' <summary>A new output is named in txtResult; the same layer needs none.</summary>
    Private Sub opNew_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs)
        txtResult.Enabled = opNew.Checked
        cmdResultShape.Enabled = opNew.Checked
        CheckNext()
    End Sub

    Private Sub opSame_Click(ByVal sender As Object, ByVal e As EventArgs)
        CheckNext()
    End Sub

    Private Sub lstFields_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)
        ' A SelectedIndex of -1 means no field is selected, which keeps Finish disabled.
        WizardPage2.FinishEnabled = lstFields.SelectedIndex >= 0
    End Sub

    ''' <summary>Next needs a layer, and an output unless the same layer is kept.</summary>
    Private Sub CheckNext()
        ' For example, with a layer at index 0, opNew checked and txtResult empty, Next stays
        ' disabled until an output is chosen.
        WizardPage1.NextEnabled = cmbLay.SelectedIndex >= 0 AndAlso (opSame.Checked OrElse txtResult.Text <> "")
    End Sub

End Class
End Namespace
