Namespace RaldeLia
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Points2PiesWizard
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Points2PiesWizard))
        Me.Wizard1 = New NorlaTro.Wizard
        Me.WizardPage1 = New NorlaTro.WizardPage
        Me.cmbAng = New System.Windows.Forms.ComboBox
        Me.labS4 = New System.Windows.Forms.Label
        Me.cmbDist = New System.Windows.Forms.ComboBox
        Me.cmbDir = New System.Windows.Forms.ComboBox
        Me.labS3 = New System.Windows.Forms.Label
        Me.labS2 = New System.Windows.Forms.Label
        Me.txtResult = New System.Windows.Forms.TextBox
        Me.cmbLay = New System.Windows.Forms.ComboBox
        Me.labS1 = New System.Windows.Forms.Label
        Me.labS0 = New System.Windows.Forms.Label
        Me.cmdResultShape = New System.Windows.Forms.Button
        Me.WizardPage2 = New NorlaTro.WizardPage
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
        Me.fraDirUnits.SuspendLayout()
        Me.SuspendLayout()
        '
        'Wizard1
        '
        Me.Wizard1.Controls.Add(Me.WizardPage1)
        Me.Wizard1.Controls.Add(Me.WizardPage2)
        Me.Wizard1.HelpTitle = "Point Circular Pies Wizard"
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
        Me.WizardPage1.Controls.Add(Me.cmbAng)
        Me.WizardPage1.Controls.Add(Me.labS4)
        Me.WizardPage1.Controls.Add(Me.cmbDist)
        Me.WizardPage1.Controls.Add(Me.cmbDir)
        Me.WizardPage1.Controls.Add(Me.labS3)
        Me.WizardPage1.Controls.Add(Me.labS2)
        Me.WizardPage1.Controls.Add(Me.txtResult)
        Me.WizardPage1.Controls.Add(Me.cmbLay)
        Me.WizardPage1.Controls.Add(Me.labS1)
        Me.WizardPage1.Controls.Add(Me.labS0)
        Me.WizardPage1.Controls.Add(Me.cmdResultShape)
        Me.WizardPage1.FinishEnabled = False
        Me.WizardPage1.HelpText = "If both X and Y coordinates are in two different field of type Double or Single p" & _
            "lease uncheck the 'Use X Y coordinates' option and choose corresponding fields u" & _
            "sing the controls below."
        Me.WizardPage1.Location = New System.Drawing.Point(0, 50)
        Me.WizardPage1.Name = "WizardPage1"
        Me.WizardPage1.NextEnabled = False
        Me.WizardPage1.Size = New System.Drawing.Size(285, 200)
        Me.WizardPage1.TabIndex = 21
        Me.WizardPage1.TabStop = False
        '
        'cmbAng
        '
        Me.cmbAng.BackColor = System.Drawing.SystemColors.Window
        Me.cmbAng.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbAng.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbAng.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbAng.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbAng.Location = New System.Drawing.Point(126, 170)
        Me.cmbAng.Name = "cmbAng"
        Me.cmbAng.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbAng.Size = New System.Drawing.Size(143, 22)
        Me.cmbAng.TabIndex = 25
        Me.cmbAng.Visible = False
        '
        'labS4
        '
        Me.labS4.BackColor = System.Drawing.SystemColors.Control
        Me.labS4.Cursor = System.Windows.Forms.Cursors.Default
        Me.labS4.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS4.Location = New System.Drawing.Point(15, 174)
        Me.labS4.Name = "labS4"
        Me.labS4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS4.Size = New System.Drawing.Size(109, 17)
        Me.labS4.TabIndex = 24
        Me.labS4.Text = "Angular Unit Field : "
        Me.labS4.Visible = False
        '
        'cmbDist
        '
        Me.cmbDist.BackColor = System.Drawing.SystemColors.Window
        Me.cmbDist.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbDist.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDist.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbDist.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbDist.Location = New System.Drawing.Point(126, 142)
        Me.cmbDist.Name = "cmbDist"
        Me.cmbDist.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbDist.Size = New System.Drawing.Size(143, 22)
        Me.cmbDist.TabIndex = 23
        Me.cmbDist.Visible = False
        '
        'cmbDir
        '
        Me.cmbDir.BackColor = System.Drawing.SystemColors.Window
        Me.cmbDir.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbDir.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDir.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbDir.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbDir.Location = New System.Drawing.Point(126, 112)
        Me.cmbDir.Name = "cmbDir"
        Me.cmbDir.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbDir.Size = New System.Drawing.Size(143, 22)
        Me.cmbDir.TabIndex = 22
        Me.cmbDir.Visible = False
        '
        'labS3
        '
        Me.labS3.BackColor = System.Drawing.SystemColors.Control
        Me.labS3.Cursor = System.Windows.Forms.Cursors.Default
        Me.labS3.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS3.Location = New System.Drawing.Point(15, 145)
        Me.labS3.Name = "labS3"
        Me.labS3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS3.Size = New System.Drawing.Size(87, 17)
        Me.labS3.TabIndex = 21
        Me.labS3.Text = "Distance Field : "
        Me.labS3.Visible = False
        '
        'labS2
        '
        Me.labS2.BackColor = System.Drawing.SystemColors.Control
        Me.labS2.Cursor = System.Windows.Forms.Cursors.Default
        Me.labS2.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS2.Location = New System.Drawing.Point(15, 115)
        Me.labS2.Name = "labS2"
        Me.labS2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS2.Size = New System.Drawing.Size(87, 17)
        Me.labS2.TabIndex = 20
        Me.labS2.Text = "Direction Field : "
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
        Me.txtResult.Location = New System.Drawing.Point(18, 76)
        Me.txtResult.MaxLength = 0
        Me.txtResult.Name = "txtResult"
        Me.txtResult.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtResult.Size = New System.Drawing.Size(217, 20)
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
        Me.cmbLay.Location = New System.Drawing.Point(18, 27)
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
        Me.labS1.Location = New System.Drawing.Point(15, 58)
        Me.labS1.Name = "labS1"
        Me.labS1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS1.Size = New System.Drawing.Size(254, 17)
        Me.labS1.TabIndex = 16
        Me.labS1.Text = "Layer Name Field : Select layer's name field."
        Me.labS1.Visible = False
        '
        'labS0
        '
        Me.labS0.BackColor = System.Drawing.SystemColors.Control
        Me.labS0.Cursor = System.Windows.Forms.Cursors.Default
        Me.labS0.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS0.Location = New System.Drawing.Point(15, 11)
        Me.labS0.Name = "labS0"
        Me.labS0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS0.Size = New System.Drawing.Size(177, 17)
        Me.labS0.TabIndex = 15
        Me.labS0.Text = "Select input Point layer name :"
        '
        'cmdResultShape
        '
        Me.cmdResultShape.BackColor = System.Drawing.SystemColors.Control
        Me.cmdResultShape.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdResultShape.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdResultShape.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdResultShape.Image = CType(resources.GetObject("cmdResultShape.Image"), System.Drawing.Image)
        Me.cmdResultShape.Location = New System.Drawing.Point(244, 76)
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
        Me.WizardPage2.Controls.Add(Me.labDirType)
        Me.WizardPage2.Controls.Add(Me.opType3)
        Me.WizardPage2.Controls.Add(Me.opType2)
        Me.WizardPage2.Controls.Add(Me.opType1)
        Me.WizardPage2.Controls.Add(Me.opType0)
        Me.WizardPage2.Controls.Add(Me.fraDirUnits)
        Me.WizardPage2.Controls.Add(Me.Label2)
        Me.WizardPage2.FinishEnabled = True
        Me.WizardPage2.HelpText = "Select parameters used for defining pies orientation and size :"
        Me.WizardPage2.Location = New System.Drawing.Point(0, 50)
        Me.WizardPage2.Name = "WizardPage2"
        Me.WizardPage2.NextEnabled = False
        Me.WizardPage2.Size = New System.Drawing.Size(285, 200)
        Me.WizardPage2.TabIndex = 22
        Me.WizardPage2.TabStop = False
        '
        'labDirType
        '
        Me.labDirType.BackColor = System.Drawing.SystemColors.Control
        Me.labDirType.Cursor = System.Windows.Forms.Cursors.Default
        Me.labDirType.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labDirType.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labDirType.Location = New System.Drawing.Point(167, 23)
        Me.labDirType.Name = "labDirType"
        Me.labDirType.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labDirType.Size = New System.Drawing.Size(112, 17)
        Me.labDirType.TabIndex = 44
        Me.labDirType.Text = "Valid"
        '
        'opType3
        '
        Me.opType3.Appearance = System.Windows.Forms.Appearance.Button
        Me.opType3.Image = CType(resources.GetObject("opType3.Image"), System.Drawing.Image)
        Me.opType3.Location = New System.Drawing.Point(213, 43)
        Me.opType3.Name = "opType3"
        Me.opType3.Size = New System.Drawing.Size(70, 70)
        Me.opType3.TabIndex = 43
        Me.opType3.Tag = "Invalid"
        Me.opType3.UseVisualStyleBackColor = True
        '
        'opType2
        '
        Me.opType2.Appearance = System.Windows.Forms.Appearance.Button
        Me.opType2.Image = CType(resources.GetObject("opType2.Image"), System.Drawing.Image)
        Me.opType2.Location = New System.Drawing.Point(143, 43)
        Me.opType2.Name = "opType2"
        Me.opType2.Size = New System.Drawing.Size(70, 70)
        Me.opType2.TabIndex = 42
        Me.opType2.Tag = "Interrupted"
        Me.opType2.UseVisualStyleBackColor = True
        '
        'opType1
        '
        Me.opType1.Appearance = System.Windows.Forms.Appearance.Button
        Me.opType1.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.opType1.Image = CType(resources.GetObject("opType1.Image"), System.Drawing.Image)
        Me.opType1.Location = New System.Drawing.Point(73, 43)
        Me.opType1.Name = "opType1"
        Me.opType1.Size = New System.Drawing.Size(70, 70)
        Me.opType1.TabIndex = 41
        Me.opType1.Tag = "Stretch"
        Me.opType1.UseVisualStyleBackColor = True
        '
        'opType0
        '
        Me.opType0.Appearance = System.Windows.Forms.Appearance.Button
        Me.opType0.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.opType0.Checked = True
        Me.opType0.Image = CType(resources.GetObject("opType0.Image"), System.Drawing.Image)
        Me.opType0.Location = New System.Drawing.Point(3, 43)
        Me.opType0.Name = "opType0"
        Me.opType0.Size = New System.Drawing.Size(70, 70)
        Me.opType0.TabIndex = 40
        Me.opType0.TabStop = True
        Me.opType0.Tag = "Valid"
        Me.opType0.UseVisualStyleBackColor = True
        '
        'fraDirUnits
        '
        Me.fraDirUnits.Controls.Add(Me.opUnit4)
        Me.fraDirUnits.Controls.Add(Me.opUnit3)
        Me.fraDirUnits.Controls.Add(Me.opUnit2)
        Me.fraDirUnits.Controls.Add(Me.opUnit1)
        Me.fraDirUnits.Controls.Add(Me.opUnit0)
        Me.fraDirUnits.Location = New System.Drawing.Point(7, 136)
        Me.fraDirUnits.Name = "fraDirUnits"
        Me.fraDirUnits.Size = New System.Drawing.Size(273, 48)
        Me.fraDirUnits.TabIndex = 39
        Me.fraDirUnits.TabStop = False
        Me.fraDirUnits.Text = "Direction field unit :"
        '
        'opUnit4
        '
        Me.opUnit4.Appearance = System.Windows.Forms.Appearance.Button
        Me.opUnit4.Location = New System.Drawing.Point(221, 19)
        Me.opUnit4.Name = "opUnit4"
        Me.opUnit4.Size = New System.Drawing.Size(46, 20)
        Me.opUnit4.TabIndex = 4
        Me.opUnit4.Text = "Grade"
        Me.opUnit4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.opUnit4.UseVisualStyleBackColor = True
        '
        'opUnit3
        '
        Me.opUnit3.Appearance = System.Windows.Forms.Appearance.Button
        Me.opUnit3.Location = New System.Drawing.Point(167, 19)
        Me.opUnit3.Name = "opUnit3"
        Me.opUnit3.Size = New System.Drawing.Size(46, 20)
        Me.opUnit3.TabIndex = 3
        Me.opUnit3.Text = "DM"
        Me.opUnit3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.opUnit3.UseVisualStyleBackColor = True
        '
        'opUnit2
        '
        Me.opUnit2.Appearance = System.Windows.Forms.Appearance.Button
        Me.opUnit2.Location = New System.Drawing.Point(113, 19)
        Me.opUnit2.Name = "opUnit2"
        Me.opUnit2.Size = New System.Drawing.Size(46, 20)
        Me.opUnit2.TabIndex = 2
        Me.opUnit2.Text = "DMS"
        Me.opUnit2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.opUnit2.UseVisualStyleBackColor = True
        '
        'opUnit1
        '
        Me.opUnit1.Appearance = System.Windows.Forms.Appearance.Button
        Me.opUnit1.Location = New System.Drawing.Point(59, 19)
        Me.opUnit1.Name = "opUnit1"
        Me.opUnit1.Size = New System.Drawing.Size(46, 20)
        Me.opUnit1.TabIndex = 1
        Me.opUnit1.Text = "Rad"
        Me.opUnit1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.opUnit1.UseVisualStyleBackColor = True
        '
        'opUnit0
        '
        Me.opUnit0.Appearance = System.Windows.Forms.Appearance.Button
        Me.opUnit0.Checked = True
        Me.opUnit0.Location = New System.Drawing.Point(5, 19)
        Me.opUnit0.Name = "opUnit0"
        Me.opUnit0.Size = New System.Drawing.Size(46, 20)
        Me.opUnit0.TabIndex = 0
        Me.opUnit0.TabStop = True
        Me.opUnit0.Text = "Deg"
        Me.opUnit0.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.opUnit0.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(6, 23)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(155, 17)
        Me.Label2.TabIndex = 18
        Me.Label2.Text = "Pies orientation parameters :"
        '
        'Points2PiesWizard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(484, 308)
        Me.Controls.Add(Me.Wizard1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.Name = "Points2PiesWizard"
        Me.Text = "Point Circular Pies Wizard"
        Me.Wizard1.ResumeLayout(False)
        Me.WizardPage1.ResumeLayout(False)
        Me.WizardPage1.PerformLayout()
        Me.WizardPage2.ResumeLayout(False)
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
    Public WithEvents cmbDist As System.Windows.Forms.ComboBox
    Public WithEvents cmbDir As System.Windows.Forms.ComboBox
    Public WithEvents labS3 As System.Windows.Forms.Label
    Public WithEvents cmbAng As System.Windows.Forms.ComboBox
    Public WithEvents labS4 As System.Windows.Forms.Label
End Class
End Namespace
