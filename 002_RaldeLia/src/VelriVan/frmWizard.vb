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
        ' A Nothing collection and an empty one are handled alike: a message, then Close. No
        ' layers are added, and m_GeneralFR stays Nothing.
        colLayers = ComFun.GetLayerCollection(sLayerType)
        If colLayers Is Nothing Then
            MsgBox("", MsgBoxStyle.OkOnly, "")
            Close()
        ElseIf colLayers.Count = 0 Then
            MsgBox("", MsgBoxStyle.OkOnly, "")
            Close()
        Else
            ' Collection indexes start at 1, so the loop runs from 1 through Count.
            For i = 1 To colLayers.Count
                cmbLay.Items.Add(colLayers(i))
            Next
            m_GeneralFR = New etgw_100_92.WGTEGeneralFRClass
            WizardPage1.HelpText = ""
            WizardPage2.HelpText = WizardPage1.HelpText
        End If
        ' These handlers are attached on every path, including the ones that have already called
        ' Close.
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

End Class
End Namespace
