Namespace RaldeLia
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class GenerateWizard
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(GenerateWizard))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Me.Wizard1 = New NorlaTro.Wizard
        Me.WizardPage1 = New NorlaTro.WizardPage
        Me.cmdPreview = New System.Windows.Forms.Button
        Me.chkClose = New System.Windows.Forms.CheckBox
        Me.fraSRef = New System.Windows.Forms.GroupBox
        Me.cmdSRef = New System.Windows.Forms.Button
        Me.labSRef = New System.Windows.Forms.Label
        Me.cmbType = New System.Windows.Forms.ComboBox
        Me.labS2 = New System.Windows.Forms.Label
        Me.cmdSource = New System.Windows.Forms.Button
        Me.txtSource = New System.Windows.Forms.TextBox
        Me.cmdResultShape = New System.Windows.Forms.Button
        Me.txtResult = New System.Windows.Forms.TextBox
        Me.labS1 = New System.Windows.Forms.Label
        Me.labS0 = New System.Windows.Forms.Label
        Me.WizardPage2 = New NorlaTro.WizardPage
        Me.chkAtt = New System.Windows.Forms.CheckBox
        Me.labFields = New System.Windows.Forms.Label
        Me.pFlexGrid = New System.Windows.Forms.DataGridView
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn3 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.lstOptions = New System.Windows.Forms.ListBox
        Me.lstFields = New System.Windows.Forms.ListBox
        Me.Column2 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column1 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column3 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column4 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Wizard1.SuspendLayout()
        Me.WizardPage1.SuspendLayout()
        Me.fraSRef.SuspendLayout()
        Me.WizardPage2.SuspendLayout()
        CType(Me.pFlexGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Wizard1
        '
        Me.Wizard1.Controls.Add(Me.WizardPage1)
        Me.Wizard1.Controls.Add(Me.WizardPage2)
        Me.Wizard1.HelpTitle = "Select Parameters"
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
        Me.WizardPage1.Controls.Add(Me.cmdPreview)
        Me.WizardPage1.Controls.Add(Me.chkClose)
        Me.WizardPage1.Controls.Add(Me.fraSRef)
        Me.WizardPage1.Controls.Add(Me.cmbType)
        Me.WizardPage1.Controls.Add(Me.labS2)
        Me.WizardPage1.Controls.Add(Me.cmdSource)
        Me.WizardPage1.Controls.Add(Me.txtSource)
        Me.WizardPage1.Controls.Add(Me.cmdResultShape)
        Me.WizardPage1.Controls.Add(Me.txtResult)
        Me.WizardPage1.Controls.Add(Me.labS1)
        Me.WizardPage1.Controls.Add(Me.labS0)
        Me.WizardPage1.FinishEnabled = False
        Me.WizardPage1.HelpText = "Set the input parameters. Input name and position column."
        Me.WizardPage1.Location = New System.Drawing.Point(0, 50)
        Me.WizardPage1.Name = "WizardPage1"
        Me.WizardPage1.NextEnabled = False
        Me.WizardPage1.Size = New System.Drawing.Size(285, 200)
        Me.WizardPage1.TabIndex = 21
        Me.WizardPage1.TabStop = False
        '
        'cmdPreview
        '
        Me.cmdPreview.Enabled = False
        Me.cmdPreview.Location = New System.Drawing.Point(226, 29)
        Me.cmdPreview.Name = "cmdPreview"
        Me.cmdPreview.Size = New System.Drawing.Size(53, 21)
        Me.cmdPreview.TabIndex = 34
        Me.cmdPreview.Text = "Visual"
        Me.cmdPreview.UseVisualStyleBackColor = True
        '
        'chkClose
        '
        Me.chkClose.AutoSize = True
        Me.chkClose.Location = New System.Drawing.Point(189, 73)
        Me.chkClose.Name = "chkClose"
        Me.chkClose.Size = New System.Drawing.Size(90, 17)
        Me.chkClose.TabIndex = 33
        Me.chkClose.Text = "Close polygon"
        Me.chkClose.UseVisualStyleBackColor = True
        Me.chkClose.Visible = False
        '
        'fraSRef
        '
        Me.fraSRef.Controls.Add(Me.cmdSRef)
        Me.fraSRef.Controls.Add(Me.labSRef)
        Me.fraSRef.Location = New System.Drawing.Point(6, 96)
        Me.fraSRef.Name = "fraSRef"
        Me.fraSRef.Size = New System.Drawing.Size(273, 55)
        Me.fraSRef.TabIndex = 32
        Me.fraSRef.TabStop = False
        Me.fraSRef.Text = "Spatial Reference"
        Me.fraSRef.Visible = False
        '
        'cmdSRef
        '
        Me.cmdSRef.Location = New System.Drawing.Point(10, 31)
        Me.cmdSRef.Name = "cmdSRef"
        Me.cmdSRef.Size = New System.Drawing.Size(249, 20)
        Me.cmdSRef.TabIndex = 1
        Me.cmdSRef.Text = "Select Spatial Reference"
        Me.cmdSRef.UseVisualStyleBackColor = True
        '
        'labSRef
        '
        Me.labSRef.AutoSize = True
        Me.labSRef.Location = New System.Drawing.Point(7, 16)
        Me.labSRef.Name = "labSRef"
        Me.labSRef.Size = New System.Drawing.Size(41, 13)
        Me.labSRef.TabIndex = 0
        Me.labSRef.Text = "(None)"
        '
        'cmbType
        '
        Me.cmbType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbType.FormattingEnabled = True
        Me.cmbType.Location = New System.Drawing.Point(15, 71)
        Me.cmbType.Name = "cmbType"
        Me.cmbType.Size = New System.Drawing.Size(168, 21)
        Me.cmbType.TabIndex = 31
        Me.cmbType.Visible = False
        '
        'labS2
        '
        Me.labS2.BackColor = System.Drawing.SystemColors.Control
        Me.labS2.Cursor = System.Windows.Forms.Cursors.Default
        Me.labS2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS2.Location = New System.Drawing.Point(15, 157)
        Me.labS2.Name = "labS2"
        Me.labS2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS2.Size = New System.Drawing.Size(254, 17)
        Me.labS2.TabIndex = 30
        Me.labS2.Text = "Generate to File (shapefile, mif, geodatabase):"
        Me.labS2.Visible = False
        '
        'cmdSource
        '
        Me.cmdSource.BackColor = System.Drawing.SystemColors.Control
        Me.cmdSource.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdSource.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSource.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdSource.Image = CType(resources.GetObject("cmdSource.Image"), System.Drawing.Image)
        Me.cmdSource.Location = New System.Drawing.Point(189, 29)
        Me.cmdSource.Name = "cmdSource"
        Me.cmdSource.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdSource.Size = New System.Drawing.Size(25, 21)
        Me.cmdSource.TabIndex = 29
        Me.cmdSource.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdSource.UseVisualStyleBackColor = False
        '
        'txtSource
        '
        Me.txtSource.AcceptsReturn = True
        Me.txtSource.BackColor = System.Drawing.SystemColors.Window
        Me.txtSource.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtSource.Enabled = False
        Me.txtSource.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSource.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtSource.Location = New System.Drawing.Point(15, 29)
        Me.txtSource.MaxLength = 0
        Me.txtSource.Name = "txtSource"
        Me.txtSource.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtSource.Size = New System.Drawing.Size(168, 20)
        Me.txtSource.TabIndex = 28
        '
        'cmdResultShape
        '
        Me.cmdResultShape.BackColor = System.Drawing.SystemColors.Control
        Me.cmdResultShape.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdResultShape.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdResultShape.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdResultShape.Image = CType(resources.GetObject("cmdResultShape.Image"), System.Drawing.Image)
        Me.cmdResultShape.Location = New System.Drawing.Point(244, 173)
        Me.cmdResultShape.Name = "cmdResultShape"
        Me.cmdResultShape.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdResultShape.Size = New System.Drawing.Size(25, 21)
        Me.cmdResultShape.TabIndex = 27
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
        Me.txtResult.Location = New System.Drawing.Point(15, 174)
        Me.txtResult.MaxLength = 0
        Me.txtResult.Name = "txtResult"
        Me.txtResult.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtResult.Size = New System.Drawing.Size(223, 20)
        Me.txtResult.TabIndex = 26
        Me.txtResult.Visible = False
        '
        'labS1
        '
        Me.labS1.BackColor = System.Drawing.SystemColors.Control
        Me.labS1.Cursor = System.Windows.Forms.Cursors.Default
        Me.labS1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS1.Location = New System.Drawing.Point(15, 55)
        Me.labS1.Name = "labS1"
        Me.labS1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS1.Size = New System.Drawing.Size(254, 17)
        Me.labS1.TabIndex = 24
        Me.labS1.Text = "Attributes file (xls with 3 columns or txt):"
        Me.labS1.Visible = False
        '
        'labS0
        '
        Me.labS0.BackColor = System.Drawing.SystemColors.Control
        Me.labS0.Cursor = System.Windows.Forms.Cursors.Default
        Me.labS0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS0.Location = New System.Drawing.Point(15, 13)
        Me.labS0.Name = "labS0"
        Me.labS0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS0.Size = New System.Drawing.Size(213, 17)
        Me.labS0.TabIndex = 23
        Me.labS0.Text = "Traduce file (shapefile, mif, geodatabase):"
        '
        'WizardPage2
        '
        Me.WizardPage2.BackEnabled = True
        Me.WizardPage2.Controls.Add(Me.chkAtt)
        Me.WizardPage2.Controls.Add(Me.labFields)
        Me.WizardPage2.Controls.Add(Me.pFlexGrid)
        Me.WizardPage2.FinishEnabled = False
        Me.WizardPage2.HelpText = "Each line contains input field name, output shape or column and the type of field." & _
            " "
        Me.WizardPage2.Location = New System.Drawing.Point(0, 50)
        Me.WizardPage2.Name = "WizardPage2"
        Me.WizardPage2.NextEnabled = False
        Me.WizardPage2.Size = New System.Drawing.Size(285, 200)
        Me.WizardPage2.TabIndex = 24
        Me.WizardPage2.TabStop = False
        '
        'chkAtt
        '
        Me.chkAtt.AutoSize = True
        Me.chkAtt.Location = New System.Drawing.Point(9, 14)
        Me.chkAtt.Name = "chkAtt"
        Me.chkAtt.Size = New System.Drawing.Size(158, 17)
        Me.chkAtt.TabIndex = 22
        Me.chkAtt.Text = "Complete attributes by Join"
        Me.chkAtt.UseVisualStyleBackColor = True
        '
        'labFields
        '
        Me.labFields.BackColor = System.Drawing.SystemColors.Control
        Me.labFields.Cursor = System.Windows.Forms.Cursors.Default
        Me.labFields.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labFields.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labFields.Location = New System.Drawing.Point(6, 34)
        Me.labFields.Name = "labFields"
        Me.labFields.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labFields.Size = New System.Drawing.Size(264, 17)
        Me.labFields.TabIndex = 20
        Me.labFields.Text = "Preview the input values and edit the output fields:"
        Me.labFields.Visible = False
        '
        'pFlexGrid
        '
        Me.pFlexGrid.AllowUserToAddRows = False
        Me.pFlexGrid.AllowUserToDeleteRows = False
        Me.pFlexGrid.AllowUserToResizeRows = False
        Me.pFlexGrid.ColumnHeadersHeight = 20
        Me.pFlexGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.pFlexGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column2, Me.Column1, Me.Column3, Me.Column4})
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.pFlexGrid.DefaultCellStyle = DataGridViewCellStyle1
        Me.pFlexGrid.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        Me.pFlexGrid.Location = New System.Drawing.Point(6, 54)
        Me.pFlexGrid.MultiSelect = False
        Me.pFlexGrid.Name = "pFlexGrid"
        Me.pFlexGrid.RowHeadersVisible = False
        Me.pFlexGrid.RowTemplate.Height = 18
        Me.pFlexGrid.RowTemplate.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.pFlexGrid.Size = New System.Drawing.Size(273, 140)
        Me.pFlexGrid.TabIndex = 21
        Me.pFlexGrid.Visible = False
        '
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.HeaderText = "Column1"
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        Me.DataGridViewTextBoxColumn1.ReadOnly = True
        Me.DataGridViewTextBoxColumn1.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridViewTextBoxColumn1.Width = 80
        '
        'DataGridViewTextBoxColumn2
        '
        Me.DataGridViewTextBoxColumn2.HeaderText = "Column2"
        Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
        Me.DataGridViewTextBoxColumn2.ReadOnly = True
        Me.DataGridViewTextBoxColumn2.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridViewTextBoxColumn2.Width = 150
        '
        'DataGridViewTextBoxColumn3
        '
        Me.DataGridViewTextBoxColumn3.HeaderText = "Column3"
        Me.DataGridViewTextBoxColumn3.Name = "DataGridViewTextBoxColumn3"
        Me.DataGridViewTextBoxColumn3.ReadOnly = True
        Me.DataGridViewTextBoxColumn3.Visible = False
        Me.DataGridViewTextBoxColumn3.Width = 80
        '
        'lstOptions
        '
        Me.lstOptions.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstOptions.FormattingEnabled = True
        Me.lstOptions.ItemHeight = 12
        Me.lstOptions.Location = New System.Drawing.Point(110, 268)
        Me.lstOptions.Name = "lstOptions"
        Me.lstOptions.Size = New System.Drawing.Size(43, 16)
        Me.lstOptions.TabIndex = 22
        Me.lstOptions.Visible = False
        '
        'lstFields
        '
        Me.lstFields.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstFields.FormattingEnabled = True
        Me.lstFields.ItemHeight = 12
        Me.lstFields.Location = New System.Drawing.Point(110, 291)
        Me.lstFields.Name = "lstFields"
        Me.lstFields.Size = New System.Drawing.Size(43, 16)
        Me.lstFields.TabIndex = 23
        Me.lstFields.Visible = False
        '
        'Column2
        '
        Me.Column2.HeaderText = "Column2"
        Me.Column2.MaxInputLength = 50
        Me.Column2.Name = "Column2"
        Me.Column2.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.Column2.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Column1
        '
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.Column1.DefaultCellStyle = DataGridViewCellStyle2
        Me.Column1.HeaderText = "Column1"
        Me.Column1.Name = "Column1"
        Me.Column1.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Column1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column1.Width = 50
        '
        'Column3
        '
        Me.Column3.FillWeight = 80.0!
        Me.Column3.HeaderText = "Column3"
        Me.Column3.MaxInputLength = 3
        Me.Column3.Name = "Column3"
        Me.Column3.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column3.Width = 50
        '
        'Column4
        '
        Me.Column4.HeaderText = "Column4"
        Me.Column4.MaxInputLength = 2
        Me.Column4.Name = "Column4"
        Me.Column4.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column4.Width = 50
        '
        'GenerateWizard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(484, 308)
        Me.Controls.Add(Me.lstOptions)
        Me.Controls.Add(Me.lstFields)
        Me.Controls.Add(Me.Wizard1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.Name = "GenerateWizard"
        Me.Text = "Generate ASCII Table"
        Me.Wizard1.ResumeLayout(False)
        Me.WizardPage1.ResumeLayout(False)
        Me.WizardPage1.PerformLayout()
        Me.fraSRef.ResumeLayout(False)
        Me.fraSRef.PerformLayout()
        Me.WizardPage2.ResumeLayout(False)
        Me.WizardPage2.PerformLayout()
        CType(Me.pFlexGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Wizard1 As NorlaTro.Wizard
    Friend WithEvents WizardPage1 As NorlaTro.WizardPage
    Friend WithEvents DataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Public WithEvents cmdResultShape As System.Windows.Forms.Button
    Public WithEvents txtResult As System.Windows.Forms.TextBox
    Public WithEvents labS1 As System.Windows.Forms.Label
    Public WithEvents labS0 As System.Windows.Forms.Label
    Friend WithEvents WizardPage2 As NorlaTro.WizardPage
    Public WithEvents labFields As System.Windows.Forms.Label
    Friend WithEvents pFlexGrid As System.Windows.Forms.DataGridView
    Friend WithEvents lstOptions As System.Windows.Forms.ListBox
    Friend WithEvents lstFields As System.Windows.Forms.ListBox
    Friend WithEvents cmbType As System.Windows.Forms.ComboBox
    Public WithEvents labS2 As System.Windows.Forms.Label
    Public WithEvents cmdSource As System.Windows.Forms.Button
    Public WithEvents txtSource As System.Windows.Forms.TextBox
    Friend WithEvents fraSRef As System.Windows.Forms.GroupBox
    Friend WithEvents cmdSRef As System.Windows.Forms.Button
    Friend WithEvents labSRef As System.Windows.Forms.Label
    Friend WithEvents chkClose As System.Windows.Forms.CheckBox
    Friend WithEvents cmdPreview As System.Windows.Forms.Button
    Friend WithEvents chkAtt As System.Windows.Forms.CheckBox
    Friend WithEvents Column2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column4 As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
End Namespace
