Imports System.Reflection
Imports System.Runtime.InteropServices
Imports NetTopologySuite.Geometries
Imports NetTopologySuite.IO.Esri
Imports Nts = NetTopologySuite.Features
Imports ArcMap
Imports GeoWizards
Imports RaldeLia

Namespace LauncherTests
Public Class LauncherTests

    Private Shared Function Names(ByVal launcher As UI_Wizard) As String()
        Return launcher.dgvWizards.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells(0).Value)).ToArray()
    End Function

    Private Shared Sub SelectWizard(ByVal launcher As UI_Wizard, ByVal name As String)
        launcher.dgvWizards.CurrentCell = launcher.dgvWizards.Rows.Cast(Of DataGridViewRow)().Single(Function(r) CStr(r.Cells(0).Value) = name).Cells(0)
    End Sub

    ' Form.Activate on Mono asks the window manager for the focus with a _NET_ACTIVE_WINDOW message to
    ' the root window. The tests' Xvfb has no window manager, so no form takes the focus there
    ' (Form.ActiveForm stays Nothing); a second connection that listens on the root window sees the
    ' requests instead, in the order that a window manager acts on them.
    Private Declare Function XOpenDisplay Lib "libX11.so.6" (ByVal name As IntPtr) As IntPtr
    Private Declare Function XCloseDisplay Lib "libX11.so.6" (ByVal display As IntPtr) As Integer
    Private Declare Function XDefaultRootWindow Lib "libX11.so.6" (ByVal display As IntPtr) As IntPtr
    Private Declare Function XSelectInput Lib "libX11.so.6" (ByVal display As IntPtr, ByVal window As IntPtr, ByVal mask As IntPtr) As Integer
    Private Declare Function XInternAtom Lib "libX11.so.6" (ByVal display As IntPtr, ByVal name As String, ByVal onlyIfExists As Boolean) As IntPtr
    Private Declare Function XSync Lib "libX11.so.6" (ByVal display As IntPtr, ByVal discard As Boolean) As Integer
    Private Declare Function XPending Lib "libX11.so.6" (ByVal display As IntPtr) As Integer
    Private Declare Function XNextEvent Lib "libX11.so.6" (ByVal display As IntPtr, ByVal xevent As IntPtr) As Integer
    Private Declare Function XQueryTree Lib "libX11.so.6" (ByVal display As IntPtr, ByVal window As IntPtr, ByRef root As IntPtr, ByRef parent As IntPtr, ByRef children As IntPtr, ByRef count As Integer) As Integer
    Private Declare Function XFree Lib "libX11.so.6" (ByVal data As IntPtr) As Integer

    ''' <summary>A connection to the display that hears the requests to activate a window (SubstructureNotify on the root).</summary>
    Private Shared Function ListenForActivation() As IntPtr
        Dim display = XOpenDisplay(IntPtr.Zero)
        XSelectInput(display, XDefaultRootWindow(display), New IntPtr(&H80000))
        XSync(display, False)
        Return display
    End Function

    ''' <summary>The windows whose activation was asked for since the last call, in order.</summary>
    Private Shared Function ActivationRequests(ByVal display As IntPtr) As List(Of IntPtr)
        Dim requests As New List(Of IntPtr)
        Dim activeWindow = XInternAtom(display, "_NET_ACTIVE_WINDOW", False)
        Dim xevent = Marshal.AllocHGlobal(192)
        XSync(display, False)
        While XPending(display) > 0
            XNextEvent(display, xevent)
            ' A ClientMessage (33) names its window at byte 32 and its type at byte 40 (64-bit Xlib).
            If Marshal.ReadInt32(xevent) = 33 AndAlso Marshal.ReadIntPtr(xevent, 40) = activeWindow Then requests.Add(Marshal.ReadIntPtr(xevent, 32))
        End While
        Marshal.FreeHGlobal(xevent)
        Return requests
    End Function

    <Fact>
    Public Sub Go_OpensTheSelectedWizardOfItsBandOnTheMapsLayers()
        Dim folder = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(folder)
        Dim file = Path.Combine(folder, "towns.shp")
        Dim factory As New GeometryFactory
        Shapefile.WriteAllFeatures({New Nts.Feature(factory.CreatePoint(New Coordinate(1, 2)), New Nts.AttributesTable From {{"NAME", "t"}})}, file)
        Dim h As New Host
        h.AddShapefile(file)
        h.Register(GetType(ETGWCommand).Assembly)
        h.Load()
        Dim display = ListenForActivation()
        Try
            ' Shown over a window as the toolbar control shows it, the launcher closes with Go and the
            ' wizard comes up over that window, with the focus: the last activation asked for is the
            ' wizard's, after the one with which the closing launcher hands the focus back to that window.
            Using window As New Form, launcher As New UI_Wizard
                window.Show()
                AddHandler launcher.Shown, Sub()
                                               launcher.bndBasic.PerformClick()
                                               Assert.Contains("BuildConvexHullWizard", Names(launcher))
                                               SelectWizard(launcher, "BuildConvexHullWizard")
                                               launcher.btnGo.PerformClick()
                                           End Sub
                launcher.ShowDialog(window)
                Dim requests As New List(Of IntPtr)
                For i As Integer = 1 To 5
                    Application.DoEvents()
                    Threading.Thread.Sleep(20)
                    requests.AddRange(ActivationRequests(display))
                Next
                Using wizard = Application.OpenForms.OfType(Of BuildConvexHullWizard)().Single()
                    Assert.Equal(New Object() {"towns"}, wizard.cmbLay.Items.Cast(Of Object)().ToArray())
                    Assert.Same(window, wizard.Owner)
                    ' Mono's form is a window inside the one that it activates.
                    Dim root, frame, children As IntPtr, count As Integer
                    XQueryTree(display, wizard.Handle, root, frame, children, count)
                    XFree(children)
                    Assert.Equal(frame, requests.LastOrDefault())
                End Using
            End Using
        Finally
            XCloseDisplay(display)
            Directory.Delete(folder, True)
        End Try
    End Sub

    <Fact>
    Public Sub Band_ShowsItsWizardsBetweenTheBandsAboveAndBelowIt()
        Using launcher As New UI_Wizard
            launcher.Show()
            launcher.bndLinref.PerformClick()
            Assert.Equal({"CalibrateRoutesWizard", "CreateRoutesWizard", "DissolveEventsWizard", "OverlayEventsWizard"}, Names(launcher))
            Assert.Equal(DockStyle.Top, launcher.bndLinref.Dock)
            Assert.Equal(DockStyle.Bottom, launcher.bndMisc.Dock)
            Assert.True(launcher.bndLinref.Bottom <= launcher.dgvWizards.Top AndAlso launcher.dgvWizards.Bottom <= launcher.bndMisc.Top)
        End Using
    End Sub

    <Fact>
    Public Sub Go_OnAWizardTheBuildLacksOpensNothing()
        Using launcher As New UI_Wizard
            launcher.Show()
            launcher.bndInout.PerformClick()
            SelectWizard(launcher, Names(launcher).First(Function(n) GetType(UI_Wizard).Assembly.GetType("RaldeLia." & n) Is Nothing))
            Dim before = Application.OpenForms.Count
            launcher.btnGo.PerformClick()
            Assert.Equal(before, Application.OpenForms.Count)
        End Using
    End Sub

    <Fact>
    Public Sub Deactivation_SavesThePlaceThatANewLauncherRestores()
        Dim place As New System.Drawing.Rectangle(120, 130, 640, 500)
        Using first As New UI_Wizard
            first.Show()
            first.bndPolygons.PerformClick()
            first.Bounds = place
            GetType(Form).GetMethod("OnDeactivate", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(first, {EventArgs.Empty})
        End Using
        Using second As New UI_Wizard
            second.Show()
            Assert.Equal(place, second.Bounds)
            Assert.Contains("CleanPolygonWizard", Names(second))
            Assert.Equal(DockStyle.Top, second.bndPolygons.Dock)
        End Using
    End Sub

    ' A session that ended with the help hidden saved the collapsed width; Expand in the next one
    ' sets the bands and the list beside the help.
    <Fact>
    Public Sub Expand_AfterACollapsedSession_ShowsTheListBesideTheHelp()
        Using first As New UI_Wizard
            first.Show()
            If first.grpHelp.Visible Then first.btnExpand.PerformClick()
            GetType(Form).GetMethod("OnDeactivate", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(first, {EventArgs.Empty})
        End Using
        Using second As New UI_Wizard
            second.Show()
            second.btnExpand.PerformClick()
            Assert.True(second.grpHelp.Visible)
            Assert.True(second.dgvWizards.Width > 100 AndAlso second.dgvWizards.PointToScreen(System.Drawing.Point.Empty).X + second.dgvWizards.Width <= second.grpHelp.PointToScreen(System.Drawing.Point.Empty).X)
            GetType(Form).GetMethod("OnDeactivate", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(second, {EventArgs.Empty})
        End Using
    End Sub

    <Fact>
    Public Sub Register_WithNoLicenceOpensTheRegisterDialog()
        Dim opened As Form = Nothing
        Dim t As New Timer With {.Interval = 100}
        AddHandler t.Tick, Sub()
                               Dim modal = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.Modal)
                               If modal IsNot Nothing Then opened = modal : modal.Close()
                           End Sub
        Using launcher As New UI_Wizard
            launcher.Show()
            t.Start()
            Try
                launcher.btnRegister.PerformClick()
            Finally
                t.Stop()
            End Try
        End Using
        Assert.IsType(Of VelriVanRegisterForm)(opened)
    End Sub
End Class
End Namespace
