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
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.Panel1 = New System.Windows.Forms.Panel
		Me.labTitle = New System.Windows.Forms.Label
		Me.labDescription = New System.Windows.Forms.Label
		Me.picLogo = New System.Windows.Forms.PictureBox
		Me.Frame1 = New System.Windows.Forms.GroupBox
		Me.Label1 = New System.Windows.Forms.Label
		Me.Label2 = New System.Windows.Forms.Label
		Me.Label3 = New System.Windows.Forms.Label
		Me.txtServer = New System.Windows.Forms.TextBox
		Me.txtUDPPort = New System.Windows.Forms.TextBox
		Me.txtTCPPort = New System.Windows.Forms.TextBox
		Me.cmbTest = New System.Windows.Forms.Button
		Me.cmdReset = New System.Windows.Forms.Button
		Me.labResult = New System.Windows.Forms.Label
		Me.cmdOK = New System.Windows.Forms.Button
		Me.cmdCancel = New System.Windows.Forms.Button
		Me.SaveFD = New System.Windows.Forms.SaveFileDialog
		Me.Panel1.SetBounds(0, 0, 384, 48)
		Me.labTitle.SetBounds(8, 4, 300, 16)
		Me.labDescription.SetBounds(8, 24, 300, 16)
		Me.picLogo.SetBounds(336, 4, 40, 40)
		Me.Panel1.Controls.AddRange(New System.Windows.Forms.Control() {Me.labTitle, Me.labDescription, Me.picLogo})
		Me.Frame1.SetBounds(8, 56, 368, 136)
		Me.Label1.SetBounds(8, 20, 96, 16)
		Me.txtServer.SetBounds(112, 18, 248, 20)
		Me.Label2.SetBounds(8, 46, 96, 16)
		Me.txtUDPPort.SetBounds(112, 44, 80, 20)
		Me.Label3.SetBounds(8, 72, 96, 16)
		Me.txtTCPPort.SetBounds(112, 70, 80, 20)
		Me.cmbTest.SetBounds(8, 100, 80, 24)
		Me.cmbTest.Text = "Test"
		Me.cmdReset.SetBounds(96, 100, 80, 24)
		Me.cmdReset.Text = "Reset"
		Me.labResult.SetBounds(184, 104, 176, 16)
		Me.Frame1.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label1, Me.txtServer, Me.Label2, Me.txtUDPPort, Me.Label3, Me.txtTCPPort, Me.cmbTest, Me.cmdReset, Me.labResult})
		Me.cmdOK.SetBounds(208, 200, 80, 24)
		Me.cmdOK.Text = "OK"
		Me.cmdCancel.SetBounds(296, 200, 80, 24)
		Me.cmdCancel.Text = "Cancel"
		Me.ClientSize = New System.Drawing.Size(384, 232)
		Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.Panel1, Me.Frame1, Me.cmdOK, Me.cmdCancel})
		Me.AcceptButton = Me.cmdOK
		Me.CancelButton = Me.cmdCancel
	End Sub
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
