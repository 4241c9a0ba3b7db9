Imports System.Reflection
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.SystemUI
Imports ArcMap
Imports RaldeLia


Namespace HostTests
''' <summary>
''' Tests the extension assembly loaded into a Host: where registration puts each class key, the
''' items and group marks of its menu and toolbar, and what each command opens when it is pressed.
''' Most tests build a loaded host with Started, pick a command with Find and press it through
''' PressAndClose. PressAndClose runs a WinForms timer while the press blocks, so a modal dialog
''' that OnClick shows is closed and handed back. HelpViewerOpened and the log test change process
''' environment variables and put the old values back in Finally blocks, so later tests see what was
''' there before.
''' </summary>
Public Class HostTests

    ''' <summary>
    ''' Every class that is registered, and every command that is found, comes from this one
    ''' assembly, located through ETGWAbout.
    ''' </summary>
    Private Shared ReadOnly Extension As Assembly = GetType(ETGWAbout).Assembly

    ' The host as it starts: the extension registered, its commands and bars created.
    Private Shared Function Started() As Host
        Dim h As New Host
        h.Register(Extension)
        h.Load()
        Return h
    End Function

    ''' <summary>
    ''' Single throws when the host made no command of type T or more than one, so each use also
    ''' checks that the command exists exactly once. The cast to ICommand gives access to Enabled
    ''' and OnClick.
    ''' </summary>
    Private Shared Function Find(Of T)(ByVal h As Host) As ICommand
        Return h.Commands.OfType(Of T)().Cast(Of ICommand)().Single()
    End Function

    ''' <summary>
    ''' Builds the exact string that the category lists hold: the id is lowered and put in braces,
    ''' so "AB-1" gives "HKEY_CLASSES_ROOT\CLSID\{ab-1}". Contains compares strings exactly, so case
    ''' matters.
    ''' </summary>
    Private Shared Function KeyOf(ByVal classId As String) As String
        Return "HKEY_CLASSES_ROOT\CLSID\{" & classId.ToLowerInvariant() & "}"
    End Function

    ' Does the press, closes the dialog of the given type that it opens (any modal one after 10 s,
    ' so that no test waits for a person), and gives the dialog that opened.
    Private Shared Function PressAndClose(ByVal press As Action, ByVal dialog As Type) As Form
        Dim opened As Form = Nothing
        Dim ticks As Integer = 0
        ' At 100 ms a tick, ticks reaches 101 after about 10 s. Past that point the handler closes
        ' any modal form, whatever its type.
        Dim t As New Timer With {.Interval = 100}
        ' A WinForms timer ticks on the UI thread while ShowDialog inside press pumps messages.
        ' That is what lets the handler close a dialog that the press is still blocked on.
        AddHandler t.Tick, Sub()
                               ticks += 1
                               ' ToList copies OpenForms first, because closing a form changes the
                               ' collection while it is being enumerated.
                               For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                                   If f.Modal AndAlso (f.GetType() Is dialog OrElse ticks > 100) Then
                                       opened = f
                                       f.Close()
                                   End If
                               Next
                           End Sub
        ' The timer is started before press, because press does not return until its dialog has
        ' closed.
        t.Start()
        Try
            press()
        Finally
            t.Stop()
            t.Dispose()
        End Try
        ' The result is Nothing when no modal form closed. When several closed, it is the last one
        ' the handler saw.
        Return opened
    End Function

    <Fact>
    Public Sub Registration_PutsEachClassKeyInItsCategory_AndUnregistrationTakesItOut()
        ' These are the eight command classes and, below, the two bar classes. Each must land in
        ' its own category list.
        Dim commands = {ETGWAbout.ClassId, ETGWCommand.ClassId, ETGWHelp.ClassId, ETGWPurchase.ClassId,
                        ETGWRegister.ClassId, ETGWRequest.ClassId, ETGWSettings.ClassId, ETGWViewlog.ClassId}
        Dim bars = {ETGWMenu.ClassId, ETGWToolbar.ClassId}
        Dim h As New Host
        h.Register(Extension)
        For Each id In commands
            Assert.Contains(KeyOf(id), MxCommands.Registered)
        Next
        For Each id In bars
            Assert.Contains(KeyOf(id), MxCommandBars.Registered)
        Next
        h.Unregister(Extension)
        ' Each id is checked against both lists joined, so a key left behind in either category
        ' fails the test.
        For Each id In commands.Concat(bars)
            Assert.DoesNotContain(KeyOf(id), MxCommands.Registered.Concat(MxCommandBars.Registered))
        Next
    End Sub

    <Fact>
    Public Sub Menu_ItemsInOrderWithSeparators()
        Dim h = Started()
        ' No licence here, so the menu keeps its last item (ETGWCommand's).
        Assert.False(m_isPropertyCreated)
        Dim items = Host.Items(h.Bars.OfType(Of ETGWMenu)().Single())
        ' These are resource keys, and the expected IDs are the strings the resource manager
        ' returns for them. The order of the array is the menu order.
        Dim ids = {"STR297", "STR451", "STR500", "STR250", "STR549", "STR594", "STR645"}
        Assert.Equal(ids.Select(Function(k) ets_resourceManager.GetString(k)), items.Select(Function(i) i.ID))
        ' Of the seven items, only the fourth and fifth have Group set.
        Assert.Equal({False, False, False, True, True, False, False}, items.Select(Function(i) i.Group))
    End Sub

    <Fact>
    Public Sub Toolbar_ItemsWithSeparator()
        Dim h = Started()
        Dim items = Host.Items(h.Bars.OfType(Of ETGWToolbar)().Single())
        Assert.Equal({ets_resourceManager.GetString("STR297"), ets_resourceManager.GetString("STR548")}, items.Select(Function(i) i.ID))
        ' The toolbar has two items, and only the second has Group set.
        Assert.Equal({False, True}, items.Select(Function(i) i.Group))
    End Sub

    <Fact>
    Public Sub About_ShowsTheLicenceStatus()
        Dim about = Find(Of ETGWAbout)(Started())
        Assert.True(about.Enabled)
        ' IsType checks the type of the dialog that was closed and casts it, so its label text can
        ' still be read.
        Dim form = Assert.IsType(Of AboutForm)(PressAndClose(AddressOf about.OnClick, GetType(AboutForm)))
        Assert.Equal("VelriVan Desktop Component Installed", form.Label4.Text)
    End Sub

    <Fact>
    Public Sub Help_OpensTheHelpFileInTheHelpViewer()
        Dim help = Find(Of ETGWHelp)(Started())
        Assert.True(help.Enabled)
        Assert.EndsWith(Path.Combine("help", "VelriVan.chm"), HelpViewerOpened(AddressOf help.OnClick))
    End Sub

    ' Does the press and gives what it opened in the help viewer ("" for nothing within 10 s).
    Friend Shared Function HelpViewerOpened(ByVal press As Action) As String
        ' Mono's help opener starts the program that MONO_HELP_VIEWER names: here one that notes its arguments.
        Dim dir = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        ' Each call works in a fresh random directory, so no output file from an earlier call can
        ' be read.
        Directory.CreateDirectory(dir)
        Dim viewer = Path.Combine(dir, "viewer")
        Dim opened = Path.Combine(dir, "opened")
        ' The script writes all its arguments to the file opened. Lines end in vbLf, because sh
        ' does not accept CR line endings.
        File.WriteAllText(viewer, "#!/bin/sh" & vbLf & "echo ""$@"" > """ & opened & """" & vbLf)
        ' WaitForExit ensures the script is executable before press can start it.
        Process.Start("chmod", "+x """ & viewer & """").WaitForExit()
        ' The old value may be Nothing; putting Nothing back in Finally removes the variable
        ' again.
        Dim before = Environment.GetEnvironmentVariable("MONO_HELP_VIEWER")
        Environment.SetEnvironmentVariable("MONO_HELP_VIEWER", viewer)
        Try
            press()
            ' The loop polls every 100 ms and gives up after 10 s, about 100 polls.
            Dim waited = Stopwatch.StartNew()
            ' the shell makes the file before it writes the line: wait for the line
            While (Not File.Exists(opened) OrElse New FileInfo(opened).Length = 0) AndAlso waited.Elapsed.TotalSeconds < 10
                Threading.Thread.Sleep(100)
            End While
            ' Trim drops the newline that echo appends.
            Return If(File.Exists(opened), File.ReadAllText(opened).Trim(), "")
        Finally
            Environment.SetEnvironmentVariable("MONO_HELP_VIEWER", before)
            Directory.Delete(dir, True)
        End Try
    End Function

    ' The purchase address is a hidden string that is not shipped (""): the start has no file name to
    ' open. Pressed on the host's window, the host shows that error in a message and stays.
    <Fact>
    Public Sub Purchase_PressedInTheHostWindow_ShowsTheErrorAndTheHostStays()
        ' Not disposed: it holds the toolbar control's window, which the extension keeps.
        Dim window As New HostWindow(Started())
        window.Show()
        ' The toolbar button is found by its Text, the command's full class name, among every
        ' control of the shown window.
        Dim purchase = WizardTests.WizardDriver.AllControls(window).OfType(Of Button)().Single(Function(b) b.Text = "VelriVan.ETGWPurchase")
        ' The handler is attached only around this press and removed in Finally, so other tests
        ' keep the default handling of thread exceptions.
        AddHandler Application.ThreadException, AddressOf Program.ShowError
        Try
            ' The message box's form is a non-public nested type, so it is looked up by name
            ' through reflection and cannot be written as a type.
            Dim message = PressAndClose(Sub() WizardTests.WizardDriver.Click(purchase), GetType(MessageBox).GetNestedType("MessageBoxForm", BindingFlags.NonPublic))
            Assert.Equal("ArcMap", message.Text)
        Finally
            RemoveHandler Application.ThreadException, AddressOf Program.ShowError
        End Try
        ' The window is still visible after the error, which shows that pressing the button did
        ' not end the host.
        Assert.True(window.Visible)
        window.Hide()
        Assert.Equal("", ETGWUrls.PurchaseURL())
    End Sub

    <Fact>
    Public Sub Register_WithNoLicenceOpensTheRegisterDialog()
        Dim register = Find(Of ETGWRegister)(Started())
        Assert.True(register.Enabled)
        ' PressAndClose waits for this exact type. Any other modal dialog would be closed only
        ' after 10 s, and IsType would then fail.
        Assert.IsType(Of VelriVanRegisterForm)(PressAndClose(AddressOf register.OnClick, GetType(VelriVanRegisterForm)))
    End Sub

    <Fact>
    Public Sub Request_WithNoLicenceOpensTheRequestDialog()
        Dim request = Find(Of ETGWRequest)(Started())
        Assert.True(request.Enabled)
        Assert.IsType(Of VelriVanRequestForm)(PressAndClose(AddressOf request.OnClick, GetType(VelriVanRequestForm)))
    End Sub

    <Fact>
    Public Sub Settings_OpensTheSettingsDialog()
        Dim settings = Find(Of ETGWSettings)(Started())
        Assert.True(settings.Enabled)
        Assert.IsType(Of VelriVanSettingsForm)(PressAndClose(AddressOf settings.OnClick, GetType(VelriVanSettingsForm)))
    End Sub

    <Fact>
    Public Sub Viewlog_ShowsWhatWasWrittenToTheLog()
        Dim viewlog = Find(Of ETGWViewlog)(Started())
        Assert.True(viewlog.Enabled)
        Dim data = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Dim before = Environment.GetEnvironmentVariable("XDG_DATA_HOME")
        ' XDG_DATA_HOME points at a fresh path, so the viewer can show only the line written
        ' below, and the text compares equal.
        Environment.SetEnvironmentVariable("XDG_DATA_HOME", data)
        Try
            WriteToLog("Process ended: ", "Densify", False)
            Dim viewer = Assert.IsType(Of a.frmViewLog)(PressAndClose(AddressOf viewlog.OnClick, GetType(a.frmViewLog)))
            Assert.Equal("Process ended: Densify" & Environment.NewLine, viewer.logTB.Text)
        Finally
            Environment.SetEnvironmentVariable("XDG_DATA_HOME", before)
            ' The Exists check is needed because the directory may never have been created.
            If Directory.Exists(data) Then Directory.Delete(data, True)
        End Try
    End Sub

    <Fact>
    Public Sub Command_PlacesItsWindowOnTheToolbarWhichOpensTheLauncher()
        Dim h = Started()
        Dim cmd = Find(Of ETGWCommand)(h)
        ' ToolWindow gives the control that the command places on the toolbar. It must be the very
        ' panel object of m_mainForm.
        Dim window = Host.ToolWindow(cmd)
        Assert.Same(m_mainForm.panCYVOVO, window)
        ' A HostWindow built on the same host takes that panel in, so FindForm on the panel
        ' returns it.
        Dim shown As New HostWindow(h)
        Assert.Same(shown, window.FindForm())
        ' With no licence OnCreate disables the command, but its Enabled always answers True.
        Assert.False(GetType(BaseCommand).GetField("m_enabled", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(cmd))
        Assert.True(window.Enabled)
        ' Control.OnClick is protected. Invoking it through reflection raises the panel's click as
        ' a user click would, and this opens the launcher.
        Dim click = GetType(Control).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance)
        Assert.IsType(Of GeoWizards.UI_Wizard)(PressAndClose(Sub() click.Invoke(window, {EventArgs.Empty}), GetType(GeoWizards.UI_Wizard)))
    End Sub
End Class
End Namespace
