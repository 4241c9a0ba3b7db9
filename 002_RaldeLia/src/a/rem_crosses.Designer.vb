Namespace a
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class rem_crosses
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
        Me.components = New System.ComponentModel.Container
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.picLogo = New System.Windows.Forms.PictureBox
        Me.Frame1 = New System.Windows.Forms.GroupBox
        Me.txtPreview = New System.Windows.Forms.TextBox
        Me.Command1 = New System.Windows.Forms.Button
        Me.picLogo.SetBounds(8, 8, 48, 48)
        Me.Frame1.SetBounds(64, 8, 320, 200)
        Me.txtPreview.Multiline = True
        Me.txtPreview.ReadOnly = True
        Me.txtPreview.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtPreview.SetBounds(8, 16, 304, 176)
        Me.Frame1.Controls.Add(Me.txtPreview)
        Me.Command1.SetBounds(304, 216, 80, 24)
        Me.Command1.Text = "OK"
        Me.Command1.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.ClientSize = New System.Drawing.Size(392, 248)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.picLogo, Me.Frame1, Me.Command1})
        Me.AcceptButton = Me.Command1
        Me.CancelButton = Me.Command1
    End Sub

    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents picLogo As System.Windows.Forms.PictureBox
    Public WithEvents Command1 As System.Windows.Forms.Button
    Public WithEvents Frame1 As System.Windows.Forms.GroupBox
    Friend WithEvents txtPreview As System.Windows.Forms.TextBox
End Class
End Namespace
