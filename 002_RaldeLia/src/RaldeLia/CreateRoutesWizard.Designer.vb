Namespace RaldeLia
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CreateRoutesWizard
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CreateRoutesWizard))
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
        Me.cmbMTo = New System.Windows.Forms.ComboBox
        Me.cmbMFrom = New System.Windows.Forms.ComboBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.cmbM = New System.Windows.Forms.ComboBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.op2 = New System.Windows.Forms.RadioButton
        Me.op1 = New System.Windows.Forms.RadioButton
        Me.op0 = New System.Windows.Forms.RadioButton
        Me.Label3 = New System.Windows.Forms.Label
        Me.WizardPage3 = New NorlaTro.WizardPage
        Me.chkSelected = New System.Windows.Forms.CheckBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.opStart3 = New System.Windows.Forms.RadioButton
        Me.opStart2 = New System.Windows.Forms.RadioButton
        Me.opStart1 = New System.Windows.Forms.RadioButton
        Me.opStart0 = New System.Windows.Forms.RadioButton
        Me.Label5 = New System.Windows.Forms.Label
        Me.Wizard1.SuspendLayout()
        Me.WizardPage1.SuspendLayout()
        Me.fraSRef.SuspendLayout()
        Me.WizardPage2.SuspendLayout()
        Me.WizardPage3.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Wizard1
        '
        Me.Wizard1.Controls.Add(Me.WizardPage1)
        Me.Wizard1.Controls.Add(Me.WizardPage2)
        Me.Wizard1.Controls.Add(Me.WizardPage3)
        Me.Wizard1.HelpTitle = "Creación de rutas"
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
        Me.WizardPage1.HelpText = "It includes on this dialog: text fields, check box, option buttons, listboxes,com" & _
            "boboxs, and the use of a stardard windows dialog."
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
        Me.fraSRef.Text = "Sistema de Referencia espacial:"
        Me.fraSRef.Visible = False
        '
        'cmdSRef
        '
        Me.cmdSRef.Location = New System.Drawing.Point(6, 32)
        Me.cmdSRef.Name = "cmdSRef"
        Me.cmdSRef.Size = New System.Drawing.Size(249, 23)
        Me.cmdSRef.TabIndex = 1
        Me.cmdSRef.Text = "Establecer"
        Me.cmdSRef.UseVisualStyleBackColor = True
        '
        'labSRef
        '
        Me.labSRef.AutoSize = True
        Me.labSRef.Location = New System.Drawing.Point(6, 16)
        Me.labSRef.Name = "labSRef"
        Me.labSRef.Size = New System.Drawing.Size(41, 13)
        Me.labSRef.TabIndex = 0
        Me.labSRef.Text = "Label4"
        '
        'cmbIdField
        '
        Me.cmbIdField.BackColor = System.Drawing.SystemColors.Window
        Me.cmbIdField.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbIdField.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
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
        Me.labS2.Text = "Campo Origen-Destino:"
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
        Me.labS1.Text = "Seleccione el fichero resultado:"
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
        Me.labS0.Text = "Seleccione la capa origen"
        '
        'WizardPage2
        '
        Me.WizardPage2.BackEnabled = True
        Me.WizardPage2.Controls.Add(Me.cmbMTo)
        Me.WizardPage2.Controls.Add(Me.cmbMFrom)
        Me.WizardPage2.Controls.Add(Me.Label4)
        Me.WizardPage2.Controls.Add(Me.Label2)
        Me.WizardPage2.Controls.Add(Me.cmbM)
        Me.WizardPage2.Controls.Add(Me.Label1)
        Me.WizardPage2.Controls.Add(Me.op2)
        Me.WizardPage2.Controls.Add(Me.op1)
        Me.WizardPage2.Controls.Add(Me.op0)
        Me.WizardPage2.Controls.Add(Me.Label3)
        Me.WizardPage2.FinishEnabled = True
        Me.WizardPage2.HelpText = "It includes on this dialog: text fields, check box, option buttons, listboxes,com" & _
            "boboxs, and the use of a stardard windows dialog."
        Me.WizardPage2.Location = New System.Drawing.Point(0, 50)
        Me.WizardPage2.Name = "WizardPage2"
        Me.WizardPage2.NextEnabled = False
        Me.WizardPage2.Size = New System.Drawing.Size(285, 200)
        Me.WizardPage2.TabIndex = 23
        Me.WizardPage2.TabStop = False
        '
        'cmbMTo
        '
        Me.cmbMTo.BackColor = System.Drawing.SystemColors.Window
        Me.cmbMTo.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbMTo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbMTo.Enabled = False
        Me.cmbMTo.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbMTo.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbMTo.Location = New System.Drawing.Point(162, 172)
        Me.cmbMTo.Name = "cmbMTo"
        Me.cmbMTo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbMTo.Size = New System.Drawing.Size(98, 22)
        Me.cmbMTo.TabIndex = 31
        '
        'cmbMFrom
        '
        Me.cmbMFrom.BackColor = System.Drawing.SystemColors.Window
        Me.cmbMFrom.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbMFrom.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbMFrom.Enabled = False
        Me.cmbMFrom.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbMFrom.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbMFrom.Location = New System.Drawing.Point(18, 172)
        Me.cmbMFrom.Name = "cmbMFrom"
        Me.cmbMFrom.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbMFrom.Size = New System.Drawing.Size(98, 22)
        Me.cmbMFrom.TabIndex = 30
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label4.Location = New System.Drawing.Point(159, 154)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(102, 17)
        Me.Label4.TabIndex = 29
        Me.Label4.Text = "Origen-Destino"
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(15, 154)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(101, 17)
        Me.Label2.TabIndex = 28
        Me.Label2.Text = "Desde - Hasta"
        '
        'cmbM
        '
        Me.cmbM.BackColor = System.Drawing.SystemColors.Window
        Me.cmbM.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbM.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbM.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbM.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbM.Location = New System.Drawing.Point(107, 96)
        Me.cmbM.Name = "cmbM"
        Me.cmbM.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbM.Size = New System.Drawing.Size(98, 22)
        Me.cmbM.TabIndex = 27
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(15, 101)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(86, 17)
        Me.Label1.TabIndex = 26
        Me.Label1.Text = "Medida"
        '
        'op2
        '
        Me.op2.AutoSize = True
        Me.op2.Location = New System.Drawing.Point(9, 134)
        Me.op2.Name = "op2"
        Me.op2.Size = New System.Drawing.Size(224, 17)
        Me.op2.TabIndex = 25
        Me.op2.TabStop = True
        Me.op2.Text = "Por medidas en las entidades-efectos"
        Me.op2.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.op2.UseVisualStyleBackColor = True
        '
        'op1
        '
        Me.op1.AutoSize = True
        Me.op1.Checked = True
        Me.op1.Location = New System.Drawing.Point(9, 75)
        Me.op1.Name = "op1"
        Me.op1.Size = New System.Drawing.Size(217, 17)
        Me.op1.TabIndex = 24
        Me.op1.TabStop = True
        Me.op1.Text = "Por un campo con valores únicos M"
        Me.op1.UseVisualStyleBackColor = True
        '
        'op0
        '
        Me.op0.Location = New System.Drawing.Point(9, 36)
        Me.op0.Name = "op0"
        Me.op0.Size = New System.Drawing.Size(252, 33)
        Me.op0.TabIndex = 23
        Me.op0.Text = "Por dos campos numéricos1 y numéricos2"
        Me.op0.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Location = New System.Drawing.Point(6, 16)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(264, 17)
        Me.Label3.TabIndex = 22
        Me.Label3.Text = "Seleccione cómo se asignarán las medidas:"
        '
        'WizardPage3
        '
        Me.WizardPage3.BackEnabled = True
        Me.WizardPage3.Controls.Add(Me.chkSelected)
        Me.WizardPage3.Controls.Add(Me.GroupBox1)
        Me.WizardPage3.FinishEnabled = False
        Me.WizardPage3.HelpText = "No disponible aún"
        Me.WizardPage3.Location = New System.Drawing.Point(0, 50)
        Me.WizardPage3.Name = "WizardPage3"
        Me.WizardPage3.NextEnabled = False
        Me.WizardPage3.Size = New System.Drawing.Size(285, 200)
        Me.WizardPage3.TabIndex = 24
        Me.WizardPage3.TabStop = False
        '
        'chkSelected
        '
        Me.chkSelected.Location = New System.Drawing.Point(15, 150)
        Me.chkSelected.Name = "chkSelected"
        Me.chkSelected.Size = New System.Drawing.Size(264, 34)
        Me.chkSelected.TabIndex = 1
        Me.chkSelected.Text = "Usar solo entidades seleccionadas"
        Me.chkSelected.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.opStart3)
        Me.GroupBox1.Controls.Add(Me.opStart2)
        Me.GroupBox1.Controls.Add(Me.opStart1)
        Me.GroupBox1.Controls.Add(Me.opStart0)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Location = New System.Drawing.Point(6, 19)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(273, 115)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Source"
        '
        'opStart3
        '
        Me.opStart3.AutoSize = True
        Me.opStart3.Location = New System.Drawing.Point(144, 86)
        Me.opStart3.Name = "opStart3"
        Me.opStart3.Size = New System.Drawing.Size(82, 17)
        Me.opStart3.TabIndex = 31
        Me.opStart3.TabStop = True
        Me.opStart3.Text = "Last point"
        Me.opStart3.UseVisualStyleBackColor = True
        '
        'opStart2
        '
        Me.opStart2.AutoSize = True
        Me.opStart2.Location = New System.Drawing.Point(9, 86)
        Me.opStart2.Name = "opStart2"
        Me.opStart2.Size = New System.Drawing.Size(75, 17)
        Me.opStart2.TabIndex = 30
        Me.opStart2.TabStop = True
        Me.opStart2.Text = "First point"
        Me.opStart2.UseVisualStyleBackColor = True
        '
        'opStart1
        '
        Me.opStart1.AutoSize = True
        Me.opStart1.Location = New System.Drawing.Point(144, 50)
        Me.opStart1.Name = "opStart1"
        Me.opStart1.Size = New System.Drawing.Size(82, 17)
        Me.opStart1.TabIndex = 29
        Me.opStart1.TabStop = True
        Me.opStart1.Text = "End direct."
        Me.opStart1.UseVisualStyleBackColor = True
        '
        'opStart0
        '
        Me.opStart0.AutoSize = True
        Me.opStart0.Checked = True
        Me.opStart0.Location = New System.Drawing.Point(9, 50)
        Me.opStart0.Name = "opStart0"
        Me.opStart0.Size = New System.Drawing.Size(75, 17)
        Me.opStart0.TabIndex = 28
        Me.opStart0.TabStop = True
        Me.opStart0.Text = "Init direct"
        Me.opStart0.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.SystemColors.Control
        Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label5.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label5.Location = New System.Drawing.Point(6, 16)
        Me.Label5.Name = "Label5"
        Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label5.Size = New System.Drawing.Size(261, 31)
        Me.Label5.TabIndex = 27
        Me.Label5.Text = "Inicio del cálculo:"
        '
        'CreateRoutesWizard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(484, 308)
        Me.Controls.Add(Me.Wizard1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.Name = "CreateRoutesWizard"
        Me.Text = "Crea rutas"
        Me.Wizard1.ResumeLayout(False)
        Me.WizardPage1.ResumeLayout(False)
        Me.WizardPage1.PerformLayout()
        Me.fraSRef.ResumeLayout(False)
        Me.fraSRef.PerformLayout()
        Me.WizardPage2.ResumeLayout(False)
        Me.WizardPage2.PerformLayout()
        Me.WizardPage3.ResumeLayout(False)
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
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents cmbIdField As System.Windows.Forms.ComboBox
    Public WithEvents labS2 As System.Windows.Forms.Label
    Friend WithEvents WizardPage3 As NorlaTro.WizardPage
    Friend WithEvents fraSRef As System.Windows.Forms.GroupBox
    Friend WithEvents cmdSRef As System.Windows.Forms.Button
    Friend WithEvents labSRef As System.Windows.Forms.Label
    Friend WithEvents op2 As System.Windows.Forms.RadioButton
    Friend WithEvents op1 As System.Windows.Forms.RadioButton
    Friend WithEvents op0 As System.Windows.Forms.RadioButton
    Public WithEvents cmbMTo As System.Windows.Forms.ComboBox
    Public WithEvents cmbMFrom As System.Windows.Forms.ComboBox
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents cmbM As System.Windows.Forms.ComboBox
    Public WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents chkSelected As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents opStart3 As System.Windows.Forms.RadioButton
    Friend WithEvents opStart2 As System.Windows.Forms.RadioButton
    Friend WithEvents opStart1 As System.Windows.Forms.RadioButton
    Friend WithEvents opStart0 As System.Windows.Forms.RadioButton
    Public WithEvents Label5 As System.Windows.Forms.Label
End Class
End Namespace
