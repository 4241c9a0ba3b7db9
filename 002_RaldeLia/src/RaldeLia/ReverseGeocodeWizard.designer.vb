Namespace RaldeLia
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ReverseGeocodeWizard
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ReverseGeocodeWizard))
        Me.Wizard1 = New NorlaTro.Wizard
        Me.WizardPage1 = New NorlaTro.WizardPage
        Me.cmbLay1 = New System.Windows.Forms.ComboBox
        Me.labS1 = New System.Windows.Forms.Label
        Me.cmdResultShape = New System.Windows.Forms.Button
        Me.txtResult = New System.Windows.Forms.TextBox
        Me.cmbLay = New System.Windows.Forms.ComboBox
        Me.labS2 = New System.Windows.Forms.Label
        Me.labS0 = New System.Windows.Forms.Label
        Me.WizardPage2 = New NorlaTro.WizardPage
        Me.fraOptions = New System.Windows.Forms.GroupBox
        Me.lstFields4 = New System.Windows.Forms.ComboBox
        Me.lstFields3 = New System.Windows.Forms.ComboBox
        Me.lstFields2 = New System.Windows.Forms.ComboBox
        Me.lbl4 = New System.Windows.Forms.Label
        Me.lbl3 = New System.Windows.Forms.Label
        Me.lbl2 = New System.Windows.Forms.Label
        Me.lstFields1 = New System.Windows.Forms.ComboBox
        Me.lbl1 = New System.Windows.Forms.Label
        Me.opTyp3 = New System.Windows.Forms.RadioButton
        Me.opTyp2 = New System.Windows.Forms.RadioButton
        Me.opTyp1 = New System.Windows.Forms.RadioButton
        Me.lblUnits = New System.Windows.Forms.Label
        Me.txtTolerance = New System.Windows.Forms.TextBox
        Me.labS3 = New System.Windows.Forms.Label
        Me.WizardPage3 = New NorlaTro.WizardPage
        Me.fraFields = New System.Windows.Forms.GroupBox
        Me.lstRest = New System.Windows.Forms.ListBox
        Me.Wizard1.SuspendLayout()
        Me.WizardPage1.SuspendLayout()
        Me.WizardPage2.SuspendLayout()
        Me.fraOptions.SuspendLayout()
        Me.WizardPage3.SuspendLayout()
        Me.fraFields.SuspendLayout()
        Me.SuspendLayout()
        '
        'Wizard1
        '
        Me.Wizard1.Controls.Add(Me.WizardPage1)
        Me.Wizard1.Controls.Add(Me.WizardPage2)
        Me.Wizard1.Controls.Add(Me.WizardPage3)
        Me.Wizard1.HelpTitle = My.Resources.Resources.nomSpellingOptions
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
        Me.WizardPage1.Controls.Add(Me.cmbLay1)
        Me.WizardPage1.Controls.Add(Me.labS1)
        Me.WizardPage1.Controls.Add(Me.cmdResultShape)
        Me.WizardPage1.Controls.Add(Me.txtResult)
        Me.WizardPage1.Controls.Add(Me.cmbLay)
        Me.WizardPage1.Controls.Add(Me.labS2)
        Me.WizardPage1.Controls.Add(Me.labS0)
        Me.WizardPage1.FinishEnabled = True
        Me.WizardPage1.HelpText = My.Resources.Resources.helpNomLayName
        Me.WizardPage1.Location = New System.Drawing.Point(0, 50)
        Me.WizardPage1.Name = "WizardPage1"
        Me.WizardPage1.NextEnabled = False
        Me.WizardPage1.Size = New System.Drawing.Size(285, 200)
        Me.WizardPage1.TabIndex = 21
        Me.WizardPage1.TabStop = False
        '
        'cmbLay1
        '
        Me.cmbLay1.BackColor = System.Drawing.SystemColors.Window
        Me.cmbLay1.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbLay1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbLay1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbLay1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbLay1.Location = New System.Drawing.Point(15, 100)
        Me.cmbLay1.Name = "cmbLay1"
        Me.cmbLay1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbLay1.Size = New System.Drawing.Size(254, 22)
        Me.cmbLay1.TabIndex = 21
        Me.cmbLay1.Visible = False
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
        Me.labS1.TabIndex = 20
        Me.labS1.Text = "S*:  Expecting source shapefile"
        Me.labS1.Visible = False
        '
        'cmdResultShape
        '
        Me.cmdResultShape.BackColor = System.Drawing.SystemColors.Control
        Me.cmdResultShape.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdResultShape.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdResultShape.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdResultShape.Image = CType(resources.GetObject("cmdResultShape.Image"), System.Drawing.Image)
        Me.cmdResultShape.Location = New System.Drawing.Point(244, 161)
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
        Me.txtResult.Location = New System.Drawing.Point(15, 162)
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
        Me.cmbLay.Location = New System.Drawing.Point(15, 45)
        Me.cmbLay.Name = "cmbLay"
        Me.cmbLay.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbLay.Size = New System.Drawing.Size(254, 22)
        Me.cmbLay.TabIndex = 17
        '
        'labS2
        '
        Me.labS2.BackColor = System.Drawing.SystemColors.Control
        Me.labS2.Cursor = System.Windows.Forms.Cursors.Default
        Me.labS2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS2.Location = New System.Drawing.Point(15, 141)
        Me.labS2.Name = "labS2"
        Me.labS2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS2.Size = New System.Drawing.Size(254, 17)
        Me.labS2.TabIndex = 16
        Me.labS2.Text = "S*:  Expecting resulting shapefile name"
        Me.labS2.Visible = False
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
        Me.labS0.Text = "S*:  Expecting source layer"
        '
        'WizardPage2
        '
        Me.WizardPage2.BackEnabled = True
        Me.WizardPage2.Controls.Add(Me.fraOptions)
        Me.WizardPage2.Controls.Add(Me.lblUnits)
        Me.WizardPage2.Controls.Add(Me.txtTolerance)
        Me.WizardPage2.Controls.Add(Me.labS3)
        Me.WizardPage2.FinishEnabled = False
        Me.WizardPage2.HelpText = My.Resources.Resources.helpNomLayName
        Me.WizardPage2.Location = New System.Drawing.Point(0, 50)
        Me.WizardPage2.Name = "WizardPage2"
        Me.WizardPage2.NextEnabled = False
        Me.WizardPage2.Size = New System.Drawing.Size(285, 200)
        Me.WizardPage2.TabIndex = 23
        Me.WizardPage2.TabStop = False
        '
        'fraOptions
        '
        Me.fraOptions.Controls.Add(Me.lstFields4)
        Me.fraOptions.Controls.Add(Me.lstFields3)
        Me.fraOptions.Controls.Add(Me.lstFields2)
        Me.fraOptions.Controls.Add(Me.lbl4)
        Me.fraOptions.Controls.Add(Me.lbl3)
        Me.fraOptions.Controls.Add(Me.lbl2)
        Me.fraOptions.Controls.Add(Me.lstFields1)
        Me.fraOptions.Controls.Add(Me.lbl1)
        Me.fraOptions.Controls.Add(Me.opTyp3)
        Me.fraOptions.Controls.Add(Me.opTyp2)
        Me.fraOptions.Controls.Add(Me.opTyp1)
        Me.fraOptions.Location = New System.Drawing.Point(6, 55)
        Me.fraOptions.Name = "fraOptions"
        Me.fraOptions.Size = New System.Drawing.Size(273, 139)
        Me.fraOptions.TabIndex = 33
        Me.fraOptions.TabStop = False
        Me.fraOptions.Text = "Expecting the names of the address fields in the source layer"
        '
        'lstFields4
        '
        Me.lstFields4.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.lstFields4.FormattingEnabled = True
        Me.lstFields4.Location = New System.Drawing.Point(138, 115)
        Me.lstFields4.Name = "lstFields4"
        Me.lstFields4.Size = New System.Drawing.Size(129, 21)
        Me.lstFields4.TabIndex = 10
        Me.lstFields4.Visible = False
        '
        'lstFields3
        '
        Me.lstFields3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.lstFields3.FormattingEnabled = True
        Me.lstFields3.Location = New System.Drawing.Point(138, 90)
        Me.lstFields3.Name = "lstFields3"
        Me.lstFields3.Size = New System.Drawing.Size(129, 21)
        Me.lstFields3.TabIndex = 9
        Me.lstFields3.Visible = False
        '
        'lstFields2
        '
        Me.lstFields2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.lstFields2.FormattingEnabled = True
        Me.lstFields2.Location = New System.Drawing.Point(138, 65)
        Me.lstFields2.Name = "lstFields2"
        Me.lstFields2.Size = New System.Drawing.Size(129, 21)
        Me.lstFields2.TabIndex = 8
        Me.lstFields2.Visible = False
        '
        'lbl4
        '
        Me.lbl4.AutoSize = True
        Me.lbl4.Location = New System.Drawing.Point(7, 118)
        Me.lbl4.Name = "lbl4"
        Me.lbl4.Size = New System.Drawing.Size(39, 13)
        Me.lbl4.TabIndex = 7
        Me.lbl4.Text = "State:"
        Me.lbl4.Visible = False
        '
        'lbl3
        '
        Me.lbl3.AutoSize = True
        Me.lbl3.Location = New System.Drawing.Point(7, 93)
        Me.lbl3.Name = "lbl3"
        Me.lbl3.Size = New System.Drawing.Size(39, 13)
        Me.lbl3.TabIndex = 6
        Me.lbl3.Text = "Street:"
        Me.lbl3.Visible = False
        '
        'lbl2
        '
        Me.lbl2.AutoSize = True
        Me.lbl2.Location = New System.Drawing.Point(7, 68)
        Me.lbl2.Name = "lbl2"
        Me.lbl2.Size = New System.Drawing.Size(39, 13)
        Me.lbl2.TabIndex = 5
        Me.lbl2.Text = "City:"
        Me.lbl2.Visible = False
        '
        'lstFields1
        '
        Me.lstFields1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.lstFields1.FormattingEnabled = True
        Me.lstFields1.Location = New System.Drawing.Point(138, 40)
        Me.lstFields1.Name = "lstFields1"
        Me.lstFields1.Size = New System.Drawing.Size(129, 21)
        Me.lstFields1.TabIndex = 4
        Me.lstFields1.Visible = False
        '
        'lbl1
        '
        Me.lbl1.AutoSize = True
        Me.lbl1.Location = New System.Drawing.Point(7, 43)
        Me.lbl1.Name = "lbl1"
        Me.lbl1.Size = New System.Drawing.Size(39, 13)
        Me.lbl1.TabIndex = 3
        Me.lbl1.Text = "Zip5:"
        Me.lbl1.Visible = False
        '
        'opTyp3
        '
        Me.opTyp3.AutoSize = True
        Me.opTyp3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.opTyp3.Location = New System.Drawing.Point(172, 17)
        Me.opTyp3.Name = "opTyp3"
        Me.opTyp3.Size = New System.Drawing.Size(97, 17)
        Me.opTyp3.TabIndex = 2
        Me.opTyp3.Text = "Full address"
        Me.opTyp3.UseVisualStyleBackColor = True
        '
        'opTyp2
        '
        Me.opTyp2.AutoSize = True
        Me.opTyp2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.opTyp2.Location = New System.Drawing.Point(60, 17)
        Me.opTyp2.Name = "opTyp2"
        Me.opTyp2.Size = New System.Drawing.Size(112, 17)
        Me.opTyp2.TabIndex = 1
        Me.opTyp2.Text = "Multiple Fields"
        Me.opTyp2.UseVisualStyleBackColor = True
        '
        'opTyp1
        '
        Me.opTyp1.AutoSize = True
        Me.opTyp1.Checked = True
        Me.opTyp1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.opTyp1.Location = New System.Drawing.Point(4, 17)
        Me.opTyp1.Name = "opTyp1"
        Me.opTyp1.Size = New System.Drawing.Size(54, 17)
        Me.opTyp1.TabIndex = 0
        Me.opTyp1.TabStop = True
        Me.opTyp1.Text = "Zip5"
        Me.opTyp1.UseVisualStyleBackColor = True
        '
        'lblUnits
        '
        Me.lblUnits.AutoSize = True
        Me.lblUnits.Location = New System.Drawing.Point(212, 33)
        Me.lblUnits.Name = "lblUnits"
        Me.lblUnits.Size = New System.Drawing.Size(33, 13)
        Me.lblUnits.TabIndex = 32
        Me.lblUnits.Text = "miles"
        '
        'txtTolerance
        '
        Me.txtTolerance.BackColor = System.Drawing.SystemColors.Window
        Me.txtTolerance.Location = New System.Drawing.Point(16, 30)
        Me.txtTolerance.Name = "txtTolerance"
        Me.txtTolerance.Size = New System.Drawing.Size(190, 20)
        Me.txtTolerance.TabIndex = 25
        '
        'labS3
        '
        Me.labS3.BackColor = System.Drawing.SystemColors.Control
        Me.labS3.Cursor = System.Windows.Forms.Cursors.Default
        Me.labS3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS3.Location = New System.Drawing.Point(13, 12)
        Me.labS3.Name = "labS3"
        Me.labS3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS3.Size = New System.Drawing.Size(217, 17)
        Me.labS3.TabIndex = 22
        Me.labS3.Text = "Maximum distance to query:"
        '
        'WizardPage3
        '
        Me.WizardPage3.BackEnabled = False
        Me.WizardPage3.Controls.Add(Me.fraFields)
        Me.WizardPage3.FinishEnabled = False
        Me.WizardPage3.HelpText = My.Resources.Resources.helpNomLayName
        Me.WizardPage3.Location = New System.Drawing.Point(0, 50)
        Me.WizardPage3.Name = "WizardPage3"
        Me.WizardPage3.NextEnabled = False
        Me.WizardPage3.Size = New System.Drawing.Size(285, 200)
        Me.WizardPage3.TabIndex = 24
        Me.WizardPage3.TabStop = False
        '
        'fraFields
        '
        Me.fraFields.Controls.Add(Me.lstRest)
        Me.fraFields.Location = New System.Drawing.Point(7, 20)
        Me.fraFields.Name = "fraFields"
        Me.fraFields.Size = New System.Drawing.Size(272, 174)
        Me.fraFields.TabIndex = 0
        Me.fraFields.TabStop = False
        Me.fraFields.Text = "Fields to be included into query"
        '
        'lstRest
        '
        Me.lstRest.FormattingEnabled = True
        Me.lstRest.Location = New System.Drawing.Point(6, 20)
        Me.lstRest.Name = "lstRest"
        Me.lstRest.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lstRest.Size = New System.Drawing.Size(260, 147)
        Me.lstRest.TabIndex = 0
        '
        'ReverseGeocodeWizard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(484, 308)
        Me.Controls.Add(Me.Wizard1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.Name = "ReverseGeocodeWizard"
        Me.Text = "Reverse Geocode a Point Layer"
        Me.Wizard1.ResumeLayout(False)
        Me.WizardPage1.ResumeLayout(False)
        Me.WizardPage1.PerformLayout()
        Me.WizardPage2.ResumeLayout(False)
        Me.WizardPage2.PerformLayout()
        Me.fraOptions.ResumeLayout(False)
        Me.fraOptions.PerformLayout()
        Me.WizardPage3.ResumeLayout(False)
        Me.fraFields.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Wizard1 As NorlaTro.Wizard
    Friend WithEvents WizardPage1 As NorlaTro.WizardPage
    Friend WithEvents WizardPage2 As NorlaTro.WizardPage
    Public WithEvents cmdResultShape As System.Windows.Forms.Button
    Public WithEvents txtResult As System.Windows.Forms.TextBox
    Public WithEvents cmbLay As System.Windows.Forms.ComboBox
    Public WithEvents labS2 As System.Windows.Forms.Label
    Public WithEvents labS0 As System.Windows.Forms.Label
    Friend WithEvents txtTolerance As System.Windows.Forms.TextBox
    Public WithEvents labS3 As System.Windows.Forms.Label
    Public WithEvents labS1 As System.Windows.Forms.Label
    Public WithEvents cmbLay1 As System.Windows.Forms.ComboBox
    Friend WithEvents lblUnits As System.Windows.Forms.Label
    Friend WithEvents fraOptions As System.Windows.Forms.GroupBox
    Friend WithEvents opTyp3 As System.Windows.Forms.RadioButton
    Friend WithEvents opTyp2 As System.Windows.Forms.RadioButton
    Friend WithEvents opTyp1 As System.Windows.Forms.RadioButton
    Friend WithEvents lbl1 As System.Windows.Forms.Label
    Friend WithEvents lstFields4 As System.Windows.Forms.ComboBox
    Friend WithEvents lstFields3 As System.Windows.Forms.ComboBox
    Friend WithEvents lstFields2 As System.Windows.Forms.ComboBox
    Friend WithEvents lbl4 As System.Windows.Forms.Label
    Friend WithEvents lbl3 As System.Windows.Forms.Label
    Friend WithEvents lbl2 As System.Windows.Forms.Label
    Friend WithEvents lstFields1 As System.Windows.Forms.ComboBox
    Friend WithEvents WizardPage3 As NorlaTro.WizardPage
    Friend WithEvents fraFields As System.Windows.Forms.GroupBox
    Friend WithEvents lstRest As System.Windows.Forms.ListBox
End Class
End Namespace
