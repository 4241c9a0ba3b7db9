Namespace RaldeLia
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ExportToGoogleWizard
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ExportToGoogleWizard))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Me.FileSaveDialog = New System.Windows.Forms.SaveFileDialog
        Me.layerDataset = New System.Data.DataSet
        Me.layersTable = New System.Data.DataTable
        Me.Layer = New System.Data.DataColumn
        Me.cName = New System.Data.DataColumn
        Me.Transp = New System.Data.DataColumn
        Me.ZFrom = New System.Data.DataColumn
        Me.ZValue = New System.Data.DataColumn
        Me.ZUnits = New System.Data.DataColumn
        Me.Altitude = New System.Data.DataColumn
        Me.Extrude = New System.Data.DataColumn
        Me.Symbol = New System.Data.DataColumn
        Me.cScale = New System.Data.DataColumn
        Me.Label = New System.Data.DataColumn
        Me.lstOptions = New System.Windows.Forms.ListBox
        Me.lstSymbols = New System.Windows.Forms.ListView
        Me.symbolImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.Wizard1 = New NorlaTro.Wizard
        Me.WizardPage1 = New NorlaTro.WizardPage
        Me.cmdResultShape = New System.Windows.Forms.Button
        Me.txtResult = New System.Windows.Forms.TextBox
        Me.txtPrec = New System.Windows.Forms.TextBox
        Me.lblPrec = New System.Windows.Forms.Label
        Me.fraOptions = New System.Windows.Forms.GroupBox
        Me.opVis = New System.Windows.Forms.RadioButton
        Me.opSel = New System.Windows.Forms.RadioButton
        Me.opDef = New System.Windows.Forms.RadioButton
        Me.opAll = New System.Windows.Forms.RadioButton
        Me.txtName = New System.Windows.Forms.TextBox
        Me.txtDescription = New System.Windows.Forms.TextBox
        Me.labS2 = New System.Windows.Forms.Label
        Me.labS1 = New System.Windows.Forms.Label
        Me.labS0 = New System.Windows.Forms.Label
        Me.WizardPage2 = New NorlaTro.WizardPage
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.labHelp = New System.Windows.Forms.Label
        Me.pFlexGrid = New System.Windows.Forms.DataGridView
        Me.LayerDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.CNameDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.TranspDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.ZFromDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.ZValueDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.ZUnitsDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.AltitudeDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.ExtrudeDataGridViewCheckBoxColumn = New System.Windows.Forms.DataGridViewCheckBoxColumn
        Me.LabelDataGridViewCheckBoxColumn = New System.Windows.Forms.DataGridViewCheckBoxColumn
        Me.SymbolDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.CScaleDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        CType(Me.layerDataset, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.layersTable, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Wizard1.SuspendLayout()
        Me.WizardPage1.SuspendLayout()
        Me.fraOptions.SuspendLayout()
        Me.WizardPage2.SuspendLayout()
        Me.Panel1.SuspendLayout()
        CType(Me.pFlexGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'layerDataset
        '
        Me.layerDataset.DataSetName = "DataSet1"
        Me.layerDataset.Tables.AddRange(New System.Data.DataTable() {Me.layersTable})
        '
        'layersTable
        '
        Me.layersTable.Columns.AddRange(New System.Data.DataColumn() {Me.Layer, Me.cName, Me.Transp, Me.ZFrom, Me.ZValue, Me.ZUnits, Me.Altitude, Me.Extrude, Me.Symbol, Me.cScale, Me.Label})
        Me.layersTable.TableName = "LayersTable"
        '
        'Layer
        '
        Me.Layer.ColumnName = "Layer"
        '
        'cName
        '
        Me.cName.Caption = "Name"
        Me.cName.ColumnName = "cName"
        '
        'Transp
        '
        Me.Transp.Caption = LocalStrings.GetText(141589)
        Me.Transp.ColumnName = LocalStrings.GetText(141589)
        Me.Transp.DataType = GetType(Short)
        Me.Transp.DefaultValue = CType(0, Short)
        '
        'ZFrom
        '
        Me.ZFrom.Caption = "Z Based on"
        Me.ZFrom.ColumnName = LocalStrings.GetText(141613)
        '
        'ZValue
        '
        Me.ZValue.Caption = "Constant"
        Me.ZValue.ColumnName = "Constant"
        '
        'ZUnits
        '
        Me.ZUnits.Caption = "Units"
        Me.ZUnits.ColumnName = "Units"
        '
        'Altitude
        '
        Me.Altitude.Caption = "Mode"
        Me.Altitude.ColumnName = "Mode"
        '
        'Extrude
        '
        Me.Extrude.Caption = "Extrude"
        Me.Extrude.ColumnName = "Extrude"
        Me.Extrude.DataType = GetType(Boolean)
        Me.Extrude.DefaultValue = False
        '
        'Symbol
        '
        Me.Symbol.Caption = "Symbol"
        Me.Symbol.ColumnName = "Symbol"
        '
        'cScale
        '
        Me.cScale.Caption = "ScaleVis"
        Me.cScale.ColumnName = "ScaleVis"
        Me.cScale.DataType = GetType(Double)
        Me.cScale.DefaultValue = 0.8
        '
        'Label
        '
        Me.Label.Caption = LocalStrings.GetText(7489)
        Me.Label.ColumnName = LocalStrings.GetText(7489)
        Me.Label.DataType = GetType(Boolean)
        Me.Label.DefaultValue = False
        '
        'lstOptions
        '
        Me.lstOptions.Font = New System.Drawing.Font("Verdana", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstOptions.FormattingEnabled = True
        Me.lstOptions.ItemHeight = 12
        Me.lstOptions.Location = New System.Drawing.Point(86, 1)
        Me.lstOptions.Name = "lstOptions"
        Me.lstOptions.Size = New System.Drawing.Size(49, 16)
        Me.lstOptions.TabIndex = 21
        Me.lstOptions.Visible = False
        '
        'lstSymbols
        '
        Me.lstSymbols.FullRowSelect = True
        Me.lstSymbols.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.lstSymbols.Location = New System.Drawing.Point(474, 214)
        Me.lstSymbols.MultiSelect = False
        Me.lstSymbols.Name = "lstSymbols"
        Me.lstSymbols.Size = New System.Drawing.Size(80, 80)
        Me.lstSymbols.SmallImageList = Me.symbolImageList
        Me.lstSymbols.TabIndex = 22
        Me.lstSymbols.UseCompatibleStateImageBehavior = False
        Me.lstSymbols.View = System.Windows.Forms.View.Details
        Me.lstSymbols.Visible = False
        '
        'symbolImageList
        '
        Me.symbolImageList.ImageStream = CType(resources.GetObject("symbolImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.symbolImageList.TransparentColor = System.Drawing.Color.Transparent
        Me.symbolImageList.Images.SetKeyName(0, "Recurso 1.bmp")
        Me.symbolImageList.Images.SetKeyName(1, "RotatingRec.bmp")
        Me.symbolImageList.Images.SetKeyName(2, "Points_Esri.png")
        Me.symbolImageList.Images.SetKeyName(3, "point.png")
        Me.symbolImageList.Images.SetKeyName(4, "point2.png")
        Me.symbolImageList.Images.SetKeyName(5, "point3.png")
        Me.symbolImageList.Images.SetKeyName(6, "point4.png")
        Me.symbolImageList.Images.SetKeyName(7, "line1.png")
        Me.symbolImageList.Images.SetKeyName(8, "line2.png")
        Me.symbolImageList.Images.SetKeyName(9, "line3.png")
        Me.symbolImageList.Images.SetKeyName(10, "line4.png")
        Me.symbolImageList.Images.SetKeyName(11, "line5.png")
        '
        'Wizard1
        '
        Me.Wizard1.Controls.Add(Me.WizardPage1)
        Me.Wizard1.Controls.Add(Me.WizardPage2)
        Me.Wizard1.HelpTitle = "Export Your MXD to Google Earth Viewer"
        Me.Wizard1.Location = New System.Drawing.Point(9, 12)
        Me.Wizard1.MaximumSize = New System.Drawing.Size(680, 290)
        Me.Wizard1.MinimumSize = New System.Drawing.Size(460, 290)
        Me.Wizard1.Name = "Wizard1"
        Me.Wizard1.Pages.Add(Me.WizardPage1)
        Me.Wizard1.Pages.Add(Me.WizardPage2)
        Me.Wizard1.Size = New System.Drawing.Size(680, 290)
        Me.Wizard1.StartItemIndex = 0
        Me.Wizard1.TabIndex = 0
        '
        'WizardPage1
        '
        Me.WizardPage1.BackEnabled = True
        Me.WizardPage1.Controls.Add(Me.cmdResultShape)
        Me.WizardPage1.Controls.Add(Me.txtResult)
        Me.WizardPage1.Controls.Add(Me.txtPrec)
        Me.WizardPage1.Controls.Add(Me.lblPrec)
        Me.WizardPage1.Controls.Add(Me.fraOptions)
        Me.WizardPage1.Controls.Add(Me.txtName)
        Me.WizardPage1.Controls.Add(Me.txtDescription)
        Me.WizardPage1.Controls.Add(Me.labS2)
        Me.WizardPage1.Controls.Add(Me.labS1)
        Me.WizardPage1.Controls.Add(Me.labS0)
        Me.WizardPage1.FinishEnabled = False
        Me.WizardPage1.HelpText = "General Configuration for Google Earth Export" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Here you Can configure Your Data and Map on Google Earth." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "The name is used to save the map, as does the descr" & _
            "iption in Google."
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
        Me.cmdResultShape.Font = New System.Drawing.Font("Verdana", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdResultShape.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdResultShape.Image = CType(resources.GetObject("cmdResultShape.Image"), System.Drawing.Image)
        Me.cmdResultShape.Location = New System.Drawing.Point(241, 107)
        Me.cmdResultShape.Name = "cmdResultShape"
        Me.cmdResultShape.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdResultShape.Size = New System.Drawing.Size(25, 21)
        Me.cmdResultShape.TabIndex = 19
        Me.cmdResultShape.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdResultShape.UseVisualStyleBackColor = False
        '
        'txtResult
        '
        Me.txtResult.AcceptsReturn = True
        Me.txtResult.BackColor = System.Drawing.SystemColors.Window
        Me.txtResult.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtResult.Enabled = False
        Me.txtResult.Font = New System.Drawing.Font("Verdana", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtResult.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtResult.Location = New System.Drawing.Point(15, 108)
        Me.txtResult.MaxLength = 0
        Me.txtResult.Name = "txtResult"
        Me.txtResult.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtResult.Size = New System.Drawing.Size(220, 20)
        Me.txtResult.TabIndex = 18
        '
        'txtPrec
        '
        Me.txtPrec.Location = New System.Drawing.Point(253, 174)
        Me.txtPrec.Name = "txtPrec"
        Me.txtPrec.Size = New System.Drawing.Size(22, 20)
        Me.txtPrec.TabIndex = 41
        Me.txtPrec.Text = "18"
        '
        'lblPrec
        '
        Me.lblPrec.AutoSize = True
        Me.lblPrec.Location = New System.Drawing.Point(12, 178)
        Me.lblPrec.Name = "lblPrec"
        Me.lblPrec.Size = New System.Drawing.Size(235, 13)
        Me.lblPrec.TabIndex = 40
        Me.lblPrec.Text = "Export precision ( number of Figures after the comma)"
        '
        'fraOptions
        '
        Me.fraOptions.Controls.Add(Me.opVis)
        Me.fraOptions.Controls.Add(Me.opSel)
        Me.fraOptions.Controls.Add(Me.opDef)
        Me.fraOptions.Controls.Add(Me.opAll)
        Me.fraOptions.Location = New System.Drawing.Point(6, 130)
        Me.fraOptions.Name = "fraOptions"
        Me.fraOptions.Size = New System.Drawing.Size(273, 38)
        Me.fraOptions.TabIndex = 39
        Me.fraOptions.TabStop = False
        Me.fraOptions.Text = "Visible/Selected/Definition Queries"
        '
        'opVis
        '
        Me.opVis.AutoSize = True
        Me.opVis.Location = New System.Drawing.Point(205, 17)
        Me.opVis.Name = "opVis"
        Me.opVis.Size = New System.Drawing.Size(55, 17)
        Me.opVis.TabIndex = 4
        Me.opVis.Text = "Visible"
        Me.opVis.UseVisualStyleBackColor = True
        '
        'opSel
        '
        Me.opSel.AutoSize = True
        Me.opSel.Location = New System.Drawing.Point(129, 17)
        Me.opSel.Name = "opSel"
        Me.opSel.Size = New System.Drawing.Size(69, 17)
        Me.opSel.TabIndex = 3
        Me.opSel.Text = "Selected"
        Me.opSel.UseVisualStyleBackColor = True
        '
        'opDef
        '
        Me.opDef.AutoSize = True
        Me.opDef.Font = New System.Drawing.Font("Verdana", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.opDef.Location = New System.Drawing.Point(54, 17)
        Me.opDef.Name = "opDef"
        Me.opDef.Size = New System.Drawing.Size(69, 17)
        Me.opDef.TabIndex = 2
        Me.opDef.Text = "Definition"
        Me.opDef.UseVisualStyleBackColor = True
        '
        'opAll
        '
        Me.opAll.AutoSize = True
        Me.opAll.Checked = True
        Me.opAll.Font = New System.Drawing.Font("Verdana", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.opAll.Location = New System.Drawing.Point(12, 17)
        Me.opAll.Name = "opAll"
        Me.opAll.Size = New System.Drawing.Size(36, 17)
        Me.opAll.TabIndex = 0
        Me.opAll.TabStop = True
        Me.opAll.Text = "All"
        Me.opAll.UseVisualStyleBackColor = True
        '
        'txtName
        '
        Me.txtName.Location = New System.Drawing.Point(15, 28)
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(251, 20)
        Me.txtName.TabIndex = 31
        '
        'txtDescription
        '
        Me.txtDescription.Location = New System.Drawing.Point(15, 68)
        Me.txtDescription.Name = "txtDescription"
        Me.txtDescription.Size = New System.Drawing.Size(251, 20)
        Me.txtDescription.TabIndex = 28
        '
        'labS2
        '
        Me.labS2.BackColor = System.Drawing.SystemColors.Control
        Me.labS2.Cursor = System.Windows.Forms.Cursors.Default
        Me.labS2.Font = New System.Drawing.Font("Verdana", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS2.Location = New System.Drawing.Point(12, 92)
        Me.labS2.Name = "labS2"
        Me.labS2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS2.Size = New System.Drawing.Size(254, 17)
        Me.labS2.TabIndex = 20
        Me.labS2.Text = "Name in Google Earth Viewer"
        '
        'labS1
        '
        Me.labS1.BackColor = System.Drawing.SystemColors.Control
        Me.labS1.Cursor = System.Windows.Forms.Cursors.Default
        Me.labS1.Font = New System.Drawing.Font("Verdana", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS1.Location = New System.Drawing.Point(12, 52)
        Me.labS1.Name = "labS1"
        Me.labS1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS1.Size = New System.Drawing.Size(254, 17)
        Me.labS1.TabIndex = 16
        Me.labS1.Text = "Name to save the Map (.KMZ)"
        '
        'labS0
        '
        Me.labS0.BackColor = System.Drawing.SystemColors.Control
        Me.labS0.Cursor = System.Windows.Forms.Cursors.Default
        Me.labS0.Font = New System.Drawing.Font("Verdana", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS0.Location = New System.Drawing.Point(12, 12)
        Me.labS0.Name = "labS0"
        Me.labS0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS0.Size = New System.Drawing.Size(254, 17)
        Me.labS0.TabIndex = 15
        Me.labS0.Text = "Description (only for the internal .MXD)"
        '
        'WizardPage2
        '
        Me.WizardPage2.BackEnabled = True
        Me.WizardPage2.Controls.Add(Me.Panel1)
        Me.WizardPage2.Controls.Add(Me.pFlexGrid)
        Me.WizardPage2.FinishEnabled = False
        Me.WizardPage2.HelpText = "Select a layer to view its description" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Work on the grid to define each layer information and style"
        Me.WizardPage2.Location = New System.Drawing.Point(0, 50)
        Me.WizardPage2.Name = "WizardPage2"
        Me.WizardPage2.NextEnabled = False
        Me.WizardPage2.Size = New System.Drawing.Size(285, 200)
        Me.WizardPage2.TabIndex = 22
        Me.WizardPage2.TabStop = False
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.SystemColors.Info
        Me.Panel1.Controls.Add(Me.labHelp)
        Me.Panel1.Location = New System.Drawing.Point(5, 134)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(660, 60)
        Me.Panel1.TabIndex = 1
        '
        'labHelp
        '
        Me.labHelp.Location = New System.Drawing.Point(5, 5)
        Me.labHelp.Name = "labHelp"
        Me.labHelp.Size = New System.Drawing.Size(650, 50)
        Me.labHelp.TabIndex = 0
        '
        'pFlexGrid
        '
        Me.pFlexGrid.AllowUserToAddRows = False
        Me.pFlexGrid.AllowUserToDeleteRows = False
        Me.pFlexGrid.AllowUserToResizeColumns = False
        Me.pFlexGrid.AllowUserToResizeRows = False
        Me.pFlexGrid.AutoGenerateColumns = False
        Me.pFlexGrid.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.pFlexGrid.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.pFlexGrid.ColumnHeadersHeight = 20
        Me.pFlexGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.pFlexGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.LayerDataGridViewTextBoxColumn, Me.CNameDataGridViewTextBoxColumn, Me.TranspDataGridViewTextBoxColumn, Me.ZFromDataGridViewTextBoxColumn, Me.ZValueDataGridViewTextBoxColumn, Me.ZUnitsDataGridViewTextBoxColumn, Me.AltitudeDataGridViewTextBoxColumn, Me.ExtrudeDataGridViewCheckBoxColumn, Me.LabelDataGridViewCheckBoxColumn, Me.SymbolDataGridViewTextBoxColumn, Me.CScaleDataGridViewTextBoxColumn})
        Me.pFlexGrid.DataMember = "LayersTable"
        Me.pFlexGrid.DataSource = Me.layerDataset
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.pFlexGrid.DefaultCellStyle = DataGridViewCellStyle2
        Me.pFlexGrid.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        Me.pFlexGrid.Location = New System.Drawing.Point(5, 8)
        Me.pFlexGrid.Margin = New System.Windows.Forms.Padding(0)
        Me.pFlexGrid.MultiSelect = False
        Me.pFlexGrid.Name = "pFlexGrid"
        Me.pFlexGrid.RowHeadersVisible = False
        Me.pFlexGrid.RowTemplate.Height = 20
        Me.pFlexGrid.RowTemplate.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.pFlexGrid.ShowRowErrors = False
        Me.pFlexGrid.Size = New System.Drawing.Size(660, 122)
        Me.pFlexGrid.TabIndex = 0
        Me.pFlexGrid.Visible = False
        '
        'LayerDataGridViewTextBoxColumn
        '
        Me.LayerDataGridViewTextBoxColumn.DataPropertyName = "Layer"
        Me.LayerDataGridViewTextBoxColumn.HeaderText = "Layer"
        Me.LayerDataGridViewTextBoxColumn.Name = "LayerDataGridViewTextBoxColumn"
        Me.LayerDataGridViewTextBoxColumn.ReadOnly = True
        Me.LayerDataGridViewTextBoxColumn.Width = 90
        '
        'CNameDataGridViewTextBoxColumn
        '
        Me.CNameDataGridViewTextBoxColumn.DataPropertyName = "cName"
        Me.CNameDataGridViewTextBoxColumn.HeaderText = "Name"
        Me.CNameDataGridViewTextBoxColumn.Name = "CNameDataGridViewTextBoxColumn"
        Me.CNameDataGridViewTextBoxColumn.ReadOnly = True
        Me.CNameDataGridViewTextBoxColumn.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.CNameDataGridViewTextBoxColumn.Width = 90
        '
        'TranspDataGridViewTextBoxColumn
        '
        Me.TranspDataGridViewTextBoxColumn.DataPropertyName = LocalStrings.GetText(141589)
        Me.TranspDataGridViewTextBoxColumn.HeaderText = LocalStrings.GetText(141589)
        Me.TranspDataGridViewTextBoxColumn.Name = "TranspDataGridViewTextBoxColumn"
        Me.TranspDataGridViewTextBoxColumn.Width = 50
        '
        'ZFromDataGridViewTextBoxColumn
        '
        Me.ZFromDataGridViewTextBoxColumn.DataPropertyName = LocalStrings.GetText(141613)
        Me.ZFromDataGridViewTextBoxColumn.HeaderText = LocalStrings.GetText(141613)
        Me.ZFromDataGridViewTextBoxColumn.Name = "ZFromDataGridViewTextBoxColumn"
        Me.ZFromDataGridViewTextBoxColumn.ReadOnly = True
        Me.ZFromDataGridViewTextBoxColumn.Width = 45
        '
        'ZValueDataGridViewTextBoxColumn
        '
        Me.ZValueDataGridViewTextBoxColumn.DataPropertyName = "Constant"
        Me.ZValueDataGridViewTextBoxColumn.HeaderText = "Constant"
        Me.ZValueDataGridViewTextBoxColumn.Name = "ZValueDataGridViewTextBoxColumn"
        Me.ZValueDataGridViewTextBoxColumn.Width = 80
        '
        'ZUnitsDataGridViewTextBoxColumn
        '
        Me.ZUnitsDataGridViewTextBoxColumn.DataPropertyName = "Units"
        Me.ZUnitsDataGridViewTextBoxColumn.HeaderText = "Units"
        Me.ZUnitsDataGridViewTextBoxColumn.Name = "ZUnitsDataGridViewTextBoxColumn"
        Me.ZUnitsDataGridViewTextBoxColumn.ReadOnly = True
        Me.ZUnitsDataGridViewTextBoxColumn.Width = 45
        '
        'AltitudeDataGridViewTextBoxColumn
        '
        Me.AltitudeDataGridViewTextBoxColumn.DataPropertyName = "Mode"
        Me.AltitudeDataGridViewTextBoxColumn.HeaderText = "Mode"
        Me.AltitudeDataGridViewTextBoxColumn.Name = "AltitudeDataGridViewTextBoxColumn"
        Me.AltitudeDataGridViewTextBoxColumn.ReadOnly = True
        Me.AltitudeDataGridViewTextBoxColumn.Width = 50
        '
        'ExtrudeDataGridViewCheckBoxColumn
        '
        Me.ExtrudeDataGridViewCheckBoxColumn.DataPropertyName = "Extrude"
        Me.ExtrudeDataGridViewCheckBoxColumn.HeaderText = "Extrude"
        Me.ExtrudeDataGridViewCheckBoxColumn.Name = "ExtrudeDataGridViewCheckBoxColumn"
        Me.ExtrudeDataGridViewCheckBoxColumn.Width = 50
        '
        'LabelDataGridViewCheckBoxColumn
        '
        Me.LabelDataGridViewCheckBoxColumn.DataPropertyName = LocalStrings.GetText(7489)
        Me.LabelDataGridViewCheckBoxColumn.HeaderText = LocalStrings.GetText(7489)
        Me.LabelDataGridViewCheckBoxColumn.Name = "LabelDataGridViewCheckBoxColumn"
        Me.LabelDataGridViewCheckBoxColumn.Width = 40
        '
        'SymbolDataGridViewTextBoxColumn
        '
        Me.SymbolDataGridViewTextBoxColumn.DataPropertyName = "Symbol"
        Me.SymbolDataGridViewTextBoxColumn.HeaderText = "Symbol"
        Me.SymbolDataGridViewTextBoxColumn.Name = "SymbolDataGridViewTextBoxColumn"
        Me.SymbolDataGridViewTextBoxColumn.ReadOnly = True
        Me.SymbolDataGridViewTextBoxColumn.Width = 70
        '
        'CScaleDataGridViewTextBoxColumn
        '
        Me.CScaleDataGridViewTextBoxColumn.DataPropertyName = "ScaleVis"
        Me.CScaleDataGridViewTextBoxColumn.HeaderText = "Scale"
        Me.CScaleDataGridViewTextBoxColumn.Name = "CScaleDataGridViewTextBoxColumn"
        Me.CScaleDataGridViewTextBoxColumn.Width = 40
        '
        'ExportToGoogleWizard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(694, 308)
        Me.Controls.Add(Me.lstSymbols)
        Me.Controls.Add(Me.lstOptions)
        Me.Controls.Add(Me.Wizard1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximumSize = New System.Drawing.Size(700, 340)
        Me.MinimumSize = New System.Drawing.Size(700, 340)
        Me.Name = "ExportToGoogleWizard"
        Me.ShowInTaskbar = False
        Me.Text = "Export MXD to Google Earth KML"
        CType(Me.layerDataset, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.layersTable, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Wizard1.ResumeLayout(False)
        Me.WizardPage1.ResumeLayout(False)
        Me.WizardPage1.PerformLayout()
        Me.fraOptions.ResumeLayout(False)
        Me.fraOptions.PerformLayout()
        Me.WizardPage2.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        CType(Me.pFlexGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Wizard1 As NorlaTro.Wizard
    Friend WithEvents WizardPage1 As NorlaTro.WizardPage
    Public WithEvents cmdResultShape As System.Windows.Forms.Button
    Public WithEvents txtResult As System.Windows.Forms.TextBox
    Public WithEvents labS1 As System.Windows.Forms.Label
    Public WithEvents labS0 As System.Windows.Forms.Label
    Public WithEvents labS2 As System.Windows.Forms.Label
    Friend WithEvents txtDescription As System.Windows.Forms.TextBox
    Friend WithEvents txtName As System.Windows.Forms.TextBox
    Friend WithEvents FileSaveDialog As System.Windows.Forms.SaveFileDialog
    Friend WithEvents fraOptions As System.Windows.Forms.GroupBox
    Friend WithEvents opVis As System.Windows.Forms.RadioButton
    Friend WithEvents opSel As System.Windows.Forms.RadioButton
    Friend WithEvents opDef As System.Windows.Forms.RadioButton
    Friend WithEvents opAll As System.Windows.Forms.RadioButton
    Friend WithEvents txtPrec As System.Windows.Forms.TextBox
    Friend WithEvents lblPrec As System.Windows.Forms.Label
    Friend WithEvents WizardPage2 As NorlaTro.WizardPage
    Friend WithEvents layerDataset As System.Data.DataSet
    Friend WithEvents layersTable As System.Data.DataTable
    Friend WithEvents Layer As System.Data.DataColumn
    Friend WithEvents cName As System.Data.DataColumn
    Friend WithEvents Transp As System.Data.DataColumn
    Friend WithEvents ZFrom As System.Data.DataColumn
    Friend WithEvents ZValue As System.Data.DataColumn
    Friend WithEvents ZUnits As System.Data.DataColumn
    Friend WithEvents Altitude As System.Data.DataColumn
    Friend WithEvents pFlexGrid As System.Windows.Forms.DataGridView
    Friend WithEvents lstOptions As System.Windows.Forms.ListBox
    Friend WithEvents Extrude As System.Data.DataColumn
    Friend WithEvents Symbol As System.Data.DataColumn
    Friend WithEvents cScale As System.Data.DataColumn
    Friend WithEvents Label As System.Data.DataColumn
    Friend WithEvents lstSymbols As System.Windows.Forms.ListView
    Friend WithEvents symbolImageList As System.Windows.Forms.ImageList
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents labHelp As System.Windows.Forms.Label
    Friend WithEvents LayerDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CNameDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TranspDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ZFromDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ZValueDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ZUnitsDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents AltitudeDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ExtrudeDataGridViewCheckBoxColumn As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents LabelDataGridViewCheckBoxColumn As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents SymbolDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CScaleDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
End Namespace
