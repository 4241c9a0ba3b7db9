Namespace RaldeLia
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PointsToRectanglesWizard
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PointsToRectanglesWizard))
        Me.Wizard1 = New NorlaTro.Wizard
        Me.WizardPage1 = New NorlaTro.WizardPage
        Me.cmdResultShape = New System.Windows.Forms.Button
        Me.txtResult = New System.Windows.Forms.TextBox
        Me.cmbLay = New System.Windows.Forms.ComboBox
        Me.labS1 = New System.Windows.Forms.Label
        Me.labS0 = New System.Windows.Forms.Label
        Me.WizardPage2 = New NorlaTro.WizardPage
        Me.fraHeight = New System.Windows.Forms.GroupBox
        Me.lstHeight = New System.Windows.Forms.ComboBox
        Me.chkHeight = New System.Windows.Forms.CheckBox
        Me.txtHeight = New System.Windows.Forms.TextBox
        Me.fraWidth = New System.Windows.Forms.GroupBox
        Me.lstWidth = New System.Windows.Forms.ComboBox
        Me.chkWidth = New System.Windows.Forms.CheckBox
        Me.txtWidth = New System.Windows.Forms.TextBox
        Me.labS2 = New System.Windows.Forms.Label
        Me.WizardPage3 = New NorlaTro.WizardPage
        Me.fraLocation = New System.Windows.Forms.GroupBox
        Me.opLoc4 = New System.Windows.Forms.RadioButton
        Me.opLoc3 = New System.Windows.Forms.RadioButton
        Me.opLoc2 = New System.Windows.Forms.RadioButton
        Me.opLoc0 = New System.Windows.Forms.RadioButton
        Me.opLoc1 = New System.Windows.Forms.RadioButton
        Me.fraAngle = New System.Windows.Forms.GroupBox
        Me.lstAngle = New System.Windows.Forms.ComboBox
        Me.chkAngle = New System.Windows.Forms.CheckBox
        Me.txtAngle = New System.Windows.Forms.TextBox
        Me.Wizard1.SuspendLayout()
        Me.WizardPage1.SuspendLayout()
        Me.WizardPage2.SuspendLayout()
        Me.fraHeight.SuspendLayout()
        Me.fraWidth.SuspendLayout()
        Me.WizardPage3.SuspendLayout()
        Me.fraLocation.SuspendLayout()
        Me.fraAngle.SuspendLayout()
        Me.SuspendLayout()
        '
        'Wizard1
        '
        Me.Wizard1.Controls.Add(Me.WizardPage1)
        Me.Wizard1.Controls.Add(Me.WizardPage2)
        Me.Wizard1.Controls.Add(Me.WizardPage3)
        Me.Wizard1.HelpTitle = "Buffer Layer Options"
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
        Me.WizardPage1.FinishEnabled = True
        Me.WizardPage1.HelpText = "You have to determine and add feature class that contains points (from where you " & _
            "create rectangles)"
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
        Me.cmdResultShape.Font = New System.Drawing.Font("MS Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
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
        Me.txtResult.Font = New System.Drawing.Font("MS Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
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
        Me.cmbLay.Font = New System.Drawing.Font("MS Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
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
        Me.labS1.Font = New System.Drawing.Font("MS Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS1.Location = New System.Drawing.Point(15, 105)
        Me.labS1.Name = "labS1"
        Me.labS1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS1.Size = New System.Drawing.Size(254, 17)
        Me.labS1.TabIndex = 16
        Me.labS1.Text = "Rectangles layer:"
        Me.labS1.Visible = False
        '
        'labS0
        '
        Me.labS0.BackColor = System.Drawing.SystemColors.Control
        Me.labS0.Cursor = System.Windows.Forms.Cursors.Default
        Me.labS0.Font = New System.Drawing.Font("MS Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS0.Location = New System.Drawing.Point(15, 25)
        Me.labS0.Name = "labS0"
        Me.labS0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS0.Size = New System.Drawing.Size(177, 17)
        Me.labS0.TabIndex = 15
        Me.labS0.Text = "Choose a point layer:"
        '
        'WizardPage2
        '
        Me.WizardPage2.BackEnabled = True
        Me.WizardPage2.Controls.Add(Me.fraHeight)
        Me.WizardPage2.Controls.Add(Me.fraWidth)
        Me.WizardPage2.Controls.Add(Me.labS2)
        Me.WizardPage2.FinishEnabled = True
        Me.WizardPage2.HelpText = "You have to determine and add feature class that contains points (from where you " & _
            "create rectangles)"
        Me.WizardPage2.Location = New System.Drawing.Point(0, 50)
        Me.WizardPage2.Name = "WizardPage2"
        Me.WizardPage2.NextEnabled = False
        Me.WizardPage2.Size = New System.Drawing.Size(285, 200)
        Me.WizardPage2.TabIndex = 23
        Me.WizardPage2.TabStop = False
        '
        'fraHeight
        '
        Me.fraHeight.Controls.Add(Me.lstHeight)
        Me.fraHeight.Controls.Add(Me.chkHeight)
        Me.fraHeight.Controls.Add(Me.txtHeight)
        Me.fraHeight.Location = New System.Drawing.Point(6, 121)
        Me.fraHeight.Name = "fraHeight"
        Me.fraHeight.Size = New System.Drawing.Size(272, 60)
        Me.fraHeight.TabIndex = 24
        Me.fraHeight.TabStop = False
        Me.fraHeight.Text = "Height:"
        '
        'lstHeight
        '
        Me.lstHeight.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.lstHeight.FormattingEnabled = True
        Me.lstHeight.Location = New System.Drawing.Point(172, 25)
        Me.lstHeight.Name = "lstHeight"
        Me.lstHeight.Size = New System.Drawing.Size(92, 21)
        Me.lstHeight.TabIndex = 2
        Me.lstHeight.Visible = False
        '
        'chkHeight
        '
        Me.chkHeight.AutoSize = True
        Me.chkHeight.Location = New System.Drawing.Point(87, 27)
        Me.chkHeight.Name = "chkHeight"
        Me.chkHeight.Size = New System.Drawing.Size(79, 17)
        Me.chkHeight.TabIndex = 1
        Me.chkHeight.Text = "By filed:"
        Me.chkHeight.UseVisualStyleBackColor = True
        '
        'txtHeight
        '
        Me.txtHeight.Location = New System.Drawing.Point(7, 25)
        Me.txtHeight.Name = "txtHeight"
        Me.txtHeight.Size = New System.Drawing.Size(77, 20)
        Me.txtHeight.TabIndex = 0
        Me.txtHeight.Text = "0"
        '
        'fraWidth
        '
        Me.fraWidth.Controls.Add(Me.lstWidth)
        Me.fraWidth.Controls.Add(Me.chkWidth)
        Me.fraWidth.Controls.Add(Me.txtWidth)
        Me.fraWidth.Location = New System.Drawing.Point(6, 54)
        Me.fraWidth.Name = "fraWidth"
        Me.fraWidth.Size = New System.Drawing.Size(272, 60)
        Me.fraWidth.TabIndex = 23
        Me.fraWidth.TabStop = False
        Me.fraWidth.Text = "Width:"
        '
        'lstWidth
        '
        Me.lstWidth.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.lstWidth.FormattingEnabled = True
        Me.lstWidth.Location = New System.Drawing.Point(172, 25)
        Me.lstWidth.Name = "lstWidth"
        Me.lstWidth.Size = New System.Drawing.Size(92, 21)
        Me.lstWidth.TabIndex = 2
        Me.lstWidth.Visible = False
        '
        'chkWidth
        '
        Me.chkWidth.AutoSize = True
        Me.chkWidth.Location = New System.Drawing.Point(90, 27)
        Me.chkWidth.Name = "chkWidth"
        Me.chkWidth.Size = New System.Drawing.Size(76, 17)
        Me.chkWidth.TabIndex = 1
        Me.chkWidth.Text = "By attribute:"
        Me.chkWidth.UseVisualStyleBackColor = True
        '
        'txtWidth
        '
        Me.txtWidth.Location = New System.Drawing.Point(7, 25)
        Me.txtWidth.Name = "txtWidth"
        Me.txtWidth.Size = New System.Drawing.Size(77, 20)
        Me.txtWidth.TabIndex = 0
        Me.txtWidth.Text = "0"
        '
        'labS2
        '
        Me.labS2.BackColor = System.Drawing.SystemColors.Control
        Me.labS2.Cursor = System.Windows.Forms.Cursors.Default
        Me.labS2.Font = New System.Drawing.Font("MS Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS2.Location = New System.Drawing.Point(15, 25)
        Me.labS2.Name = "labS2"
        Me.labS2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS2.Size = New System.Drawing.Size(217, 17)
        Me.labS2.TabIndex = 22
        Me.labS2.Text = "Accept the default or choose the field:"
        '
        'WizardPage3
        '
        Me.WizardPage3.BackEnabled = True
        Me.WizardPage3.Controls.Add(Me.fraLocation)
        Me.WizardPage3.Controls.Add(Me.fraAngle)
        Me.WizardPage3.FinishEnabled = False
        Me.WizardPage3.HelpText = "Just click the Finish button to process your request."
        Me.WizardPage3.Location = New System.Drawing.Point(0, 50)
        Me.WizardPage3.Name = "WizardPage3"
        Me.WizardPage3.NextEnabled = False
        Me.WizardPage3.Size = New System.Drawing.Size(285, 200)
        Me.WizardPage3.TabIndex = 24
        Me.WizardPage3.TabStop = False
        '
        'fraLocation
        '
        Me.fraLocation.Controls.Add(Me.opLoc4)
        Me.fraLocation.Controls.Add(Me.opLoc3)
        Me.fraLocation.Controls.Add(Me.opLoc2)
        Me.fraLocation.Controls.Add(Me.opLoc0)
        Me.fraLocation.Controls.Add(Me.opLoc1)
        Me.fraLocation.Location = New System.Drawing.Point(7, 65)
        Me.fraLocation.Name = "fraLocation"
        Me.fraLocation.Size = New System.Drawing.Size(272, 129)
        Me.fraLocation.TabIndex = 1
        Me.fraLocation.TabStop = False
        Me.fraLocation.Text = "Locations"
        '
        'opLoc4
        '
        Me.opLoc4.AutoSize = True
        Me.opLoc4.Checked = True
        Me.opLoc4.Location = New System.Drawing.Point(106, 58)
        Me.opLoc4.Name = "opLoc4"
        Me.opLoc4.Size = New System.Drawing.Size(56, 17)
        Me.opLoc4.TabIndex = 4
        Me.opLoc4.TabStop = True
        Me.opLoc4.Text = "Center"
        Me.opLoc4.UseVisualStyleBackColor = True
        '
        'opLoc3
        '
        Me.opLoc3.AutoSize = True
        Me.opLoc3.Location = New System.Drawing.Point(225, 95)
        Me.opLoc3.Name = "opLoc3"
        Me.opLoc3.Size = New System.Drawing.Size(39, 17)
        Me.opLoc3.TabIndex = 3
        Me.opLoc3.Text = "Left"
        Me.opLoc3.UseVisualStyleBackColor = True
        '
        'opLoc2
        '
        Me.opLoc2.AutoSize = True
        Me.opLoc2.Location = New System.Drawing.Point(225, 20)
        Me.opLoc2.Name = "opLoc2"
        Me.opLoc2.Size = New System.Drawing.Size(41, 17)
        Me.opLoc2.TabIndex = 2
        Me.opLoc2.Text = "Rigth"
        Me.opLoc2.UseVisualStyleBackColor = True
        '
        'opLoc0
        '
        Me.opLoc0.AutoSize = True
        Me.opLoc0.Location = New System.Drawing.Point(7, 95)
        Me.opLoc0.Name = "opLoc0"
        Me.opLoc0.Size = New System.Drawing.Size(37, 17)
        Me.opLoc0.TabIndex = 1
        Me.opLoc0.Text = "Top"
        Me.opLoc0.UseVisualStyleBackColor = True
        '
        'opLoc1
        '
        Me.opLoc1.AutoSize = True
        Me.opLoc1.Location = New System.Drawing.Point(7, 20)
        Me.opLoc1.Name = "opLoc1"
        Me.opLoc1.Size = New System.Drawing.Size(39, 17)
        Me.opLoc1.TabIndex = 0
        Me.opLoc1.Text = "Left"
        Me.opLoc1.UseVisualStyleBackColor = True
        '
        'fraAngle
        '
        Me.fraAngle.Controls.Add(Me.lstAngle)
        Me.fraAngle.Controls.Add(Me.chkAngle)
        Me.fraAngle.Controls.Add(Me.txtAngle)
        Me.fraAngle.Location = New System.Drawing.Point(7, 9)
        Me.fraAngle.Name = "fraAngle"
        Me.fraAngle.Size = New System.Drawing.Size(272, 50)
        Me.fraAngle.TabIndex = 0
        Me.fraAngle.TabStop = False
        Me.fraAngle.Text = "Angle"
        '
        'lstAngle
        '
        Me.lstAngle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.lstAngle.FormattingEnabled = True
        Me.lstAngle.Location = New System.Drawing.Point(172, 18)
        Me.lstAngle.Name = "lstAngle"
        Me.lstAngle.Size = New System.Drawing.Size(92, 21)
        Me.lstAngle.TabIndex = 2
        Me.lstAngle.Visible = False
        '
        'chkAngle
        '
        Me.chkAngle.AutoSize = True
        Me.chkAngle.Location = New System.Drawing.Point(90, 22)
        Me.chkAngle.Name = "chkAngle"
        Me.chkAngle.Size = New System.Drawing.Size(75, 17)
        Me.chkAngle.TabIndex = 1
        Me.chkAngle.Text = "By value:"
        Me.chkAngle.UseVisualStyleBackColor = True
        '
        'txtAngle
        '
        Me.txtAngle.Location = New System.Drawing.Point(7, 19)
        Me.txtAngle.Name = "txtAngle"
        Me.txtAngle.Size = New System.Drawing.Size(77, 20)
        Me.txtAngle.TabIndex = 0
        Me.txtAngle.Text = "0"
        '
        'PointsToRectanglesWizard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(484, 308)
        Me.Controls.Add(Me.Wizard1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.Name = "PointsToRectanglesWizard"
        Me.Text = "Rectangles From Points"
        Me.Wizard1.ResumeLayout(False)
        Me.WizardPage1.ResumeLayout(False)
        Me.WizardPage1.PerformLayout()
        Me.WizardPage2.ResumeLayout(False)
        Me.fraHeight.ResumeLayout(False)
        Me.fraHeight.PerformLayout()
        Me.fraWidth.ResumeLayout(False)
        Me.fraWidth.PerformLayout()
        Me.WizardPage3.ResumeLayout(False)
        Me.fraLocation.ResumeLayout(False)
        Me.fraLocation.PerformLayout()
        Me.fraAngle.ResumeLayout(False)
        Me.fraAngle.PerformLayout()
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
    Public WithEvents labS2 As System.Windows.Forms.Label
    Friend WithEvents WizardPage3 As NorlaTro.WizardPage
    Friend WithEvents fraAngle As System.Windows.Forms.GroupBox
    Friend WithEvents fraLocation As System.Windows.Forms.GroupBox
    Friend WithEvents opLoc4 As System.Windows.Forms.RadioButton
    Friend WithEvents opLoc3 As System.Windows.Forms.RadioButton
    Friend WithEvents opLoc2 As System.Windows.Forms.RadioButton
    Friend WithEvents opLoc0 As System.Windows.Forms.RadioButton
    Friend WithEvents opLoc1 As System.Windows.Forms.RadioButton
    Friend WithEvents chkAngle As System.Windows.Forms.CheckBox
    Friend WithEvents txtAngle As System.Windows.Forms.TextBox
    Friend WithEvents lstAngle As System.Windows.Forms.ComboBox
    Friend WithEvents fraWidth As System.Windows.Forms.GroupBox
    Friend WithEvents lstWidth As System.Windows.Forms.ComboBox
    Friend WithEvents chkWidth As System.Windows.Forms.CheckBox
    Friend WithEvents txtWidth As System.Windows.Forms.TextBox
    Friend WithEvents fraHeight As System.Windows.Forms.GroupBox
    Friend WithEvents lstHeight As System.Windows.Forms.ComboBox
    Friend WithEvents chkHeight As System.Windows.Forms.CheckBox
    Friend WithEvents txtHeight As System.Windows.Forms.TextBox
End Class
End Namespace
