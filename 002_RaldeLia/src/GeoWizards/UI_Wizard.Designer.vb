Namespace GeoWizards
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UI_Wizard
    Inherits System.Windows.Forms.Form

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

    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.btnSettings = New System.Windows.Forms.Button
        Me.DataGridViewImageColumn1 = New System.Windows.Forms.DataGridViewImageColumn
        Me.btnLog = New System.Windows.Forms.Button
        Me.helpBrowser = New System.Windows.Forms.WebBrowser
        Me.picLogo = New System.Windows.Forms.PictureBox
        Me.pnlWizards = New System.Windows.Forms.Panel
        Me.bndPoints = New System.Windows.Forms.Button
        Me.bndConvert = New System.Windows.Forms.Button
        Me.bndPolygons = New System.Windows.Forms.Button
        Me.bndPolylines = New System.Windows.Forms.Button
        Me.dgvWizards = New System.Windows.Forms.DataGridView
        Me.grpGo = New System.Windows.Forms.GroupBox
        Me.btnGo = New System.Windows.Forms.Button
        Me.grpHelp = New System.Windows.Forms.GroupBox
        Me.pnlHelp = New System.Windows.Forms.Panel
        Me.bndInout = New System.Windows.Forms.Button
        Me.bndMisc = New System.Windows.Forms.Button
        Me.bndLinref = New System.Windows.Forms.Button
        Me.bndBasic = New System.Windows.Forms.Button
        Me.bndGeoproc = New System.Windows.Forms.Button
        Me.bndSurface = New System.Windows.Forms.Button
        Me.wizName = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.wizRun = New System.Windows.Forms.DataGridViewImageColumn
        Me.btnExpand = New System.Windows.Forms.Button
        Me.btnAbout = New System.Windows.Forms.Button
        Me.btnRegister = New System.Windows.Forms.Button
        Me.btnRequest = New System.Windows.Forms.Button
        CType(Me.picLogo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlWizards.SuspendLayout()
        CType(Me.dgvWizards, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpGo.SuspendLayout()
        Me.grpHelp.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnSettings
        '
        Me.btnSettings.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnSettings.BackColor = System.Drawing.Color.Transparent
        Me.btnSettings.FlatAppearance.BorderSize = 0
        Me.btnSettings.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSettings.Image = My.Resources.Resources.setting_up_16
        Me.btnSettings.Location = New System.Drawing.Point(48, 8)
        Me.btnSettings.Name = "btnSettings"
        Me.btnSettings.Size = New System.Drawing.Size(24, 23)
        Me.btnSettings.TabIndex = 0
        Me.btnSettings.UseVisualStyleBackColor = False
        '
        'DataGridViewImageColumn1
        '
        Me.DataGridViewImageColumn1.HeaderText = ""
        Me.DataGridViewImageColumn1.Name = "DataGridViewImageColumn1"
        Me.DataGridViewImageColumn1.Width = 8
        '
        'btnLog
        '
        Me.btnLog.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnLog.BackColor = System.Drawing.Color.Transparent
        Me.btnLog.FlatAppearance.BorderSize = 0
        Me.btnLog.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnLog.Image = My.Resources.Resources.log_16
        Me.btnLog.Location = New System.Drawing.Point(16, 8)
        Me.btnLog.Name = "btnLog"
        Me.btnLog.Size = New System.Drawing.Size(24, 23)
        Me.btnLog.TabIndex = 7
        Me.btnLog.UseVisualStyleBackColor = False
        '
        'helpBrowser
        '
        Me.helpBrowser.AllowWebBrowserDrop = False
        Me.helpBrowser.Dock = System.Windows.Forms.DockStyle.Fill
        Me.helpBrowser.Location = New System.Drawing.Point(2, 2)
        Me.helpBrowser.MinimumSize = New System.Drawing.Size(20, 20)
        Me.helpBrowser.Name = "helpBrowser"
        Me.helpBrowser.ScriptErrorsSuppressed = True
        Me.helpBrowser.Size = New System.Drawing.Size(137, 191)
        Me.helpBrowser.TabIndex = 0
        '
        'picLogo
        '
        Me.picLogo.BackColor = System.Drawing.Color.Transparent
        Me.picLogo.Image = My.Resources.Resources.et_geowizards_v100
        Me.picLogo.Location = New System.Drawing.Point(22, 0)
        Me.picLogo.Name = "picLogo"
        Me.picLogo.Size = New System.Drawing.Size(160, 36)
        Me.picLogo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picLogo.TabIndex = 2
        Me.picLogo.TabStop = False
        '
        'pnlWizards
        '
        Me.pnlWizards.Controls.Add(Me.bndPoints)
        Me.pnlWizards.Controls.Add(Me.bndConvert)
        Me.pnlWizards.Controls.Add(Me.bndPolygons)
        Me.pnlWizards.Controls.Add(Me.bndPolylines)
        Me.pnlWizards.Controls.Add(Me.dgvWizards)
        Me.pnlWizards.Controls.Add(Me.grpGo)
        Me.pnlWizards.Controls.Add(Me.grpHelp)
        Me.pnlWizards.Location = New System.Drawing.Point(0, 38)
        Me.pnlWizards.Name = "pnlWizards"
        Me.pnlWizards.Size = New System.Drawing.Size(401, 482)
        Me.pnlWizards.TabIndex = 71
        '
        'bndPoints
        '
        Me.bndPoints.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bndPoints.BackColor = System.Drawing.Color.White
        Me.bndPoints.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(162, Byte))
        Me.bndPoints.Image = My.Resources.Resources.btn15
        Me.bndPoints.Location = New System.Drawing.Point(0, 7)
        Me.bndPoints.Name = "bndPoints"
        Me.bndPoints.Padding = New System.Windows.Forms.Padding(2, 0, 0, 0)
        Me.bndPoints.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.bndPoints.Size = New System.Drawing.Size(401, 19)
        Me.bndPoints.TabIndex = 59
        Me.bndPoints.Text = "  Basic"
        Me.bndPoints.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bndPoints.UseVisualStyleBackColor = False
        '
        'bndConvert
        '
        Me.bndConvert.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bndConvert.BackColor = System.Drawing.Color.White
        Me.bndConvert.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(162, Byte))
        Me.bndConvert.Image = My.Resources.Resources.btn15
        Me.bndConvert.Location = New System.Drawing.Point(0, 28)
        Me.bndConvert.Name = "bndConvert"
        Me.bndConvert.Padding = New System.Windows.Forms.Padding(2, 0, 0, 0)
        Me.bndConvert.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.bndConvert.Size = New System.Drawing.Size(401, 19)
        Me.bndConvert.TabIndex = 64
        Me.bndConvert.Text = "  Inout"
        Me.bndConvert.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bndConvert.UseVisualStyleBackColor = False
        '
        'bndPolygons
        '
        Me.bndPolygons.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bndPolygons.BackColor = System.Drawing.Color.White
        Me.bndPolygons.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(162, Byte))
        Me.bndPolygons.Image = My.Resources.Resources.btn15
        Me.bndPolygons.Location = New System.Drawing.Point(0, 49)
        Me.bndPolygons.Name = "bndPolygons"
        Me.bndPolygons.Padding = New System.Windows.Forms.Padding(2, 0, 0, 0)
        Me.bndPolygons.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.bndPolygons.Size = New System.Drawing.Size(401, 19)
        Me.bndPolygons.TabIndex = 63
        Me.bndPolygons.Text = "  Linref"
        Me.bndPolygons.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bndPolygons.UseVisualStyleBackColor = False
        '
        'bndPolylines
        '
        Me.bndPolylines.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bndPolylines.BackColor = System.Drawing.Color.White
        Me.bndPolylines.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(162, Byte))
        Me.bndPolylines.Image = My.Resources.Resources.btn15
        Me.bndPolylines.Location = New System.Drawing.Point(0, 70)
        Me.bndPolylines.Name = "bndPolylines"
        Me.bndPolylines.Padding = New System.Windows.Forms.Padding(2, 0, 0, 0)
        Me.bndPolylines.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.bndPolylines.Size = New System.Drawing.Size(401, 19)
        Me.bndPolylines.TabIndex = 62
        Me.bndPolylines.Text = " Misc"
        Me.bndPolylines.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bndPolylines.UseVisualStyleBackColor = False
        '
        'dgvWizards
        '
        Me.dgvWizards.AllowDrop = True
        Me.dgvWizards.AllowUserToAddRows = False
        Me.dgvWizards.AllowUserToDeleteRows = False
        Me.dgvWizards.AllowUserToResizeColumns = False
        Me.dgvWizards.AllowUserToResizeRows = False
        Me.dgvWizards.ColumnHeadersHeight = 4
        Me.dgvWizards.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.dgvWizards.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.wizName, Me.wizRun})
        Me.dgvWizards.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgvWizards.Location = New System.Drawing.Point(0, 204)
        Me.dgvWizards.Name = "dgvWizards"
        Me.dgvWizards.ReadOnly = True
        Me.dgvWizards.RowHeadersVisible = False
        Me.dgvWizards.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvWizards.Size = New System.Drawing.Size(401, 234)
        Me.dgvWizards.TabIndex = 60
        '
        'grpGo
        '
        Me.grpGo.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.grpGo.Controls.Add(Me.btnGo)
        Me.grpGo.Location = New System.Drawing.Point(-2, -1)
        Me.grpGo.Name = "grpGo"
        Me.grpGo.Size = New System.Drawing.Size(403, 31)
        Me.grpGo.TabIndex = 52
        Me.grpGo.TabStop = False
        '
        'btnGo
        '
        Me.btnGo.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnGo.BackColor = System.Drawing.Color.Orange
        Me.btnGo.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(162, Byte))
        Me.btnGo.ForeColor = System.Drawing.Color.SteelBlue
        Me.btnGo.Location = New System.Drawing.Point(328, 6)
        Me.btnGo.Name = "btnGo"
        Me.btnGo.Size = New System.Drawing.Size(63, 20)
        Me.btnGo.TabIndex = 0
        Me.btnGo.Text = "Run"
        Me.btnGo.UseVisualStyleBackColor = False
        '
        'grpHelp
        '
        Me.grpHelp.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.grpHelp.Controls.Add(Me.pnlHelp)
        Me.grpHelp.Location = New System.Drawing.Point(0, 205)
        Me.grpHelp.Name = "grpHelp"
        Me.grpHelp.Size = New System.Drawing.Size(401, 233)
        Me.grpHelp.TabIndex = 54
        Me.grpHelp.TabStop = False
        '
        'pnlHelp
        '
        Me.pnlHelp.AllowDrop = True
        Me.pnlHelp.Location = New System.Drawing.Point(2, 8)
        Me.pnlHelp.Name = "pnlHelp"
        Me.pnlHelp.Size = New System.Drawing.Size(397, 196)
        Me.pnlHelp.TabIndex = 0
        '
        'bndInout
        '
        Me.bndInout.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bndInout.BackColor = System.Drawing.Color.White
        Me.bndInout.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(162, Byte))
        Me.bndInout.Image = My.Resources.Resources.btn15
        Me.bndInout.Location = New System.Drawing.Point(0, 28)
        Me.bndInout.Name = "bndInout"
        Me.bndInout.Padding = New System.Windows.Forms.Padding(2, 0, 0, 0)
        Me.bndInout.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.bndInout.Size = New System.Drawing.Size(401, 19)
        Me.bndInout.TabIndex = 64
        Me.bndInout.Text = "  Inout"
        Me.bndInout.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bndInout.UseVisualStyleBackColor = False
        '
        'bndMisc
        '
        Me.bndMisc.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bndMisc.BackColor = System.Drawing.Color.White
        Me.bndMisc.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(162, Byte))
        Me.bndMisc.Image = My.Resources.Resources.btn15
        Me.bndMisc.Location = New System.Drawing.Point(0, 70)
        Me.bndMisc.Name = "bndMisc"
        Me.bndMisc.Padding = New System.Windows.Forms.Padding(2, 0, 0, 0)
        Me.bndMisc.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.bndMisc.Size = New System.Drawing.Size(401, 19)
        Me.bndMisc.TabIndex = 62
        Me.bndMisc.Text = " Misc"
        Me.bndMisc.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bndMisc.UseVisualStyleBackColor = False
        '
        'bndLinref
        '
        Me.bndLinref.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bndLinref.BackColor = System.Drawing.Color.White
        Me.bndLinref.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(162, Byte))
        Me.bndLinref.Image = My.Resources.Resources.btn15
        Me.bndLinref.Location = New System.Drawing.Point(0, 49)
        Me.bndLinref.Name = "bndLinref"
        Me.bndLinref.Padding = New System.Windows.Forms.Padding(2, 0, 0, 0)
        Me.bndLinref.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.bndLinref.Size = New System.Drawing.Size(401, 19)
        Me.bndLinref.TabIndex = 63
        Me.bndLinref.Text = "  Linref"
        Me.bndLinref.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bndLinref.UseVisualStyleBackColor = False
        '
        'bndBasic
        '
        Me.bndBasic.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bndBasic.BackColor = System.Drawing.Color.White
        Me.bndBasic.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(162, Byte))
        Me.bndBasic.Image = My.Resources.Resources.btn15
        Me.bndBasic.Location = New System.Drawing.Point(0, 7)
        Me.bndBasic.Name = "bndBasic"
        Me.bndBasic.Padding = New System.Windows.Forms.Padding(2, 0, 0, 0)
        Me.bndBasic.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.bndBasic.Size = New System.Drawing.Size(401, 19)
        Me.bndBasic.TabIndex = 59
        Me.bndBasic.Text = "  Basic"
        Me.bndBasic.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bndBasic.UseVisualStyleBackColor = False
        '
        'bndGeoproc
        '
        Me.bndGeoproc.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bndGeoproc.BackColor = System.Drawing.Color.White
        Me.bndGeoproc.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(162, Byte))
        Me.bndGeoproc.Image = My.Resources.Resources.btn15
        Me.bndGeoproc.Location = New System.Drawing.Point(0, 7)
        Me.bndGeoproc.Name = "bndGeoproc"
        Me.bndGeoproc.Padding = New System.Windows.Forms.Padding(2, 0, 0, 0)
        Me.bndGeoproc.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.bndGeoproc.Size = New System.Drawing.Size(401, 19)
        Me.bndGeoproc.TabIndex = 63
        Me.bndGeoproc.Text = " Geoproc"
        Me.bndGeoproc.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bndGeoproc.UseVisualStyleBackColor = False
        Me.bndGeoproc.Visible = False
        '
        'bndSurface
        '
        Me.bndSurface.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bndSurface.BackColor = System.Drawing.Color.White
        Me.bndSurface.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(162, Byte))
        Me.bndSurface.Image = My.Resources.Resources.btn15
        Me.bndSurface.Location = New System.Drawing.Point(0, 91)
        Me.bndSurface.Name = "bndSurface"
        Me.bndSurface.Padding = New System.Windows.Forms.Padding(2, 0, 0, 0)
        Me.bndSurface.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.bndSurface.Size = New System.Drawing.Size(401, 19)
        Me.bndSurface.TabIndex = 62
        Me.bndSurface.Text = " Surface"
        Me.bndSurface.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bndSurface.UseVisualStyleBackColor = False
        Me.bndSurface.Visible = False
        '
        'wizName
        '
        Me.wizName.FillWeight = 183.1022!
        Me.wizName.HeaderText = ""
        Me.wizName.Name = "wizName"
        Me.wizName.ReadOnly = True
        '
        'wizRun
        '
        Me.wizRun.FillWeight = 16.89783!
        Me.wizRun.HeaderText = ""
        Me.wizRun.Name = "wizRun"
        Me.wizRun.ReadOnly = True
        '
        'btnExpand
        '
        Me.btnExpand.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnExpand.BackColor = System.Drawing.Color.Transparent
        Me.btnExpand.FlatAppearance.BorderSize = 0
        Me.btnExpand.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnExpand.Image = My.Resources.Resources.arrows_open
        Me.btnExpand.Location = New System.Drawing.Point(80, 7)
        Me.btnExpand.Name = "btnExpand"
        Me.btnExpand.Size = New System.Drawing.Size(29, 26)
        Me.btnExpand.TabIndex = 70
        Me.btnExpand.UseVisualStyleBackColor = False
        '
        'btnAbout
        '
        Me.btnAbout.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnAbout.BackColor = System.Drawing.Color.Transparent
        Me.btnAbout.FlatAppearance.BorderSize = 0
        Me.btnAbout.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnAbout.Image = My.Resources.Resources.success_16
        Me.btnAbout.Location = New System.Drawing.Point(112, 8)
        Me.btnAbout.Name = "btnAbout"
        Me.btnAbout.Size = New System.Drawing.Size(24, 23)
        Me.btnAbout.TabIndex = 75
        Me.btnAbout.UseVisualStyleBackColor = False
        '
        'btnRegister
        '
        Me.btnRegister.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnRegister.BackColor = System.Drawing.Color.Transparent
        Me.btnRegister.FlatAppearance.BorderSize = 0
        Me.btnRegister.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnRegister.Image = My.Resources.Resources.register_16
        Me.btnRegister.Location = New System.Drawing.Point(952, 8)
        Me.btnRegister.Name = "btnRegister"
        Me.btnRegister.Size = New System.Drawing.Size(24, 23)
        Me.btnRegister.TabIndex = 76
        Me.btnRegister.UseVisualStyleBackColor = False
        '
        'btnRequest
        '
        Me.btnRequest.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnRequest.BackColor = System.Drawing.Color.Transparent
        Me.btnRequest.FlatAppearance.BorderSize = 0
        Me.btnRequest.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnRequest.Image = My.Resources.Resources.request_16
        Me.btnRequest.Location = New System.Drawing.Point(984, 8)
        Me.btnRequest.Name = "btnRequest"
        Me.btnRequest.Size = New System.Drawing.Size(24, 23)
        Me.btnRequest.TabIndex = 77
        Me.btnRequest.UseVisualStyleBackColor = False
        '
        'UI_Wizard
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.CancelButton = Me.btnGo
        Me.ClientSize = New System.Drawing.Size(1584, 34)
        Me.Controls.Add(Me.btnRequest)
        Me.Controls.Add(Me.btnRegister)
        Me.Controls.Add(Me.btnAbout)
        Me.Controls.Add(Me.btnExpand)
        Me.Controls.Add(Me.picLogo)
        Me.Controls.Add(Me.btnLog)
        Me.Controls.Add(Me.btnSettings)
        Me.Name = "UI_Wizard"
        Me.Text = "VelriVan 10"
        Me.TopMost = True
        CType(Me.picLogo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlWizards.ResumeLayout(False)
        CType(Me.dgvWizards, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpGo.ResumeLayout(False)
        Me.grpHelp.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Private components As System.ComponentModel.IContainer
    Friend WithEvents btnSettings As System.Windows.Forms.Button
    Friend WithEvents DataGridViewImageColumn1 As System.Windows.Forms.DataGridViewImageColumn
    Friend WithEvents btnLog As System.Windows.Forms.Button
    Friend WithEvents helpBrowser As System.Windows.Forms.WebBrowser
    Public WithEvents picLogo As System.Windows.Forms.PictureBox
    Friend WithEvents pnlWizards As System.Windows.Forms.Panel
    Friend WithEvents bndPoints As System.Windows.Forms.Button
    Friend WithEvents bndConvert As System.Windows.Forms.Button
    Friend WithEvents bndPolygons As System.Windows.Forms.Button
    Friend WithEvents bndPolylines As System.Windows.Forms.Button
    Friend WithEvents dgvWizards As System.Windows.Forms.DataGridView
    Friend WithEvents grpGo As System.Windows.Forms.GroupBox
    Friend WithEvents btnGo As System.Windows.Forms.Button
    Friend WithEvents grpHelp As System.Windows.Forms.GroupBox
    Friend WithEvents pnlHelp As System.Windows.Forms.Panel
    Friend WithEvents bndInout As System.Windows.Forms.Button
    Friend WithEvents bndMisc As System.Windows.Forms.Button
    Friend WithEvents bndLinref As System.Windows.Forms.Button
    Friend WithEvents bndBasic As System.Windows.Forms.Button
    Friend WithEvents bndGeoproc As System.Windows.Forms.Button
    Friend WithEvents bndSurface As System.Windows.Forms.Button
    Friend WithEvents wizName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents wizRun As System.Windows.Forms.DataGridViewImageColumn
    Friend WithEvents btnExpand As System.Windows.Forms.Button
    Friend WithEvents btnAbout As System.Windows.Forms.Button
    Friend WithEvents btnRegister As System.Windows.Forms.Button
    Friend WithEvents btnRequest As System.Windows.Forms.Button
End Class
End Namespace
