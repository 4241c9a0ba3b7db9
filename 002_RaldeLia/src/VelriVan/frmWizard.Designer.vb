Namespace VelriVan
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmWizard
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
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

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.labS0 = New System.Windows.Forms.Label
        Me.cmbLay = New System.Windows.Forms.ComboBox
        Me.labS2 = New System.Windows.Forms.Label
        Me.txtResult = New System.Windows.Forms.TextBox
        Me.cmdResultShape = New System.Windows.Forms.Button
        Me.fraOption = New System.Windows.Forms.GroupBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.lstFields = New System.Windows.Forms.ListBox
        Me.opNew = New System.Windows.Forms.RadioButton
        Me.opSame = New System.Windows.Forms.RadioButton
        Me.Wizard1 = New NorlaTro.Wizard
        Me.WizardPage1 = New NorlaTro.WizardPage
        Me.WizardPage2 = New NorlaTro.WizardPage
        Me.Wizard1.SetBounds(12, 12, 460, 290)
        Me.labS0.SetBounds(8, 16, 260, 16)
        Me.WizardPage1.Controls.Add(Me.labS0)
        Me.cmbLay.SetBounds(8, 36, 260, 21)
        Me.WizardPage1.Controls.Add(Me.cmbLay)
        Me.labS2.SetBounds(8, 61, 260, 16)
        Me.WizardPage1.Controls.Add(Me.labS2)
        Me.txtResult.SetBounds(8, 81, 200, 20)
        Me.WizardPage1.Controls.Add(Me.txtResult)
        Me.cmdResultShape.SetBounds(212, 81, 28, 21)
        Me.cmdResultShape.Text = "..."
        Me.WizardPage1.Controls.Add(Me.cmdResultShape)
        Me.opNew.SetBounds(8, 16, 125, 20)
        Me.fraOption.Controls.Add(Me.opNew)
        Me.opSame.SetBounds(137, 16, 125, 20)
        Me.fraOption.Controls.Add(Me.opSame)
        Me.fraOption.SetBounds(8, 106, 265, 40)
        Me.WizardPage1.Controls.Add(Me.fraOption)
        Me.WizardPage1.NextEnabled = False
        Me.opNew.Checked = True
        Me.WizardPage1.FinishEnabled = False
        Me.Wizard1.Pages.Add(Me.WizardPage1)
        Me.Label1.SetBounds(8, 16, 260, 16)
        Me.WizardPage2.Controls.Add(Me.Label1)
        Me.lstFields.SetBounds(8, 36, 125, 56)
        Me.WizardPage2.Controls.Add(Me.lstFields)
        Me.WizardPage2.BackEnabled = True
        Me.WizardPage2.NextEnabled = False
        Me.WizardPage2.FinishEnabled = False
        Me.Wizard1.Pages.Add(Me.WizardPage2)
        Me.ClientSize = New System.Drawing.Size(500, 320)
        Me.Controls.Add(Me.Wizard1)
        Me.KeyPreview = True
    End Sub

    Friend WithEvents Wizard1 As NorlaTro.Wizard
    Friend WithEvents WizardPage1 As NorlaTro.WizardPage
    Public WithEvents cmdResultShape As System.Windows.Forms.Button
    Public WithEvents txtResult As System.Windows.Forms.TextBox
    Public WithEvents cmbLay As System.Windows.Forms.ComboBox
    Public WithEvents labS2 As System.Windows.Forms.Label
    Public WithEvents labS0 As System.Windows.Forms.Label
    Friend WithEvents fraOption As System.Windows.Forms.GroupBox
    Friend WithEvents opNew As System.Windows.Forms.RadioButton
    Friend WithEvents opSame As System.Windows.Forms.RadioButton
    Friend WithEvents WizardPage2 As NorlaTro.WizardPage
    Friend WithEvents lstFields As System.Windows.Forms.ListBox
    Friend WithEvents Label1 As System.Windows.Forms.Label

End Class
End Namespace
