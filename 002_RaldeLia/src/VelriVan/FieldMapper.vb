' Builds a two-page wizard: the constructor loads the layer collection into both layer combo
' boxes, or shows a message and closes when none exist, then passes the combos, lists and buttons
' to shared dialog helpers that tie them to the wizard.
Imports etgw_100_92
Namespace VelriVan
Partial Class FieldMapper

    Public Sub New()
        MyBase.New()

        System.Windows.Forms.Application.DoEvents()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        Dim lays As New Collection, l As Integer
        lays = Utilities.getLayersCollection("")

        ' A Nothing result and an empty collection get the same message, and both skip the rest of
        ' the setup.
        If lays Is Nothing Then
            Dim i As MsgBoxResult = MsgBox("There are no Polygon Layers in the current Map to Process." _
                                                 , MsgBoxStyle.OkOnly, "VelriVan")
            Me.Close()
            Exit Sub
        End If
        If lays.Count = 0 Then
            MsgBox("There are no Polygon Layers in the current Map to Process." _
                  , MsgBoxStyle.OkOnly, "VelriVan")
            Me.Close()
            Exit Sub
        End If

        ' Collection indexes start at 1, so both combos receive every layer in the same order.
        For l = 1 To lays.Count
            Me.cmbLay.Items.Add(lays(l))
            Me.cmbLay1.Items.Add(lays(l))
        Next

        ' wgen stays Nothing on the early-exit paths above.
        wgen = New WGTEGeneralFR
        Me.WizardPage1.HelpText = "example: Field1$Field2$Field3 Field4$Field5..."
        Me.WizardPage2.HelpText = Me.WizardPage1.HelpText
        RaldeLia.GatheringDialogs.JoinButtons(Me, Wizard1, {cmbLay, cmbLay1})
        RaldeLia.GatheringDialogs.JoinFieldLists(Wizard1, cmbLay, lst1, lst2, cmd0, cmd1, cmd3, cmd4)
        ' The second page shows the second layer's fields beside the first layer's.
        AddHandler Wizard1.OnMoveNext, Sub(page) RaldeLia.DialogLists.ListFields(lstFields, cmbLay1.Text)
    End Sub

    Private fieldMap As Global.FieldMapping.fieldMapper
    Private wgen As WGTEGeneralFR
    Private cnf0 As Integer
    Private cnf1 As Integer

End Class
End Namespace
