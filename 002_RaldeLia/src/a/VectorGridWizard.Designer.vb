Namespace a
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class VectorGridWizard
    Inherits System.Windows.Forms.Form

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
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

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.labS0 = New System.Windows.Forms.Label
        Me.cmbLay = New System.Windows.Forms.ComboBox
        Me.labS1 = New System.Windows.Forms.Label
        Me.txtResult = New System.Windows.Forms.TextBox
        Me.cmdResultShape = New System.Windows.Forms.Button
        Me.fraWidth = New System.Windows.Forms.GroupBox
        Me.labS3 = New System.Windows.Forms.Label
        Me.chkChange = New System.Windows.Forms.CheckBox
        Me.lblXmin = New System.Windows.Forms.Label
        Me.txtXmin = New System.Windows.Forms.TextBox
        Me.lblXmax = New System.Windows.Forms.Label
        Me.txtXmax = New System.Windows.Forms.TextBox
        Me.lblYmin = New System.Windows.Forms.Label
        Me.txtYmin = New System.Windows.Forms.TextBox
        Me.lblYmax = New System.Windows.Forms.Label
        Me.txtYmax = New System.Windows.Forms.TextBox
        Me.lblUnits = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.lblX = New System.Windows.Forms.Label
        Me.txtX = New System.Windows.Forms.TextBox
        Me.btnX = New System.Windows.Forms.Button
        Me.lblY = New System.Windows.Forms.Label
        Me.txtY = New System.Windows.Forms.TextBox
        Me.btnY = New System.Windows.Forms.Button
        Me.lblCellUnits = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.opInput = New System.Windows.Forms.RadioButton
        Me.lblIn = New System.Windows.Forms.Label
        Me.lblC1 = New System.Windows.Forms.Label
        Me.opOutput = New System.Windows.Forms.RadioButton
        Me.lblOut = New System.Windows.Forms.Label
        Me.lblC2 = New System.Windows.Forms.Label
        Me.btnOutCS = New System.Windows.Forms.Button
        Me.lblOutUnits = New System.Windows.Forms.Label
        Me.opPolygon = New System.Windows.Forms.RadioButton
        Me.opPolyline = New System.Windows.Forms.RadioButton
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
        Me.opPolygon.SetBounds(8, 16, 125, 20)
        Me.fraWidth.Controls.Add(Me.opPolygon)
        Me.opPolyline.SetBounds(137, 16, 125, 20)
        Me.fraWidth.Controls.Add(Me.opPolyline)
        Me.fraWidth.SetBounds(8, 106, 265, 40)
        Me.WizardPage1.Controls.Add(Me.fraWidth)
        Me.WizardPage1.NextEnabled = False
        Me.opPolygon.Checked = True
        Me.opInput.Checked = True
        Me.WizardPage1.FinishEnabled = False
        Me.Wizard1.Pages.Add(Me.WizardPage1)
        Me.labS3.SetBounds(8, 16, 260, 16)
        Me.WizardPage2.Controls.Add(Me.labS3)
        Me.chkChange.SetBounds(8, 36, 125, 20)
        Me.WizardPage2.Controls.Add(Me.chkChange)
        Me.lblXmin.SetBounds(137, 36, 40, 16)
        Me.WizardPage2.Controls.Add(Me.lblXmin)
        Me.txtXmin.Enabled = False
        Me.txtXmin.SetBounds(181, 36, 80, 20)
        Me.WizardPage2.Controls.Add(Me.txtXmin)
        Me.lblXmax.SetBounds(8, 60, 40, 16)
        Me.WizardPage2.Controls.Add(Me.lblXmax)
        Me.txtXmax.Enabled = False
        Me.txtXmax.SetBounds(52, 60, 80, 20)
        Me.WizardPage2.Controls.Add(Me.txtXmax)
        Me.lblYmin.SetBounds(136, 60, 40, 16)
        Me.WizardPage2.Controls.Add(Me.lblYmin)
        Me.txtYmin.Enabled = False
        Me.txtYmin.SetBounds(180, 60, 80, 20)
        Me.WizardPage2.Controls.Add(Me.txtYmin)
        Me.lblYmax.SetBounds(8, 84, 40, 16)
        Me.WizardPage2.Controls.Add(Me.lblYmax)
        Me.txtYmax.Enabled = False
        Me.txtYmax.SetBounds(52, 84, 80, 20)
        Me.WizardPage2.Controls.Add(Me.txtYmax)
        Me.lblUnits.SetBounds(136, 84, 100, 16)
        Me.WizardPage2.Controls.Add(Me.lblUnits)
        Me.WizardPage2.BackEnabled = True
        Me.WizardPage2.NextEnabled = True
        Me.WizardPage2.FinishEnabled = False
        Me.Wizard1.Pages.Add(Me.WizardPage2)
        Me.Label1.SetBounds(8, 16, 260, 16)
        Me.WizardPage3.Controls.Add(Me.Label1)
        Me.lblX.SetBounds(8, 36, 40, 16)
        Me.WizardPage3.Controls.Add(Me.lblX)
        Me.txtX.SetBounds(52, 36, 80, 20)
        Me.WizardPage3.Controls.Add(Me.txtX)
        Me.btnX.SetBounds(136, 36, 28, 21)
        Me.btnX.Text = "..."
        Me.WizardPage3.Controls.Add(Me.btnX)
        Me.lblY.SetBounds(168, 36, 40, 16)
        Me.WizardPage3.Controls.Add(Me.lblY)
        Me.txtY.SetBounds(8, 61, 80, 20)
        Me.WizardPage3.Controls.Add(Me.txtY)
        Me.btnY.SetBounds(92, 61, 28, 21)
        Me.btnY.Text = "..."
        Me.WizardPage3.Controls.Add(Me.btnY)
        Me.lblCellUnits.SetBounds(124, 61, 100, 16)
        Me.WizardPage3.Controls.Add(Me.lblCellUnits)
        Me.Label2.SetBounds(8, 86, 260, 16)
        Me.WizardPage3.Controls.Add(Me.Label2)
        Me.opInput.SetBounds(8, 106, 70, 20)
        Me.WizardPage3.Controls.Add(Me.opInput)
        Me.lblIn.SetBounds(82, 106, 100, 16)
        Me.WizardPage3.Controls.Add(Me.lblIn)
        Me.lblC1.SetBounds(186, 106, 40, 16)
        Me.WizardPage3.Controls.Add(Me.lblC1)
        Me.opOutput.SetBounds(8, 130, 70, 20)
        Me.WizardPage3.Controls.Add(Me.opOutput)
        Me.lblOut.SetBounds(82, 130, 100, 16)
        Me.WizardPage3.Controls.Add(Me.lblOut)
        Me.lblC2.SetBounds(186, 130, 40, 16)
        Me.WizardPage3.Controls.Add(Me.lblC2)
        Me.btnOutCS.SetBounds(230, 130, 28, 21)
        Me.btnOutCS.Text = "..."
        Me.WizardPage3.Controls.Add(Me.btnOutCS)
        Me.lblOutUnits.SetBounds(8, 155, 100, 16)
        Me.WizardPage3.Controls.Add(Me.lblOutUnits)
        Me.WizardPage3.BackEnabled = True
        Me.WizardPage3.NextEnabled = False
        Me.WizardPage3.FinishEnabled = False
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
    Friend WithEvents WizardPage3 As NorlaTro.WizardPage
    Friend WithEvents fraWidth As System.Windows.Forms.GroupBox
    Friend WithEvents opPolygon As System.Windows.Forms.RadioButton
    Friend WithEvents opPolyline As System.Windows.Forms.RadioButton
    Public WithEvents labS3 As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblUnits As System.Windows.Forms.Label
    Friend WithEvents chkChange As System.Windows.Forms.CheckBox
    Friend WithEvents lblYmin As System.Windows.Forms.Label
    Friend WithEvents lblXmax As System.Windows.Forms.Label
    Friend WithEvents lblXmin As System.Windows.Forms.Label
    Friend WithEvents lblYmax As System.Windows.Forms.Label
    Friend WithEvents txtYmax As System.Windows.Forms.TextBox
    Friend WithEvents txtYmin As System.Windows.Forms.TextBox
    Friend WithEvents txtXmax As System.Windows.Forms.TextBox
    Friend WithEvents txtXmin As System.Windows.Forms.TextBox
    Friend WithEvents txtY As System.Windows.Forms.TextBox
    Friend WithEvents txtX As System.Windows.Forms.TextBox
    Friend WithEvents lblY As System.Windows.Forms.Label
    Friend WithEvents lblX As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lblCellUnits As System.Windows.Forms.Label
    Friend WithEvents btnY As System.Windows.Forms.Button
    Friend WithEvents btnX As System.Windows.Forms.Button
    Friend WithEvents lblC1 As System.Windows.Forms.Label
    Friend WithEvents lblOut As System.Windows.Forms.Label
    Friend WithEvents lblIn As System.Windows.Forms.Label
    Friend WithEvents lblC2 As System.Windows.Forms.Label
    Friend WithEvents lblOutUnits As System.Windows.Forms.Label
    Friend WithEvents opOutput As System.Windows.Forms.RadioButton
    Friend WithEvents opInput As System.Windows.Forms.RadioButton
    Friend WithEvents btnOutCS As System.Windows.Forms.Button
End Class
End Namespace
