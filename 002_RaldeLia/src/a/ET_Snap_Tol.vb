' Builds a wizard form that fills its layer combo box from modLayers.GetLayers, creates a
' WGTEGeneralFRClass instance, and passes the combo, grid, column and list controls to
' GatheringDialogs helpers.
Namespace a
Partial Class ET_Snap_Tol

    Private pLayerTools As LayerTools
    Private pGeneral As etgw_100_92.WGTEGeneralFR
    Private m_Value As Object
    Private m_Row As Integer
    Private m_Col As Integer
    Private m_FieldName As String
    Private m_Option As String

    Public Sub New()
        Application.DoEvents()
        InitializeComponent()
        Dim n As Integer
        Dim colLayers As New Collection
        colLayers = modLayers.GetLayers("")
        ' A missing or empty layer collection ends construction early with a message box and
        ' Close, which leaves pGeneral unset and the wizard controls not passed to
        ' GatheringDialogs.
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
        For n = 1 To colLayers.Count
            cmbLay.Items.Add(colLayers(n))
        Next
        pGeneral = New etgw_100_92.WGTEGeneralFRClass
        WizardPage1.HelpText = ""
        ' Page 2 copies page 1's help text, so page 1 must be assigned first.
        WizardPage2.HelpText = WizardPage1.HelpText
        RaldeLia.GatheringDialogs.JoinButtons(Me, Wizard1, {cmbLay}, cmdResultShape, txtResult)
        RaldeLia.GatheringDialogs.JoinGridLists(Wizard1, cmbLay, pFlexGrid, Column1, lstFields, lstOptions)
    End Sub

End Class
End Namespace
