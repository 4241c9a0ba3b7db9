Namespace RaldeLia
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ImportFromGoogleWizard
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ImportFromGoogleWizard))
        Me.Wizard1 = New NorlaTro.Wizard
        Me.WizardPage1 = New NorlaTro.WizardPage
        Me.cmdInput = New System.Windows.Forms.Button
        Me.txtIn = New System.Windows.Forms.TextBox
        Me.chkLoad = New System.Windows.Forms.CheckBox
        Me.labS2 = New System.Windows.Forms.Label
        Me.cmdResultShape = New System.Windows.Forms.Button
        Me.txtResult = New System.Windows.Forms.TextBox
        Me.labS0 = New System.Windows.Forms.Label
        Me.fileOpenDialog = New System.Windows.Forms.OpenFileDialog
        Me.Wizard1.SuspendLayout()
        Me.WizardPage1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Wizard1
        '
        Me.Wizard1.Controls.Add(Me.WizardPage1)
        Me.Wizard1.HelpTitle = "Import geometry/labels"
        Me.Wizard1.Location = New System.Drawing.Point(12, 12)
        Me.Wizard1.MaximumSize = New System.Drawing.Size(460, 290)
        Me.Wizard1.MinimumSize = New System.Drawing.Size(460, 290)
        Me.Wizard1.Name = "Wizard1"
        Me.Wizard1.Pages.Add(Me.WizardPage1)
        Me.Wizard1.Size = New System.Drawing.Size(460, 290)
        Me.Wizard1.StartItemIndex = 0
        Me.Wizard1.TabIndex = 0
        '
        'WizardPage1
        '
        Me.WizardPage1.BackEnabled = True
        Me.WizardPage1.Controls.Add(Me.cmdInput)
        Me.WizardPage1.Controls.Add(Me.txtIn)
        Me.WizardPage1.Controls.Add(Me.chkLoad)
        Me.WizardPage1.Controls.Add(Me.labS2)
        Me.WizardPage1.Controls.Add(Me.cmdResultShape)
        Me.WizardPage1.Controls.Add(Me.txtResult)
        Me.WizardPage1.Controls.Add(Me.labS0)
        Me.WizardPage1.FinishEnabled = False
        Me.WizardPage1.HelpText = "Input shapefile and output layer name*"
        Me.WizardPage1.Location = New System.Drawing.Point(0, 50)
        Me.WizardPage1.Name = "WizardPage1"
        Me.WizardPage1.NextEnabled = False
        Me.WizardPage1.Size = New System.Drawing.Size(285, 200)
        Me.WizardPage1.TabIndex = 21
        Me.WizardPage1.TabStop = False
        '
        'cmdInput
        '
        Me.cmdInput.BackColor = System.Drawing.SystemColors.Control
        Me.cmdInput.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdInput.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdInput.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdInput.Image = CType(resources.GetObject("cmdInput.Image"), System.Drawing.Image)
        Me.cmdInput.Location = New System.Drawing.Point(241, 44)
        Me.cmdInput.Name = "cmdInput"
        Me.cmdInput.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdInput.Size = New System.Drawing.Size(25, 21)
        Me.cmdInput.TabIndex = 23
        Me.cmdInput.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdInput.UseVisualStyleBackColor = False
        '
        'txtIn
        '
        Me.txtIn.AcceptsReturn = True
        Me.txtIn.BackColor = System.Drawing.SystemColors.Window
        Me.txtIn.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtIn.Enabled = False
        Me.txtIn.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtIn.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtIn.Location = New System.Drawing.Point(15, 45)
        Me.txtIn.MaxLength = 0
        Me.txtIn.Name = "txtIn"
        Me.txtIn.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtIn.Size = New System.Drawing.Size(220, 20)
        Me.txtIn.TabIndex = 22
        '
        'chkLoad
        '
        Me.chkLoad.AutoSize = True
        Me.chkLoad.Location = New System.Drawing.Point(15, 150)
        Me.chkLoad.Name = "chkLoad"
        Me.chkLoad.Size = New System.Drawing.Size(129, 17)
        Me.chkLoad.TabIndex = 21
        Me.chkLoad.Text = "Load new layer found"
        Me.chkLoad.UseVisualStyleBackColor = True
        Me.chkLoad.Visible = False
        '
        'labS2
        '
        Me.labS2.BackColor = System.Drawing.SystemColors.Control
        Me.labS2.Cursor = System.Windows.Forms.Cursors.Default
        Me.labS2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS2.Location = New System.Drawing.Point(15, 80)
        Me.labS2.Name = "labS2"
        Me.labS2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS2.Size = New System.Drawing.Size(254, 17)
        Me.labS2.TabIndex = 20
        Me.labS2.Text = "Output layer name*"
        Me.labS2.Visible = False
        '
        'cmdResultShape
        '
        Me.cmdResultShape.BackColor = System.Drawing.SystemColors.Control
        Me.cmdResultShape.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdResultShape.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdResultShape.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdResultShape.Image = CType(resources.GetObject("cmdResultShape.Image"), System.Drawing.Image)
        Me.cmdResultShape.Location = New System.Drawing.Point(241, 99)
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
        Me.txtResult.Size = New System.Drawing.Size(220, 20)
        Me.txtResult.TabIndex = 18
        Me.txtResult.Visible = False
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
        Me.labS0.Size = New System.Drawing.Size(254, 17)
        Me.labS0.TabIndex = 15
        Me.labS0.Text = "Input Google file (KMZ/KML)*"
        '
        'fileOpenDialog
        '
        Me.fileOpenDialog.FileName = "*.txt"
        '
        'ImportFromGoogleWizard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(484, 308)
        Me.Controls.Add(Me.Wizard1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.Name = "ImportFromGoogleWizard"
        Me.Text = "Import Google KML/KMZ layer(s)"
        Me.Wizard1.ResumeLayout(False)
        Me.WizardPage1.ResumeLayout(False)
        Me.WizardPage1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Wizard1 As NorlaTro.Wizard
    Friend WithEvents WizardPage1 As NorlaTro.WizardPage
    Public WithEvents cmdResultShape As System.Windows.Forms.Button
    Public WithEvents txtResult As System.Windows.Forms.TextBox
    Public WithEvents labS0 As System.Windows.Forms.Label
    Friend WithEvents chkLoad As System.Windows.Forms.CheckBox
    Public WithEvents labS2 As System.Windows.Forms.Label
    Public WithEvents cmdInput As System.Windows.Forms.Button
    Public WithEvents txtIn As System.Windows.Forms.TextBox
    Friend WithEvents fileOpenDialog As System.Windows.Forms.OpenFileDialog
End Class
End Namespace
