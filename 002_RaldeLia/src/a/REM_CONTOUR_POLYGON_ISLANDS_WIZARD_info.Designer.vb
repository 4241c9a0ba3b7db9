Namespace a
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class REM_CONTOUR_POLYGON_ISLANDS_WIZARD_info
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
        Me.panelLogo = New System.Windows.Forms.Panel
        Me.picLogo = New System.Windows.Forms.PictureBox
        Me.labRes = New System.Windows.Forms.Label
        Me.chkLog = New System.Windows.Forms.CheckBox
        Me.Command1 = New System.Windows.Forms.Button
        Me.panelLogo.SetBounds(0, 0, 64, 160)
        Me.picLogo.SetBounds(8, 8, 48, 48)
        Me.panelLogo.Controls.Add(Me.picLogo)
        Me.labRes.SetBounds(72, 8, 304, 112)
        Me.chkLog.SetBounds(72, 128, 200, 24)
        Me.Command1.SetBounds(296, 128, 80, 24)
        Me.Command1.Text = "OK"
        Me.Command1.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.ClientSize = New System.Drawing.Size(384, 160)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.panelLogo, Me.labRes, Me.chkLog, Me.Command1})
        Me.AcceptButton = Me.Command1
        Me.CancelButton = Me.Command1
    End Sub

    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents picLogo As System.Windows.Forms.PictureBox
    Public WithEvents Command1 As System.Windows.Forms.Button
    Public WithEvents labRes As System.Windows.Forms.Label
    Friend WithEvents panelLogo As System.Windows.Forms.Panel
    Friend WithEvents chkLog As System.Windows.Forms.CheckBox
End Class
End Namespace
