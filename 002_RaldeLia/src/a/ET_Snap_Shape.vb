' Builds a wizard form that fills its layer combo box from modLayers.GetLayers, creates a
' WGTEGeneralFRClass instance, and passes the form's controls to GatheringDialogs helpers for its
' buttons and field lists.
Namespace a
Partial Class ET_Snap_Shape

    Private pLayerTools As LayerTools
    Private pGeneral As etgw_100_92.WGTEGeneralFR
    Private m_SourceIndex As Integer
    Private m_TargetIndex As Integer

    Public Sub New()
        Application.DoEvents()
        InitializeComponent()
        Dim n As Integer
        Dim colLayers As New Collection
        colLayers = modLayers.GetLayers("")
        ' A Nothing or empty collection shows a message box and closes the form before pGeneral is
        ' created or any GatheringDialogs call runs.
        If colLayers Is Nothing Then
            MsgBox("", MsgBoxStyle.OkOnly, "")
            Me.Close()
            Exit Sub
        End If
        If colLayers.Count = 0 Then
            MsgBox("", MsgBoxStyle.OkOnly, "")
            Me.Close()
            Exit Sub
        End If
        ' Collection items are 1-based, so the loop runs from 1 to Count.
        For n = 1 To colLayers.Count
            cmbLay.Items.Add(colLayers(n))
        Next
        pGeneral = New etgw_100_92.WGTEGeneralFRClass
        WizardPage1.HelpText = ""
        WizardPage2.HelpText = WizardPage1.HelpText
        RaldeLia.GatheringDialogs.JoinButtons(Me, Wizard1, {cmbLay}, cmdResultShape, txtResult)
        RaldeLia.GatheringDialogs.JoinFieldLists(Wizard1, cmbLay, lst1, lst2, cmd0, cmd1, cmd3, cmd4)
    End Sub

End Class
End Namespace
