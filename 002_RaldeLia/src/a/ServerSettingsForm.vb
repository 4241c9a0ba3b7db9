Imports System.Windows.Forms
Namespace a

Partial Friend Class ServerSettingsForm
	Inherits System.Windows.Forms.Form

	Private geometricwizard As etgw_100_92.WGTEGeneralFR

	Public Declare Function SetForegroundWindow Lib "user32" (ByVal hwnd As Long) As Long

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
End Class
End Namespace
