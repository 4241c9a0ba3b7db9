Imports System.Reflection
Imports NetTopologySuite.Geometries
Imports NetTopologySuite.IO.Esri
Imports Nts = NetTopologySuite.Features
Imports ArcMap
Imports GeoWizards
Imports RaldeLia

Namespace LauncherTests
''' <summary>
''' Drives the UI_Wizard launcher directly: each band fills the grid dgvWizards with wizard names,
''' Go opens the selected wizard on the map's layers, and deactivating a launcher saves its place
''' for the next one that is created. Names and SelectWizard read and set the grid by the text in
''' column 0. The deactivation tests depend on order: the first launcher must be deactivated and
''' disposed before the second is created, because the second shows what the first saved.
''' </summary>
Public Class LauncherTests

    Private Shared Function Names(ByVal launcher As UI_Wizard) As String()
        ' Gives the text of the first cell of each row, in row order, so a test comparing whole
        ' arrays also checks the order.
        Return launcher.dgvWizards.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells(0).Value)).ToArray()
    End Function

    Private Shared Sub SelectWizard(ByVal launcher As UI_Wizard, ByVal name As String)
        ' Single throws when the name is missing or listed twice, so selecting a wizard also
        ' checks that it is listed once.
        launcher.dgvWizards.CurrentCell = launcher.dgvWizards.Rows.Cast(Of DataGridViewRow)().Single(Function(r) CStr(r.Cells(0).Value) = name).Cells(0)
    End Sub

    <Fact>
    Public Sub Go_OpensTheSelectedWizardOfItsBandOnTheMapsLayers()
        Dim folder = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(folder)
        Dim file = Path.Combine(folder, "towns.shp")
        Dim factory As New GeometryFactory
        Shapefile.WriteAllFeatures({New Nts.Feature(factory.CreatePoint(New Coordinate(1, 2)), New Nts.AttributesTable From {{"NAME", "t"}})}, file)
        Dim h As New Host
        ' The map gets one layer from the single-point shapefile. The wizard lists it as "towns",
        ' the file name without .shp.
        h.AddShapefile(file)
        h.Register(GetType(ETGWCommand).Assembly)
        h.Load()
        Try
            ' Shown over a window as the toolbar control shows it, the launcher closes with Go and the
            ' wizard comes up over that window.
            Using window As New Form, launcher As New UI_Wizard
                window.Show()
                ' The clicks run from Shown, after the modal launcher is on screen. Done after
                ' ShowDialog, they would never run while it blocks.
                AddHandler launcher.Shown, Sub()
                                               launcher.bndBasic.PerformClick()
                                               Assert.Contains("BuildConvexHullWizard", Names(launcher))
                                               SelectWizard(launcher, "BuildConvexHullWizard")
                                               launcher.btnGo.PerformClick()
                                           End Sub
                ' ShowDialog returns once Go has closed the launcher, and the wizard that Go
                ' opened is left open.
                launcher.ShowDialog(window)
                Using wizard = Application.OpenForms.OfType(Of BuildConvexHullWizard)().Single()
                    Assert.Equal(New Object() {"towns"}, wizard.cmbLay.Items.Cast(Of Object)().ToArray())
                    ' The wizard's owner is the outer window, not the launcher that has already
                    ' closed.
                    Assert.Same(window, wizard.Owner)
                End Using
            End Using
        Finally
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
            ' With the bands above docked Top and those below docked Bottom, the grid sits between
            ' them. The check compares their edges in pixels.
            Assert.True(launcher.bndLinref.Bottom <= launcher.dgvWizards.Top AndAlso launcher.dgvWizards.Bottom <= launcher.bndMisc.Top)
        End Using
    End Sub

    <Fact>
    Public Sub Go_OnAWizardTheBuildLacksOpensNothing()
        Using launcher As New UI_Wizard
            launcher.Show()
            launcher.bndInout.PerformClick()
            ' Picks the first name under the Inout band that has no type "RaldeLia." & name in the
            ' launcher's assembly. First throws if every listed wizard exists.
            SelectWizard(launcher, Names(launcher).First(Function(n) GetType(UI_Wizard).Assembly.GetType("RaldeLia." & n) Is Nothing))
            Dim before = Application.OpenForms.Count
            launcher.btnGo.PerformClick()
            ' An unchanged count means Go opened no form and did not throw.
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
            ' OnDeactivate is protected, so it is invoked through reflection, as when the window
            ' loses focus. This is the step that saves the bounds and band.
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
            ' Expand is pressed only while the help is shown, so this launcher ends collapsed
            ' whatever an earlier test left saved.
            If first.grpHelp.Visible Then first.btnExpand.PerformClick()
            GetType(Form).GetMethod("OnDeactivate", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(first, {EventArgs.Empty})
        End Using
        Using second As New UI_Wizard
            second.Show()
            second.btnExpand.PerformClick()
            Assert.True(second.grpHelp.Visible)
            ' The grid is more than 100 px wide, and in screen coordinates its right edge is at or
            ' left of the help group's left edge.
            Assert.True(second.dgvWizards.Width > 100 AndAlso second.dgvWizards.PointToScreen(System.Drawing.Point.Empty).X + second.dgvWizards.Width <= second.grpHelp.PointToScreen(System.Drawing.Point.Empty).X)
            ' Deactivating again saves the expanded state, and that state is what later launchers
            ' start from.
            GetType(Form).GetMethod("OnDeactivate", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(second, {EventArgs.Empty})
        End Using
    End Sub

    <Fact>
    Public Sub Register_WithNoLicenceOpensTheRegisterDialog()
        Dim opened As Form = Nothing
        Dim t As New Timer With {.Interval = 100}
        AddHandler t.Tick, Sub()
                               ' Unlike PressAndClose, this closes any modal form at the first
                               ' tick it appears, without checking its type.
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
        ' The check runs after the launcher is disposed and uses only the reference kept by the
        ' tick handler.
        Assert.IsType(Of VelriVanRegisterForm)(opened)
    End Sub
End Class
End Namespace
