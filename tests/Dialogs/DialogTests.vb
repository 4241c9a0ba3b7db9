Imports ArcMap
Imports RaldeLia

Namespace DialogTests
' The smaller dialogs, opened where the program opens them: the licence dialogs from the host's
' commands (the wizards' smaller dialogs open from the launcher: tests/Launcher/DialogLauncherTests.vb).
Public Class DialogTests

    ' The host as it starts on the given shapefiles (none for an empty map).
    Friend Shared Function Started(ByVal ParamArray files() As String) As Host
        ' Shapefiles are added to the map before the assembly is registered and Load runs. With no
        ' files the map starts empty.
        Dim h As New Host
        For Each f In files
            h.AddShapefile(f)
        Next
        h.Register(GetType(ETGWCommand).Assembly)
        h.Load()
        Return h
    End Function

    ' Does the press; each modal window that opens meanwhile is handed to answer, as a user would
    ' answer it, then closed if answer left it open, so that no test waits for a person.
    Friend Shared Function Answering(ByVal press As Action, ByVal answer As Action(Of Form)) As List(Of Form)
        Dim seen As New List(Of Form)
        ' A Windows Forms timer ticks on the UI thread, including inside a modal dialog's message
        ' loop. That lets the handler reach a dialog while press is still blocked waiting on it.
        Dim t As New Timer With {.Interval = 100}
        AddHandler t.Tick, Sub()
                               ' The form list is copied first because closing a form changes
                               ' Application.OpenForms during the loop.
                               For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                                   ' Only modal forms are handled, and the seen list keeps any one
                                   ' form from being answered twice on later ticks.
                                   If Not f.Modal OrElse seen.Contains(f) Then Continue For
                                   seen.Add(f)
                                   answer(f)
                                   If f.Visible Then f.Close()
                               Next
                           End Sub
        t.Start()
        Try
            press()
        Finally
            ' The timer stops in Finally, so a press that throws leaves no timer closing other
            ' tests' dialogs.
            t.Stop()
            t.Dispose()
        End Try
        Return seen
    End Function

    Private Shared Function Click(ByVal command As Type, ByVal answer As Action(Of Form)) As List(Of Form)
        Dim h = Started()
        ' Each Click starts a new host and takes its one command of the given type. Single throws
        ' if there is none or more than one.
        Dim cmd = h.Commands.Single(Function(c) c.GetType() Is command)
        Return Answering(AddressOf cmd.OnClick, answer)
    End Function

    <Fact>
    Public Sub Settings_ShowsTheLicenceServerOfThisMachine_TestsItAndSavesWhatIsGiven()
        ' Port 0 lets the system choose a free loopback port. The listener gives the settings test
        ' a server that can be reached.
        Dim listener As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        listener.Start()
        Dim port = CType(listener.LocalEndpoint, Net.IPEndPoint).Port
        Dim server As String = Nothing, reached As String = Nothing, unreached As String = Nothing
        Try
            ' One opening of the dialog does all the work: Reset, then a test against the
            ' listening port, a test against port 1 with nothing listening, and finally saving
            ' "localhost" with OK.
            Dim seen = Click(GetType(ETGWSettings), Sub(f)
                                                        Dim s = CType(f, a.ServerSettingsForm)
                                                        s.cmdReset.PerformClick()
                                                        server = s.txtServer.Text
                                                        s.txtTCPPort.Text = port.ToString()
                                                        s.cmbTest.PerformClick()
                                                        reached = s.labResult.Text
                                                        s.txtTCPPort.Text = "1"
                                                        s.cmbTest.PerformClick()
                                                        unreached = s.labResult.Text
                                                        s.txtServer.Text = "localhost"
                                                        s.cmdOK.PerformClick()
                                                    End Sub)
            ' Exactly one modal window is expected, and it must be the VelriVanSettingsForm.
            Assert.IsType(Of VelriVanSettingsForm)(seen.Single())
        Finally
            ' The listener is stopped in Finally, so the port is released before the assertions
            ' run, even if the dialog fails.
            listener.Stop()
        End Try
        Assert.Equal("127.0.0.1", server)
        ' Reached, the server is asked for the licence, and there is none to be had here.
        Assert.Equal("", reached)
        Assert.NotEqual("", unreached)
        ' The saved server shows the next time.
        Click(GetType(ETGWSettings), Sub(f)
                                         Dim s = CType(f, a.ServerSettingsForm)
                                         server = s.txtServer.Text
                                         s.cmdReset.PerformClick()
                                         s.cmdOK.PerformClick()
                                     End Sub)
        Assert.Equal("localhost", server)
    End Sub

    <Fact>
    Public Sub RegisterAndRequest_OpenTheirDialogs_AndNoLicenceComesOfThem()
        ' The register dialog is answered by clicking Command1 and must close with
        ' DialogResult.OK. The request dialog is simply left for Answering to close.
        Dim register = Click(GetType(ETGWRegister), Sub(f) CType(f, a.REM_VERTICES_WIZARD_REMOVE_NULL_ARCS_CONTAINER).Command1.PerformClick())
        Assert.Equal(DialogResult.OK, register.Single().DialogResult)
        Dim request = Click(GetType(ETGWRequest), Sub(f) Return)
        Assert.IsType(Of VelriVanRequestForm)(request.Single())
        ' Neither dialog is expected to set m_isPropertyCreated.
        Assert.False(m_isPropertyCreated)
    End Sub

    <Fact>
    Public Sub Request_SaveWritesTheThreeBoxesToTheFileChosen()
        Dim file As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Click(GetType(ETGWRequest), Sub(f)
                                        Dim request = CType(f, VelriVanRequestForm)
                                        request.txtPar0.Text = "Ann Lee"
                                        request.txtPar1.Text = "Acme"
                                        request.txtPar2.Text = "ann@acme.test"
                                        ' The save click opens a file dialog of its own, which the
                                        ' nested Answering fills in with the chosen path.
                                        WizardTests.WizardDriver.Answering(AddressOf request.cmbSave.PerformClick, file)
                                    End Sub)
        Try
            ' Each box is expected on a line of its own, in box order.
            Assert.Equal({"Ann Lee", "Acme", "ann@acme.test"}, IO.File.ReadAllLines(file))
        Finally
            IO.File.Delete(file)
        End Try
    End Sub

End Class
End Namespace
