Namespace RaldeLia
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FlipPolylinesWizard
    Inherits System.Windows.Forms.Form

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FlipPolylinesWizard))
        Me.Wizard1 = New NorlaTro.Wizard
        Me.WizardPage1 = New NorlaTro.WizardPage
        Me.cmdResultShape = New System.Windows.Forms.Button
        Me.txtResult = New System.Windows.Forms.TextBox
        Me.cmbLay = New System.Windows.Forms.ComboBox
        Me.labS1 = New System.Windows.Forms.Label
        Me.labS0 = New System.Windows.Forms.Label
        Me.WizardPage2 = New NorlaTro.WizardPage
        Me.picFlip = New System.Windows.Forms.PictureBox
        Me.opStart7 = New System.Windows.Forms.RadioButton
        Me.opStart5 = New System.Windows.Forms.RadioButton
        Me.opStart4 = New System.Windows.Forms.RadioButton
        Me.opStart6 = New System.Windows.Forms.RadioButton
        Me.opStart3 = New System.Windows.Forms.RadioButton
        Me.opStart2 = New System.Windows.Forms.RadioButton
        Me.opStart1 = New System.Windows.Forms.RadioButton
        Me.opStart0 = New System.Windows.Forms.RadioButton
        Me.Label2 = New System.Windows.Forms.Label
        Me.Wizard1.SuspendLayout()
        Me.WizardPage1.SuspendLayout()
        Me.WizardPage2.SuspendLayout()
        CType(Me.picFlip, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Wizard1
        '
        Me.Wizard1.Controls.Add(Me.WizardPage1)
        Me.Wizard1.Controls.Add(Me.WizardPage2)
        Me.Wizard1.HelpTitle = "Flip Selected Polylines: Help"
        Me.Wizard1.Location = New System.Drawing.Point(12, 12)
        Me.Wizard1.MaximumSize = New System.Drawing.Size(460, 290)
        Me.Wizard1.MinimumSize = New System.Drawing.Size(460, 290)
        Me.Wizard1.Name = "Wizard1"
        Me.Wizard1.Pages.Add(Me.WizardPage1)
        Me.Wizard1.Pages.Add(Me.WizardPage2)
        Me.Wizard1.Size = New System.Drawing.Size(460, 290)
        Me.Wizard1.StartItemIndex = 0
        Me.Wizard1.TabIndex = 0
        '
        'WizardPage1
        '
        Me.WizardPage1.BackEnabled = True
        Me.WizardPage1.Controls.Add(Me.cmdResultShape)
        Me.WizardPage1.Controls.Add(Me.txtResult)
        Me.WizardPage1.Controls.Add(Me.cmbLay)
        Me.WizardPage1.Controls.Add(Me.labS1)
        Me.WizardPage1.Controls.Add(Me.labS0)
        Me.WizardPage1.FinishEnabled = False
        Me.WizardPage1.HelpText = "..."
        Me.WizardPage1.Location = New System.Drawing.Point(0, 50)
        Me.WizardPage1.Name = "WizardPage1"
        Me.WizardPage1.NextEnabled = False
        Me.WizardPage1.Size = New System.Drawing.Size(285, 200)
        Me.WizardPage1.TabIndex = 21
        Me.WizardPage1.TabStop = False
        '
        'cmdResultShape
        '
        Me.cmdResultShape.BackColor = System.Drawing.SystemColors.Control
        Me.cmdResultShape.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdResultShape.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdResultShape.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdResultShape.Image = CType(resources.GetObject("cmdResultShape.Image"), System.Drawing.Image)
        Me.cmdResultShape.Location = New System.Drawing.Point(244, 139)
        Me.cmdResultShape.Name = "cmdResultShape"
        Me.cmdResultShape.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdResultShape.Size = New System.Drawing.Size(25, 21)
        Me.cmdResultShape.TabIndex = 19
        Me.cmdResultShape.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdResultShape.UseVisualStyleBackColor = False
        Me.cmdResultShape.Visible = False
        '
        'txtResult
        '
        Me.txtResult.AcceptsReturn = True
        Me.txtResult.BackColor = System.Drawing.SystemColors.Window
        Me.txtResult.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtResult.Enabled = False
        Me.txtResult.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtResult.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtResult.Location = New System.Drawing.Point(15, 140)
        Me.txtResult.MaxLength = 0
        Me.txtResult.Name = "txtResult"
        Me.txtResult.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtResult.Size = New System.Drawing.Size(223, 20)
        Me.txtResult.TabIndex = 18
        Me.txtResult.Visible = False
        '
        'cmbLay
        '
        Me.cmbLay.BackColor = System.Drawing.SystemColors.Window
        Me.cmbLay.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbLay.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbLay.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbLay.Location = New System.Drawing.Point(15, 60)
        Me.cmbLay.Name = "cmbLay"
        Me.cmbLay.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbLay.Size = New System.Drawing.Size(254, 22)
        Me.cmbLay.TabIndex = 17
        '
        'labS1
        '
        Me.labS1.BackColor = System.Drawing.SystemColors.Control
        Me.labS1.Cursor = System.Windows.Forms.Cursors.Default
        Me.labS1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS1.Location = New System.Drawing.Point(15, 105)
        Me.labS1.Name = "labS1"
        Me.labS1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS1.Size = New System.Drawing.Size(254, 17)
        Me.labS1.TabIndex = 16
        Me.labS1.Text = "Resulting Layer:"
        Me.labS1.Visible = False
        '
        'labS0
        '
        Me.labS0.BackColor = System.Drawing.SystemColors.Control
        Me.labS0.Cursor = System.Windows.Forms.Cursors.Default
        Me.labS0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS0.Location = New System.Drawing.Point(15, 25)
        Me.labS0.Name = "labS0"
        Me.labS0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS0.Size = New System.Drawing.Size(177, 17)
        Me.labS0.TabIndex = 15
        Me.labS0.Text = "Polylines Layer:"
        '
        'WizardPage2
        '
        Me.WizardPage2.BackEnabled = True
        Me.WizardPage2.Controls.Add(Me.picFlip)
        Me.WizardPage2.Controls.Add(Me.opStart7)
        Me.WizardPage2.Controls.Add(Me.opStart5)
        Me.WizardPage2.Controls.Add(Me.opStart4)
        Me.WizardPage2.Controls.Add(Me.opStart6)
        Me.WizardPage2.Controls.Add(Me.opStart3)
        Me.WizardPage2.Controls.Add(Me.opStart2)
        Me.WizardPage2.Controls.Add(Me.opStart1)
        Me.WizardPage2.Controls.Add(Me.opStart0)
        Me.WizardPage2.Controls.Add(Me.Label2)
        Me.WizardPage2.FinishEnabled = False
        Me.WizardPage2.HelpText = "..."
        Me.WizardPage2.Location = New System.Drawing.Point(0, 50)
        Me.WizardPage2.Name = "WizardPage2"
        Me.WizardPage2.NextEnabled = False
        Me.WizardPage2.Size = New System.Drawing.Size(285, 200)
        Me.WizardPage2.TabIndex = 22
        Me.WizardPage2.TabStop = False
        '
        'picFlip
        '
        Me.picFlip.Image = Global.My.Resources.Resources.flip_ll
        Me.picFlip.InitialImage = Global.My.Resources.Resources.flip_ll
        Me.picFlip.Location = New System.Drawing.Point(74, 69)
        Me.picFlip.Name = "picFlip"
        Me.picFlip.Size = New System.Drawing.Size(124, 102)
        Me.picFlip.TabIndex = 27
        Me.picFlip.TabStop = False
        '
        'opStart7
        '
        Me.opStart7.AutoSize = True
        Me.opStart7.Location = New System.Drawing.Point(204, 110)
        Me.opStart7.Name = "opStart7"
        Me.opStart7.Size = New System.Drawing.Size(46, 17)
        Me.opStart7.TabIndex = 26
        Me.opStart7.Text = "Right"
        Me.opStart7.UseVisualStyleBackColor = True
        '
        'opStart5
        '
        Me.opStart5.AutoSize = True
        Me.opStart5.Location = New System.Drawing.Point(122, 177)
        Me.opStart5.Name = "opStart5"
        Me.opStart5.Size = New System.Drawing.Size(53, 17)
        Me.opStart5.TabIndex = 25
        Me.opStart5.Text = "Bottom"
        Me.opStart5.UseVisualStyleBackColor = True
        '
        'opStart4
        '
        Me.opStart4.AutoSize = True
        Me.opStart4.Location = New System.Drawing.Point(122, 46)
        Me.opStart4.Name = "opStart4"
        Me.opStart4.Size = New System.Drawing.Size(51, 17)
        Me.opStart4.TabIndex = 24
        Me.opStart4.Text = "Middle"
        Me.opStart4.UseVisualStyleBackColor = True
        '
        'opStart6
        '
        Me.opStart6.AutoSize = True
        Me.opStart6.Location = New System.Drawing.Point(18, 110)
        Me.opStart6.Name = "opStart6"
        Me.opStart6.Size = New System.Drawing.Size(50, 17)
        Me.opStart6.TabIndex = 23
        Me.opStart6.Text = "Left"
        Me.opStart6.UseVisualStyleBackColor = True
        '
        'opStart3
        '
        Me.opStart3.AutoSize = True
        Me.opStart3.Location = New System.Drawing.Point(204, 177)
        Me.opStart3.Name = "opStart3"
        Me.opStart3.Size = New System.Drawing.Size(77, 17)
        Me.opStart3.TabIndex = 22
        Me.opStart3.Text = "Lower Right"
        Me.opStart3.UseVisualStyleBackColor = True
        '
        'opStart2
        '
        Me.opStart2.AutoSize = True
        Me.opStart2.Location = New System.Drawing.Point(204, 46)
        Me.opStart2.Name = "opStart2"
        Me.opStart2.Size = New System.Drawing.Size(75, 17)
        Me.opStart2.TabIndex = 21
        Me.opStart2.Text = "Upper Right"
        Me.opStart2.UseVisualStyleBackColor = True
        '
        'opStart1
        '
        Me.opStart1.AutoSize = True
        Me.opStart1.Checked = True
        Me.opStart1.Location = New System.Drawing.Point(18, 177)
        Me.opStart1.Name = "opStart1"
        Me.opStart1.Size = New System.Drawing.Size(81, 17)
        Me.opStart1.TabIndex = 20
        Me.opStart1.TabStop = True
        Me.opStart1.Text = "Lower Left"
        Me.opStart1.UseVisualStyleBackColor = True
        '
        'opStart0
        '
        Me.opStart0.AutoSize = True
        Me.opStart0.Location = New System.Drawing.Point(18, 46)
        Me.opStart0.Name = "opStart0"
        Me.opStart0.Size = New System.Drawing.Size(79, 17)
        Me.opStart0.TabIndex = 19
        Me.opStart0.Text = "Upper Left"
        Me.opStart0.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(15, 25)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(264, 17)
        Me.Label2.TabIndex = 18
        Me.Label2.Text = "Select the starting point of the stream:"
        '
        'FlipPolylinesWizard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(484, 308)
        Me.Controls.Add(Me.Wizard1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.Name = "FlipPolylinesWizard"
        Me.Text = "Flip Polylines"
        Me.Wizard1.ResumeLayout(False)
        Me.WizardPage1.ResumeLayout(False)
        Me.WizardPage1.PerformLayout()
        Me.WizardPage2.ResumeLayout(False)
        Me.WizardPage2.PerformLayout()
        CType(Me.picFlip, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Wizard1 As NorlaTro.Wizard
    Friend WithEvents WizardPage1 As NorlaTro.WizardPage
    Friend WithEvents WizardPage2 As NorlaTro.WizardPage
    Public WithEvents cmdResultShape As System.Windows.Forms.Button
    Public WithEvents txtResult As System.Windows.Forms.TextBox
    Public WithEvents cmbLay As System.Windows.Forms.ComboBox
    Public WithEvents labS1 As System.Windows.Forms.Label
    Public WithEvents labS0 As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents opStart6 As System.Windows.Forms.RadioButton
    Friend WithEvents opStart3 As System.Windows.Forms.RadioButton
    Friend WithEvents opStart2 As System.Windows.Forms.RadioButton
    Friend WithEvents opStart1 As System.Windows.Forms.RadioButton
    Friend WithEvents opStart0 As System.Windows.Forms.RadioButton
    Friend WithEvents opStart7 As System.Windows.Forms.RadioButton
    Friend WithEvents opStart5 As System.Windows.Forms.RadioButton
    Friend WithEvents opStart4 As System.Windows.Forms.RadioButton
    Friend WithEvents picFlip As System.Windows.Forms.PictureBox
End Class
End Namespace
