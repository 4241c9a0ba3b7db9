Namespace RaldeLia
    <Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
    Partial Class EliminatePolygonsWizard
        Inherits System.Windows.Forms.Form

        'Form overrides dispose to clean up the component list.
        <System.Diagnostics.DebuggerNonUserCode()>
        Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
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
        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(EliminatePolygonsWizard))
            Me.Wizard1 = New NorlaTro.Wizard()
            Me.WizardPage1 = New NorlaTro.WizardPage()
            Me.cmdResultShape = New System.Windows.Forms.Button()
            Me.txtResult = New System.Windows.Forms.TextBox()
            Me.cmbLay = New System.Windows.Forms.ComboBox()
            Me.labS1 = New System.Windows.Forms.Label()
            Me.labS0 = New System.Windows.Forms.Label()
            Me.WizardPage2 = New NorlaTro.WizardPage()
            Me.cmdRatio = New System.Windows.Forms.Button()
            Me.labSelected = New System.Windows.Forms.Label()
            Me.Label7 = New System.Windows.Forms.Label()
            Me.labRatio = New System.Windows.Forms.Label()
            Me.txtRatio = New System.Windows.Forms.TextBox()
            Me.fraStats = New System.Windows.Forms.GroupBox()
            Me.labMean = New System.Windows.Forms.Label()
            Me.labMax = New System.Windows.Forms.Label()
            Me.labMin = New System.Windows.Forms.Label()
            Me.opCircularity = New System.Windows.Forms.RadioButton()
            Me.opThickness = New System.Windows.Forms.RadioButton()
            Me.opAttribute = New System.Windows.Forms.RadioButton()
            Me.Label2 = New System.Windows.Forms.Label()
            Me.WizardPage3 = New NorlaTro.WizardPage()
            Me.cmbField = New System.Windows.Forms.ComboBox()
            Me.opIdentify = New System.Windows.Forms.RadioButton()
            Me.opField = New System.Windows.Forms.RadioButton()
            Me.opLongest = New System.Windows.Forms.RadioButton()
            Me.opLargest = New System.Windows.Forms.RadioButton()
            Me.opDelete = New System.Windows.Forms.RadioButton()
            Me.Label3 = New System.Windows.Forms.Label()
            Me.Wizard1.SuspendLayout()
            Me.WizardPage1.SuspendLayout()
            Me.WizardPage2.SuspendLayout()
            Me.fraStats.SuspendLayout()
            Me.WizardPage3.SuspendLayout()
            Me.SuspendLayout()
            '
            'Wizard1
            '
            Me.Wizard1.Controls.Add(Me.WizardPage1)
            Me.Wizard1.Controls.Add(Me.WizardPage2)
            Me.Wizard1.Controls.Add(Me.WizardPage3)
            Me.Wizard1.HelpTitle = "ET GeoWizards"
            Me.Wizard1.Location = New System.Drawing.Point(12, 12)
            Me.Wizard1.MaximumSize = New System.Drawing.Size(460, 290)
            Me.Wizard1.MinimumSize = New System.Drawing.Size(460, 290)
            Me.Wizard1.Name = "GP1Wizard"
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
            Me.WizardPage1.FinishEnabled = True
            Me.WizardPage1.HelpText = "Select the polygon layer that you want to be on the result file polygon layer.  "
            Me.WizardPage1.Location = New System.Drawing.Point(0, 50)
            Me.WizardPage1.Name = "GP1LayerImputs"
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
            Me.labS1.Text = "Result File"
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
            Me.labS0.Text = "Select the Polygon Layer"
            '
            'WizardPage2
            '
            Me.WizardPage2.BackEnabled = True
            Me.WizardPage2.Controls.Add(Me.cmdRatio)
            Me.WizardPage2.Controls.Add(Me.labSelected)
            Me.WizardPage2.Controls.Add(Me.Label7)
            Me.WizardPage2.Controls.Add(Me.labRatio)
            Me.WizardPage2.Controls.Add(Me.txtRatio)
            Me.WizardPage2.Controls.Add(Me.fraStats)
            Me.WizardPage2.Controls.Add(Me.opCircularity)
            Me.WizardPage2.Controls.Add(Me.opThickness)
            Me.WizardPage2.Controls.Add(Me.opAttribute)
            Me.WizardPage2.Controls.Add(Me.Label2)
            Me.WizardPage2.FinishEnabled = True
            Me.WizardPage2.HelpText = "Now select which polygons to eliminate"
            Me.WizardPage2.Location = New System.Drawing.Point(0, 50)
            Me.WizardPage2.Name = "GP1TextBoxImputs"
            Me.WizardPage2.NextEnabled = False
            Me.WizardPage2.Size = New System.Drawing.Size(285, 200)
            Me.WizardPage2.TabIndex = 22
            Me.WizardPage2.TabStop = False
            '
            'cmdRatio
            '
            Me.cmdRatio.Location = New System.Drawing.Point(178, 144)
            Me.cmdRatio.Name = "cmdRatio"
            Me.cmdRatio.Size = New System.Drawing.Size(101, 22)
            Me.cmdRatio.TabIndex = 27
            Me.cmdRatio.Text = "Calculate Ratios"
            Me.cmdRatio.UseVisualStyleBackColor = True
            Me.cmdRatio.Visible = False
            '
            'labSelected
            '
            Me.labSelected.AutoSize = True
            Me.labSelected.Location = New System.Drawing.Point(149, 176)
            Me.labSelected.Name = "labSelected"
            Me.labSelected.Size = New System.Drawing.Size(13, 13)
            Me.labSelected.TabIndex = 26
            Me.labSelected.Text = "0"
            '
            'Label7
            '
            Me.Label7.AutoSize = True
            Me.Label7.Location = New System.Drawing.Point(10, 176)
            Me.Label7.Name = "Label7"
            Me.Label7.Size = New System.Drawing.Size(133, 13)
            Me.Label7.TabIndex = 25
            Me.Label7.Text = "Selected Polygons Area:"
            '
            'labRatio
            '
            Me.labRatio.AutoSize = True
            Me.labRatio.Location = New System.Drawing.Point(10, 148)
            Me.labRatio.Name = "labRatio"
            Me.labRatio.Size = New System.Drawing.Size(64, 13)
            Me.labRatio.TabIndex = 24
            Me.labRatio.Text = "Ratio Value:"
            Me.labRatio.Visible = False
            '
            'txtRatio
            '
            Me.txtRatio.Location = New System.Drawing.Point(76, 145)
            Me.txtRatio.Name = "txtRatio"
            Me.txtRatio.Size = New System.Drawing.Size(96, 20)
            Me.txtRatio.TabIndex = 23
            Me.txtRatio.Visible = False
            '
            'fraStats
            '
            Me.fraStats.Controls.Add(Me.labMean)
            Me.fraStats.Controls.Add(Me.labMax)
            Me.fraStats.Controls.Add(Me.labMin)
            Me.fraStats.Location = New System.Drawing.Point(6, 59)
            Me.fraStats.Name = "fraStats"
            Me.fraStats.Size = New System.Drawing.Size(273, 79)
            Me.fraStats.TabIndex = 22
            Me.fraStats.TabStop = False
            Me.fraStats.Text = "Polygon Stats"
            Me.fraStats.Visible = False
            '
            'labMean
            '
            Me.labMean.AutoSize = True
            Me.labMean.Location = New System.Drawing.Point(12, 60)
            Me.labMean.Name = "labMean"
            Me.labMean.Size = New System.Drawing.Size(37, 13)
            Me.labMean.TabIndex = 2
            Me.labMean.Text = "Mean:"
            '
            'labMax
            '
            Me.labMax.AutoSize = True
            Me.labMax.Location = New System.Drawing.Point(12, 38)
            Me.labMax.Name = "labMax"
            Me.labMax.Size = New System.Drawing.Size(30, 13)
            Me.labMax.TabIndex = 1
            Me.labMax.Text = "Max:"
            '
            'labMin
            '
            Me.labMin.AutoSize = True
            Me.labMin.Location = New System.Drawing.Point(12, 16)
            Me.labMin.Name = "labMin"
            Me.labMin.Size = New System.Drawing.Size(27, 13)
            Me.labMin.TabIndex = 0
            Me.labMin.Text = "Min:"
            '
            'opCircularity
            '
            Me.opCircularity.AutoSize = True
            Me.opCircularity.Location = New System.Drawing.Point(209, 36)
            Me.opCircularity.Name = "opCircularity"
            Me.opCircularity.Size = New System.Drawing.Size(70, 17)
            Me.opCircularity.TabIndex = 21
            Me.opCircularity.TabStop = True
            Me.opCircularity.Text = "Circularity"
            Me.opCircularity.UseVisualStyleBackColor = True
            '
            'opThickness
            '
            Me.opThickness.AutoSize = True
            Me.opThickness.Location = New System.Drawing.Point(102, 36)
            Me.opThickness.Name = "opThickness"
            Me.opThickness.Size = New System.Drawing.Size(102, 17)
            Me.opThickness.TabIndex = 20
            Me.opThickness.TabStop = True
            Me.opThickness.Text = "Shape (Thicker)"
            Me.opThickness.UseVisualStyleBackColor = True
            '
            'opAttribute
            '
            Me.opAttribute.AutoSize = True
            Me.opAttribute.Location = New System.Drawing.Point(6, 36)
            Me.opAttribute.Name = "opAttribute"
            Me.opAttribute.Size = New System.Drawing.Size(95, 17)
            Me.opAttribute.TabIndex = 19
            Me.opAttribute.TabStop = True
            Me.opAttribute.Text = "Attribute Feature"
            Me.opAttribute.UseVisualStyleBackColor = True
            '
            'Label2
            '
            Me.Label2.BackColor = System.Drawing.SystemColors.Control
            Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
            Me.Label2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
            Me.Label2.Location = New System.Drawing.Point(17, 16)
            Me.Label2.Name = "Label2"
            Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
            Me.Label2.Size = New System.Drawing.Size(187, 17)
            Me.Label2.TabIndex = 18
            Me.Label2.Text = "Based on Dimensions and Shape"
            '
            'WizardPage3
            '
            Me.WizardPage3.BackEnabled = True
            Me.WizardPage3.Controls.Add(Me.cmbField)
            Me.WizardPage3.Controls.Add(Me.opIdentify)
            Me.WizardPage3.Controls.Add(Me.opField)
            Me.WizardPage3.Controls.Add(Me.opLongest)
            Me.WizardPage3.Controls.Add(Me.opLargest)
            Me.WizardPage3.Controls.Add(Me.opDelete)
            Me.WizardPage3.Controls.Add(Me.Label3)
            Me.WizardPage3.FinishEnabled = True
            Me.WizardPage3.HelpText = "Define what will happen to the polygons that intersect additional polygons wider " &
        "than the defined threshold."
            Me.WizardPage3.Location = New System.Drawing.Point(0, 50)
            Me.WizardPage3.Name = "GP1TextBoxResult"
            Me.WizardPage3.NextEnabled = False
            Me.WizardPage3.Size = New System.Drawing.Size(285, 200)
            Me.WizardPage3.TabIndex = 23
            Me.WizardPage3.TabStop = False
            '
            'cmbField
            '
            Me.cmbField.FormattingEnabled = True
            Me.cmbField.Location = New System.Drawing.Point(18, 138)
            Me.cmbField.Name = "cmbField"
            Me.cmbField.Size = New System.Drawing.Size(208, 21)
            Me.cmbField.TabIndex = 28
            Me.cmbField.Visible = False
            '
            'opIdentify
            '
            Me.opIdentify.AutoSize = True
            Me.opIdentify.Location = New System.Drawing.Point(18, 169)
            Me.opIdentify.Name = "opIdentify"
            Me.opIdentify.Size = New System.Drawing.Size(59, 17)
            Me.opIdentify.TabIndex = 27
            Me.opIdentify.Text = "Identify"
            Me.opIdentify.UseVisualStyleBackColor = True
            '
            'opField
            '
            Me.opField.AutoSize = True
            Me.opField.Location = New System.Drawing.Point(18, 115)
            Me.opField.Name = "opField"
            Me.opField.Size = New System.Drawing.Size(199, 17)
            Me.opField.TabIndex = 26
            Me.opField.Text = "Based on a value from a given field"
            Me.opField.UseVisualStyleBackColor = True
            '
            'opLongest
            '
            Me.opLongest.AutoSize = True
            Me.opLongest.Location = New System.Drawing.Point(18, 92)
            Me.opLongest.Name = "opLongest"
            Me.opLongest.Size = New System.Drawing.Size(177, 17)
            Me.opLongest.TabIndex = 25
            Me.opLongest.Text = "Merge with the longest neighbor"
            Me.opLongest.UseVisualStyleBackColor = True
            '
            'opLargest
            '
            Me.opLargest.AutoSize = True
            Me.opLargest.Checked = True
            Me.opLargest.Location = New System.Drawing.Point(18, 69)
            Me.opLargest.Name = "opLargest"
            Me.opLargest.Size = New System.Drawing.Size(107, 17)
            Me.opLargest.TabIndex = 24
            Me.opLargest.TabStop = True
            Me.opLargest.Text = "Merge with largest"
            Me.opLargest.UseVisualStyleBackColor = True
            '
            'opDelete
            '
            Me.opDelete.AutoSize = True
            Me.opDelete.Location = New System.Drawing.Point(18, 46)
            Me.opDelete.Name = "opDelete"
            Me.opDelete.Size = New System.Drawing.Size(56, 17)
            Me.opDelete.TabIndex = 23
            Me.opDelete.Text = "Delete"
            Me.opDelete.UseVisualStyleBackColor = True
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
            Me.Label3.Text = "What should be done with them?"
            '
            'EliminatePolygonsWizard
            '
            Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
            Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
            Me.ClientSize = New System.Drawing.Size(484, 308)
            Me.Controls.Add(Me.Wizard1)
            Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
            Me.KeyPreview = True
            Me.Name = "MergeSinglePolygonsWizard"
            Me.Text = "Merge or Delete Slivers (Polygons)"
            Me.Wizard1.ResumeLayout(False)
            Me.WizardPage1.ResumeLayout(False)
            Me.WizardPage1.PerformLayout()
            Me.WizardPage2.ResumeLayout(False)
            Me.WizardPage2.PerformLayout()
            Me.fraStats.ResumeLayout(False)
            Me.fraStats.PerformLayout()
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
        Public WithEvents Label2 As System.Windows.Forms.Label
        Public WithEvents Label3 As System.Windows.Forms.Label
        Friend WithEvents opCircularity As System.Windows.Forms.RadioButton
        Friend WithEvents opThickness As System.Windows.Forms.RadioButton
        Friend WithEvents opAttribute As System.Windows.Forms.RadioButton
        Friend WithEvents fraStats As System.Windows.Forms.GroupBox
        Friend WithEvents labMean As System.Windows.Forms.Label
        Friend WithEvents labMax As System.Windows.Forms.Label
        Friend WithEvents labMin As System.Windows.Forms.Label
        Friend WithEvents cmdRatio As System.Windows.Forms.Button
        Friend WithEvents labSelected As System.Windows.Forms.Label
        Friend WithEvents Label7 As System.Windows.Forms.Label
        Friend WithEvents labRatio As System.Windows.Forms.Label
        Friend WithEvents txtRatio As System.Windows.Forms.TextBox
        Friend WithEvents cmbField As System.Windows.Forms.ComboBox
        Friend WithEvents opIdentify As System.Windows.Forms.RadioButton
        Friend WithEvents opField As System.Windows.Forms.RadioButton
        Friend WithEvents opLongest As System.Windows.Forms.RadioButton
        Friend WithEvents opLargest As System.Windows.Forms.RadioButton
        Friend WithEvents opDelete As System.Windows.Forms.RadioButton
    End Class
End Namespace
