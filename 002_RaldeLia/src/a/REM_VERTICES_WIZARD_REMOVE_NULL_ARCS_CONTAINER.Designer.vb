Namespace a
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class REM_VERTICES_WIZARD_REMOVE_NULL_ARCS_CONTAINER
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
        Me.Command1 = New System.Windows.Forms.Button
        Me.openFD = New System.Windows.Forms.OpenFileDialog
        Me.picLogo.SetBounds(8, 8, 48, 48)
        Me.Frame1.SetBounds(64, 8, 312, 120)
        Me.Command1.SetBounds(296, 136, 80, 24)
        Me.Command1.Text = "OK"
        Me.Command1.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.ClientSize = New System.Drawing.Size(384, 168)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.picLogo, Me.Frame1, Me.Command1})
        Me.AcceptButton = Me.Command1
        Me.CancelButton = Me.Command1
    End Sub

    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents picLogo As System.Windows.Forms.PictureBox
    Public WithEvents Command1 As System.Windows.Forms.Button
    Public WithEvents Frame1 As System.Windows.Forms.GroupBox
    Friend WithEvents openFD As System.Windows.Forms.OpenFileDialog
End Class
End Namespace
