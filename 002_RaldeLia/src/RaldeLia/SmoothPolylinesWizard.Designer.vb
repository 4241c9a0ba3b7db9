Imports VB = Microsoft.VisualBasic

Namespace RaldeLia
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SmoothPolylinesWizard
#Region "Windows Form Designer generated code "
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		Try
			If Disposing Then
				If Not components Is Nothing Then
					components.Dispose()
				End If
			End If
		Finally
			MyBase.Dispose(Disposing)
		End Try
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Friend WithEvents Wizard1 As NorlaTro.Wizard
	Friend WithEvents WizardPage1 As NorlaTro.WizardPage
	Friend WithEvents WizardPage2 As NorlaTro.WizardPage
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SmoothPolylinesWizard))
        Me.Wizard1 = New NorlaTro.Wizard
        Me.WizardPage1 = New NorlaTro.WizardPage
        Me.chkSel = New System.Windows.Forms.CheckBox
        Me.chkNetwork = New System.Windows.Forms.CheckBox
        Me.cmdResultShape = New System.Windows.Forms.Button
        Me.txtResult = New System.Windows.Forms.TextBox
        Me.cmbLay = New System.Windows.Forms.ComboBox
        Me.labS1 = New System.Windows.Forms.Label
        Me.labS0 = New System.Windows.Forms.Label
        Me.WizardPage2 = New NorlaTro.WizardPage
        Me.labUnits = New System.Windows.Forms.Label
        Me.txtGeneralize = New System.Windows.Forms.TextBox
        Me.txtDensify = New System.Windows.Forms.TextBox
        Me.labGeneralize = New System.Windows.Forms.Label
        Me.labDensify = New System.Windows.Forms.Label
        Me.chkGeneralize = New System.Windows.Forms.CheckBox
        Me.chkDensify = New System.Windows.Forms.CheckBox
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.cmbPar2 = New System.Windows.Forms.ComboBox
        Me.cmbPar1 = New System.Windows.Forms.ComboBox
        Me.labPar2 = New System.Windows.Forms.Label
        Me.labPar1 = New System.Windows.Forms.Label
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.opT = New System.Windows.Forms.RadioButton
        Me.opB = New System.Windows.Forms.RadioButton
        Me.opBezier = New System.Windows.Forms.RadioButton
        Me.Wizard1.SuspendLayout()
        Me.WizardPage1.SuspendLayout()
        Me.WizardPage2.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Wizard1
        '
        Me.Wizard1.Controls.Add(Me.WizardPage1)
        Me.Wizard1.Controls.Add(Me.WizardPage2)
        Me.Wizard1.HelpTitle = "Help..."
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
        Me.WizardPage1.Controls.Add(Me.chkSel)
        Me.WizardPage1.Controls.Add(Me.chkNetwork)
        Me.WizardPage1.Controls.Add(Me.cmdResultShape)
        Me.WizardPage1.Controls.Add(Me.txtResult)
        Me.WizardPage1.Controls.Add(Me.cmbLay)
        Me.WizardPage1.Controls.Add(Me.labS1)
        Me.WizardPage1.Controls.Add(Me.labS0)
        Me.WizardPage1.FinishEnabled = False
        Me.WizardPage1.HelpText = "This Wizard creates a new polyline layer with smooth polylines based on an input " & _
            "polyline layer. "
        Me.WizardPage1.Location = New System.Drawing.Point(0, 50)
        Me.WizardPage1.Name = "WizardPage1"
        Me.WizardPage1.NextEnabled = False
        Me.WizardPage1.Size = New System.Drawing.Size(285, 200)
        Me.WizardPage1.TabIndex = 21
        Me.WizardPage1.TabStop = False
        '
        'chkSel
        '
        Me.chkSel.AutoSize = True
        Me.chkSel.Location = New System.Drawing.Point(15, 175)
        Me.chkSel.Name = "chkOnlySelected"
        Me.chkSel.Size = New System.Drawing.Size(168, 17)
        Me.chkSel.TabIndex = 21
        Me.chkSel.Text = "Process only selected features"
        Me.chkSel.UseVisualStyleBackColor = True
        Me.chkSel.Visible = False
        '
        'chkNetwork
        '
        Me.chkNetwork.Location = New System.Drawing.Point(15, 135)
        Me.chkNetwork.Name = "chkNetwork"
        Me.chkNetwork.Size = New System.Drawing.Size(195, 33)
        Me.chkNetwork.TabIndex = 20
        Me.chkNetwork.Text = "Check this box if the polyline layer is a system of networks"
        Me.chkNetwork.UseVisualStyleBackColor = True
        Me.chkNetwork.Visible = False
        '
        'cmdResultShape
        '
        Me.cmdResultShape.BackColor = System.Drawing.SystemColors.Control
        Me.cmdResultShape.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdResultShape.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdResultShape.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdResultShape.Image = CType(resources.GetObject("cmdResultShape.Image"), System.Drawing.Image)
        Me.cmdResultShape.Location = New System.Drawing.Point(244, 99)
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
        Me.txtResult.Location = New System.Drawing.Point(15, 100)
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
        Me.cmbLay.Location = New System.Drawing.Point(15, 45)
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
        Me.labS1.Location = New System.Drawing.Point(15, 80)
        Me.labS1.Name = "labS1"
        Me.labS1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS1.Size = New System.Drawing.Size(254, 17)
        Me.labS1.TabIndex = 16
        Me.labS1.Text = "Enter name and location for new polyline layer:"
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
        Me.labS0.Size = New System.Drawing.Size(209, 17)
        Me.labS0.TabIndex = 15
        Me.labS0.Text = "Select input polyline layer:"
        '
        'WizardPage2
        '
        Me.WizardPage2.BackEnabled = True
        Me.WizardPage2.Controls.Add(Me.labUnits)
        Me.WizardPage2.Controls.Add(Me.txtGeneralize)
        Me.WizardPage2.Controls.Add(Me.txtDensify)
        Me.WizardPage2.Controls.Add(Me.labGeneralize)
        Me.WizardPage2.Controls.Add(Me.labDensify)
        Me.WizardPage2.Controls.Add(Me.chkGeneralize)
        Me.WizardPage2.Controls.Add(Me.chkDensify)
        Me.WizardPage2.Controls.Add(Me.GroupBox2)
        Me.WizardPage2.Controls.Add(Me.GroupBox1)
        Me.WizardPage2.FinishEnabled = True
        Me.WizardPage2.HelpText = "This Wizard creates a new polyline layer with smooth polylines based on an input " & _
            "polyline layer. "
        Me.WizardPage2.Location = New System.Drawing.Point(0, 50)
        Me.WizardPage2.Name = "WizardPage2"
        Me.WizardPage2.NextEnabled = False
        Me.WizardPage2.Size = New System.Drawing.Size(285, 200)
        Me.WizardPage2.TabIndex = 23
        Me.WizardPage2.TabStop = False
        '
        'labUnits
        '
        Me.labUnits.AutoSize = True
        Me.labUnits.Location = New System.Drawing.Point(234, 133)
        Me.labUnits.Name = "labUnits"
        Me.labUnits.Size = New System.Drawing.Size(38, 13)
        Me.labUnits.TabIndex = 8
        Me.labUnits.Text = "[Units]"
        Me.labUnits.Visible = False
        '
        'txtGeneralize
        '
        Me.txtGeneralize.Location = New System.Drawing.Point(241, 175)
        Me.txtGeneralize.Name = "txtGeneralize"
        Me.txtGeneralize.Size = New System.Drawing.Size(38, 20)
        Me.txtGeneralize.TabIndex = 7
        Me.txtGeneralize.Visible = False
        '
        'txtDensify
        '
        Me.txtDensify.Location = New System.Drawing.Point(241, 149)
        Me.txtDensify.Name = "txtDensify"
        Me.txtDensify.Size = New System.Drawing.Size(38, 20)
        Me.txtDensify.TabIndex = 6
        Me.txtDensify.Visible = False
        '
        'labGeneralize
        '
        Me.labGeneralize.AutoSize = True
        Me.labGeneralize.Location = New System.Drawing.Point(179, 179)
        Me.labGeneralize.Name = "labGeneralize"
        Me.labGeneralize.Size = New System.Drawing.Size(58, 13)
        Me.labGeneralize.TabIndex = 5
        Me.labGeneralize.Text = "Generalize:"
        Me.labGeneralize.Visible = False
        '
        'labDensify
        '
        Me.labDensify.AutoSize = True
        Me.labDensify.Location = New System.Drawing.Point(179, 153)
        Me.labDensify.Name = "labDensify"
        Me.labDensify.Size = New System.Drawing.Size(58, 13)
        Me.labDensify.TabIndex = 4
        Me.labDensify.Text = "Generalize:"
        Me.labDensify.Visible = False
        '
        'chkGeneralize
        '
        Me.chkGeneralize.AutoSize = True
        Me.chkGeneralize.Location = New System.Drawing.Point(15, 177)
        Me.chkGeneralize.Name = "chkGeneralize"
        Me.chkGeneralize.Size = New System.Drawing.Size(154, 17)
        Me.chkGeneralize.TabIndex = 3
        Me.chkGeneralize.Text = "generalize input polylines "
        Me.chkGeneralize.UseVisualStyleBackColor = True
        '
        'chkDensify
        '
        Me.chkDensify.AutoSize = True
        Me.chkDensify.Location = New System.Drawing.Point(15, 151)
        Me.chkDensify.Name = "chkDensify"
        Me.chkDensify.Size = New System.Drawing.Size(148, 17)
        Me.chkDensify.TabIndex = 2
        Me.chkDensify.Text = "densify input polylines "
        Me.chkDensify.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.cmbPar2)
        Me.GroupBox2.Controls.Add(Me.cmbPar1)
        Me.GroupBox2.Controls.Add(Me.labPar2)
        Me.GroupBox2.Controls.Add(Me.labPar1)
        Me.GroupBox2.Location = New System.Drawing.Point(9, 61)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(270, 56)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Parameters"
        '
        'cmbPar2
        '
        Me.cmbPar2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbPar2.FormattingEnabled = True
        Me.cmbPar2.Location = New System.Drawing.Point(212, 24)
        Me.cmbPar2.Name = "cmbPar2"
        Me.cmbPar2.Size = New System.Drawing.Size(51, 21)
        Me.cmbPar2.TabIndex = 3
        '
        'cmbPar1
        '
        Me.cmbPar1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbPar1.FormattingEnabled = True
        Me.cmbPar1.Location = New System.Drawing.Point(77, 24)
        Me.cmbPar1.Name = "cmbPar1"
        Me.cmbPar1.Size = New System.Drawing.Size(51, 21)
        Me.cmbPar1.TabIndex = 2
        '
        'labPar2
        '
        Me.labPar2.AutoSize = True
        Me.labPar2.Location = New System.Drawing.Point(161, 27)
        Me.labPar2.Name = "labPar2"
        Me.labPar2.Size = New System.Drawing.Size(51, 13)
        Me.labPar2.TabIndex = 1
        Me.labPar2.Text = "Overlap:"
        '
        'labPar1
        '
        Me.labPar1.AutoSize = True
        Me.labPar1.Location = New System.Drawing.Point(6, 27)
        Me.labPar1.Name = "labPar1"
        Me.labPar1.Size = New System.Drawing.Size(68, 13)
        Me.labPar1.TabIndex = 0
        Me.labPar1.Text = "Windowsize:"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.opT)
        Me.GroupBox1.Controls.Add(Me.opB)
        Me.GroupBox1.Controls.Add(Me.opBezier)
        Me.GroupBox1.Location = New System.Drawing.Point(9, 9)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(270, 48)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Regularitzation"
        '
        'opT
        '
        Me.opT.AutoSize = True
        Me.opT.Location = New System.Drawing.Point(199, 19)
        Me.opT.Name = "opT"
        Me.opT.Size = New System.Drawing.Size(64, 17)
        Me.opT.TabIndex = 2
        Me.opT.Text = "3-Point"
        Me.opT.UseVisualStyleBackColor = True
        '
        'opB
        '
        Me.opB.AutoSize = True
        Me.opB.Checked = True
        Me.opB.Location = New System.Drawing.Point(106, 19)
        Me.opB.Name = "opB"
        Me.opB.Size = New System.Drawing.Size(64, 17)
        Me.opB.TabIndex = 1
        Me.opB.TabStop = True
        Me.opB.Text = "B-Spline"
        Me.opB.UseVisualStyleBackColor = True
        '
        'opBezier
        '
        Me.opBezier.AutoSize = True
        Me.opBezier.Location = New System.Drawing.Point(6, 19)
        Me.opBezier.Name = "opBezier"
        Me.opBezier.Size = New System.Drawing.Size(84, 17)
        Me.opBezier.TabIndex = 0
        Me.opBezier.Text = "Berzier-Spline"
        Me.opBezier.UseVisualStyleBackColor = True
        '
        'SmoothPolylinesWizard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(484, 308)
        Me.Controls.Add(Me.Wizard1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.Name = "SmoothPolylinesWizard"
        Me.Text = "Smooth Polylines"
        Me.Wizard1.ResumeLayout(False)
        Me.WizardPage1.ResumeLayout(False)
        Me.WizardPage1.PerformLayout()
        Me.WizardPage2.ResumeLayout(False)
        Me.WizardPage2.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents cmdResultShape As System.Windows.Forms.Button
    Public WithEvents txtResult As System.Windows.Forms.TextBox
    Public WithEvents cmbLay As System.Windows.Forms.ComboBox
    Public WithEvents labS1 As System.Windows.Forms.Label
    Public WithEvents labS0 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents opT As System.Windows.Forms.RadioButton
    Friend WithEvents opB As System.Windows.Forms.RadioButton
    Friend WithEvents opBezier As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents cmbPar1 As System.Windows.Forms.ComboBox
    Friend WithEvents labPar2 As System.Windows.Forms.Label
    Friend WithEvents labPar1 As System.Windows.Forms.Label
    Friend WithEvents cmbPar2 As System.Windows.Forms.ComboBox
    Friend WithEvents txtDensify As System.Windows.Forms.TextBox
    Friend WithEvents labGeneralize As System.Windows.Forms.Label
    Friend WithEvents labDensify As System.Windows.Forms.Label
    Friend WithEvents chkGeneralize As System.Windows.Forms.CheckBox
    Friend WithEvents chkDensify As System.Windows.Forms.CheckBox
    Friend WithEvents labUnits As System.Windows.Forms.Label
    Friend WithEvents txtGeneralize As System.Windows.Forms.TextBox
    Friend WithEvents chkSel As System.Windows.Forms.CheckBox
    Friend WithEvents chkNetwork As System.Windows.Forms.CheckBox
#End Region
End Class
End Namespace
