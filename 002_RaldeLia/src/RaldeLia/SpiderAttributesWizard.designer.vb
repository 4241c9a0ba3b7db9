Namespace RaldeLia
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SpiderAttributesWizard
    Inherits System.Windows.Forms.Form

#Region "Código generado por el Diseñador de Windows Forms "
    Friend WithEvents Wizard1 As NorlaTro.Wizard
    Friend WithEvents WizardPage1 As NorlaTro.WizardPage
    Friend WithEvents WizardPage2 As NorlaTro.WizardPage
    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing Then
                If Not components Is Nothing Then
                    components.Dispose()
                End If
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer
    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SpiderAttributesWizard))
        Me.Wizard1 = New NorlaTro.Wizard
        Me.WizardPage1 = New NorlaTro.WizardPage
        Me.cmbDestLink = New System.Windows.Forms.ComboBox
        Me.labF2 = New System.Windows.Forms.Label
        Me.cmbCentersLink = New System.Windows.Forms.ComboBox
        Me.labF1 = New System.Windows.Forms.Label
        Me.cmbLay1 = New System.Windows.Forms.ComboBox
        Me.labS1 = New System.Windows.Forms.Label
        Me.cmdResultShape = New System.Windows.Forms.Button
        Me.txtResult = New System.Windows.Forms.TextBox
        Me.cmbLay = New System.Windows.Forms.ComboBox
        Me.labS2 = New System.Windows.Forms.Label
        Me.labS0 = New System.Windows.Forms.Label
        Me.WizardPage2 = New NorlaTro.WizardPage
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.labS3 = New System.Windows.Forms.Label
        Me.lblUnits = New System.Windows.Forms.Label
        Me.txtTolerance = New System.Windows.Forms.TextBox
        Me.chkClosest = New System.Windows.Forms.CheckBox
        Me.fraConnectOptions = New System.Windows.Forms.GroupBox
        Me.opMiddle = New System.Windows.Forms.RadioButton
        Me.opDestClosest = New System.Windows.Forms.RadioButton
        Me.Wizard1.SuspendLayout()
        Me.WizardPage1.SuspendLayout()
        Me.WizardPage2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.fraConnectOptions.SuspendLayout()
        Me.SuspendLayout()
        '
        'Wizard1
        '
        Me.Wizard1.Controls.Add(Me.WizardPage1)
        Me.Wizard1.Controls.Add(Me.WizardPage2)
        Me.Wizard1.HelpTitle = "Select Tables/Feature Layers"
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
        Me.WizardPage1.Controls.Add(Me.cmbDestLink)
        Me.WizardPage1.Controls.Add(Me.labF2)
        Me.WizardPage1.Controls.Add(Me.cmbCentersLink)
        Me.WizardPage1.Controls.Add(Me.labF1)
        Me.WizardPage1.Controls.Add(Me.cmbLay1)
        Me.WizardPage1.Controls.Add(Me.labS1)
        Me.WizardPage1.Controls.Add(Me.cmdResultShape)
        Me.WizardPage1.Controls.Add(Me.txtResult)
        Me.WizardPage1.Controls.Add(Me.cmbLay)
        Me.WizardPage1.Controls.Add(Me.labS2)
        Me.WizardPage1.Controls.Add(Me.labS0)
        Me.WizardPage1.FinishEnabled = False
        Me.WizardPage1.HelpText = "Enter values as requested"
        Me.WizardPage1.Location = New System.Drawing.Point(0, 50)
        Me.WizardPage1.Name = "WizardPage1"
        Me.WizardPage1.NextEnabled = False
        Me.WizardPage1.Size = New System.Drawing.Size(285, 200)
        Me.WizardPage1.TabIndex = 21
        Me.WizardPage1.TabStop = False
        '
        'cmbDestLink
        '
        Me.cmbDestLink.BackColor = System.Drawing.SystemColors.Window
        Me.cmbDestLink.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbDestLink.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbDestLink.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbDestLink.Location = New System.Drawing.Point(169, 110)
        Me.cmbDestLink.Name = "cmbDestLink"
        Me.cmbDestLink.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbDestLink.Size = New System.Drawing.Size(110, 22)
        Me.cmbDestLink.TabIndex = 26
        Me.cmbDestLink.Visible = False
        '
        'labF2
        '
        Me.labF2.BackColor = System.Drawing.SystemColors.Control
        Me.labF2.Cursor = System.Windows.Forms.Cursors.Default
        Me.labF2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labF2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labF2.Location = New System.Drawing.Point(167, 71)
        Me.labF2.Name = "labF2"
        Me.labF2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labF2.Size = New System.Drawing.Size(112, 33)
        Me.labF2.TabIndex = 25
        Me.labF2.Text = "Final Layer's Connection Field:"
        Me.labF2.Visible = False
        '
        'cmbCentersLink
        '
        Me.cmbCentersLink.BackColor = System.Drawing.SystemColors.Window
        Me.cmbCentersLink.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbCentersLink.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbCentersLink.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbCentersLink.Location = New System.Drawing.Point(169, 34)
        Me.cmbCentersLink.Name = "cmbCentersLink"
        Me.cmbCentersLink.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbCentersLink.Size = New System.Drawing.Size(110, 22)
        Me.cmbCentersLink.TabIndex = 24
        Me.cmbCentersLink.Visible = False
        '
        'labF1
        '
        Me.labF1.BackColor = System.Drawing.SystemColors.Control
        Me.labF1.Cursor = System.Windows.Forms.Cursors.Default
        Me.labF1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labF1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labF1.Location = New System.Drawing.Point(167, 16)
        Me.labF1.Name = "labF1"
        Me.labF1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labF1.Size = New System.Drawing.Size(102, 15)
        Me.labF1.TabIndex = 23
        Me.labF1.Text = "Centers  Field:"
        Me.labF1.Visible = False
        '
        'cmbLay1
        '
        Me.cmbLay1.BackColor = System.Drawing.SystemColors.Window
        Me.cmbLay1.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbLay1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbLay1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbLay1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbLay1.Location = New System.Drawing.Point(8, 110)
        Me.cmbLay1.Name = "cmbLay1"
        Me.cmbLay1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbLay1.Size = New System.Drawing.Size(143, 22)
        Me.cmbLay1.TabIndex = 22
        Me.cmbLay1.Visible = False
        '
        'labS1
        '
        Me.labS1.BackColor = System.Drawing.SystemColors.Control
        Me.labS1.Cursor = System.Windows.Forms.Cursors.Default
        Me.labS1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS1.Location = New System.Drawing.Point(8, 71)
        Me.labS1.Name = "labS1"
        Me.labS1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS1.Size = New System.Drawing.Size(143, 33)
        Me.labS1.TabIndex = 21
        Me.labS1.Text = "Select attractor layer:"
        Me.labS1.Visible = False
        '
        'cmdResultShape
        '
        Me.cmdResultShape.BackColor = System.Drawing.SystemColors.Control
        Me.cmdResultShape.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdResultShape.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdResultShape.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdResultShape.Image = CType(resources.GetObject("cmdResultShape.Image"), System.Drawing.Image)
        Me.cmdResultShape.Location = New System.Drawing.Point(244, 164)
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
        Me.txtResult.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtResult.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtResult.Location = New System.Drawing.Point(8, 165)
        Me.txtResult.MaxLength = 0
        Me.txtResult.Name = "txtResult"
        Me.txtResult.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtResult.Size = New System.Drawing.Size(230, 20)
        Me.txtResult.TabIndex = 18
        Me.txtResult.Visible = False
        '
        'cmbLay
        '
        Me.cmbLay.BackColor = System.Drawing.SystemColors.Window
        Me.cmbLay.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbLay.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbLay.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbLay.Location = New System.Drawing.Point(8, 34)
        Me.cmbLay.Name = "cmbLay"
        Me.cmbLay.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbLay.Size = New System.Drawing.Size(143, 22)
        Me.cmbLay.TabIndex = 17
        '
        'labS2
        '
        Me.labS2.BackColor = System.Drawing.SystemColors.Control
        Me.labS2.Cursor = System.Windows.Forms.Cursors.Default
        Me.labS2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS2.Location = New System.Drawing.Point(8, 145)
        Me.labS2.Name = "labS2"
        Me.labS2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS2.Size = New System.Drawing.Size(261, 17)
        Me.labS2.TabIndex = 16
        Me.labS2.Text = "Select area layer to recieve statistical attributes:"
        Me.labS2.Visible = False
        '
        'labS0
        '
        Me.labS0.BackColor = System.Drawing.SystemColors.Control
        Me.labS0.Cursor = System.Windows.Forms.Cursors.Default
        Me.labS0.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS0.Location = New System.Drawing.Point(8, 16)
        Me.labS0.Name = "labS0"
        Me.labS0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS0.Size = New System.Drawing.Size(143, 15)
        Me.labS0.TabIndex = 15
        Me.labS0.Text = "Select polygon layer:"
        '
        'WizardPage2
        '
        Me.WizardPage2.BackEnabled = True
        Me.WizardPage2.Controls.Add(Me.GroupBox1)
        Me.WizardPage2.Controls.Add(Me.chkClosest)
        Me.WizardPage2.Controls.Add(Me.fraConnectOptions)
        Me.WizardPage2.FinishEnabled = False
        Me.WizardPage2.HelpText = "Enter values as requested"
        Me.WizardPage2.Location = New System.Drawing.Point(0, 50)
        Me.WizardPage2.Name = "WizardPage2"
        Me.WizardPage2.NextEnabled = False
        Me.WizardPage2.Size = New System.Drawing.Size(285, 200)
        Me.WizardPage2.TabIndex = 22
        Me.WizardPage2.TabStop = False
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.labS3)
        Me.GroupBox1.Controls.Add(Me.lblUnits)
        Me.GroupBox1.Controls.Add(Me.txtTolerance)
        Me.GroupBox1.Location = New System.Drawing.Point(18, 45)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(252, 80)
        Me.GroupBox1.TabIndex = 39
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Tolerance"
        '
        'labS3
        '
        Me.labS3.BackColor = System.Drawing.SystemColors.Control
        Me.labS3.Cursor = System.Windows.Forms.Cursors.Default
        Me.labS3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS3.Location = New System.Drawing.Point(21, 46)
        Me.labS3.Name = "labS3"
        Me.labS3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS3.Size = New System.Drawing.Size(225, 30)
        Me.labS3.TabIndex = 37
        Me.labS3.Text = "Enter distance to consider connections Centre - More than one centre - Centre (no" & _
            "t connected) "
        '
        'lblUnits
        '
        Me.lblUnits.AutoSize = True
        Me.lblUnits.Location = New System.Drawing.Point(128, 22)
        Me.lblUnits.Name = "lblUnits"
        Me.lblUnits.Size = New System.Drawing.Size(33, 13)
        Me.lblUnits.TabIndex = 36
        Me.lblUnits.Text = "Units:"
        '
        'txtTolerance
        '
        Me.txtTolerance.BackColor = System.Drawing.SystemColors.Window
        Me.txtTolerance.Location = New System.Drawing.Point(24, 19)
        Me.txtTolerance.Name = "txtTolerance"
        Me.txtTolerance.Size = New System.Drawing.Size(98, 20)
        Me.txtTolerance.TabIndex = 35
        '
        'chkClosest
        '
        Me.chkClosest.Location = New System.Drawing.Point(6, 13)
        Me.chkClosest.Name = "chkClosest"
        Me.chkClosest.Size = New System.Drawing.Size(273, 31)
        Me.chkClosest.TabIndex = 38
        Me.chkClosest.Text = "Connect to closest centre only  (leave at default value for extension to define f" & _
            "inal layer)"
        Me.chkClosest.UseVisualStyleBackColor = True
        '
        'fraConnectOptions
        '
        Me.fraConnectOptions.Controls.Add(Me.opMiddle)
        Me.fraConnectOptions.Controls.Add(Me.opDestClosest)
        Me.fraConnectOptions.Location = New System.Drawing.Point(18, 128)
        Me.fraConnectOptions.Name = "fraConnectOptions"
        Me.fraConnectOptions.Size = New System.Drawing.Size(252, 67)
        Me.fraConnectOptions.TabIndex = 36
        Me.fraConnectOptions.TabStop = False
        Me.fraConnectOptions.Text = "Attractor tie location"
        '
        'opMiddle
        '
        Me.opMiddle.AutoSize = True
        Me.opMiddle.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.opMiddle.Location = New System.Drawing.Point(16, 44)
        Me.opMiddle.Name = "opMiddle"
        Me.opMiddle.Size = New System.Drawing.Size(205, 17)
        Me.opMiddle.TabIndex = 1
        Me.opMiddle.TabStop = True
        Me.opMiddle.Text = "Middle point (for line or polygon target)"
        Me.opMiddle.UseVisualStyleBackColor = True
        '
        'opDestClosest
        '
        Me.opDestClosest.AutoSize = True
        Me.opDestClosest.Checked = True
        Me.opDestClosest.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.opDestClosest.Location = New System.Drawing.Point(16, 20)
        Me.opDestClosest.Name = "opDestClosest"
        Me.opDestClosest.Size = New System.Drawing.Size(210, 17)
        Me.opDestClosest.TabIndex = 0
        Me.opDestClosest.TabStop = True
        Me.opDestClosest.Text = "Nearest part (for line or polygon target)"
        Me.opDestClosest.UseVisualStyleBackColor = True
        '
        'SpiderAttributesWizard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(484, 308)
        Me.Controls.Add(Me.Wizard1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.Name = "SpiderAttributesWizard"
        Me.Text = "Assign attributes from one layer to another by spider method"
        Me.Wizard1.ResumeLayout(False)
        Me.WizardPage1.ResumeLayout(False)
        Me.WizardPage1.PerformLayout()
        Me.WizardPage2.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.fraConnectOptions.ResumeLayout(False)
        Me.fraConnectOptions.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents cmdResultShape As System.Windows.Forms.Button
    Public WithEvents txtResult As System.Windows.Forms.TextBox
    Public WithEvents cmbLay As System.Windows.Forms.ComboBox
    Public WithEvents labS2 As System.Windows.Forms.Label
    Public WithEvents labS0 As System.Windows.Forms.Label
    Public WithEvents labS1 As System.Windows.Forms.Label
    Public WithEvents cmbLay1 As System.Windows.Forms.ComboBox
    Friend WithEvents fraConnectOptions As System.Windows.Forms.GroupBox
    Friend WithEvents opMiddle As System.Windows.Forms.RadioButton
    Friend WithEvents opDestClosest As System.Windows.Forms.RadioButton
    Public WithEvents cmbCentersLink As System.Windows.Forms.ComboBox
    Public WithEvents labF1 As System.Windows.Forms.Label
    Public WithEvents cmbDestLink As System.Windows.Forms.ComboBox
    Public WithEvents labF2 As System.Windows.Forms.Label
    Friend WithEvents chkClosest As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents lblUnits As System.Windows.Forms.Label
    Friend WithEvents txtTolerance As System.Windows.Forms.TextBox
    Public WithEvents labS3 As System.Windows.Forms.Label
#End Region 
End Class
End Namespace
