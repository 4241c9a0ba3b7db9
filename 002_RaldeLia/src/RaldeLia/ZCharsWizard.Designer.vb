Namespace RaldeLia
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ZCharsWizard
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ZCharsWizard))
        Me.Wizard1 = New NorlaTro.Wizard
        Me.WizardPage1 = New NorlaTro.WizardPage
        Me.lblAng = New System.Windows.Forms.Label
        Me.lblLin = New System.Windows.Forms.Label
        Me.txtLin = New System.Windows.Forms.TextBox
        Me.txtAng = New System.Windows.Forms.TextBox
        Me.txtNodata = New System.Windows.Forms.TextBox
        Me.opNew = New System.Windows.Forms.RadioButton
        Me.opSame = New System.Windows.Forms.RadioButton
        Me.labS2 = New System.Windows.Forms.Label
        Me.labS1 = New System.Windows.Forms.Label
        Me.cmdResultShape = New System.Windows.Forms.Button
        Me.txtResult = New System.Windows.Forms.TextBox
        Me.cmbLay = New System.Windows.Forms.ComboBox
        Me.labS3 = New System.Windows.Forms.Label
        Me.labS0 = New System.Windows.Forms.Label
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn3 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Wizard1.SuspendLayout()
        Me.WizardPage1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Wizard1
        '
        Me.Wizard1.Controls.Add(Me.WizardPage1)
        Me.Wizard1.HelpTitle = "Specific parameters"
        Me.Wizard1.Location = New System.Drawing.Point(12, 12)
        Me.Wizard1.MaximumSize = New System.Drawing.Size(460, 290)
        Me.Wizard1.MinimumSize = New System.Drawing.Size(460, 290)
        Me.Wizard1.Name = "Wizard1"
        Me.Wizard1.Pages.Add(Me.WizardPage1)
        Me.Wizard1.Size = New System.Drawing.Size(460, 290)
        Me.Wizard1.StartItemIndex = 0
        Me.Wizard1.TabIndex = 0
        '
        'WizardPage1
        '
        Me.WizardPage1.BackEnabled = True
        Me.WizardPage1.Controls.Add(Me.lblAng)
        Me.WizardPage1.Controls.Add(Me.lblLin)
        Me.WizardPage1.Controls.Add(Me.txtLin)
        Me.WizardPage1.Controls.Add(Me.txtAng)
        Me.WizardPage1.Controls.Add(Me.txtNodata)
        Me.WizardPage1.Controls.Add(Me.opNew)
        Me.WizardPage1.Controls.Add(Me.opSame)
        Me.WizardPage1.Controls.Add(Me.labS2)
        Me.WizardPage1.Controls.Add(Me.labS1)
        Me.WizardPage1.Controls.Add(Me.cmdResultShape)
        Me.WizardPage1.Controls.Add(Me.txtResult)
        Me.WizardPage1.Controls.Add(Me.cmbLay)
        Me.WizardPage1.Controls.Add(Me.labS3)
        Me.WizardPage1.Controls.Add(Me.labS0)
        Me.WizardPage1.FinishEnabled = True
        Me.WizardPage1.HelpText = "Please, select the parameters"
        Me.WizardPage1.Location = New System.Drawing.Point(0, 50)
        Me.WizardPage1.Name = "WizardPage1"
        Me.WizardPage1.NextEnabled = False
        Me.WizardPage1.Size = New System.Drawing.Size(285, 200)
        Me.WizardPage1.TabIndex = 21
        Me.WizardPage1.TabStop = False
        '
        'lblAng
        '
        Me.lblAng.BackColor = System.Drawing.SystemColors.Control
        Me.lblAng.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblAng.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAng.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblAng.Location = New System.Drawing.Point(145, 80)
        Me.lblAng.Name = "lblAng"
        Me.lblAng.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblAng.Size = New System.Drawing.Size(99, 17)
        Me.lblAng.TabIndex = 39
        Me.lblAng.Text = "Angle tolerance"
        Me.lblAng.Visible = False
        '
        'lblLin
        '
        Me.lblLin.BackColor = System.Drawing.SystemColors.Control
        Me.lblLin.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLin.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLin.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLin.Location = New System.Drawing.Point(15, 80)
        Me.lblLin.Name = "lblLin"
        Me.lblLin.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLin.Size = New System.Drawing.Size(91, 17)
        Me.lblLin.TabIndex = 38
        Me.lblLin.Text = "Line tolerance"
        Me.lblLin.Visible = False
        '
        'txtLin
        '
        Me.txtLin.BackColor = System.Drawing.SystemColors.Window
        Me.txtLin.Location = New System.Drawing.Point(110, 77)
        Me.txtLin.Name = "txtLin"
        Me.txtLin.Size = New System.Drawing.Size(30, 20)
        Me.txtLin.TabIndex = 37
        Me.txtLin.Text = "0"
        Me.txtLin.Visible = False
        '
        'txtAng
        '
        Me.txtAng.BackColor = System.Drawing.SystemColors.Window
        Me.txtAng.Location = New System.Drawing.Point(245, 77)
        Me.txtAng.Name = "txtAng"
        Me.txtAng.Size = New System.Drawing.Size(30, 20)
        Me.txtAng.TabIndex = 36
        Me.txtAng.Text = "0"
        Me.txtAng.Visible = False
        '
        'txtNodata
        '
        Me.txtNodata.BackColor = System.Drawing.SystemColors.Window
        Me.txtNodata.Location = New System.Drawing.Point(170, 102)
        Me.txtNodata.Name = "txtNodata"
        Me.txtNodata.Size = New System.Drawing.Size(105, 20)
        Me.txtNodata.TabIndex = 35
        Me.txtNodata.Text = "9999999"
        Me.txtNodata.Visible = False
        '
        'opNew
        '
        Me.opNew.AutoSize = True
        Me.opNew.Location = New System.Drawing.Point(102, 151)
        Me.opNew.Name = "opNew"
        Me.opNew.Size = New System.Drawing.Size(167, 17)
        Me.opNew.TabIndex = 31
        Me.opNew.Text = "Create a new feature class"
        Me.opNew.UseVisualStyleBackColor = True
        Me.opNew.Visible = False
        '
        'opSame
        '
        Me.opSame.AutoSize = True
        Me.opSame.Checked = True
        Me.opSame.Location = New System.Drawing.Point(18, 151)
        Me.opSame.Name = "opSame"
        Me.opSame.Size = New System.Drawing.Size(77, 17)
        Me.opSame.TabIndex = 30
        Me.opSame.TabStop = True
        Me.opSame.Text = "Same one"
        Me.opSame.UseVisualStyleBackColor = True
        Me.opSame.Visible = False
        '
        'labS2
        '
        Me.labS2.BackColor = System.Drawing.SystemColors.Control
        Me.labS2.Cursor = System.Windows.Forms.Cursors.Default
        Me.labS2.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS2.Location = New System.Drawing.Point(15, 105)
        Me.labS2.Name = "labS2"
        Me.labS2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS2.Size = New System.Drawing.Size(149, 17)
        Me.labS2.TabIndex = 29
        Me.labS2.Text = "No data tolerance"
        Me.labS2.Visible = False
        '
        'labS1
        '
        Me.labS1.BackColor = System.Drawing.SystemColors.Control
        Me.labS1.Cursor = System.Windows.Forms.Cursors.Default
        Me.labS1.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS1.Location = New System.Drawing.Point(15, 60)
        Me.labS1.Name = "labS1"
        Me.labS1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS1.Size = New System.Drawing.Size(213, 17)
        Me.labS1.TabIndex = 28
        Me.labS1.Text = "Snapping tolerance in meters"
        Me.labS1.Visible = False
        '
        'cmdResultShape
        '
        Me.cmdResultShape.BackColor = System.Drawing.SystemColors.Control
        Me.cmdResultShape.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdResultShape.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdResultShape.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdResultShape.Image = CType(resources.GetObject("cmdResultShape.Image"), System.Drawing.Image)
        Me.cmdResultShape.Location = New System.Drawing.Point(250, 173)
        Me.cmdResultShape.Name = "cmdResultShape"
        Me.cmdResultShape.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdResultShape.Size = New System.Drawing.Size(25, 21)
        Me.cmdResultShape.TabIndex = 27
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
        Me.txtResult.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtResult.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtResult.Location = New System.Drawing.Point(15, 174)
        Me.txtResult.MaxLength = 0
        Me.txtResult.Name = "txtResult"
        Me.txtResult.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtResult.Size = New System.Drawing.Size(229, 20)
        Me.txtResult.TabIndex = 26
        Me.txtResult.Visible = False
        '
        'cmbLay
        '
        Me.cmbLay.BackColor = System.Drawing.SystemColors.Window
        Me.cmbLay.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbLay.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbLay.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbLay.Location = New System.Drawing.Point(15, 30)
        Me.cmbLay.Name = "cmbLay"
        Me.cmbLay.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbLay.Size = New System.Drawing.Size(260, 22)
        Me.cmbLay.TabIndex = 25
        '
        'labS3
        '
        Me.labS3.BackColor = System.Drawing.SystemColors.Control
        Me.labS3.Cursor = System.Windows.Forms.Cursors.Default
        Me.labS3.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS3.Location = New System.Drawing.Point(15, 130)
        Me.labS3.Name = "labS3"
        Me.labS3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS3.Size = New System.Drawing.Size(254, 17)
        Me.labS3.TabIndex = 24
        Me.labS3.Text = "How to create the feature class from the input?"
        Me.labS3.Visible = False
        '
        'labS0
        '
        Me.labS0.BackColor = System.Drawing.SystemColors.Control
        Me.labS0.Cursor = System.Windows.Forms.Cursors.Default
        Me.labS0.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS0.Location = New System.Drawing.Point(15, 15)
        Me.labS0.Name = "labS0"
        Me.labS0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS0.Size = New System.Drawing.Size(213, 17)
        Me.labS0.TabIndex = 23
        Me.labS0.Text = "Select the feature class to check"
        '
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.HeaderText = "Number"
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        Me.DataGridViewTextBoxColumn1.ReadOnly = True
        Me.DataGridViewTextBoxColumn1.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridViewTextBoxColumn1.Width = 80
        '
        'DataGridViewTextBoxColumn2
        '
        Me.DataGridViewTextBoxColumn2.HeaderText = "Recommandation"
        Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
        Me.DataGridViewTextBoxColumn2.ReadOnly = True
        Me.DataGridViewTextBoxColumn2.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridViewTextBoxColumn2.Width = 150
        '
        'DataGridViewTextBoxColumn3
        '
        Me.DataGridViewTextBoxColumn3.HeaderText = "Comment"
        Me.DataGridViewTextBoxColumn3.Name = "DataGridViewTextBoxColumn3"
        Me.DataGridViewTextBoxColumn3.ReadOnly = True
        Me.DataGridViewTextBoxColumn3.Visible = False
        Me.DataGridViewTextBoxColumn3.Width = 80
        '
        'ZCharsWizard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(484, 308)
        Me.Controls.Add(Me.Wizard1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.Name = "ZCharsWizard"
        Me.Text = "Check Z characteristics"
        Me.Wizard1.ResumeLayout(False)
        Me.WizardPage1.ResumeLayout(False)
        Me.WizardPage1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Wizard1 As NorlaTro.Wizard
    Friend WithEvents WizardPage1 As NorlaTro.WizardPage
    Friend WithEvents DataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Public WithEvents cmdResultShape As System.Windows.Forms.Button
    Public WithEvents txtResult As System.Windows.Forms.TextBox
    Public WithEvents cmbLay As System.Windows.Forms.ComboBox
    Public WithEvents labS0 As System.Windows.Forms.Label
    Public WithEvents labS1 As System.Windows.Forms.Label
    Public WithEvents labS2 As System.Windows.Forms.Label
    Friend WithEvents opNew As System.Windows.Forms.RadioButton
    Friend WithEvents opSame As System.Windows.Forms.RadioButton
    Public WithEvents lblAng As System.Windows.Forms.Label
    Public WithEvents lblLin As System.Windows.Forms.Label
    Friend WithEvents txtLin As System.Windows.Forms.TextBox
    Friend WithEvents txtAng As System.Windows.Forms.TextBox
    Friend WithEvents txtNodata As System.Windows.Forms.TextBox
    Public WithEvents labS3 As System.Windows.Forms.Label
End Class
End Namespace
