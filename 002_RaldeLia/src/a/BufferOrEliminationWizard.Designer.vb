Namespace a
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BufferOrEliminationWizard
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
        Me.fraSelection = New System.Windows.Forms.GroupBox
        Me.labFrom = New System.Windows.Forms.Label
        Me.cmbLay1 = New System.Windows.Forms.ComboBox
        Me.labTo = New System.Windows.Forms.Label
        Me.txtPar4 = New System.Windows.Forms.TextBox
        Me.labMethod = New System.Windows.Forms.Label
        Me.txtPar1 = New System.Windows.Forms.TextBox
        Me.lblUnits = New System.Windows.Forms.Label
        Me.labParams = New System.Windows.Forms.Label
        Me.labX = New System.Windows.Forms.Label
        Me.txtPar2 = New System.Windows.Forms.TextBox
        Me.labY = New System.Windows.Forms.Label
        Me.txtPar3 = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.chkSel = New System.Windows.Forms.CheckBox
        Me.op1 = New System.Windows.Forms.RadioButton
        Me.op2 = New System.Windows.Forms.RadioButton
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
        Me.chkSel.SetBounds(8, 16, 125, 20)
        Me.fraSelection.Controls.Add(Me.chkSel)
        Me.op1.SetBounds(137, 16, 125, 20)
        Me.fraSelection.Controls.Add(Me.op1)
        Me.op2.SetBounds(8, 40, 125, 20)
        Me.fraSelection.Controls.Add(Me.op2)
        Me.fraSelection.SetBounds(8, 106, 265, 64)
        Me.WizardPage1.Controls.Add(Me.fraSelection)
        Me.WizardPage1.NextEnabled = True
        Me.WizardPage1.FinishEnabled = False
        Me.Wizard1.Pages.Add(Me.WizardPage1)
        Me.labFrom.SetBounds(8, 16, 260, 16)
        Me.WizardPage2.Controls.Add(Me.labFrom)
        Me.cmbLay1.SetBounds(8, 36, 260, 21)
        Me.WizardPage2.Controls.Add(Me.cmbLay1)
        Me.labTo.SetBounds(8, 61, 260, 16)
        Me.WizardPage2.Controls.Add(Me.labTo)
        Me.txtPar4.SetBounds(8, 81, 200, 20)
        Me.WizardPage2.Controls.Add(Me.txtPar4)
        Me.labMethod.SetBounds(8, 105, 260, 16)
        Me.WizardPage2.Controls.Add(Me.labMethod)
        Me.txtPar1.SetBounds(8, 125, 200, 20)
        Me.WizardPage2.Controls.Add(Me.txtPar1)
        Me.lblUnits.SetBounds(8, 149, 260, 16)
        Me.WizardPage2.Controls.Add(Me.lblUnits)
        Me.WizardPage2.BackEnabled = True
        Me.WizardPage2.NextEnabled = True
        Me.WizardPage2.FinishEnabled = False
        Me.Wizard1.Pages.Add(Me.WizardPage2)
        Me.labParams.SetBounds(8, 16, 260, 16)
        Me.WizardPage3.Controls.Add(Me.labParams)
        Me.labX.SetBounds(8, 36, 260, 16)
        Me.WizardPage3.Controls.Add(Me.labX)
        Me.txtPar2.SetBounds(8, 56, 200, 20)
        Me.WizardPage3.Controls.Add(Me.txtPar2)
        Me.labY.SetBounds(8, 80, 260, 16)
        Me.WizardPage3.Controls.Add(Me.labY)
        Me.txtPar3.SetBounds(8, 100, 200, 20)
        Me.WizardPage3.Controls.Add(Me.txtPar3)
        Me.Label3.SetBounds(8, 124, 260, 16)
        Me.WizardPage3.Controls.Add(Me.Label3)
        Me.WizardPage3.BackEnabled = True
        Me.WizardPage3.NextEnabled = False
        Me.WizardPage3.FinishEnabled = True
        Me.Wizard1.Pages.Add(Me.WizardPage3)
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
    Public WithEvents labMethod As System.Windows.Forms.Label
    Friend WithEvents fraSelection As System.Windows.Forms.GroupBox
    Friend WithEvents chkSel As System.Windows.Forms.CheckBox
    Friend WithEvents op2 As System.Windows.Forms.RadioButton
    Friend WithEvents op1 As System.Windows.Forms.RadioButton
    Friend WithEvents WizardPage3 As NorlaTro.WizardPage
    Public WithEvents labParams As System.Windows.Forms.Label
    Friend WithEvents lblUnits As System.Windows.Forms.Label
    Friend WithEvents txtPar1 As System.Windows.Forms.TextBox
    Friend WithEvents labX As System.Windows.Forms.Label
    Friend WithEvents txtPar4 As System.Windows.Forms.TextBox
    Friend WithEvents txtPar3 As System.Windows.Forms.TextBox
    Friend WithEvents txtPar2 As System.Windows.Forms.TextBox
    Public WithEvents cmbLay1 As System.Windows.Forms.ComboBox
    Friend WithEvents labTo As System.Windows.Forms.Label
    Public WithEvents labFrom As System.Windows.Forms.Label
    Friend WithEvents labY As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
End Class
End Namespace
