Namespace ET_GeoWizards
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class FrmTransformation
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

    Friend WithEvents Wizard1 As NorlaTro.Wizard
    Friend WithEvents WizardPage1 As NorlaTro.WizardPage
    Friend WithEvents WizardPage2 As NorlaTro.WizardPage
    Public WithEvents cmdResultShape As System.Windows.Forms.Button
    Public WithEvents txtResult As System.Windows.Forms.TextBox
    Public WithEvents cmbLay As System.Windows.Forms.ComboBox
    Public WithEvents labS1 As System.Windows.Forms.Label
    Public WithEvents labS0 As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents fraSelection As System.Windows.Forms.GroupBox
    Friend WithEvents chkSel As System.Windows.Forms.CheckBox
    Friend WithEvents op3 As System.Windows.Forms.RadioButton
    Friend WithEvents op2 As System.Windows.Forms.RadioButton
    Friend WithEvents op1 As System.Windows.Forms.RadioButton
    Friend WithEvents WizardPage3 As NorlaTro.WizardPage
    Public WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblUnits As System.Windows.Forms.Label
    Friend WithEvents txtPar1 As System.Windows.Forms.TextBox
    Friend WithEvents labX As System.Windows.Forms.Label
    Friend WithEvents txtPar4 As System.Windows.Forms.TextBox
    Friend WithEvents txtPar3 As System.Windows.Forms.TextBox
    Friend WithEvents txtPar2 As System.Windows.Forms.TextBox
    Public WithEvents cmbLay1 As System.Windows.Forms.ComboBox
    Friend WithEvents labTo As System.Windows.Forms.Label
    Friend WithEvents labFrom As System.Windows.Forms.Label
    Friend WithEvents labY As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
End Class
End Namespace
