Namespace RaldeLia
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PointGridWizard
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PointGridWizard))
        Me.Wizard1 = New NorlaTro.Wizard
        Me.WizardPage1 = New NorlaTro.WizardPage
        Me.cmdResultShape = New System.Windows.Forms.Button
        Me.txtResult = New System.Windows.Forms.TextBox
        Me.cmbLay = New System.Windows.Forms.ComboBox
        Me.labS1 = New System.Windows.Forms.Label
        Me.labS0 = New System.Windows.Forms.Label
        Me.WizardPage2 = New NorlaTro.WizardPage
        Me.opTriangle = New System.Windows.Forms.RadioButton
        Me.opRectangle = New System.Windows.Forms.RadioButton
        Me.opSquare = New System.Windows.Forms.RadioButton
        Me.labS3 = New System.Windows.Forms.Label
        Me.fraWidth = New System.Windows.Forms.GroupBox
        Me.lblOutUnits = New System.Windows.Forms.Label
        Me.opOutput = New System.Windows.Forms.RadioButton
        Me.opInput = New System.Windows.Forms.RadioButton
        Me.btnOutCS = New System.Windows.Forms.Button
        Me.lblOut = New System.Windows.Forms.Label
        Me.lblIn = New System.Windows.Forms.Label
        Me.lblC2 = New System.Windows.Forms.Label
        Me.lblC1 = New System.Windows.Forms.Label
        Me.WizardPage3 = New NorlaTro.WizardPage
        Me.lblCellUnits = New System.Windows.Forms.Label
        Me.btnY = New System.Windows.Forms.Button
        Me.btnX = New System.Windows.Forms.Button
        Me.txtY = New System.Windows.Forms.TextBox
        Me.txtX = New System.Windows.Forms.TextBox
        Me.lblY = New System.Windows.Forms.Label
        Me.lblX = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.txtYmax = New System.Windows.Forms.TextBox
        Me.txtYmin = New System.Windows.Forms.TextBox
        Me.txtXmax = New System.Windows.Forms.TextBox
        Me.txtXmin = New System.Windows.Forms.TextBox
        Me.lblYmax = New System.Windows.Forms.Label
        Me.lblYmin = New System.Windows.Forms.Label
        Me.lblXmax = New System.Windows.Forms.Label
        Me.lblXmin = New System.Windows.Forms.Label
        Me.chkChange = New System.Windows.Forms.CheckBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.lblUnits = New System.Windows.Forms.Label
        Me.Wizard1.SuspendLayout()
        Me.WizardPage1.SuspendLayout()
        Me.WizardPage2.SuspendLayout()
        Me.fraWidth.SuspendLayout()
        Me.WizardPage3.SuspendLayout()
        Me.SuspendLayout()
        '
        'Wizard1
        '
        Me.Wizard1.Controls.Add(Me.WizardPage1)
        Me.Wizard1.Controls.Add(Me.WizardPage2)
        Me.Wizard1.Controls.Add(Me.WizardPage3)
        Me.Wizard1.HelpTitle = "Create Point Grid"
        Me.Wizard1.Location = New System.Drawing.Point(13, 15)
        Me.Wizard1.MaximumSize = New System.Drawing.Size(460, 290)
        Me.Wizard1.MinimumSize = New System.Drawing.Size(460, 290)
        Me.Wizard1.Name = "Wizard1"
        Me.Wizard1.Pages.Add(Me.WizardPage1)
        Me.Wizard1.Pages.Add(Me.WizardPage2)
        Me.Wizard1.Pages.Add(Me.WizardPage3)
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
        Me.WizardPage1.HelpText = "Make a decision about the Point Grid settings in this dialog and click finish to" & _
            " operate."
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
        Me.cmdResultShape.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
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
        Me.txtResult.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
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
        Me.cmbLay.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbLay.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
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
        Me.labS1.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS1.Location = New System.Drawing.Point(15, 105)
        Me.labS1.Name = "labS1"
        Me.labS1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS1.Size = New System.Drawing.Size(254, 17)
        Me.labS1.TabIndex = 16
        Me.labS1.Text = "Output point grid:"
        Me.labS1.Visible = False
        '
        'labS0
        '
        Me.labS0.BackColor = System.Drawing.SystemColors.Control
        Me.labS0.Cursor = System.Windows.Forms.Cursors.Default
        Me.labS0.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS0.Location = New System.Drawing.Point(15, 25)
        Me.labS0.Name = "labS0"
        Me.labS0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS0.Size = New System.Drawing.Size(239, 17)
        Me.labS0.TabIndex = 15
        Me.labS0.Text = "Determine the output feature class:"
        '
        'WizardPage2
        '
        Me.WizardPage2.BackEnabled = True
        Me.WizardPage2.Controls.Add(Me.opTriangle)
        Me.WizardPage2.Controls.Add(Me.opRectangle)
        Me.WizardPage2.Controls.Add(Me.opSquare)
        Me.WizardPage2.Controls.Add(Me.labS3)
        Me.WizardPage2.Controls.Add(Me.fraWidth)
        Me.WizardPage2.FinishEnabled = True
        Me.WizardPage2.HelpText = "Make a decision about the Point Grid settings in this dialog and click finish to" & _
            " operate."
        Me.WizardPage2.Location = New System.Drawing.Point(0, 50)
        Me.WizardPage2.Name = "WizardPage2"
        Me.WizardPage2.NextEnabled = False
        Me.WizardPage2.Size = New System.Drawing.Size(285, 200)
        Me.WizardPage2.TabIndex = 23
        Me.WizardPage2.TabStop = False
        '
        'opTriangle
        '
        Me.opTriangle.AutoSize = True
        Me.opTriangle.Location = New System.Drawing.Point(191, 164)
        Me.opTriangle.Name = "opTriangle"
        Me.opTriangle.Size = New System.Drawing.Size(63, 17)
        Me.opTriangle.TabIndex = 27
        Me.opTriangle.Text = "Triangle"
        Me.opTriangle.UseVisualStyleBackColor = True
        '
        'opRectangle
        '
        Me.opRectangle.AutoSize = True
        Me.opRectangle.Location = New System.Drawing.Point(100, 164)
        Me.opRectangle.Name = "opRectangle"
        Me.opRectangle.Size = New System.Drawing.Size(74, 17)
        Me.opRectangle.TabIndex = 26
        Me.opRectangle.Text = "Rectangle"
        Me.opRectangle.UseVisualStyleBackColor = True
        '
        'opSquare
        '
        Me.opSquare.AutoSize = True
        Me.opSquare.Checked = True
        Me.opSquare.Location = New System.Drawing.Point(18, 164)
        Me.opSquare.Name = "opSquare"
        Me.opSquare.Size = New System.Drawing.Size(59, 17)
        Me.opSquare.TabIndex = 25
        Me.opSquare.TabStop = True
        Me.opSquare.Text = "Square"
        Me.opSquare.UseVisualStyleBackColor = True
        '
        'labS3
        '
        Me.labS3.BackColor = System.Drawing.SystemColors.Control
        Me.labS3.Cursor = System.Windows.Forms.Cursors.Default
        Me.labS3.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS3.Location = New System.Drawing.Point(15, 144)
        Me.labS3.Name = "labS3"
        Me.labS3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS3.Size = New System.Drawing.Size(217, 17)
        Me.labS3.TabIndex = 24
        Me.labS3.Text = "Shape type:"
        '
        'fraWidth
        '
        Me.fraWidth.Controls.Add(Me.lblOutUnits)
        Me.fraWidth.Controls.Add(Me.opOutput)
        Me.fraWidth.Controls.Add(Me.opInput)
        Me.fraWidth.Controls.Add(Me.btnOutCS)
        Me.fraWidth.Controls.Add(Me.lblOut)
        Me.fraWidth.Controls.Add(Me.lblIn)
        Me.fraWidth.Controls.Add(Me.lblC2)
        Me.fraWidth.Controls.Add(Me.lblC1)
        Me.fraWidth.Location = New System.Drawing.Point(7, 10)
        Me.fraWidth.Name = "fraWidth"
        Me.fraWidth.Size = New System.Drawing.Size(272, 120)
        Me.fraWidth.TabIndex = 23
        Me.fraWidth.TabStop = False
        Me.fraWidth.Text = "Header"
        '
        'lblOutUnits
        '
        Me.lblOutUnits.AutoSize = True
        Me.lblOutUnits.Location = New System.Drawing.Point(8, 100)
        Me.lblOutUnits.Name = "lblOutUnits"
        Me.lblOutUnits.Size = New System.Drawing.Size(79, 13)
        Me.lblOutUnits.TabIndex = 7
        Me.lblOutUnits.Text = "Cell size Units:"
        Me.lblOutUnits.Visible = False
        '
        'opOutput
        '
        Me.opOutput.AutoSize = True
        Me.opOutput.Location = New System.Drawing.Point(184, 98)
        Me.opOutput.Name = "opOutput"
        Me.opOutput.Size = New System.Drawing.Size(57, 17)
        Me.opOutput.TabIndex = 6
        Me.opOutput.Text = "Input "
        Me.opOutput.UseVisualStyleBackColor = True
        Me.opOutput.Visible = False
        '
        'opInput
        '
        Me.opInput.AutoSize = True
        Me.opInput.Checked = True
        Me.opInput.Location = New System.Drawing.Point(113, 98)
        Me.opInput.Name = "opInput"
        Me.opInput.Size = New System.Drawing.Size(49, 17)
        Me.opInput.TabIndex = 5
        Me.opInput.TabStop = True
        Me.opInput.Text = "Other"
        Me.opInput.UseVisualStyleBackColor = True
        Me.opInput.Visible = False
        '
        'btnOutCS
        '
        Me.btnOutCS.Location = New System.Drawing.Point(6, 70)
        Me.btnOutCS.Name = "btnOutCS"
        Me.btnOutCS.Size = New System.Drawing.Size(260, 23)
        Me.btnOutCS.TabIndex = 4
        Me.btnOutCS.Text = "Change the coordinate system of the output point grid"
        Me.btnOutCS.UseVisualStyleBackColor = True
        '
        'lblOut
        '
        Me.lblOut.AutoSize = True
        Me.lblOut.Location = New System.Drawing.Point(53, 45)
        Me.lblOut.Name = "lblOut"
        Me.lblOut.Size = New System.Drawing.Size(33, 13)
        Me.lblOut.TabIndex = 3
        Me.lblOut.Text = "Units"
        '
        'lblIn
        '
        Me.lblIn.AutoSize = True
        Me.lblIn.Location = New System.Drawing.Point(53, 20)
        Me.lblIn.Name = "lblIn"
        Me.lblIn.Size = New System.Drawing.Size(33, 13)
        Me.lblIn.TabIndex = 2
        Me.lblIn.Text = "Units"
        '
        'lblC2
        '
        Me.lblC2.AutoSize = True
        Me.lblC2.Location = New System.Drawing.Point(5, 45)
        Me.lblC2.Name = "lblC2"
        Me.lblC2.Size = New System.Drawing.Size(42, 13)
        Me.lblC2.TabIndex = 1
        Me.lblC2.Text = ""
        '
        'lblC1
        '
        Me.lblC1.AutoSize = True
        Me.lblC1.Location = New System.Drawing.Point(5, 20)
        Me.lblC1.Name = "lblC1"
        Me.lblC1.Size = New System.Drawing.Size(34, 13)
        Me.lblC1.TabIndex = 0
        Me.lblC1.Text = ""
        '
        'WizardPage3
        '
        Me.WizardPage3.BackEnabled = True
        Me.WizardPage3.Controls.Add(Me.lblCellUnits)
        Me.WizardPage3.Controls.Add(Me.btnY)
        Me.WizardPage3.Controls.Add(Me.btnX)
        Me.WizardPage3.Controls.Add(Me.txtY)
        Me.WizardPage3.Controls.Add(Me.txtX)
        Me.WizardPage3.Controls.Add(Me.lblY)
        Me.WizardPage3.Controls.Add(Me.lblX)
        Me.WizardPage3.Controls.Add(Me.Label2)
        Me.WizardPage3.Controls.Add(Me.txtYmax)
        Me.WizardPage3.Controls.Add(Me.txtYmin)
        Me.WizardPage3.Controls.Add(Me.txtXmax)
        Me.WizardPage3.Controls.Add(Me.txtXmin)
        Me.WizardPage3.Controls.Add(Me.lblYmax)
        Me.WizardPage3.Controls.Add(Me.lblYmin)
        Me.WizardPage3.Controls.Add(Me.lblXmax)
        Me.WizardPage3.Controls.Add(Me.lblXmin)
        Me.WizardPage3.Controls.Add(Me.chkChange)
        Me.WizardPage3.Controls.Add(Me.Label1)
        Me.WizardPage3.Controls.Add(Me.lblUnits)
        Me.WizardPage3.FinishEnabled = False
        Me.WizardPage3.HelpText = "Make a decision about the Point Grid settings in this dialog and click finish to" & _
            " operate."
        Me.WizardPage3.Location = New System.Drawing.Point(0, 50)
        Me.WizardPage3.Name = "WizardPage3"
        Me.WizardPage3.NextEnabled = False
        Me.WizardPage3.Size = New System.Drawing.Size(285, 200)
        Me.WizardPage3.TabIndex = 24
        Me.WizardPage3.TabStop = False
        '
        'lblCellUnits
        '
        Me.lblCellUnits.AutoSize = True
        Me.lblCellUnits.Location = New System.Drawing.Point(130, 115)
        Me.lblCellUnits.Name = "lblCellUnits"
        Me.lblCellUnits.Size = New System.Drawing.Size(33, 13)
        Me.lblCellUnits.TabIndex = 50
        Me.lblCellUnits.Text = "Units"
        '
        'btnY
        '
        Me.btnY.Location = New System.Drawing.Point(193, 165)
        Me.btnY.Name = "btnY"
        Me.btnY.Size = New System.Drawing.Size(52, 23)
        Me.btnY.TabIndex = 49
        Me.btnY.Text = "Units"
        Me.btnY.UseVisualStyleBackColor = True
        Me.btnY.Visible = False
        '
        'btnX
        '
        Me.btnX.Location = New System.Drawing.Point(193, 139)
        Me.btnX.Name = "btnX"
        Me.btnX.Size = New System.Drawing.Size(52, 23)
        Me.btnX.TabIndex = 48
        Me.btnX.Text = "Units"
        Me.btnX.UseVisualStyleBackColor = True
        Me.btnX.Visible = False
        '
        'txtY
        '
        Me.txtY.Location = New System.Drawing.Point(87, 167)
        Me.txtY.Name = "txtY"
        Me.txtY.Size = New System.Drawing.Size(100, 20)
        Me.txtY.TabIndex = 47
        Me.txtY.Visible = False
        '
        'txtX
        '
        Me.txtX.Location = New System.Drawing.Point(87, 141)
        Me.txtX.Name = "txtX"
        Me.txtX.Size = New System.Drawing.Size(100, 20)
        Me.txtX.TabIndex = 46
        '
        'lblY
        '
        Me.lblY.AutoSize = True
        Me.lblY.Location = New System.Drawing.Point(40, 170)
        Me.lblY.Name = "lblY"
        Me.lblY.Size = New System.Drawing.Size(14, 13)
        Me.lblY.TabIndex = 45
        Me.lblY.Text = "Y:"
        Me.lblY.Visible = False
        '
        'lblX
        '
        Me.lblX.AutoSize = True
        Me.lblX.Location = New System.Drawing.Point(40, 144)
        Me.lblX.Name = "lblX"
        Me.lblX.Size = New System.Drawing.Size(14, 13)
        Me.lblX.TabIndex = 44
        Me.lblX.Text = "X:"
        Me.lblX.Visible = False
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(16, 115)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(109, 17)
        Me.Label2.TabIndex = 43
        Me.Label2.Text = "Enter cell size"
        '
        'txtYmax
        '
        Me.txtYmax.Enabled = False
        Me.txtYmax.Location = New System.Drawing.Point(193, 83)
        Me.txtYmax.Name = "txtYmax"
        Me.txtYmax.Size = New System.Drawing.Size(85, 20)
        Me.txtYmax.TabIndex = 42
        '
        'txtYmin
        '
        Me.txtYmin.Enabled = False
        Me.txtYmin.Location = New System.Drawing.Point(193, 57)
        Me.txtYmin.Name = "txtYmin"
        Me.txtYmin.Size = New System.Drawing.Size(85, 20)
        Me.txtYmin.TabIndex = 41
        '
        'txtXmax
        '
        Me.txtXmax.Enabled = False
        Me.txtXmax.Location = New System.Drawing.Point(58, 83)
        Me.txtXmax.Name = "txtXmax"
        Me.txtXmax.Size = New System.Drawing.Size(85, 20)
        Me.txtXmax.TabIndex = 40
        '
        'txtXmin
        '
        Me.txtXmin.Enabled = False
        Me.txtXmin.Location = New System.Drawing.Point(58, 57)
        Me.txtXmin.Name = "txtXmin"
        Me.txtXmin.Size = New System.Drawing.Size(85, 20)
        Me.txtXmin.TabIndex = 39
        '
        'lblYmax
        '
        Me.lblYmax.AutoSize = True
        Me.lblYmax.Location = New System.Drawing.Point(150, 86)
        Me.lblYmax.Name = "lblYmax"
        Me.lblYmax.Size = New System.Drawing.Size(40, 13)
        Me.lblYmax.TabIndex = 38
        Me.lblYmax.Text = "Y Max:"
        '
        'lblYmin
        '
        Me.lblYmin.AutoSize = True
        Me.lblYmin.Location = New System.Drawing.Point(150, 60)
        Me.lblYmin.Name = "lblYmin"
        Me.lblYmin.Size = New System.Drawing.Size(37, 13)
        Me.lblYmin.TabIndex = 37
        Me.lblYmin.Text = "Y Min:"
        '
        'lblXmax
        '
        Me.lblXmax.AutoSize = True
        Me.lblXmax.Location = New System.Drawing.Point(15, 86)
        Me.lblXmax.Name = "lblXmax"
        Me.lblXmax.Size = New System.Drawing.Size(40, 13)
        Me.lblXmax.TabIndex = 36
        Me.lblXmax.Text = "X Max:"
        '
        'lblXmin
        '
        Me.lblXmin.AutoSize = True
        Me.lblXmin.Location = New System.Drawing.Point(15, 60)
        Me.lblXmin.Name = "lblXmin"
        Me.lblXmin.Size = New System.Drawing.Size(37, 13)
        Me.lblXmin.TabIndex = 35
        Me.lblXmin.Text = "X Min:"
        '
        'chkChange
        '
        Me.chkChange.AutoSize = True
        Me.chkChange.Location = New System.Drawing.Point(18, 35)
        Me.chkChange.Name = "chkChange"
        Me.chkChange.Size = New System.Drawing.Size(63, 17)
        Me.chkChange.TabIndex = 34
        Me.chkChange.Text = "Change"
        Me.chkChange.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(15, 15)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(109, 17)
        Me.Label1.TabIndex = 33
        Me.Label1.Text = "Extent of output"
        '
        'lblUnits
        '
        Me.lblUnits.AutoSize = True
        Me.lblUnits.Location = New System.Drawing.Point(130, 15)
        Me.lblUnits.Name = "lblUnits"
        Me.lblUnits.Size = New System.Drawing.Size(33, 13)
        Me.lblUnits.TabIndex = 32
        Me.lblUnits.Text = "Units"
        '
        'PointGridWizard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(484, 308)
        Me.Controls.Add(Me.Wizard1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.Name = "PointGridWizard"
        Me.Text = "Create Point Grid..."
        Me.Wizard1.ResumeLayout(False)
        Me.WizardPage1.ResumeLayout(False)
        Me.WizardPage1.PerformLayout()
        Me.WizardPage2.ResumeLayout(False)
        Me.WizardPage2.PerformLayout()
        Me.fraWidth.ResumeLayout(False)
        Me.fraWidth.PerformLayout()
        Me.WizardPage3.ResumeLayout(False)
        Me.WizardPage3.PerformLayout()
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
    Friend WithEvents WizardPage3 As NorlaTro.WizardPage
    Friend WithEvents fraWidth As System.Windows.Forms.GroupBox
    Friend WithEvents opTriangle As System.Windows.Forms.RadioButton
    Friend WithEvents opRectangle As System.Windows.Forms.RadioButton
    Friend WithEvents opSquare As System.Windows.Forms.RadioButton
    Public WithEvents labS3 As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblUnits As System.Windows.Forms.Label
    Friend WithEvents chkChange As System.Windows.Forms.CheckBox
    Friend WithEvents lblYmin As System.Windows.Forms.Label
    Friend WithEvents lblXmax As System.Windows.Forms.Label
    Friend WithEvents lblXmin As System.Windows.Forms.Label
    Friend WithEvents lblYmax As System.Windows.Forms.Label
    Friend WithEvents txtYmax As System.Windows.Forms.TextBox
    Friend WithEvents txtYmin As System.Windows.Forms.TextBox
    Friend WithEvents txtXmax As System.Windows.Forms.TextBox
    Friend WithEvents txtXmin As System.Windows.Forms.TextBox
    Friend WithEvents txtY As System.Windows.Forms.TextBox
    Friend WithEvents txtX As System.Windows.Forms.TextBox
    Friend WithEvents lblY As System.Windows.Forms.Label
    Friend WithEvents lblX As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lblCellUnits As System.Windows.Forms.Label
    Friend WithEvents btnY As System.Windows.Forms.Button
    Friend WithEvents btnX As System.Windows.Forms.Button
    Friend WithEvents lblC1 As System.Windows.Forms.Label
    Friend WithEvents lblOut As System.Windows.Forms.Label
    Friend WithEvents lblIn As System.Windows.Forms.Label
    Friend WithEvents lblC2 As System.Windows.Forms.Label
    Friend WithEvents lblOutUnits As System.Windows.Forms.Label
    Friend WithEvents opOutput As System.Windows.Forms.RadioButton
    Friend WithEvents opInput As System.Windows.Forms.RadioButton
    Friend WithEvents btnOutCS As System.Windows.Forms.Button
End Class
End Namespace
