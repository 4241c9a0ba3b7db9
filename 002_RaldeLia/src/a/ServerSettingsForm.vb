Imports System.Windows.Forms
Namespace a

Partial Friend Class ServerSettingsForm
	Inherits System.Windows.Forms.Form

	Private geometricwizard As etgw_100_92.WGTEGeneralFR

	Public Declare Function SetForegroundWindow Lib "user32" (ByVal hwnd As IntPtr) As Integer

	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
		' Handlers are attached only after InitializeComponent, because the control fields stay
		' Nothing until it creates them.
		AddHandler FormClosed, AddressOf ServerSettingsForm_FormClosed
		AddHandler Load, AddressOf ServerSettingsForm_Load
		AddHandler cmbTest.Click, AddressOf cmbTest_Click
		AddHandler cmdReset.Click, AddressOf cmdReset_Click
		AddHandler cmdCancel.Click, AddressOf cmdCancel_Click
		AddHandler cmdOK.Click, AddressOf cmdOK_Click
	End Sub

	''' <summary>Shows the licence server settings; the server is this machine until one is saved.</summary>
	Private Sub ServerSettingsForm_Load(ByVal sender As Object, ByVal e As EventArgs)
		geometricwizard = New etgw_100_92.WGTEGeneralFRClass
		txtServer.Text = My.Settings.LicenceServer
		txtUDPPort.Text = My.Settings.LicenceUDPPort
		txtTCPPort.Text = My.Settings.LicenceTCPPort
	End Sub

	''' <summary>
	''' Connects to the server's TCP port; reached, it asks the core for the licence and shows its answer
	''' (here always none), else the reason the connection failed.
	''' </summary>
	Private Sub cmbTest_Click(ByVal sender As Object, ByVal e As EventArgs)
		Dim info As String = String.Empty
		Dim errorMessage As String = String.Empty
		Try
			Using client As New System.Net.Sockets.TcpClient
				client.Connect(txtServer.Text, CInt(txtTCPPort.Text))
			End Using
			labResult.Text = If(geometricwizard.IsLicensed(info, errorMessage), info, errorMessage)
		Catch ex As Exception
			labResult.Text = ex.Message
		End Try
	End Sub

	''' <summary>Puts the settings' default values back in the boxes.</summary>
	Private Sub cmdReset_Click(ByVal sender As Object, ByVal e As EventArgs)
		txtServer.Text = CStr(My.Settings.Properties("LicenceServer").DefaultValue)
		txtUDPPort.Text = CStr(My.Settings.Properties("LicenceUDPPort").DefaultValue)
		txtTCPPort.Text = CStr(My.Settings.Properties("LicenceTCPPort").DefaultValue)
	End Sub

	Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As EventArgs)
		Me.DialogResult = DialogResult.Cancel
		Me.Close()
	End Sub

	''' <summary>Saves the boxes as the licence server settings.</summary>
	Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As EventArgs)
		My.Settings.LicenceServer = txtServer.Text
		My.Settings.LicenceUDPPort = txtUDPPort.Text
		My.Settings.LicenceTCPPort = txtTCPPort.Text
		My.Settings.Save()
		Me.DialogResult = DialogResult.OK
		Me.Close()
	End Sub

	Private Sub ServerSettingsForm_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs)
		RaldeLia.ComObjects.Release(geometricwizard)
		geometricwizard = Nothing
	End Sub
End Class
End Namespace
