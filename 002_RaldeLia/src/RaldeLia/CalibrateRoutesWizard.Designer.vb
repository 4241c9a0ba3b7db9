Namespace RaldeLia
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CalibrateRoutesWizard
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
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CalibrateRoutesWizard))
		Me.Wizard1 = New NorlaTro.Wizard
		Me.WizardPage1 = New NorlaTro.WizardPage
		Me.fraSRef = New System.Windows.Forms.GroupBox
		Me.cmdSRef = New System.Windows.Forms.Button
		Me.labSRef = New System.Windows.Forms.Label
		Me.cmbIdField = New System.Windows.Forms.ComboBox
		Me.labS2 = New System.Windows.Forms.Label
		Me.cmdResultShape = New System.Windows.Forms.Button
		Me.txtResult = New System.Windows.Forms.TextBox
		Me.cmbLay = New System.Windows.Forms.ComboBox
		Me.labS1 = New System.Windows.Forms.Label
		Me.labS0 = New System.Windows.Forms.Label
		Me.WizardPage2 = New NorlaTro.WizardPage
		Me.GroupBox3 = New System.Windows.Forms.GroupBox
		Me.op1 = New System.Windows.Forms.RadioButton
		Me.op0 = New System.Windows.Forms.RadioButton
		Me.fraTol = New System.Windows.Forms.GroupBox
		Me.labUnits = New System.Windows.Forms.Label
		Me.txtDistance = New System.Windows.Forms.TextBox
		Me.cmbM = New System.Windows.Forms.ComboBox
		Me.cmbPointId = New System.Windows.Forms.ComboBox
		Me.Label4 = New System.Windows.Forms.Label
		Me.Label2 = New System.Windows.Forms.Label
		Me.cmbLay1 = New System.Windows.Forms.ComboBox
		Me.Label1 = New System.Windows.Forms.Label
		Me.WizardPage3 = New NorlaTro.WizardPage
		Me.GroupBox2 = New System.Windows.Forms.GroupBox
		Me.chkInterpolate2 = New System.Windows.Forms.CheckBox
		Me.chkInterpolate1 = New System.Windows.Forms.CheckBox
		Me.chkInterpolate0 = New System.Windows.Forms.CheckBox
		Me.chkSelected = New System.Windows.Forms.CheckBox
		Me.GroupBox1 = New System.Windows.Forms.GroupBox
		Me.opStart1 = New System.Windows.Forms.RadioButton
		Me.opStart0 = New System.Windows.Forms.RadioButton
		Me.Wizard1.SuspendLayout()
		Me.WizardPage1.SuspendLayout()
		Me.fraSRef.SuspendLayout()
		Me.WizardPage2.SuspendLayout()
		Me.GroupBox3.SuspendLayout()
		Me.fraTol.SuspendLayout()
		Me.WizardPage3.SuspendLayout()
		Me.GroupBox2.SuspendLayout()
		Me.GroupBox1.SuspendLayout()
		Me.SuspendLayout()
		'
		'Wizard1
		'
		Me.Wizard1.Controls.Add(Me.WizardPage1)
		Me.Wizard1.Controls.Add(Me.WizardPage2)
		Me.Wizard1.Controls.Add(Me.WizardPage3)
		Me.Wizard1.HelpTitle = "CALIBRATE ROUTES WIZARD"
		Me.Wizard1.Location = New System.Drawing.Point(12, 12)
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
		Me.WizardPage1.Controls.Add(Me.fraSRef)
		Me.WizardPage1.Controls.Add(Me.cmbIdField)
		Me.WizardPage1.Controls.Add(Me.labS2)
		Me.WizardPage1.Controls.Add(Me.cmdResultShape)
		Me.WizardPage1.Controls.Add(Me.txtResult)
		Me.WizardPage1.Controls.Add(Me.cmbLay)
		Me.WizardPage1.Controls.Add(Me.labS1)
		Me.WizardPage1.Controls.Add(Me.labS0)
		Me.WizardPage1.FinishEnabled = False
		Me.WizardPage1.HelpText = "Set options for Calibrate Routes algorithm."
		Me.WizardPage1.Location = New System.Drawing.Point(0, 50)
		Me.WizardPage1.Name = "WizardPage1"
		Me.WizardPage1.NextEnabled = False
		Me.WizardPage1.Size = New System.Drawing.Size(285, 200)
		Me.WizardPage1.TabIndex = 21
		Me.WizardPage1.TabStop = False
		'
		'fraSRef
		'
		Me.fraSRef.Controls.Add(Me.cmdSRef)
		Me.fraSRef.Controls.Add(Me.labSRef)
		Me.fraSRef.Location = New System.Drawing.Point(9, 135)
		Me.fraSRef.Name = "fraSRef"
		Me.fraSRef.Size = New System.Drawing.Size(273, 59)
		Me.fraSRef.TabIndex = 30
		Me.fraSRef.TabStop = False
		Me.fraSRef.Text = "Spatial reference"
		Me.fraSRef.Visible = False
		'
		'cmdSRef
		'
		Me.cmdSRef.Location = New System.Drawing.Point(6, 32)
		Me.cmdSRef.Name = "cmdSRef"
		Me.cmdSRef.Size = New System.Drawing.Size(249, 23)
		Me.cmdSRef.TabIndex = 1
		Me.cmdSRef.Text = "Calibrate Routes Spatial Reference"
		Me.cmdSRef.UseVisualStyleBackColor = True
		'
		'labSRef
		'
		Me.labSRef.AutoSize = True
		Me.labSRef.Location = New System.Drawing.Point(6, 16)
		Me.labSRef.Name = "labSRef"
		Me.labSRef.Size = New System.Drawing.Size(41, 13)
		Me.labSRef.TabIndex = 0
		Me.labSRef.Text = "IGCS40"
		'
		'cmbIdField
		'
		Me.cmbIdField.BackColor = System.Drawing.SystemColors.Window
		Me.cmbIdField.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmbIdField.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmbIdField.ForeColor = System.Drawing.SystemColors.WindowText
		Me.cmbIdField.Location = New System.Drawing.Point(171, 60)
		Me.cmbIdField.Name = "cmbIdField"
		Me.cmbIdField.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmbIdField.Size = New System.Drawing.Size(98, 22)
		Me.cmbIdField.TabIndex = 23
		Me.cmbIdField.Visible = False
		'
		'labS2
		'
		Me.labS2.BackColor = System.Drawing.SystemColors.Control
		Me.labS2.Cursor = System.Windows.Forms.Cursors.Default
		Me.labS2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.labS2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.labS2.Location = New System.Drawing.Point(6, 63)
		Me.labS2.Name = "labS2"
		Me.labS2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.labS2.Size = New System.Drawing.Size(159, 18)
		Me.labS2.TabIndex = 22
		Me.labS2.Text = "Route Measure Attributes ID field"
		Me.labS2.Visible = False
		'
		'cmdResultShape
		'
		Me.cmdResultShape.BackColor = System.Drawing.SystemColors.Control
		Me.cmdResultShape.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdResultShape.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdResultShape.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdResultShape.Image = CType(resources.GetObject("cmdResultShape.Image"), System.Drawing.Image)
		Me.cmdResultShape.Location = New System.Drawing.Point(244, 108)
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
		Me.txtResult.Location = New System.Drawing.Point(15, 109)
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
		Me.cmbLay.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmbLay.ForeColor = System.Drawing.SystemColors.WindowText
		Me.cmbLay.Location = New System.Drawing.Point(15, 28)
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
		Me.labS1.Location = New System.Drawing.Point(6, 88)
		Me.labS1.Name = "labS1"
		Me.labS1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.labS1.Size = New System.Drawing.Size(266, 17)
		Me.labS1.TabIndex = 16
		Me.labS1.Text = "Point Events If a new layer is specified:"
		Me.labS1.Visible = False
		'
		'labS0
		'
		Me.labS0.BackColor = System.Drawing.SystemColors.Control
		Me.labS0.Cursor = System.Windows.Forms.Cursors.Default
		Me.labS0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.labS0.ForeColor = System.Drawing.SystemColors.ControlText
		Me.labS0.Location = New System.Drawing.Point(6, 12)
		Me.labS0.Name = "labS0"
		Me.labS0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.labS0.Size = New System.Drawing.Size(221, 17)
		Me.labS0.TabIndex = 15
		Me.labS0.Text = "Line Features "
		'
		'WizardPage2
		'
		Me.WizardPage2.BackEnabled = True
		Me.WizardPage2.Controls.Add(Me.GroupBox3)
		Me.WizardPage2.Controls.Add(Me.fraTol)
		Me.WizardPage2.Controls.Add(Me.cmbM)
		Me.WizardPage2.Controls.Add(Me.cmbPointId)
		Me.WizardPage2.Controls.Add(Me.Label4)
		Me.WizardPage2.Controls.Add(Me.Label2)
		Me.WizardPage2.Controls.Add(Me.cmbLay1)
		Me.WizardPage2.Controls.Add(Me.Label1)
		Me.WizardPage2.FinishEnabled = True
		Me.WizardPage2.HelpText = "Set options for Calibrate Routes algorithm."
		Me.WizardPage2.Location = New System.Drawing.Point(0, 50)
		Me.WizardPage2.Name = "WizardPage2"
		Me.WizardPage2.NextEnabled = False
		Me.WizardPage2.Size = New System.Drawing.Size(285, 200)
		Me.WizardPage2.TabIndex = 23
		Me.WizardPage2.TabStop = False
		'
		'GroupBox3
		'
		Me.GroupBox3.Controls.Add(Me.op1)
		Me.GroupBox3.Controls.Add(Me.op0)
		Me.GroupBox3.Location = New System.Drawing.Point(3, 57)
		Me.GroupBox3.Name = "GroupBox3"
		Me.GroupBox3.Size = New System.Drawing.Size(277, 43)
		Me.GroupBox3.TabIndex = 33
		Me.GroupBox3.TabStop = False
		Me.GroupBox3.Text = "Type of Calibration M values"
		'
		'op1
		'
		Me.op1.AutoSize = True
		Me.op1.Location = New System.Drawing.Point(133, 19)
		Me.op1.Name = "op1"
		Me.op1.Size = New System.Drawing.Size(110, 17)
		Me.op1.TabIndex = 26
		Me.op1.Text = "Cumulative distance"
		Me.op1.UseVisualStyleBackColor = True
		'
		'op0
		'
		Me.op0.AutoSize = True
		Me.op0.Checked = True
		Me.op0.Location = New System.Drawing.Point(7, 19)
		Me.op0.Name = "op0"
		Me.op0.Size = New System.Drawing.Size(89, 17)
		Me.op0.TabIndex = 25
		Me.op0.TabStop = True
		Me.op0.Text = "Point location"
		Me.op0.UseVisualStyleBackColor = True
		'
		'fraTol
		'
		Me.fraTol.Controls.Add(Me.labUnits)
		Me.fraTol.Controls.Add(Me.txtDistance)
		Me.fraTol.Location = New System.Drawing.Point(3, 149)
		Me.fraTol.Name = "fraTol"
		Me.fraTol.Size = New System.Drawing.Size(277, 46)
		Me.fraTol.TabIndex = 32
		Me.fraTol.TabStop = False
		Me.fraTol.Text = "Maximum point distance"
		'
		'labUnits
		'
		Me.labUnits.AutoSize = True
		Me.labUnits.Location = New System.Drawing.Point(163, 21)
		Me.labUnits.Name = "labUnits"
		Me.labUnits.Size = New System.Drawing.Size(33, 13)
		Me.labUnits.TabIndex = 30
		Me.labUnits.Text = "units"
		'
		'txtDistance
		'
		Me.txtDistance.Location = New System.Drawing.Point(7, 18)
		Me.txtDistance.Name = "txtDistance"
		Me.txtDistance.Size = New System.Drawing.Size(150, 20)
		Me.txtDistance.TabIndex = 29
		'
		'cmbM
		'
		Me.cmbM.BackColor = System.Drawing.SystemColors.Window
		Me.cmbM.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmbM.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cmbM.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmbM.ForeColor = System.Drawing.SystemColors.WindowText
		Me.cmbM.Location = New System.Drawing.Point(157, 124)
		Me.cmbM.Name = "cmbM"
		Me.cmbM.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmbM.Size = New System.Drawing.Size(115, 22)
		Me.cmbM.TabIndex = 31
		'
		'cmbPointId
		'
		Me.cmbPointId.BackColor = System.Drawing.SystemColors.Window
		Me.cmbPointId.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmbPointId.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cmbPointId.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmbPointId.ForeColor = System.Drawing.SystemColors.WindowText
		Me.cmbPointId.Location = New System.Drawing.Point(9, 124)
		Me.cmbPointId.Name = "cmbPointId"
		Me.cmbPointId.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmbPointId.Size = New System.Drawing.Size(107, 22)
		Me.cmbPointId.TabIndex = 30
		'
		'Label4
		'
		Me.Label4.BackColor = System.Drawing.SystemColors.Control
		Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label4.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label4.Location = New System.Drawing.Point(153, 107)
		Me.Label4.Name = "Label4"
		Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label4.Size = New System.Drawing.Size(126, 17)
		Me.Label4.TabIndex = 29
		Me.Label4.Text = "Intersection M values:"
		'
		'Label2
		'
		Me.Label2.BackColor = System.Drawing.SystemColors.Control
		Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label2.Location = New System.Drawing.Point(6, 107)
		Me.Label2.Name = "Label2"
		Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label2.Size = New System.Drawing.Size(130, 17)
		Me.Label2.TabIndex = 28
		Me.Label2.Text = "Point ID  for M values:"
		'
		'cmbLay1
		'
		Me.cmbLay1.BackColor = System.Drawing.SystemColors.Window
		Me.cmbLay1.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmbLay1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cmbLay1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmbLay1.ForeColor = System.Drawing.SystemColors.WindowText
		Me.cmbLay1.Location = New System.Drawing.Point(9, 26)
		Me.cmbLay1.Name = "cmbLay1"
		Me.cmbLay1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmbLay1.Size = New System.Drawing.Size(263, 22)
		Me.cmbLay1.TabIndex = 27
		'
		'Label1
		'
		Me.Label1.BackColor = System.Drawing.SystemColors.Control
		Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label1.Location = New System.Drawing.Point(7, 12)
		Me.Label1.Name = "Label1"
		Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label1.Size = New System.Drawing.Size(110, 17)
		Me.Label1.TabIndex = 26
		Me.Label1.Text = "Input event layer:"
		'
		'WizardPage3
		'
		Me.WizardPage3.BackEnabled = True
		Me.WizardPage3.Controls.Add(Me.GroupBox2)
		Me.WizardPage3.Controls.Add(Me.chkSelected)
		Me.WizardPage3.Controls.Add(Me.GroupBox1)
		Me.WizardPage3.FinishEnabled = False
		Me.WizardPage3.HelpText = "Finalize options for Calibrate Routes algorithm."
		Me.WizardPage3.Location = New System.Drawing.Point(0, 50)
		Me.WizardPage3.Name = "WizardPage3"
		Me.WizardPage3.NextEnabled = False
		Me.WizardPage3.Size = New System.Drawing.Size(285, 200)
		Me.WizardPage3.TabIndex = 24
		Me.WizardPage3.TabStop = False
		'
		'GroupBox2
		'
		Me.GroupBox2.Controls.Add(Me.chkInterpolate2)
		Me.GroupBox2.Controls.Add(Me.chkInterpolate1)
		Me.GroupBox2.Controls.Add(Me.chkInterpolate0)
		Me.GroupBox2.Location = New System.Drawing.Point(6, 71)
		Me.GroupBox2.Name = "GroupBox2"
		Me.GroupBox2.Size = New System.Drawing.Size(274, 88)
		Me.GroupBox2.TabIndex = 2
		Me.GroupBox2.TabStop = False
		Me.GroupBox2.Text = "GroupBox2"
		'
		'chkInterpolate2
		'
		Me.chkInterpolate2.AutoSize = True
		Me.chkInterpolate2.Checked = True
		Me.chkInterpolate2.CheckState = System.Windows.Forms.CheckState.Checked
		Me.chkInterpolate2.Location = New System.Drawing.Point(10, 66)
		Me.chkInterpolate2.Name = "chkInterpolate2"
		Me.chkInterpolate2.Size = New System.Drawing.Size(193, 17)
		Me.chkInterpolate2.TabIndex = 2
		Me.chkInterpolate2.Text = "Repeatedly infill nodes in routes"
		Me.chkInterpolate2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		Me.chkInterpolate2.UseVisualStyleBackColor = True
		'
		'chkInterpolate1
		'
		Me.chkInterpolate1.AutoSize = True
		Me.chkInterpolate1.Checked = True
		Me.chkInterpolate1.CheckState = System.Windows.Forms.CheckState.Checked
		Me.chkInterpolate1.Location = New System.Drawing.Point(10, 41)
		Me.chkInterpolate1.Name = "chkInterpolate1"
		Me.chkInterpolate1.Size = New System.Drawing.Size(210, 17)
		Me.chkInterpolate1.TabIndex = 1
		Me.chkInterpolate1.Text = "Interpolate intersection M values"
		Me.chkInterpolate1.UseVisualStyleBackColor = True
		'
		'chkInterpolate0
		'
		Me.chkInterpolate0.AutoSize = True
		Me.chkInterpolate0.Checked = True
		Me.chkInterpolate0.CheckState = System.Windows.Forms.CheckState.Checked
		Me.chkInterpolate0.Location = New System.Drawing.Point(10, 18)
		Me.chkInterpolate0.Name = "chkInterpolate0"
		Me.chkInterpolate0.Size = New System.Drawing.Size(202, 17)
		Me.chkInterpolate0.TabIndex = 0
		Me.chkInterpolate0.Text = "Interpolate intersection geometry"
		Me.chkInterpolate0.UseVisualStyleBackColor = True
		'
		'chkSelected
		'
		Me.chkSelected.Location = New System.Drawing.Point(16, 160)
		Me.chkSelected.Name = "chkSelected"
		Me.chkSelected.Size = New System.Drawing.Size(264, 34)
		Me.chkSelected.TabIndex = 1
		Me.chkSelected.Text = "Process only selected routes"
		Me.chkSelected.UseVisualStyleBackColor = True
		'
		'GroupBox1
		'
		Me.GroupBox1.Controls.Add(Me.opStart1)
		Me.GroupBox1.Controls.Add(Me.opStart0)
		Me.GroupBox1.Location = New System.Drawing.Point(7, 13)
		Me.GroupBox1.Name = "GroupBox1"
		Me.GroupBox1.Size = New System.Drawing.Size(273, 54)
		Me.GroupBox1.TabIndex = 0
		Me.GroupBox1.TabStop = False
		Me.GroupBox1.Text = "Start Location Source of Values"
		'
		'opStart1
		'
		Me.opStart1.AutoSize = True
		Me.opStart1.Location = New System.Drawing.Point(9, 33)
		Me.opStart1.Name = "opStart1"
		Me.opStart1.Size = New System.Drawing.Size(177, 17)
		Me.opStart1.TabIndex = 29
		Me.opStart1.TabStop = True
		Me.opStart1.Text = "Read from Current Data Frame"
		Me.opStart1.UseVisualStyleBackColor = True
		'
		'opStart0
		'
		Me.opStart0.AutoSize = True
		Me.opStart0.Checked = True
		Me.opStart0.Location = New System.Drawing.Point(9, 14)
		Me.opStart0.Name = "opStart0"
		Me.opStart0.Size = New System.Drawing.Size(215, 17)
		Me.opStart0.TabIndex = 28
		Me.opStart0.TabStop = True
		Me.opStart0.Text = "Read from Start Location M for the route"
		Me.opStart0.UseVisualStyleBackColor = True
		'
		'CalibrateRoutesWizard
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.ClientSize = New System.Drawing.Size(484, 308)
		Me.Controls.Add(Me.Wizard1)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.KeyPreview = True
		Me.Name = "CalibrateRoutesWizard"
		Me.Text = "Calibrate Routes Wizard"
		Me.Wizard1.ResumeLayout(False)
		Me.WizardPage1.ResumeLayout(False)
		Me.WizardPage1.PerformLayout()
		Me.fraSRef.ResumeLayout(False)
		Me.fraSRef.PerformLayout()
		Me.WizardPage2.ResumeLayout(False)
		Me.GroupBox3.ResumeLayout(False)
		Me.GroupBox3.PerformLayout()
		Me.fraTol.ResumeLayout(False)
		Me.fraTol.PerformLayout()
		Me.WizardPage3.ResumeLayout(False)
		Me.GroupBox2.ResumeLayout(False)
		Me.GroupBox2.PerformLayout()
		Me.GroupBox1.ResumeLayout(False)
		Me.GroupBox1.PerformLayout()
		Me.ResumeLayout(False)

	End Sub
