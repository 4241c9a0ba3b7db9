Namespace a
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class NewDatasetWizard
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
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

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.labS0 = New System.Windows.Forms.Label
        Me.cmbType = New System.Windows.Forms.ComboBox
        Me.labS1 = New System.Windows.Forms.Label
        Me.txtResult = New System.Windows.Forms.TextBox
        Me.cmdResultShape = New System.Windows.Forms.Button
        Me.chkZ = New System.Windows.Forms.CheckBox
        Me.chkM = New System.Windows.Forms.CheckBox
        Me.labS2 = New System.Windows.Forms.Label
        Me.fraSRef = New System.Windows.Forms.GroupBox
        Me.labFields = New System.Windows.Forms.Label
        Me.pFlexGrid = New System.Windows.Forms.DataGridView
        Me.lstOptions = New System.Windows.Forms.ListBox
        Me.lstFields = New System.Windows.Forms.ListBox
        Me.chkAtt = New System.Windows.Forms.CheckBox
        Me.labSRef = New System.Windows.Forms.Label
        Me.cmdSRef = New System.Windows.Forms.Button
        Me.Column1 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column2 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.PairedField = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column3 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Wizard1 = New NorlaTro.Wizard
        Me.WizardPage1 = New NorlaTro.WizardPage
        Me.WizardPage2 = New NorlaTro.WizardPage
        Me.Wizard1.SetBounds(12, 12, 460, 290)
        Me.labS0.SetBounds(8, 16, 260, 16)
        Me.WizardPage1.Controls.Add(Me.labS0)
        Me.cmbType.SetBounds(8, 36, 260, 21)
        Me.WizardPage1.Controls.Add(Me.cmbType)
        Me.labS1.SetBounds(8, 61, 260, 16)
        Me.WizardPage1.Controls.Add(Me.labS1)
        Me.txtResult.SetBounds(8, 81, 200, 20)
        Me.WizardPage1.Controls.Add(Me.txtResult)
        Me.cmdResultShape.SetBounds(212, 81, 28, 21)
        Me.cmdResultShape.Text = "..."
        Me.WizardPage1.Controls.Add(Me.cmdResultShape)
        Me.chkZ.SetBounds(8, 106, 125, 20)
        Me.WizardPage1.Controls.Add(Me.chkZ)
        Me.chkM.SetBounds(137, 106, 125, 20)
        Me.WizardPage1.Controls.Add(Me.chkM)
        Me.labS2.SetBounds(8, 130, 260, 16)
        Me.WizardPage1.Controls.Add(Me.labS2)
        Me.labSRef.SetBounds(8, 19, 220, 16)
        Me.fraSRef.Controls.Add(Me.labSRef)
        Me.cmdSRef.SetBounds(230, 16, 28, 21)
        Me.cmdSRef.Text = "..."
        Me.fraSRef.Controls.Add(Me.cmdSRef)
        Me.fraSRef.SetBounds(8, 150, 265, 45)
        Me.WizardPage1.Controls.Add(Me.fraSRef)
        Me.WizardPage1.NextEnabled = False
        Me.lstOptions.Visible = False
        Me.lstFields.Visible = False
        Me.WizardPage1.FinishEnabled = False
        Me.Wizard1.Pages.Add(Me.WizardPage1)
        Me.labFields.SetBounds(8, 16, 260, 16)
        Me.WizardPage2.Controls.Add(Me.labFields)
        Me.pFlexGrid.SetBounds(8, 36, 260, 90)
        Me.WizardPage2.Controls.Add(Me.pFlexGrid)
        Me.lstOptions.SetBounds(8, 130, 125, 56)
        Me.WizardPage2.Controls.Add(Me.lstOptions)
        Me.lstFields.SetBounds(137, 130, 125, 56)
        Me.WizardPage2.Controls.Add(Me.lstFields)
        Me.chkAtt.SetBounds(8, 190, 125, 20)
        Me.WizardPage2.Controls.Add(Me.chkAtt)
        Me.WizardPage2.BackEnabled = True
        Me.WizardPage2.NextEnabled = False
        Me.WizardPage2.FinishEnabled = True
        Me.Wizard1.Pages.Add(Me.WizardPage2)
        Me.pFlexGrid.Columns.Add(Me.Column1)
        Me.pFlexGrid.Columns.Add(Me.Column2)
        Me.pFlexGrid.Columns.Add(Me.PairedField)
        Me.pFlexGrid.Columns.Add(Me.Column3)
        Me.ClientSize = New System.Drawing.Size(500, 320)
        Me.Controls.Add(Me.Wizard1)
        Me.KeyPreview = True
    End Sub

    Friend WithEvents Wizard1 As NorlaTro.Wizard
    Friend WithEvents WizardPage1 As NorlaTro.WizardPage
    Friend WithEvents DataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Public WithEvents cmdResultShape As System.Windows.Forms.Button
    Public WithEvents txtResult As System.Windows.Forms.TextBox
    Public WithEvents cmbType As System.Windows.Forms.ComboBox
    Public WithEvents labS1 As System.Windows.Forms.Label
    Public WithEvents labS0 As System.Windows.Forms.Label
    Friend WithEvents WizardPage2 As NorlaTro.WizardPage
    Friend WithEvents pFlexGrid As System.Windows.Forms.DataGridView
    Friend WithEvents lstOptions As System.Windows.Forms.ListBox
    Friend WithEvents lstFields As System.Windows.Forms.ListBox
    Friend WithEvents chkM As System.Windows.Forms.CheckBox
    Friend WithEvents chkZ As System.Windows.Forms.CheckBox
    Public WithEvents labS2 As System.Windows.Forms.Label
    Friend WithEvents fraSRef As System.Windows.Forms.GroupBox
    Friend WithEvents cmdSRef As System.Windows.Forms.Button
    Friend WithEvents labSRef As System.Windows.Forms.Label
    Public WithEvents labFields As System.Windows.Forms.Label
    Friend WithEvents chkAtt As System.Windows.Forms.CheckBox
    Friend WithEvents Column1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PairedField As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column3 As System.Windows.Forms.DataGridViewTextBoxColumn

End Class
End Namespace
