Namespace RaldeLia
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PointsToPolygonsZMWizard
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PointsToPolygonsZMWizard))
        Me.Wizard1 = New NorlaTro.Wizard
        Me.WizardPage1 = New NorlaTro.WizardPage
        Me.cmbM = New System.Windows.Forms.ComboBox
        Me.labM = New System.Windows.Forms.Label
        Me.chkM = New System.Windows.Forms.CheckBox
        Me.cmbZ = New System.Windows.Forms.ComboBox
        Me.labZ = New System.Windows.Forms.Label
        Me.chkZ = New System.Windows.Forms.CheckBox
        Me.cmdResultShape = New System.Windows.Forms.Button
        Me.txtResult = New System.Windows.Forms.TextBox
        Me.cmbLay = New System.Windows.Forms.ComboBox
        Me.labS1 = New System.Windows.Forms.Label
        Me.labS0 = New System.Windows.Forms.Label
        Me.WizardPage2 = New NorlaTro.WizardPage
        Me.cmbLink = New System.Windows.Forms.ComboBox
        Me.labLink = New System.Windows.Forms.Label
        Me.chkLink = New System.Windows.Forms.CheckBox
        Me.cmbOrder = New System.Windows.Forms.ComboBox
        Me.labOrder = New System.Windows.Forms.Label
        Me.chkOrder = New System.Windows.Forms.CheckBox
        Me.cmbID = New System.Windows.Forms.ComboBox
        Me.labS2 = New System.Windows.Forms.Label
        Me.Wizard1.SuspendLayout()
        Me.WizardPage1.SuspendLayout()
        Me.WizardPage2.SuspendLayout()
        Me.SuspendLayout()
        '
        'Wizard1
        '
        Me.Wizard1.Controls.Add(Me.WizardPage1)
        Me.Wizard1.Controls.Add(Me.WizardPage2)
        Me.Wizard1.HelpTitle = "Points To Polyline Wizard"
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
        Me.WizardPage1.Controls.Add(Me.cmbM)
        Me.WizardPage1.Controls.Add(Me.labM)
        Me.WizardPage1.Controls.Add(Me.chkM)
        Me.WizardPage1.Controls.Add(Me.cmbZ)
        Me.WizardPage1.Controls.Add(Me.labZ)
        Me.WizardPage1.Controls.Add(Me.chkZ)
        Me.WizardPage1.Controls.Add(Me.cmdResultShape)
        Me.WizardPage1.Controls.Add(Me.txtResult)
        Me.WizardPage1.Controls.Add(Me.cmbLay)
        Me.WizardPage1.Controls.Add(Me.labS1)
        Me.WizardPage1.Controls.Add(Me.labS0)
        Me.WizardPage1.FinishEnabled = False
        Me.WizardPage1.HelpText = glbHelpString(112101)
        Me.WizardPage1.Location = New System.Drawing.Point(0, 50)
        Me.WizardPage1.Name = "WizardPage1"
        Me.WizardPage1.NextEnabled = False
        Me.WizardPage1.Size = New System.Drawing.Size(285, 200)
        Me.WizardPage1.TabIndex = 21
        Me.WizardPage1.TabStop = False
        '
        'cmbM
        '
        Me.cmbM.BackColor = System.Drawing.SystemColors.Window
        Me.cmbM.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbM.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbM.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbM.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbM.Location = New System.Drawing.Point(135, 172)
        Me.cmbM.Name = "cmbM"
        Me.cmbM.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbM.Size = New System.Drawing.Size(134, 22)
        Me.cmbM.TabIndex = 36
        Me.cmbM.Visible = False
        '
        'labM
        '
        Me.labM.BackColor = System.Drawing.SystemColors.Control
        Me.labM.Cursor = System.Windows.Forms.Cursors.Default
        Me.labM.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labM.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labM.Location = New System.Drawing.Point(57, 176)
        Me.labM.Name = "labM"
        Me.labM.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labM.Size = New System.Drawing.Size(72, 15)
        Me.labM.TabIndex = 35
        Me.labM.Text = "Multiplied by"
        Me.labM.Visible = False
        '
        'chkM
        '
        Me.chkM.AutoSize = True
        Me.chkM.Location = New System.Drawing.Point(18, 175)
        Me.chkM.Name = "chkM"
        Me.chkM.Size = New System.Drawing.Size(35, 17)
        Me.chkM.TabIndex = 34
        Me.chkM.Text = "M"
        Me.chkM.UseVisualStyleBackColor = True
        Me.chkM.Visible = False
        '
        'cmbZ
        '
        Me.cmbZ.BackColor = System.Drawing.SystemColors.Window
        Me.cmbZ.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbZ.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbZ.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbZ.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbZ.Location = New System.Drawing.Point(135, 134)
        Me.cmbZ.Name = "cmbZ"
        Me.cmbZ.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbZ.Size = New System.Drawing.Size(134, 22)
        Me.cmbZ.TabIndex = 33
        Me.cmbZ.Visible = False
        '
        'labZ
        '
        Me.labZ.BackColor = System.Drawing.SystemColors.Control
        Me.labZ.Cursor = System.Windows.Forms.Cursors.Default
        Me.labZ.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labZ.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labZ.Location = New System.Drawing.Point(57, 138)
        Me.labZ.Name = "labZ"
        Me.labZ.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labZ.Size = New System.Drawing.Size(72, 15)
        Me.labZ.TabIndex = 32
        Me.labZ.Text = "Multiplied by"
        Me.labZ.Visible = False
        '
        'chkZ
        '
        Me.chkZ.AutoSize = True
        Me.chkZ.Location = New System.Drawing.Point(18, 137)
        Me.chkZ.Name = "chkZ"
        Me.chkZ.Size = New System.Drawing.Size(33, 17)
        Me.chkZ.TabIndex = 31
        Me.chkZ.Text = "Z"
        Me.chkZ.UseVisualStyleBackColor = True
        Me.chkZ.Visible = False
        '
        'cmdResultShape
        '
        Me.cmdResultShape.BackColor = System.Drawing.SystemColors.Control
        Me.cmdResultShape.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdResultShape.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdResultShape.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdResultShape.Image = CType(resources.GetObject("cmdResultShape.Image"), System.Drawing.Image)
        Me.cmdResultShape.Location = New System.Drawing.Point(244, 92)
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
        Me.txtResult.Location = New System.Drawing.Point(18, 92)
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
        Me.cmbLay.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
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
        Me.labS1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS1.Location = New System.Drawing.Point(15, 72)
        Me.labS1.Name = "labS1"
        Me.labS1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS1.Size = New System.Drawing.Size(254, 17)
        Me.labS1.TabIndex = 16
        Me.labS1.Text = "Result Shape:"
        Me.labS1.Visible = False
        '
        'labS0
        '
        Me.labS0.BackColor = System.Drawing.SystemColors.Control
        Me.labS0.Cursor = System.Windows.Forms.Cursors.Default
        Me.labS0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS0.Location = New System.Drawing.Point(15, 16)
        Me.labS0.Name = "labS0"
        Me.labS0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS0.Size = New System.Drawing.Size(177, 17)
        Me.labS0.TabIndex = 15
        Me.labS0.Text = "Select the input point pattern:"
        '
        'WizardPage2
        '
        Me.WizardPage2.BackEnabled = True
        Me.WizardPage2.Controls.Add(Me.cmbLink)
        Me.WizardPage2.Controls.Add(Me.labLink)
        Me.WizardPage2.Controls.Add(Me.chkLink)
        Me.WizardPage2.Controls.Add(Me.cmbOrder)
        Me.WizardPage2.Controls.Add(Me.labOrder)
        Me.WizardPage2.Controls.Add(Me.chkOrder)
        Me.WizardPage2.Controls.Add(Me.cmbID)
        Me.WizardPage2.Controls.Add(Me.labS2)
        Me.WizardPage2.FinishEnabled = True
        Me.WizardPage2.HelpText = glbHelpString(112281)
        Me.WizardPage2.Location = New System.Drawing.Point(0, 50)
        Me.WizardPage2.Name = "WizardPage2"
        Me.WizardPage2.NextEnabled = False
        Me.WizardPage2.Size = New System.Drawing.Size(285, 200)
        Me.WizardPage2.TabIndex = 22
        Me.WizardPage2.TabStop = False
        '
        'cmbLink
        '
        Me.cmbLink.BackColor = System.Drawing.SystemColors.Window
        Me.cmbLink.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbLink.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbLink.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbLink.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbLink.Location = New System.Drawing.Point(18, 163)
        Me.cmbLink.Name = "cmbLink"
        Me.cmbLink.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbLink.Size = New System.Drawing.Size(251, 22)
        Me.cmbLink.TabIndex = 33
        Me.cmbLink.Visible = False
        '
        'labLink
        '
        Me.labLink.BackColor = System.Drawing.SystemColors.Control
        Me.labLink.Cursor = System.Windows.Forms.Cursors.Default
        Me.labLink.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labLink.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labLink.Location = New System.Drawing.Point(125, 140)
        Me.labLink.Name = "labLink"
        Me.labLink.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labLink.Size = New System.Drawing.Size(143, 15)
        Me.labLink.TabIndex = 32
        Me.labLink.Text = "Linking field name"
        Me.labLink.Visible = False
        '
        'chkLink
        '
        Me.chkLink.AutoSize = True
        Me.chkLink.Location = New System.Drawing.Point(18, 140)
        Me.chkLink.Name = "chkLink"
        Me.chkLink.Size = New System.Drawing.Size(101, 17)
        Me.chkLink.TabIndex = 31
        Me.chkLink.Text = "Lnk Flid Name"
        Me.chkLink.UseVisualStyleBackColor = True
        '
        'cmbOrder
        '
        Me.cmbOrder.BackColor = System.Drawing.SystemColors.Window
        Me.cmbOrder.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbOrder.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbOrder.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbOrder.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbOrder.Location = New System.Drawing.Point(18, 98)
        Me.cmbOrder.Name = "cmbOrder"
        Me.cmbOrder.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbOrder.Size = New System.Drawing.Size(251, 22)
        Me.cmbOrder.TabIndex = 30
        Me.cmbOrder.Visible = False
        '
        'labOrder
        '
        Me.labOrder.BackColor = System.Drawing.SystemColors.Control
        Me.labOrder.Cursor = System.Windows.Forms.Cursors.Default
        Me.labOrder.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labOrder.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labOrder.Location = New System.Drawing.Point(127, 75)
        Me.labOrder.Name = "labOrder"
        Me.labOrder.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labOrder.Size = New System.Drawing.Size(142, 15)
        Me.labOrder.TabIndex = 29
        Me.labOrder.Text = "Link Observation Order"
        Me.labOrder.Visible = False
        '
        'chkOrder
        '
        Me.chkOrder.AutoSize = True
        Me.chkOrder.Location = New System.Drawing.Point(18, 75)
        Me.chkOrder.Name = "chkOrder"
        Me.chkOrder.Size = New System.Drawing.Size(99, 17)
        Me.chkOrder.TabIndex = 28
        Me.chkOrder.Text = "Observ Field"
        Me.chkOrder.UseVisualStyleBackColor = True
        '
        'cmbID
        '
        Me.cmbID.BackColor = System.Drawing.SystemColors.Window
        Me.cmbID.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbID.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbID.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbID.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbID.Location = New System.Drawing.Point(18, 36)
        Me.cmbID.Name = "cmbID"
        Me.cmbID.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbID.Size = New System.Drawing.Size(251, 22)
        Me.cmbID.TabIndex = 27
        '
        'labS2
        '
        Me.labS2.BackColor = System.Drawing.SystemColors.Control
        Me.labS2.Cursor = System.Windows.Forms.Cursors.Default
        Me.labS2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS2.Location = New System.Drawing.Point(15, 16)
        Me.labS2.Name = "labS2"
        Me.labS2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS2.Size = New System.Drawing.Size(220, 17)
        Me.labS2.TabIndex = 26
        Me.labS2.Text = "Identifier Field:"
        '
        'PointsToPolygonsZMWizard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(484, 308)
        Me.Controls.Add(Me.Wizard1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.Name = "PointsToPolygonsZMWizard"
        Me.Text = "Points To Polygons ZM Wizard"
        Me.Wizard1.ResumeLayout(False)
        Me.WizardPage1.ResumeLayout(False)
        Me.WizardPage1.PerformLayout()
        Me.WizardPage2.ResumeLayout(False)
        Me.WizardPage2.PerformLayout()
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
    Public WithEvents cmbID As System.Windows.Forms.ComboBox
    Public WithEvents labS2 As System.Windows.Forms.Label
    Public WithEvents cmbOrder As System.Windows.Forms.ComboBox
    Public WithEvents labOrder As System.Windows.Forms.Label
    Friend WithEvents chkOrder As System.Windows.Forms.CheckBox
    Public WithEvents cmbLink As System.Windows.Forms.ComboBox
    Public WithEvents labLink As System.Windows.Forms.Label
    Friend WithEvents chkLink As System.Windows.Forms.CheckBox
    Public WithEvents cmbM As System.Windows.Forms.ComboBox
    Public WithEvents labM As System.Windows.Forms.Label
    Friend WithEvents chkM As System.Windows.Forms.CheckBox
    Public WithEvents cmbZ As System.Windows.Forms.ComboBox
    Public WithEvents labZ As System.Windows.Forms.Label
    Friend WithEvents chkZ As System.Windows.Forms.CheckBox
End Class
End Namespace
