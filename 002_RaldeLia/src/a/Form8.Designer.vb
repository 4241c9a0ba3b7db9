Namespace a
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form8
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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.labS0 = New System.Windows.Forms.Label
        Me.cmbLay = New System.Windows.Forms.ComboBox
        Me.labS1 = New System.Windows.Forms.Label
        Me.txtResult = New System.Windows.Forms.TextBox
        Me.cmdResultShape = New System.Windows.Forms.Button
        Me.Label2 = New System.Windows.Forms.Label
        Me.lst1 = New System.Windows.Forms.ListBox
        Me.lst2 = New System.Windows.Forms.ListBox
        Me.cmd0 = New System.Windows.Forms.Button
        Me.cmd1 = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.lstOptions = New System.Windows.Forms.ListBox
        Me.lstFields = New System.Windows.Forms.ListBox
        Me.cmd3 = New System.Windows.Forms.Button
        Me.cmd4 = New System.Windows.Forms.Button
        Me.Label3 = New System.Windows.Forms.Label
        Me.pFlexGrid = New System.Windows.Forms.DataGridView
        Me.Column1 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column2 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Wizard1 = New NorlaTro.Wizard
        Me.WizardPage1 = New NorlaTro.WizardPage
        Me.WizardPage2 = New NorlaTro.WizardPage
        Me.WizardPage3 = New NorlaTro.WizardPage
        Me.Wizard1.SetBounds(12, 12, 460, 290)
        Me.labS0.SetBounds(8, 16, 260, 16)
        Me.WizardPage1.Controls.Add(Me.labS0)
        Me.cmbLay.SetBounds(8, 36, 260, 21)
        Me.WizardPage1.Controls.Add(Me.cmbLay)
        Me.labS1.SetBounds(8, 61, 260, 16)
        Me.WizardPage1.Controls.Add(Me.labS1)
        Me.txtResult.SetBounds(8, 81, 200, 20)
        Me.WizardPage1.Controls.Add(Me.txtResult)
        Me.cmdResultShape.SetBounds(212, 81, 28, 21)
        Me.cmdResultShape.Text = "..."
        Me.WizardPage1.Controls.Add(Me.cmdResultShape)
        Me.WizardPage1.NextEnabled = False
        Me.WizardPage1.FinishEnabled = False
        Me.Wizard1.Pages.Add(Me.WizardPage1)
        Me.Label2.SetBounds(8, 16, 260, 16)
        Me.WizardPage2.Controls.Add(Me.Label2)
        Me.lst1.SetBounds(8, 36, 125, 56)
        Me.WizardPage2.Controls.Add(Me.lst1)
        Me.lst2.SetBounds(137, 36, 125, 56)
        Me.WizardPage2.Controls.Add(Me.lst2)
        Me.cmd0.SetBounds(8, 96, 28, 21)
        Me.cmd0.Text = ">"
        Me.WizardPage2.Controls.Add(Me.cmd0)
        Me.cmd1.SetBounds(40, 96, 28, 21)
        Me.cmd1.Text = "<"
        Me.WizardPage2.Controls.Add(Me.cmd1)
        Me.Label1.SetBounds(8, 121, 260, 16)
        Me.WizardPage2.Controls.Add(Me.Label1)
        Me.lstOptions.SetBounds(8, 141, 125, 56)
        Me.WizardPage2.Controls.Add(Me.lstOptions)
        Me.lstFields.SetBounds(137, 141, 125, 56)
        Me.WizardPage2.Controls.Add(Me.lstFields)
        Me.cmd3.SetBounds(8, 201, 28, 21)
        Me.cmd3.Text = ">"
        Me.WizardPage2.Controls.Add(Me.cmd3)
        Me.cmd4.SetBounds(40, 201, 28, 21)
        Me.cmd4.Text = "<"
        Me.WizardPage2.Controls.Add(Me.cmd4)
        Me.WizardPage2.BackEnabled = True
        Me.WizardPage2.NextEnabled = False
        Me.lstOptions.Visible = False
        Me.cmd0.Enabled = False
        Me.cmd1.Enabled = False
        Me.WizardPage2.FinishEnabled = False
        Me.Wizard1.Pages.Add(Me.WizardPage2)
        Me.Label3.SetBounds(8, 16, 260, 16)
        Me.WizardPage3.Controls.Add(Me.Label3)
        Me.pFlexGrid.SetBounds(8, 36, 260, 90)
        Me.WizardPage3.Controls.Add(Me.pFlexGrid)
        Me.WizardPage3.BackEnabled = True
        Me.WizardPage3.NextEnabled = False
        Me.WizardPage3.FinishEnabled = True
        Me.Wizard1.Pages.Add(Me.WizardPage3)
        Me.pFlexGrid.Columns.Add(Me.Column1)
        Me.pFlexGrid.Columns.Add(Me.Column2)
        Me.ClientSize = New System.Drawing.Size(500, 320)
        Me.Controls.Add(Me.Wizard1)
        Me.KeyPreview = True
    End Sub

    Friend WithEvents Wizard1 As NorlaTro.Wizard
    Friend WithEvents WizardPage1 As NorlaTro.WizardPage
    Friend WithEvents WizardPage2 As NorlaTro.WizardPage
    Public WithEvents cmdResultShape As System.Windows.Forms.Button
    Public WithEvents txtResult As System.Windows.Forms.TextBox
    Public WithEvents cmbLay As System.Windows.Forms.ComboBox
    Public WithEvents labS1 As System.Windows.Forms.Label
    Public WithEvents labS0 As System.Windows.Forms.Label
    Public WithEvents cmd1 As System.Windows.Forms.Button
    Public WithEvents cmd0 As System.Windows.Forms.Button
    Public WithEvents lst2 As System.Windows.Forms.ListBox
    Public WithEvents lst1 As System.Windows.Forms.ListBox
    Public WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lstOptions As System.Windows.Forms.ListBox
    Friend WithEvents DataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents lstFields As System.Windows.Forms.ListBox
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents cmd4 As System.Windows.Forms.Button
    Public WithEvents cmd3 As System.Windows.Forms.Button
    Friend WithEvents WizardPage3 As NorlaTro.WizardPage
    Public WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents pFlexGrid As System.Windows.Forms.DataGridView
    Friend WithEvents Column1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column2 As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
End Namespace