#End Region
	Friend WithEvents Wizard1 As NorlaTro.Wizard
	Friend WithEvents WizardPage1 As NorlaTro.WizardPage
	Friend WithEvents WizardPage2 As NorlaTro.WizardPage
    Public WithEvents cmdResultShape As System.Windows.Forms.Button
    Public WithEvents txtResult As System.Windows.Forms.TextBox
    Public WithEvents cmbLay As System.Windows.Forms.ComboBox
    Public WithEvents labS1 As System.Windows.Forms.Label
    Public WithEvents labS0 As System.Windows.Forms.Label
	Public WithEvents cmbIdField As System.Windows.Forms.ComboBox
	Public WithEvents labS2 As System.Windows.Forms.Label
	Friend WithEvents WizardPage3 As NorlaTro.WizardPage
	Friend WithEvents fraSRef As System.Windows.Forms.GroupBox
	Friend WithEvents cmdSRef As System.Windows.Forms.Button
	Friend WithEvents labSRef As System.Windows.Forms.Label
	Public WithEvents cmbM As System.Windows.Forms.ComboBox
	Public WithEvents cmbPointId As System.Windows.Forms.ComboBox
	Public WithEvents Label4 As System.Windows.Forms.Label
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents cmbLay1 As System.Windows.Forms.ComboBox
	Public WithEvents Label1 As System.Windows.Forms.Label
	Friend WithEvents chkSelected As System.Windows.Forms.CheckBox
	Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
	Friend WithEvents opStart1 As System.Windows.Forms.RadioButton
	Friend WithEvents opStart0 As System.Windows.Forms.RadioButton
	Friend WithEvents fraTol As System.Windows.Forms.GroupBox
	Friend WithEvents labUnits As System.Windows.Forms.Label
	Friend WithEvents txtDistance As System.Windows.Forms.TextBox
	Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
	Friend WithEvents chkInterpolate2 As System.Windows.Forms.CheckBox
	Friend WithEvents chkInterpolate1 As System.Windows.Forms.CheckBox
	Friend WithEvents chkInterpolate0 As System.Windows.Forms.CheckBox
	Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
	Friend WithEvents op1 As System.Windows.Forms.RadioButton
	Friend WithEvents op0 As System.Windows.Forms.RadioButton
End Class
End Namespace
