Namespace RaldeLia
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCYVOVOCommand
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmdCYVOVORun = New System.Windows.Forms.Button
        Me.panCYVOVO = New System.Windows.Forms.Panel
        Me.SuspendLayout()
        '
        'cmdCYVOVORun
        '
        Me.cmdCYVOVORun.AutoSize = True
        Me.cmdCYVOVORun.BackgroundImage = Global.My.Resources.Resources.etgw_command3
        Me.cmdCYVOVORun.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.cmdCYVOVORun.FlatAppearance.BorderColor = System.Drawing.SystemColors.Control
        Me.cmdCYVOVORun.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdCYVOVORun.Font = New System.Drawing.Font("Arial Narrow", 6.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCYVOVORun.ForeColor = System.Drawing.SystemColors.Control
        Me.cmdCYVOVORun.ImageAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdCYVOVORun.Location = New System.Drawing.Point(23, 20)
        Me.cmdCYVOVORun.Margin = New System.Windows.Forms.Padding(0)
        Me.cmdCYVOVORun.MaximumSize = New System.Drawing.Size(50, 24)
        Me.cmdCYVOVORun.Name = "cmdCYVOVORun"
        Me.cmdCYVOVORun.Size = New System.Drawing.Size(46, 24)
        Me.cmdCYVOVORun.TabIndex = 0
        Me.cmdCYVOVORun.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cmdCYVOVORun.UseVisualStyleBackColor = True
        '
        'panCYVOVO
        '
        Me.panCYVOVO.BackgroundImage = Global.My.Resources.Resources.etgw_command3
        Me.panCYVOVO.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.panCYVOVO.Cursor = System.Windows.Forms.Cursors.Hand
        Me.panCYVOVO.Location = New System.Drawing.Point(107, 47)
        Me.panCYVOVO.Margin = New System.Windows.Forms.Padding(0)
        Me.panCYVOVO.Name = "panCYVOVO"
        Me.panCYVOVO.Size = New System.Drawing.Size(46, 22)
        Me.panCYVOVO.TabIndex = 1
        '
        'frmCYVOVOCommand
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(232, 92)
        Me.ControlBox = False
        Me.Controls.Add(Me.panCYVOVO)
        Me.Controls.Add(Me.cmdCYVOVORun)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Arial Narrow", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Location = New System.Drawing.Point(3, 24)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmCYVOVOCommand"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Text = "frmCYVOVOCommand"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents cmdCYVOVORun As System.Windows.Forms.Button
    Friend WithEvents panCYVOVO As System.Windows.Forms.Panel
End Class
End Namespace
