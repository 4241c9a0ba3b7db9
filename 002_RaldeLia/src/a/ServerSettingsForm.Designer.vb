Namespace a
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ServerSettingsForm
#Region "Windows Form Designer generated code "
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public WithEvents picLogo As System.Windows.Forms.PictureBox
	Public WithEvents cmbTest As System.Windows.Forms.Button
	Public WithEvents Frame1 As System.Windows.Forms.GroupBox
	Public WithEvents cmdReset As System.Windows.Forms.Button
	Friend WithEvents Label3 As System.Windows.Forms.Label
	Friend WithEvents Label2 As System.Windows.Forms.Label
	Friend WithEvents Label1 As System.Windows.Forms.Label
	Friend WithEvents txtTCPPort As System.Windows.Forms.TextBox
	Friend WithEvents txtUDPPort As System.Windows.Forms.TextBox
	Friend WithEvents txtServer As System.Windows.Forms.TextBox
	Friend WithEvents SaveFD As System.Windows.Forms.SaveFileDialog
	Friend WithEvents Panel1 As System.Windows.Forms.Panel
	Friend WithEvents labTitle As System.Windows.Forms.Label
	Friend WithEvents labDescription As System.Windows.Forms.Label
	Friend WithEvents labResult As System.Windows.Forms.Label
	Public WithEvents cmdCancel As System.Windows.Forms.Button
	Public WithEvents cmdOK As System.Windows.Forms.Button
#End Region 
End Class
End Namespace
