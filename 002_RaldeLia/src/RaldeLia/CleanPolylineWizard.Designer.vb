Namespace RaldeLia
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CleanPolylineWizard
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CleanPolylineWizard))
        Me.Wizard1 = New NorlaTro.Wizard()
        Me.WizardPage1 = New NorlaTro.WizardPage()
        Me.cmdResultShape = New System.Windows.Forms.Button()
        Me.txtResult = New System.Windows.Forms.TextBox()
        Me.cmbLay = New System.Windows.Forms.ComboBox()
        Me.labS1 = New System.Windows.Forms.Label()
        Me.labS0 = New System.Windows.Forms.Label()
        Me.WizardPage2 = New NorlaTro.WizardPage()
        Me.lblUnits = New System.Windows.Forms.Label()
        Me.btnFuzzyReset = New System.Windows.Forms.Button()
        Me.txtFuzzy = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.WizardPage3 = New NorlaTro.WizardPage()
        Me.chkUpdateAP = New System.Windows.Forms.CheckBox()
        Me.cmdOverlapShape = New System.Windows.Forms.Button()
        Me.txtOverlaps = New System.Windows.Forms.TextBox()
        Me.labOverlaps = New System.Windows.Forms.Label()
        Me.chkOverlaps = New System.Windows.Forms.CheckBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Wizard1.SuspendLayout()
        Me.WizardPage1.SuspendLayout()
        Me.WizardPage2.SuspendLayout()
        Me.WizardPage3.SuspendLayout()
        Me.SuspendLayout()
        '
        'Wizard1
        '
        Me.Wizard1.Controls.Add(Me.WizardPage1)
        Me.Wizard1.Controls.Add(Me.WizardPage2)
        Me.Wizard1.Controls.Add(Me.WizardPage3)
        Me.Wizard1.HelpTitle = "Clean Polyline"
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
        Me.WizardPage1.Controls.Add(Me.cmdResultShape)
        Me.WizardPage1.Controls.Add(Me.txtResult)
        Me.WizardPage1.Controls.Add(Me.cmbLay)
        Me.WizardPage1.Controls.Add(Me.labS1)
        Me.WizardPage1.Controls.Add(Me.labS0)
        Me.WizardPage1.FinishEnabled = False
        Me.WizardPage1.HelpText = "Please, select the layer to be cleaned, give the output shape name and click ""Fin" & _
            "ish"" button."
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
        Me.cmdResultShape.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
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
        Me.txtResult.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtResult.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtResult.Location = New System.Drawing.Point(18, 140)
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
        Me.cmbLay.Location = New System.Drawing.Point(18, 60)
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
        Me.labS1.Location = New System.Drawing.Point(15, 105)
        Me.labS1.Name = "labS1"
        Me.labS1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS1.Size = New System.Drawing.Size(254, 17)
        Me.labS1.TabIndex = 16
        Me.labS1.Text = "Please, enter the output as shapefile:"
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
        Me.labS0.Size = New System.Drawing.Size(177, 17)
        Me.labS0.TabIndex = 15
        Me.labS0.Text = "Please, select the layer to clean:"
        '
        'WizardPage2
        '
        Me.WizardPage2.BackEnabled = True
        Me.WizardPage2.Controls.Add(Me.lblUnits)
        Me.WizardPage2.Controls.Add(Me.btnFuzzyReset)
        Me.WizardPage2.Controls.Add(Me.txtFuzzy)
        Me.WizardPage2.Controls.Add(Me.Label2)
        Me.WizardPage2.FinishEnabled = True
        Me.WizardPage2.HelpText = "Please, provide the cleaning tolerance and click ""Finish"" button."
        Me.WizardPage2.Location = New System.Drawing.Point(0, 50)
        Me.WizardPage2.Name = "WizardPage2"
        Me.WizardPage2.NextEnabled = False
        Me.WizardPage2.Size = New System.Drawing.Size(285, 200)
        Me.WizardPage2.TabIndex = 22
        Me.WizardPage2.TabStop = False
        '
        'lblUnits
        '
        Me.lblUnits.AutoSize = True
        Me.lblUnits.Location = New System.Drawing.Point(146, 63)
        Me.lblUnits.Name = "lblUnits"
        Me.lblUnits.Size = New System.Drawing.Size(33, 13)
        Me.lblUnits.TabIndex = 25
        Me.lblUnits.Text = "Units"
        '
        'btnFuzzyReset
        '
        Me.btnFuzzyReset.Location = New System.Drawing.Point(40, 96)
        Me.btnFuzzyReset.Name = "btnFuzzyReset"
        Me.btnFuzzyReset.Size = New System.Drawing.Size(100, 20)
        Me.btnFuzzyReset.TabIndex = 20
        Me.btnFuzzyReset.Text = "Reset"
        Me.btnFuzzyReset.UseVisualStyleBackColor = True
        '
        'txtFuzzy
        '
        Me.txtFuzzy.Location = New System.Drawing.Point(40, 60)
        Me.txtFuzzy.Name = "txtFuzzy"
        Me.txtFuzzy.Size = New System.Drawing.Size(100, 20)
        Me.txtFuzzy.TabIndex = 19
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(15, 25)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(187, 17)
        Me.Label2.TabIndex = 18
        Me.Label2.Text = "Fuzzy Tolerance:"
        '
        'WizardPage3
        '
        Me.WizardPage3.BackEnabled = True
        Me.WizardPage3.Controls.Add(Me.chkUpdateAP)
        Me.WizardPage3.Controls.Add(Me.cmdOverlapShape)
        Me.WizardPage3.Controls.Add(Me.txtOverlaps)
        Me.WizardPage3.Controls.Add(Me.labOverlaps)
        Me.WizardPage3.Controls.Add(Me.chkOverlaps)
        Me.WizardPage3.Controls.Add(Me.Label3)
        Me.WizardPage3.FinishEnabled = True
        Me.WizardPage3.HelpText = "Please, click ""Finish"" button."
        Me.WizardPage3.Location = New System.Drawing.Point(0, 50)
        Me.WizardPage3.Name = "WizardPage3"
        Me.WizardPage3.NextEnabled = False
        Me.WizardPage3.Size = New System.Drawing.Size(285, 200)
        Me.WizardPage3.TabIndex = 23
        Me.WizardPage3.TabStop = False
        '
        'chkUpdateAP
        '
        Me.chkUpdateAP.AutoSize = True
        Me.chkUpdateAP.Location = New System.Drawing.Point(40, 170)
        Me.chkUpdateAP.Name = "chkUpdateAP"
        Me.chkUpdateAP.Size = New System.Drawing.Size(115, 17)
        Me.chkUpdateAP.TabIndex = 27
        Me.chkUpdateAP.Text = "Update point layer"
        Me.chkUpdateAP.UseVisualStyleBackColor = True
        '
        'cmdOverlapShape
        '
        Me.cmdOverlapShape.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOverlapShape.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOverlapShape.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOverlapShape.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOverlapShape.Image = CType(resources.GetObject("cmdOverlapShape.Image"), System.Drawing.Image)
        Me.cmdOverlapShape.Location = New System.Drawing.Point(244, 120)
        Me.cmdOverlapShape.Name = "cmdOverlapShape"
        Me.cmdOverlapShape.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOverlapShape.Size = New System.Drawing.Size(25, 21)
        Me.cmdOverlapShape.TabIndex = 26
        Me.cmdOverlapShape.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdOverlapShape.UseVisualStyleBackColor = False
        Me.cmdOverlapShape.Visible = False
        '
        'txtOverlaps
        '
        Me.txtOverlaps.Location = New System.Drawing.Point(18, 120)
        Me.txtOverlaps.Name = "txtOverlaps"
        Me.txtOverlaps.Size = New System.Drawing.Size(220, 20)
        Me.txtOverlaps.TabIndex = 25
        Me.txtOverlaps.Visible = False
        '
        'labOverlaps
        '
        Me.labOverlaps.BackColor = System.Drawing.SystemColors.Control
        Me.labOverlaps.Cursor = System.Windows.Forms.Cursors.Default
        Me.labOverlaps.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labOverlaps.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labOverlaps.Location = New System.Drawing.Point(15, 90)
        Me.labOverlaps.Name = "labOverlaps"
        Me.labOverlaps.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labOverlaps.Size = New System.Drawing.Size(217, 17)
        Me.labOverlaps.TabIndex = 24
        Me.labOverlaps.Text = "Please, enter the output features:"
        Me.labOverlaps.Visible = False
        '
        'chkOverlaps
        '
        Me.chkOverlaps.AutoSize = True
        Me.chkOverlaps.Location = New System.Drawing.Point(40, 55)
        Me.chkOverlaps.Name = "chkOverlaps"
        Me.chkOverlaps.Size = New System.Drawing.Size(111, 17)
        Me.chkOverlaps.TabIndex = 23
        Me.chkOverlaps.Text = "Create overlaps?"
        Me.chkOverlaps.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Location = New System.Drawing.Point(15, 25)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(217, 17)
        Me.Label3.TabIndex = 22
        Me.Label3.Text = "Please, select the output options:"
        '
        'CleanPolylineWizard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(484, 308)
        Me.Controls.Add(Me.Wizard1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.Name = "CleanPolylineWizard"
        Me.Text = "CleanPolylineWizard"
        Me.Wizard1.ResumeLayout(False)
        Me.WizardPage1.ResumeLayout(False)
        Me.WizardPage1.PerformLayout()
        Me.WizardPage2.ResumeLayout(False)
        Me.WizardPage2.PerformLayout()
        Me.WizardPage3.ResumeLayout(False)
        Me.WizardPage3.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Wizard1 As NorlaTro.Wizard
    Friend WithEvents WizardPage1 As NorlaTro.WizardPage
    Friend WithEvents WizardPage2 As NorlaTro.WizardPage
    Friend WithEvents WizardPage3 As NorlaTro.WizardPage
    Public WithEvents cmdResultShape As System.Windows.Forms.Button
    Public WithEvents txtResult As System.Windows.Forms.TextBox
    Public WithEvents cmbLay As System.Windows.Forms.ComboBox
    Public WithEvents labS1 As System.Windows.Forms.Label
    Public WithEvents labS0 As System.Windows.Forms.Label
    Friend WithEvents btnFuzzyReset As System.Windows.Forms.Button
    Friend WithEvents txtFuzzy As System.Windows.Forms.TextBox
    Public WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents chkUpdateAP As System.Windows.Forms.CheckBox
    Public WithEvents cmdOverlapShape As System.Windows.Forms.Button
    Friend WithEvents txtOverlaps As System.Windows.Forms.TextBox
    Public WithEvents labOverlaps As System.Windows.Forms.Label
    Friend WithEvents chkOverlaps As System.Windows.Forms.CheckBox
    Public WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents lblUnits As System.Windows.Forms.Label
End Class
End Namespace
