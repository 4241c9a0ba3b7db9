Namespace RaldeLia
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UngenerateWizard
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(UngenerateWizard))
        Me.Wizard1 = New NorlaTro.Wizard
        Me.WizardPage1 = New NorlaTro.WizardPage
        Me.cmdResultShape = New System.Windows.Forms.Button
        Me.txtResult = New System.Windows.Forms.TextBox
        Me.cmbLay = New System.Windows.Forms.ComboBox
        Me.labS1 = New System.Windows.Forms.Label
        Me.labS0 = New System.Windows.Forms.Label
        Me.WizardPage2 = New NorlaTro.WizardPage
        Me.fraAng = New System.Windows.Forms.GroupBox
        Me.opTab = New System.Windows.Forms.RadioButton
        Me.opSpace = New System.Windows.Forms.RadioButton
        Me.opComma = New System.Windows.Forms.RadioButton
        Me.chkEnvelope = New System.Windows.Forms.CheckBox
        Me.chkAtt = New System.Windows.Forms.CheckBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.opData = New System.Windows.Forms.RadioButton
        Me.opMap = New System.Windows.Forms.RadioButton
        Me.Wizard1.SuspendLayout()
        Me.WizardPage1.SuspendLayout()
        Me.WizardPage2.SuspendLayout()
        Me.fraAng.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Wizard1
        '
        Me.Wizard1.Controls.Add(Me.WizardPage1)
        Me.Wizard1.Controls.Add(Me.WizardPage2)
        Me.Wizard1.HelpTitle = (ChrW(31292) + ChrW(25509) + ChrW(21040))
        Me.Wizard1.Location = New System.Drawing.Point(12, 12)
        Me.Wizard1.MaximumSize = New System.Drawing.Size(460, 290)
        Me.Wizard1.MinimumSize = New System.Drawing.Size(460, 290)
        Me.Wizard1.Name = "Wizard1"
        Dim WizPage1 As Integer = Me.Wizard1.Pages.Add(Me.WizardPage1)
        Dim WizPage2 As Integer = Me.Wizard1.Pages.Add(Me.WizardPage2)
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
        Me.WizardPage1.HelpText = "在文本文件中选择文件名。"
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
        Me.cmdResultShape.Font = New System.Drawing.Font("SimSun", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdResultShape.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdResultShape.Image = CType(resources.GetObject("cmdResultShape.Image"), System.Drawing.Image)
        Me.cmdResultShape.Location = New System.Drawing.Point(244, 140)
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
        Me.txtResult.Font = New System.Drawing.Font("SimSun", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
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
        Me.cmbLay.Font = New System.Drawing.Font("SimSun", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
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
        Me.labS1.Font = New System.Drawing.Font("SimSun", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS1.Location = New System.Drawing.Point(15, 105)
        Me.labS1.Name = "labS1"
        Me.labS1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS1.Size = New System.Drawing.Size(254, 17)
        Me.labS1.TabIndex = 16
        Me.labS1.Text = "保存分类形状文件"
        Me.labS1.Visible = False
        '
        'labS0
        '
        Me.labS0.BackColor = System.Drawing.SystemColors.Control
        Me.labS0.Cursor = System.Windows.Forms.Cursors.Default
        Me.labS0.Font = New System.Drawing.Font("SimSun", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS0.Location = New System.Drawing.Point(15, 25)
        Me.labS0.Name = "labS0"
        Me.labS0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS0.Size = New System.Drawing.Size(209, 17)
        Me.labS0.TabIndex = 15
        Me.labS0.Text = "选择逗号分隔值文件"
        '
        'WizardPage2
        '
        Me.WizardPage2.BackEnabled = True
        Me.WizardPage2.Controls.Add(Me.fraAng)
        Me.WizardPage2.Controls.Add(Me.chkEnvelope)
        Me.WizardPage2.Controls.Add(Me.chkAtt)
        Me.WizardPage2.Controls.Add(Me.GroupBox1)
        Me.WizardPage2.FinishEnabled = True
        Me.WizardPage2.HelpText = "在文本文件中选择文件名。"
        Me.WizardPage2.Location = New System.Drawing.Point(0, 50)
        Me.WizardPage2.Name = "WizardPage2"
        Me.WizardPage2.NextEnabled = False
        Me.WizardPage2.Size = New System.Drawing.Size(285, 200)
        Me.WizardPage2.TabIndex = 23
        Me.WizardPage2.TabStop = False
        '
        'fraAng
        '
        Me.fraAng.Controls.Add(Me.opTab)
        Me.fraAng.Controls.Add(Me.opSpace)
        Me.fraAng.Controls.Add(Me.opComma)
        Me.fraAng.Location = New System.Drawing.Point(9, 144)
        Me.fraAng.Name = "fraAng"
        Me.fraAng.Size = New System.Drawing.Size(270, 50)
        Me.fraAng.TabIndex = 5
        Me.fraAng.TabStop = False
        Me.fraAng.Text = "分隔符"
        '
        'opTab
        '
        Me.opTab.AutoSize = True
        Me.opTab.Location = New System.Drawing.Point(199, 19)
        Me.opTab.Name = "opTab"
        Me.opTab.Size = New System.Drawing.Size(44, 17)
        Me.opTab.TabIndex = 3
        Me.opTab.Text = "空格"
        Me.opTab.UseVisualStyleBackColor = True
        '
        'opSpace
        '
        Me.opSpace.AutoSize = True
        Me.opSpace.Location = New System.Drawing.Point(115, 19)
        Me.opSpace.Name = "opSpace"
        Me.opSpace.Size = New System.Drawing.Size(56, 17)
        Me.opSpace.TabIndex = 2
        Me.opSpace.Text = "逗号"
        Me.opSpace.UseVisualStyleBackColor = True
        '
        'opComma
        '
        Me.opComma.AutoSize = True
        Me.opComma.Checked = True
        Me.opComma.Location = New System.Drawing.Point(12, 19)
        Me.opComma.Name = "opComma"
        Me.opComma.Size = New System.Drawing.Size(60, 17)
        Me.opComma.TabIndex = 1
        Me.opComma.TabStop = True
        Me.opComma.Text = "Table"
        Me.opComma.UseVisualStyleBackColor = True
        '
        'chkEnvelope
        '
        Me.chkEnvelope.AutoSize = True
        Me.chkEnvelope.Location = New System.Drawing.Point(21, 112)
        Me.chkEnvelope.Name = "chkEnvelope"
        Me.chkEnvelope.Size = New System.Drawing.Size(180, 17)
        Me.chkEnvelope.TabIndex = 4
        Me.chkEnvelope.Text = "用三角形面积计算面积"
        Me.chkEnvelope.UseVisualStyleBackColor = True
        '
        'chkAtt
        '
        Me.chkAtt.AutoSize = True
        Me.chkAtt.Location = New System.Drawing.Point(21, 78)
        Me.chkAtt.Name = "chkAtt"
        Me.chkAtt.Size = New System.Drawing.Size(105, 17)
        Me.chkAtt.TabIndex = 3
        Me.chkAtt.Text = "表头在第一行"
        Me.chkAtt.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.opData)
        Me.GroupBox1.Controls.Add(Me.opMap)
        Me.GroupBox1.Location = New System.Drawing.Point(9, 9)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(270, 48)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "输出"
        '
        'opData
        '
        Me.opData.AutoSize = True
        Me.opData.Checked = True
        Me.opData.Location = New System.Drawing.Point(133, 19)
        Me.opData.Name = "opData"
        Me.opData.Size = New System.Drawing.Size(116, 17)
        Me.opData.TabIndex = 1
        Me.opData.TabStop = True
        Me.opData.Text = "仅图层和数据"
        Me.opData.UseVisualStyleBackColor = True
        '
        'opMap
        '
        Me.opMap.AutoSize = True
        Me.opMap.Location = New System.Drawing.Point(12, 19)
        Me.opMap.Name = "opMap"
        Me.opMap.Size = New System.Drawing.Size(83, 17)
        Me.opMap.TabIndex = 0
        Me.opMap.Text = "地图文件"
        Me.opMap.UseVisualStyleBackColor = True
        '
        'UngenerateWizard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(484, 308)
        Me.Controls.Add(Me.Wizard1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.Name = "UngenerateWizard"
        Me.Text = "创建新数据"
        Me.Wizard1.ResumeLayout(False)
        Me.WizardPage1.ResumeLayout(False)
        Me.WizardPage1.PerformLayout()
        Me.WizardPage2.ResumeLayout(False)
        Me.WizardPage2.PerformLayout()
        Me.fraAng.ResumeLayout(False)
        Me.fraAng.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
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
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents opData As System.Windows.Forms.RadioButton
    Friend WithEvents opMap As System.Windows.Forms.RadioButton
    Friend WithEvents chkAtt As System.Windows.Forms.CheckBox
    Friend WithEvents fraAng As System.Windows.Forms.GroupBox
    Friend WithEvents opSpace As System.Windows.Forms.RadioButton
    Friend WithEvents opComma As System.Windows.Forms.RadioButton
    Friend WithEvents chkEnvelope As System.Windows.Forms.CheckBox
    Friend WithEvents opTab As System.Windows.Forms.RadioButton
End Class
End Namespace
