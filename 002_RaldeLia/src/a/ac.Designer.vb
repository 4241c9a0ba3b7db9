Namespace a
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ac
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
