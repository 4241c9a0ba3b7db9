Namespace a
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class rem_vertices_wizard_incubator_dialog
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.picLogo = New System.Windows.Forms.PictureBox
        Me.Frame1 = New System.Windows.Forms.GroupBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.txtPar0 = New System.Windows.Forms.TextBox
        Me.txtPar1 = New System.Windows.Forms.TextBox
        Me.txtPar2 = New System.Windows.Forms.TextBox
        Me.cmbSave = New System.Windows.Forms.Button
        Me.cmbMail = New System.Windows.Forms.Button
        Me.SaveFD = New System.Windows.Forms.SaveFileDialog
        Me.picLogo.SetBounds(8, 8, 48, 48)
        Me.Frame1.SetBounds(64, 8, 312, 104)
        Me.Label1.SetBounds(8, 20, 96, 16)
        Me.txtPar0.SetBounds(112, 18, 192, 20)
        Me.Label2.SetBounds(8, 46, 96, 16)
        Me.txtPar1.SetBounds(112, 44, 192, 20)
        Me.Label3.SetBounds(8, 72, 96, 16)
        Me.txtPar2.SetBounds(112, 70, 192, 20)
        Me.Frame1.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label1, Me.txtPar0, Me.Label2, Me.txtPar1, Me.Label3, Me.txtPar2})
        Me.cmbSave.SetBounds(208, 120, 80, 24)
        Me.cmbSave.Text = "Save"
        Me.cmbMail.SetBounds(296, 120, 80, 24)
        Me.cmbMail.Text = "Mail"
        Me.ClientSize = New System.Drawing.Size(384, 152)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.picLogo, Me.Frame1, Me.cmbSave, Me.cmbMail})
    End Sub

    Public WithEvents picLogo As System.Windows.Forms.PictureBox
    Public WithEvents cmbSave As System.Windows.Forms.Button
    Public WithEvents Frame1 As System.Windows.Forms.GroupBox
    Public WithEvents cmbMail As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtPar1 As System.Windows.Forms.TextBox
    Friend WithEvents txtPar2 As System.Windows.Forms.TextBox
    Friend WithEvents txtPar0 As System.Windows.Forms.TextBox
    Friend WithEvents SaveFD As System.Windows.Forms.SaveFileDialog
End Class
End Namespace
