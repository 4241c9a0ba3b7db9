Imports System.ComponentModel
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports System.Data.OleDb

Namespace RaldeLia
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SplitPolylineBasicWizard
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
    Private components As IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SplitPolylineBasicWizard))
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Me.Wizard1 = New NorlaTro.Wizard
        Me.WizardPage1 = New NorlaTro.WizardPage
        Me.cmdResultShape = New System.Windows.Forms.Button
        Me.txtResult = New System.Windows.Forms.TextBox
        Me.cmbLay = New System.Windows.Forms.ComboBox
        Me.labS1 = New System.Windows.Forms.Label
        Me.labS0 = New System.Windows.Forms.Label
        Me.WizardPage2 = New NorlaTro.WizardPage
        Me.lblUnits = New System.Windows.Forms.Label
        Me.chkSel = New System.Windows.Forms.CheckBox
        Me.fraOptions = New System.Windows.Forms.GroupBox
        Me.opVE = New System.Windows.Forms.RadioButton
        Me.opEqual = New System.Windows.Forms.RadioButton
        Me.txtLength = New System.Windows.Forms.TextBox
        Me.txtSegments = New System.Windows.Forms.TextBox
        Me.txtVertices = New System.Windows.Forms.TextBox
        Me.opLength = New System.Windows.Forms.RadioButton
        Me.opSegments = New System.Windows.Forms.RadioButton
        Me.opVertices = New System.Windows.Forms.RadioButton
        Me.opAll = New System.Windows.Forms.RadioButton
        Me.labS2 = New System.Windows.Forms.Label
        Me.WizardPage3 = New NorlaTro.WizardPage
        Me.Label3 = New System.Windows.Forms.Label
        Me.pFlexGrid = New System.Windows.Forms.DataGridView
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn3 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.lstOptions = New System.Windows.Forms.ListBox
        Me.lstFields = New System.Windows.Forms.ListBox
        Me.Column1 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column2 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.PairedField = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Wizard1.SuspendLayout()
        Me.WizardPage1.SuspendLayout()
        Me.WizardPage2.SuspendLayout()
        Me.fraOptions.SuspendLayout()
        Me.WizardPage3.SuspendLayout()
        CType(Me.pFlexGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Wizard1
        '
        Me.Wizard1.Controls.Add(Me.WizardPage1)
        Me.Wizard1.Controls.Add(Me.WizardPage2)
        Me.Wizard1.Controls.Add(Me.WizardPage3)
        Me.Wizard1.HelpTitle = Global.My.Resources.Resource.Step
        Me.Wizard1.Location = New System.Drawing.Point(12, 12)
        Me.Wizard1.MaximumSize = New System.Drawing.Size(460, 290)
        Me.Wizard1.MinimumSize = New System.Drawing.Size(460, 290)
        Me.Wizard1.Name = Global.My.Resources.Resource.____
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
        Me.WizardPage1.HelpText = Global.My.Resources.Resource.Result_feature_class_in_which_to_save_las_results
        Me.WizardPage1.Location = New System.Drawing.Point(0, 50)
        Me.WizardPage1.Name = Global.My.Resources.Resource.______
        Me.WizardPage1.NextEnabled = False
        Me.WizardPage1.Size = New System.Drawing.Size(285, 200)
        Me.WizardPage1.TabIndex = 21
        Me.WizardPage1.TabStop = False
        '
        'cmdResultShape
        '
        Me.cmdResultShape.BackColor = System.Drawing.SystemColors.Control
        Me.cmdResultShape.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdResultShape.Font = New System.Drawing.Font(Global.My.Resources.Resource.Microsoft_Sans_Serif, 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdResultShape.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdResultShape.Image = CType(resources.GetObject(Global.My.Resources.Resource._12), System.Drawing.Image)
        Me.cmdResultShape.Location = New System.Drawing.Point(244, 139)
        Me.cmdResultShape.Name = Global.My.Resources.Resource.__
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
        Me.txtResult.Font = New System.Drawing.Font(Global.My.Resources.Resource.Microsoft_Sans_Serif, 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtResult.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtResult.Location = New System.Drawing.Point(15, 140)
        Me.txtResult.MaxLength = 0
        Me.txtResult.Name = Global.My.Resources.Resource.____2
        Me.txtResult.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtResult.Size = New System.Drawing.Size(223, 20)
        Me.txtResult.TabIndex = 26
        Me.txtResult.Visible = False
        '
        'cmbLay
        '
        Me.cmbLay.BackColor = System.Drawing.SystemColors.Window
        Me.cmbLay.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbLay.Font = New System.Drawing.Font(Global.My.Resources.Resource.Microsoft_Sans_Serif, 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbLay.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbLay.Location = New System.Drawing.Point(15, 60)
        Me.cmbLay.Name = Global.My.Resources.Resource.___
        Me.cmbLay.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbLay.Size = New System.Drawing.Size(254, 22)
        Me.cmbLay.TabIndex = 25
        '
        'labS1
        '
        Me.labS1.BackColor = System.Drawing.SystemColors.Control
        Me.labS1.Cursor = System.Windows.Forms.Cursors.Default
        Me.labS1.Font = New System.Drawing.Font(Global.My.Resources.Resource.Microsoft_Sans_Serif, 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS1.Location = New System.Drawing.Point(15, 105)
        Me.labS1.Name = Global.My.Resources.Resource.____
        Me.labS1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS1.Size = New System.Drawing.Size(254, 17)
        Me.labS1.TabIndex = 24
        Me.labS1.Text = Global.My.Resources.Resource.Result_feature_class
        Me.labS1.Visible = False
        '
        'labS0
        '
        Me.labS0.BackColor = System.Drawing.SystemColors.Control
        Me.labS0.Cursor = System.Windows.Forms.Cursors.Default
        Me.labS0.Font = New System.Drawing.Font(Global.My.Resources.Resource.Microsoft_Sans_Serif, 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS0.Location = New System.Drawing.Point(15, 25)
        Me.labS0.Name = Global.My.Resources.Resource.____
        Me.labS0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS0.Size = New System.Drawing.Size(213, 17)
        Me.labS0.TabIndex = 23
        Me.labS0.Text = Global.My.Resources.Resource.Line_Layer
        '
        'WizardPage2
        '
        Me.WizardPage2.BackEnabled = True
        Me.WizardPage2.Controls.Add(Me.lblUnits)
        Me.WizardPage2.Controls.Add(Me.chkSel)
        Me.WizardPage2.Controls.Add(Me.fraOptions)
        Me.WizardPage2.Controls.Add(Me.txtLength)
        Me.WizardPage2.Controls.Add(Me.txtSegments)
        Me.WizardPage2.Controls.Add(Me.txtVertices)
        Me.WizardPage2.Controls.Add(Me.opLength)
        Me.WizardPage2.Controls.Add(Me.opSegments)
        Me.WizardPage2.Controls.Add(Me.opVertices)
        Me.WizardPage2.Controls.Add(Me.opAll)
        Me.WizardPage2.Controls.Add(Me.labS2)
        Me.WizardPage2.FinishEnabled = False
        Me.WizardPage2.HelpText = Global.My.Resources.Resource.Result_feature_class_in_which_to_save_las_results
        Me.WizardPage2.Location = New System.Drawing.Point(0, 50)
        Me.WizardPage2.Name = Global.My.Resources.Resource._____
        Me.WizardPage2.NextEnabled = False
        Me.WizardPage2.Size = New System.Drawing.Size(285, 200)
        Me.WizardPage2.TabIndex = 23
        Me.WizardPage2.TabStop = False
        '
        'lblUnits
        '
        Me.lblUnits.AutoSize = True
        Me.lblUnits.Location = New System.Drawing.Point(226, 106)
        Me.lblUnits.Name = Global.My.Resources.Resource._SCALE_
        Me.lblUnits.Size = New System.Drawing.Size(33, 13)
        Me.lblUnits.TabIndex = 40
        Me.lblUnits.Text = Global.My.Resources.Resource.Label16
        Me.lblUnits.Visible = False
        '
        'chkSel
        '
        Me.chkSel.AutoSize = True
        Me.chkSel.Location = New System.Drawing.Point(18, 175)
        Me.chkSel.Name = Global.My.Resources.Resource._____
        Me.chkSel.Size = New System.Drawing.Size(152, 17)
        Me.chkSel.TabIndex = 39
        Me.chkSel.Text = Global.My.Resources.Resource.Use_only_selected_features
        Me.chkSel.UseVisualStyleBackColor = True
        '
        'fraOptions
        '
        Me.fraOptions.Controls.Add(Me.opVE)
        Me.fraOptions.Controls.Add(Me.opEqual)
        Me.fraOptions.Location = New System.Drawing.Point(6, 129)
        Me.fraOptions.Name = Global.My.Resources.Resource.___
        Me.fraOptions.Size = New System.Drawing.Size(273, 40)
        Me.fraOptions.TabIndex = 38
        Me.fraOptions.TabStop = False
        Me.fraOptions.Text = Global.My.Resources.Resource.If_the_length_is_not_multiple_of_these_values_
        Me.fraOptions.Visible = False
        '
        'opVE
        '
        Me.opVE.AutoSize = True
        Me.opVE.Checked = True
        Me.opVE.Font = New System.Drawing.Font(Global.My.Resources.Resource.Arial, 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.opVE.Location = New System.Drawing.Point(121, 19)
        Me.opVE.Name = Global.My.Resources.Resource.___3
        Me.opVE.Size = New System.Drawing.Size(142, 17)
        Me.opVE.TabIndex = 2
        Me.opVE.TabStop = True
        Me.opVE.Text = Global.My.Resources.Resource.Introduce_to_the_closest_value
        Me.opVE.UseVisualStyleBackColor = True
        '
        'opEqual
        '
        Me.opEqual.AutoSize = True
        Me.opEqual.Font = New System.Drawing.Font(Global.My.Resources.Resource.Arial, 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.opEqual.Location = New System.Drawing.Point(12, 19)
        Me.opEqual.Name = Global.My.Resources.Resource._____
        Me.opEqual.Size = New System.Drawing.Size(84, 17)
        Me.opEqual.TabIndex = 0
        Me.opEqual.TabStop = True
        Me.opEqual.Text = Global.My.Resources.Resource.First_feature
        Me.opEqual.UseVisualStyleBackColor = True
        '
        'txtLength
        '
        Me.txtLength.Location = New System.Drawing.Point(128, 103)
        Me.txtLength.Name = Global.My.Resources.Resource.____
        Me.txtLength.Size = New System.Drawing.Size(92, 20)
        Me.txtLength.TabIndex = 37
        Me.txtLength.Visible = False
        '
        'txtSegments
        '
        Me.txtSegments.Location = New System.Drawing.Point(177, 80)
        Me.txtSegments.Name = Global.My.Resources.Resource.____
        Me.txtSegments.Size = New System.Drawing.Size(92, 20)
        Me.txtSegments.TabIndex = 36
        Me.txtSegments.Visible = False
        '
        'txtVertices
        '
        Me.txtVertices.Location = New System.Drawing.Point(177, 57)
        Me.txtVertices.Name = Global.My.Resources.Resource.____
        Me.txtVertices.Size = New System.Drawing.Size(92, 20)
        Me.txtVertices.TabIndex = 35
        Me.txtVertices.Visible = False
        '
        'opLength
        '
        Me.opLength.AutoSize = True
        Me.opLength.Location = New System.Drawing.Point(18, 104)
        Me.opLength.Name = Global.My.Resources.Resource._____1
        Me.opLength.Size = New System.Drawing.Size(104, 17)
        Me.opLength.TabIndex = 34
        Me.opLength.TabStop = True
        Me.opLength.Text = Global.My.Resources.Resource.X_by_new_line
        Me.opLength.UseVisualStyleBackColor = True
        '
        'opSegments
        '
        Me.opSegments.AutoSize = True
        Me.opSegments.Location = New System.Drawing.Point(18, 81)
        Me.opSegments.Name = Global.My.Resources.Resource.____
        Me.opSegments.Size = New System.Drawing.Size(151, 17)
        Me.opSegments.TabIndex = 33
        Me.opSegments.TabStop = True
        Me.opSegments.Text = Global.My.Resources.Resource.Each_X_segments_by_line
        Me.opSegments.UseVisualStyleBackColor = True
        '
        'opVertices
        '
        Me.opVertices.AutoSize = True
        Me.opVertices.Location = New System.Drawing.Point(18, 58)
        Me.opVertices.Name = Global.My.Resources.Resource.____
        Me.opVertices.Size = New System.Drawing.Size(153, 17)
        Me.opVertices.TabIndex = 32
        Me.opVertices.TabStop = True
        Me.opVertices.Text = Global.My.Resources.Resource.Each_X_vertices_by_line
        Me.opVertices.UseVisualStyleBackColor = True
        '
        'opAll
        '
        Me.opAll.AutoSize = True
        Me.opAll.Checked = True
        Me.opAll.Location = New System.Drawing.Point(18, 35)
        Me.opAll.Name = Global.My.Resources.Resource._____
        Me.opAll.Size = New System.Drawing.Size(87, 17)
        Me.opAll.TabIndex = 31
        Me.opAll.TabStop = True
        Me.opAll.Text = Global.My.Resources.Resource.Length_to_minimum
        Me.opAll.UseVisualStyleBackColor = True
        '
        'labS2
        '
        Me.labS2.BackColor = System.Drawing.SystemColors.Control
        Me.labS2.Cursor = System.Windows.Forms.Cursors.Default
        Me.labS2.Font = New System.Drawing.Font(Global.My.Resources.Resource.Microsoft_Sans_Serif, 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS2.Location = New System.Drawing.Point(15, 15)
        Me.labS2.Name = Global.My.Resources.Resource.__1
        Me.labS2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS2.Size = New System.Drawing.Size(254, 17)
        Me.labS2.TabIndex = 30
        Me.labS2.Text = Global.My.Resources.Resource.Split_criterium
        Me.labS2.Visible = False
        '
        'WizardPage3
        '
        Me.WizardPage3.BackEnabled = True
        Me.WizardPage3.Controls.Add(Me.Label3)
        Me.WizardPage3.Controls.Add(Me.pFlexGrid)
        Me.WizardPage3.FinishEnabled = False
        Me.WizardPage3.HelpText = Global.My.Resources.Resource.Result_feature_class_in_which_to_save_las_results
        Me.WizardPage3.Location = New System.Drawing.Point(0, 50)
        Me.WizardPage3.Name = Global.My.Resources.Resource.______
        Me.WizardPage3.NextEnabled = False
        Me.WizardPage3.Size = New System.Drawing.Size(285, 200)
        Me.WizardPage3.TabIndex = 24
        Me.WizardPage3.TabStop = False
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.Font = New System.Drawing.Font(Global.My.Resources.Resource.Microsoft_Sans_Serif, 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Location = New System.Drawing.Point(15, 18)
        Me.Label3.Name = Global.My.Resources.Resource.Label3
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(264, 17)
        Me.Label3.TabIndex = 20
        Me.Label3.Text = Global.My.Resources.Resource.Indicates_the_paired_fields_between_base_layer_and_polyline_layer
        '
        'pFlexGrid
        '
        Me.pFlexGrid.AllowUserToAddRows = False
        Me.pFlexGrid.AllowUserToDeleteRows = False
        Me.pFlexGrid.AllowUserToResizeRows = False
        Me.pFlexGrid.ColumnHeadersHeight = 20
        Me.pFlexGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.pFlexGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column1, Me.Column2, Me.PairedField})
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.Font = New System.Drawing.Font(Global.My.Resources.Resource.Arial, 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.pFlexGrid.DefaultCellStyle = DataGridViewCellStyle2
        Me.pFlexGrid.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        Me.pFlexGrid.Location = New System.Drawing.Point(6, 42)
        Me.pFlexGrid.MultiSelect = False
        Me.pFlexGrid.Name = Global.My.Resources.Resource.____
        Me.pFlexGrid.RowHeadersVisible = False
        Me.pFlexGrid.RowTemplate.Height = 18
        Me.pFlexGrid.RowTemplate.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.pFlexGrid.Size = New System.Drawing.Size(273, 140)
        Me.pFlexGrid.TabIndex = 21
        '
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.HeaderText = Global.My.Resources.Resource.__polyline
        Me.DataGridViewTextBoxColumn1.Name = Global.My.Resources.Resource.Column1
        Me.DataGridViewTextBoxColumn1.ReadOnly = True
        Me.DataGridViewTextBoxColumn1.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridViewTextBoxColumn1.Width = 80
        '
        'DataGridViewTextBoxColumn2
        '
        Me.DataGridViewTextBoxColumn2.HeaderText = Global.My.Resources.Resource.da___polyline
        Me.DataGridViewTextBoxColumn2.Name = Global.My.Resources.Resource.Column2
        Me.DataGridViewTextBoxColumn2.ReadOnly = True
        Me.DataGridViewTextBoxColumn2.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridViewTextBoxColumn2.Width = 150
        '
        'DataGridViewTextBoxColumn3
        '
        Me.DataGridViewTextBoxColumn3.HeaderText = Global.My.Resources.Resource.da______polyline
        Me.DataGridViewTextBoxColumn3.Name = Global.My.Resources.Resource.PairedField
        Me.DataGridViewTextBoxColumn3.ReadOnly = True
        Me.DataGridViewTextBoxColumn3.Visible = False
        Me.DataGridViewTextBoxColumn3.Width = 80
        '
        'lstOptions
        '
        Me.lstOptions.Font = New System.Drawing.Font(Global.My.Resources.Resource.Arial, 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstOptions.FormattingEnabled = True
        Me.lstOptions.ItemHeight = 12
        Me.lstOptions.Location = New System.Drawing.Point(110, 268)
        Me.lstOptions.Name = Global.My.Resources.Resource.OPT
        Me.lstOptions.Size = New System.Drawing.Size(43, 16)
        Me.lstOptions.TabIndex = 22
        Me.lstOptions.Visible = False
        '
        'lstFields
        '
        Me.lstFields.Font = New System.Drawing.Font(Global.My.Resources.Resource.Arial, 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstFields.FormattingEnabled = True
        Me.lstFields.ItemHeight = 12
        Me.lstFields.Location = New System.Drawing.Point(110, 291)
        Me.lstFields.Name = Global.My.Resources.Resource.____
        Me.lstFields.Size = New System.Drawing.Size(43, 16)
        Me.lstFields.TabIndex = 23
        Me.lstFields.Visible = False
        '
        'Column1
        '
        Me.Column1.HeaderText = Global.My.Resources.Resource.__polyline
        Me.Column1.Name = Global.My.Resources.Resource.Column3
        Me.Column1.ReadOnly = True
        Me.Column1.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Column1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column1.Width = 80
        '
        'Column2
        '
        Me.Column2.HeaderText = Global.My.Resources.Resource.da___polyline
        Me.Column2.Name = Global.My.Resources.Resource.Column4
        Me.Column2.ReadOnly = True
        Me.Column2.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.Column2.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column2.Width = 170
        '
        'PairedField
        '
        Me.PairedField.HeaderText = Global.My.Resources.Resource.da______polyline
        Me.PairedField.Name = Global.My.Resources.Resource.PairedField1
        Me.PairedField.ReadOnly = True
        Me.PairedField.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.PairedField.Visible = False
        Me.PairedField.Width = 80
        '
        'SplitPolylineBasicWizard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(484, 308)
        Me.Controls.Add(Me.lstOptions)
        Me.Controls.Add(Me.lstFields)
        Me.Controls.Add(Me.Wizard1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.Name = Global.My.Resources.Resource._________
        Me.Text = Global.My.Resources.Resource.Split_polyline_by_base_layer
        Me.Wizard1.ResumeLayout(False)
        Me.WizardPage1.ResumeLayout(False)
        Me.WizardPage1.PerformLayout()
        Me.WizardPage2.ResumeLayout(False)
        Me.WizardPage2.PerformLayout()
        Me.fraOptions.ResumeLayout(False)
        Me.fraOptions.PerformLayout()
        Me.WizardPage3.ResumeLayout(False)
        CType(Me.pFlexGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Wizard1 As NorlaTro.Wizard
    Friend WithEvents WizardPage1 As NorlaTro.WizardPage
    Friend WithEvents WizardPage2 As NorlaTro.WizardPage
    Friend WithEvents DataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Public WithEvents cmdResultShape As System.Windows.Forms.Button
    Public WithEvents txtResult As System.Windows.Forms.TextBox
    Public WithEvents cmbLay As System.Windows.Forms.ComboBox
    Public WithEvents labS1 As System.Windows.Forms.Label
    Public WithEvents labS0 As System.Windows.Forms.Label
    Public WithEvents labS2 As System.Windows.Forms.Label
    Friend WithEvents WizardPage3 As NorlaTro.WizardPage
    Public WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents pFlexGrid As System.Windows.Forms.DataGridView
    Friend WithEvents lstOptions As System.Windows.Forms.ListBox
    Friend WithEvents lstFields As System.Windows.Forms.ListBox
    Friend WithEvents opLength As System.Windows.Forms.RadioButton
    Friend WithEvents opSegments As System.Windows.Forms.RadioButton
    Friend WithEvents opVertices As System.Windows.Forms.RadioButton
    Friend WithEvents opAll As System.Windows.Forms.RadioButton
    Friend WithEvents txtLength As System.Windows.Forms.TextBox
    Friend WithEvents txtSegments As System.Windows.Forms.TextBox
    Friend WithEvents txtVertices As System.Windows.Forms.TextBox
    Friend WithEvents fraOptions As System.Windows.Forms.GroupBox
    Friend WithEvents opVE As System.Windows.Forms.RadioButton
    Friend WithEvents opEqual As System.Windows.Forms.RadioButton
    Friend WithEvents chkSel As System.Windows.Forms.CheckBox
    Friend WithEvents lblUnits As System.Windows.Forms.Label
    Friend WithEvents Column1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PairedField As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
End Namespace
