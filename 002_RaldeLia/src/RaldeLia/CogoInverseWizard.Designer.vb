Namespace RaldeLia
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CogoInverseWizard
	Inherits System.Windows.Forms.Form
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
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CogoInverseWizard))
		Me.Wizard1 = New NorlaTro.Wizard
		Me.WizardPage1 = New NorlaTro.WizardPage
		Me.chkZM = New System.Windows.Forms.CheckBox
		Me.chkXY = New System.Windows.Forms.CheckBox
		Me.labS2 = New System.Windows.Forms.Label
		Me.txtResult = New System.Windows.Forms.TextBox
		Me.cmbLay = New System.Windows.Forms.ComboBox
		Me.labS1 = New System.Windows.Forms.Label
		Me.labS0 = New System.Windows.Forms.Label
		Me.cmdResultShape = New System.Windows.Forms.Button
		Me.WizardPage2 = New NorlaTro.WizardPage
		Me.GroupBox1 = New System.Windows.Forms.GroupBox
		Me.txtLinear = New System.Windows.Forms.TextBox
		Me.txtAngular = New System.Windows.Forms.TextBox
		Me.Label3 = New System.Windows.Forms.Label
		Me.Label1 = New System.Windows.Forms.Label
		Me.labDirType = New System.Windows.Forms.Label
		Me.opType3 = New System.Windows.Forms.RadioButton
		Me.opType2 = New System.Windows.Forms.RadioButton
		Me.opType1 = New System.Windows.Forms.RadioButton
		Me.opType0 = New System.Windows.Forms.RadioButton
		Me.fraDirUnits = New System.Windows.Forms.GroupBox
		Me.opUnit4 = New System.Windows.Forms.RadioButton
		Me.opUnit3 = New System.Windows.Forms.RadioButton
		Me.opUnit2 = New System.Windows.Forms.RadioButton
		Me.opUnit1 = New System.Windows.Forms.RadioButton
		Me.opUnit0 = New System.Windows.Forms.RadioButton
		Me.Label2 = New System.Windows.Forms.Label
		Me.Wizard1.SuspendLayout()
		Me.WizardPage1.SuspendLayout()
		Me.WizardPage2.SuspendLayout()
		Me.GroupBox1.SuspendLayout()
		Me.fraDirUnits.SuspendLayout()
		Me.SuspendLayout()
		'
		'Wizard1
		'
		Me.Wizard1.Controls.Add(Me.WizardPage1)
		Me.Wizard1.Controls.Add(Me.WizardPage2)
		Me.Wizard1.HelpTitle = "ID_177"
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
		Me.WizardPage1.Controls.Add(Me.chkZM)
		Me.WizardPage1.Controls.Add(Me.chkXY)
		Me.WizardPage1.Controls.Add(Me.labS2)
		Me.WizardPage1.Controls.Add(Me.txtResult)
		Me.WizardPage1.Controls.Add(Me.cmbLay)
		Me.WizardPage1.Controls.Add(Me.labS1)
		Me.WizardPage1.Controls.Add(Me.labS0)
		Me.WizardPage1.Controls.Add(Me.cmdResultShape)
		Me.WizardPage1.FinishEnabled = False
		Me.WizardPage1.HelpText = "ID_1121"
		Me.WizardPage1.Location = New System.Drawing.Point(0, 50)
		Me.WizardPage1.Name = "WizardPage1"
		Me.WizardPage1.NextEnabled = False
		Me.WizardPage1.Size = New System.Drawing.Size(285, 200)
		Me.WizardPage1.TabIndex = 21
		Me.WizardPage1.TabStop = False
		'
		'chkZM
		'
		Me.chkZM.AutoSize = True
		Me.chkZM.Location = New System.Drawing.Point(18, 170)
		Me.chkZM.Name = "chkZM"
		Me.chkZM.Size = New System.Drawing.Size(160, 17)
		Me.chkZM.TabIndex = 22
		Me.chkZM.Text = "Use nearest ZM environment"
		Me.chkZM.UseVisualStyleBackColor = True
		Me.chkZM.Visible = False
		'
		'chkXY
		'
		Me.chkXY.AutoSize = True
		Me.chkXY.Location = New System.Drawing.Point(18, 147)
		Me.chkXY.Name = "chkXY"
		Me.chkXY.Size = New System.Drawing.Size(162, 17)
		Me.chkXY.TabIndex = 21
		Me.chkXY.Text = "Use nearest XY environment"
		Me.chkXY.UseVisualStyleBackColor = True
		Me.chkXY.Visible = False
		'
		'labS2
		'
		Me.labS2.BackColor = System.Drawing.SystemColors.Control
		Me.labS2.Cursor = System.Windows.Forms.Cursors.Default
		Me.labS2.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.labS2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.labS2.Location = New System.Drawing.Point(15, 127)
		Me.labS2.Name = "labS2"
		Me.labS2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.labS2.Size = New System.Drawing.Size(254, 17)
		Me.labS2.TabIndex = 20
		Me.labS2.Text = "Environment"
		Me.labS2.Visible = False
		'
		'txtResult
		'
		Me.txtResult.AcceptsReturn = True
		Me.txtResult.BackColor = System.Drawing.SystemColors.Window
		Me.txtResult.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtResult.Enabled = False
		Me.txtResult.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtResult.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtResult.Location = New System.Drawing.Point(18, 91)
		Me.txtResult.MaxLength = 0
		Me.txtResult.Name = "txtResult"
		Me.txtResult.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtResult.Size = New System.Drawing.Size(220, 20)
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
		Me.cmbLay.Location = New System.Drawing.Point(18, 36)
		Me.cmbLay.Name = "cmbLay"
		Me.cmbLay.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmbLay.Size = New System.Drawing.Size(251, 22)
		Me.cmbLay.TabIndex = 17
		'
		'labS1
		'
		Me.labS1.BackColor = System.Drawing.SystemColors.Control
		Me.labS1.Cursor = System.Windows.Forms.Cursors.Default
		Me.labS1.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.labS1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.labS1.Location = New System.Drawing.Point(15, 71)
		Me.labS1.Name = "labS1"
		Me.labS1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.labS1.Size = New System.Drawing.Size(254, 17)
		Me.labS1.TabIndex = 16
		Me.labS1.Text = "Resulting Shape"
		Me.labS1.Visible = False
		'
		'labS0
		'
		Me.labS0.BackColor = System.Drawing.SystemColors.Control
		Me.labS0.Cursor = System.Windows.Forms.Cursors.Default
		Me.labS0.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.labS0.ForeColor = System.Drawing.SystemColors.ControlText
		Me.labS0.Location = New System.Drawing.Point(15, 16)
		Me.labS0.Name = "labS0"
		Me.labS0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.labS0.Size = New System.Drawing.Size(177, 17)
		Me.labS0.TabIndex = 15
		Me.labS0.Text = "Select Polyline Feature Layer"
		'
		'cmdResultShape
		'
		Me.cmdResultShape.BackColor = System.Drawing.SystemColors.Control
		Me.cmdResultShape.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdResultShape.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdResultShape.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdResultShape.Image = CType(resources.GetObject("cmdResultShape.Image"), System.Drawing.Image)
		Me.cmdResultShape.Location = New System.Drawing.Point(244, 91)
		Me.cmdResultShape.Name = "cmdResultShape"
		Me.cmdResultShape.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdResultShape.Size = New System.Drawing.Size(25, 21)
		Me.cmdResultShape.TabIndex = 19
		Me.cmdResultShape.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.cmdResultShape.UseVisualStyleBackColor = False
		Me.cmdResultShape.Visible = False
		'
		'WizardPage2
		'
		Me.WizardPage2.BackEnabled = True
		Me.WizardPage2.Controls.Add(Me.GroupBox1)
		Me.WizardPage2.Controls.Add(Me.labDirType)
		Me.WizardPage2.Controls.Add(Me.opType3)
		Me.WizardPage2.Controls.Add(Me.opType2)
		Me.WizardPage2.Controls.Add(Me.opType1)
		Me.WizardPage2.Controls.Add(Me.opType0)
		Me.WizardPage2.Controls.Add(Me.fraDirUnits)
		Me.WizardPage2.Controls.Add(Me.Label2)
		Me.WizardPage2.FinishEnabled = True
		Me.WizardPage2.HelpText = "ID_1128"
		Me.WizardPage2.Location = New System.Drawing.Point(0, 50)
		Me.WizardPage2.Name = "WizardPage2"
		Me.WizardPage2.NextEnabled = False
		Me.WizardPage2.Size = New System.Drawing.Size(285, 200)
		Me.WizardPage2.TabIndex = 22
		Me.WizardPage2.TabStop = False
		'
		'GroupBox1
		'
		Me.GroupBox1.Controls.Add(Me.txtLinear)
		Me.GroupBox1.Controls.Add(Me.txtAngular)
		Me.GroupBox1.Controls.Add(Me.Label3)
		Me.GroupBox1.Controls.Add(Me.Label1)
		Me.GroupBox1.Location = New System.Drawing.Point(7, 140)
		Me.GroupBox1.Name = "GroupBox1"
		Me.GroupBox1.Size = New System.Drawing.Size(267, 53)
		Me.GroupBox1.TabIndex = 45
		Me.GroupBox1.TabStop = False
		Me.GroupBox1.Text = "Default Precisions"
		'
		'txtLinear
		'
		Me.txtLinear.Location = New System.Drawing.Point(57, 23)
		Me.txtLinear.Name = "txtLinear"
		Me.txtLinear.Size = New System.Drawing.Size(59, 20)
		Me.txtLinear.TabIndex = 3
		Me.txtLinear.Text = "0.001"
		Me.txtLinear.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'txtAngular
		'
		Me.txtAngular.Location = New System.Drawing.Point(192, 23)
		Me.txtAngular.Name = "txtAngular"
		Me.txtAngular.Size = New System.Drawing.Size(59, 20)
		Me.txtAngular.TabIndex = 2
		Me.txtAngular.Text = "0.001"
		Me.txtAngular.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'Label3
		'
		Me.Label3.AutoSize = True
		Me.Label3.Location = New System.Drawing.Point(140, 26)
		Me.Label3.Name = "Label3"
		Me.Label3.Size = New System.Drawing.Size(46, 13)
		Me.Label3.TabIndex = 1
		Me.Label3.Text = "Angular"
		'
		'Label1
		'
		Me.Label1.AutoSize = True
		Me.Label1.Location = New System.Drawing.Point(12, 26)
		Me.Label1.Name = "Label1"
		Me.Label1.Size = New System.Drawing.Size(39, 13)
		Me.Label1.TabIndex = 0
		Me.Label1.Text = "Linear"
		'
		'labDirType
		'
		Me.labDirType.BackColor = System.Drawing.SystemColors.Control
		Me.labDirType.Cursor = System.Windows.Forms.Cursors.Default
		Me.labDirType.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.labDirType.ForeColor = System.Drawing.SystemColors.ControlText
		Me.labDirType.Location = New System.Drawing.Point(168, 12)
		Me.labDirType.Name = "labDirType"
		Me.labDirType.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.labDirType.Size = New System.Drawing.Size(112, 13)
		Me.labDirType.TabIndex = 44
		Me.labDirType.Text = "Azimuth"
		'
		'opType3
		'
		Me.opType3.Appearance = System.Windows.Forms.Appearance.Button
		Me.opType3.Image = CType(resources.GetObject("opType3.Image"), System.Drawing.Image)
		Me.opType3.Location = New System.Drawing.Point(212, 28)
		Me.opType3.Name = "opType3"
		Me.opType3.Size = New System.Drawing.Size(70, 70)
		Me.opType3.TabIndex = 43
		Me.opType3.Tag = "Quadrant Bearing (W)"
		Me.opType3.UseVisualStyleBackColor = True
		'
		'opType2
		'
		Me.opType2.Appearance = System.Windows.Forms.Appearance.Button
		Me.opType2.Image = CType(resources.GetObject("opType2.Image"), System.Drawing.Image)
		Me.opType2.Location = New System.Drawing.Point(142, 28)
		Me.opType2.Name = "opType2"
		Me.opType2.Size = New System.Drawing.Size(70, 70)
		Me.opType2.TabIndex = 42
		Me.opType2.Tag = "Quadrant Bearing (E)"
		Me.opType2.UseVisualStyleBackColor = True
		'
		'opType1
		'
		Me.opType1.Appearance = System.Windows.Forms.Appearance.Button
		Me.opType1.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
		Me.opType1.Image = CType(resources.GetObject("opType1.Image"), System.Drawing.Image)
		Me.opType1.Location = New System.Drawing.Point(72, 28)
		Me.opType1.Name = "opType1"
		Me.opType1.Size = New System.Drawing.Size(70, 70)
		Me.opType1.TabIndex = 41
		Me.opType1.Tag = "Quadrant Azimuth"
		Me.opType1.UseVisualStyleBackColor = True
		'
		'opType0
		'
		Me.opType0.Appearance = System.Windows.Forms.Appearance.Button
		Me.opType0.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
		Me.opType0.Checked = True
		Me.opType0.Image = CType(resources.GetObject("opType0.Image"), System.Drawing.Image)
		Me.opType0.Location = New System.Drawing.Point(2, 28)
		Me.opType0.Name = "opType0"
		Me.opType0.Size = New System.Drawing.Size(70, 70)
		Me.opType0.TabIndex = 40
		Me.opType0.TabStop = True
		Me.opType0.Tag = "Azimuth"
		Me.opType0.UseVisualStyleBackColor = True
		'
		'fraDirUnits
		'
		Me.fraDirUnits.Controls.Add(Me.opUnit4)
		Me.fraDirUnits.Controls.Add(Me.opUnit3)
		Me.fraDirUnits.Controls.Add(Me.opUnit2)
		Me.fraDirUnits.Controls.Add(Me.opUnit1)
		Me.fraDirUnits.Controls.Add(Me.opUnit0)
		Me.fraDirUnits.Location = New System.Drawing.Point(6, 99)
		Me.fraDirUnits.Name = "fraDirUnits"
		Me.fraDirUnits.Size = New System.Drawing.Size(273, 41)
		Me.fraDirUnits.TabIndex = 39
		Me.fraDirUnits.TabStop = False
		Me.fraDirUnits.Text = "Angular Units"
		'
		'opUnit4
		'
		Me.opUnit4.Appearance = System.Windows.Forms.Appearance.Button
		Me.opUnit4.Location = New System.Drawing.Point(222, 15)
		Me.opUnit4.Name = "opUnit4"
		Me.opUnit4.Size = New System.Drawing.Size(46, 20)
		Me.opUnit4.TabIndex = 4
		Me.opUnit4.Text = "Gr "
		Me.opUnit4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		Me.opUnit4.UseVisualStyleBackColor = True
		'
		'opUnit3
		'
		Me.opUnit3.Appearance = System.Windows.Forms.Appearance.Button
		Me.opUnit3.Location = New System.Drawing.Point(168, 15)
		Me.opUnit3.Name = "opUnit3"
		Me.opUnit3.Size = New System.Drawing.Size(46, 20)
		Me.opUnit3.TabIndex = 3
		Me.opUnit3.Text = "Mils"
		Me.opUnit3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		Me.opUnit3.UseVisualStyleBackColor = True
		'
		'opUnit2
		'
		Me.opUnit2.Appearance = System.Windows.Forms.Appearance.Button
		Me.opUnit2.Location = New System.Drawing.Point(114, 15)
		Me.opUnit2.Name = "opUnit2"
		Me.opUnit2.Size = New System.Drawing.Size(46, 20)
		Me.opUnit2.TabIndex = 2
		Me.opUnit2.Text = "Degr"
		Me.opUnit2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		Me.opUnit2.UseVisualStyleBackColor = True
		'
		'opUnit1
		'
		Me.opUnit1.Appearance = System.Windows.Forms.Appearance.Button
		Me.opUnit1.Location = New System.Drawing.Point(60, 15)
		Me.opUnit1.Name = "opUnit1"
		Me.opUnit1.Size = New System.Drawing.Size(46, 20)
		Me.opUnit1.TabIndex = 1
		Me.opUnit1.Text = "Rads"
		Me.opUnit1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		Me.opUnit1.UseVisualStyleBackColor = True
		'
		'opUnit0
		'
		Me.opUnit0.Appearance = System.Windows.Forms.Appearance.Button
		Me.opUnit0.Checked = True
		Me.opUnit0.Location = New System.Drawing.Point(6, 15)
		Me.opUnit0.Name = "opUnit0"
		Me.opUnit0.Size = New System.Drawing.Size(46, 20)
		Me.opUnit0.TabIndex = 0
		Me.opUnit0.TabStop = True
		Me.opUnit0.Text = "DMS"
		Me.opUnit0.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		Me.opUnit0.UseVisualStyleBackColor = True
		'
		'Label2
		'
		Me.Label2.BackColor = System.Drawing.SystemColors.Control
		Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label2.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label2.Location = New System.Drawing.Point(7, 12)
		Me.Label2.Name = "Label2"
		Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label2.Size = New System.Drawing.Size(155, 17)
		Me.Label2.TabIndex = 18
		Me.Label2.Text = "Direction Type"
		'
		'CogoInverseWizard
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.ClientSize = New System.Drawing.Size(484, 308)
		Me.Controls.Add(Me.Wizard1)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.KeyPreview = True
		Me.Name = "CogoInverseWizard"
		Me.Text = "CogoInverse"
		Me.Wizard1.ResumeLayout(False)
		Me.WizardPage1.ResumeLayout(False)
		Me.WizardPage1.PerformLayout()
		Me.WizardPage2.ResumeLayout(False)
		Me.GroupBox1.ResumeLayout(False)
		Me.GroupBox1.PerformLayout()
		Me.fraDirUnits.ResumeLayout(False)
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
	Friend WithEvents fraDirUnits As System.Windows.Forms.GroupBox
	Friend WithEvents chkZM As System.Windows.Forms.CheckBox
	Friend WithEvents chkXY As System.Windows.Forms.CheckBox
	Public WithEvents labS2 As System.Windows.Forms.Label
	Friend WithEvents opType3 As System.Windows.Forms.RadioButton
	Friend WithEvents opType2 As System.Windows.Forms.RadioButton
	Friend WithEvents opType1 As System.Windows.Forms.RadioButton
	Friend WithEvents opType0 As System.Windows.Forms.RadioButton
	Public WithEvents labDirType As System.Windows.Forms.Label
	Friend WithEvents opUnit4 As System.Windows.Forms.RadioButton
	Friend WithEvents opUnit3 As System.Windows.Forms.RadioButton
	Friend WithEvents opUnit2 As System.Windows.Forms.RadioButton
	Friend WithEvents opUnit1 As System.Windows.Forms.RadioButton
	Friend WithEvents opUnit0 As System.Windows.Forms.RadioButton
	Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
	Friend WithEvents txtLinear As System.Windows.Forms.TextBox
	Friend WithEvents txtAngular As System.Windows.Forms.TextBox
	Friend WithEvents Label3 As System.Windows.Forms.Label
	Friend WithEvents Label1 As System.Windows.Forms.Label
#End Region
End Class
End Namespace
