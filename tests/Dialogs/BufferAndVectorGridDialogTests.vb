Imports NetTopologySuite.IO.Esri
Imports Tests.WizardTests.WizardDriver

Namespace DialogTests
' The launcher's dialogs that run an operation of the core, a.BufferOrEliminationWizard (a buffer or an elimination, by its
' function name) and a.VectorGridWizard (a vector grid), opened with Go in the host started on shapefiles and run
' to Finish as a user would.
Public Class BufferAndVectorGridDialogTests
    Inherits WizardTests.WizardFixture

    ' wells: the points (0, 0) and (100, 0); parcels: the squares 0..10 and 20..30 (y 0..10); bits: the
    ' strip 10..12 x 0..10 (area 20) along the first square, the strip 18..20 x 0..5 (area 10) along
    ' the second, and the rectangle 10..30 x 20..30 (area 200), apart.
    Public Sub New()
        Write("wells", {P(0, 0), P(100, 0)})
        Write("parcels", {Square(0, 0, 10), Square(20, 0, 10)})
        Write("bits", {Rect(10, 0, 12, 10), Rect(18, 0, 20, 5), Rect(10, 20, 30, 30)})
        Start("wells", "parcels", "bits")
    End Sub

    Private Function LayerNames() As String()
        Dim map = m_host.Application.MxDocument.FocusMap
        Return Enumerable.Range(0, map.LayerCount).Select(Function(i) map.Layer(i).Name).ToArray()
    End Function

    ' A circle of radius 10 is drawn with 32 segments a quarter (128 in all), all its corners on the
    ' circle: its area is 128 triangles of two radii at 2 pi / 128, 64 r² sin(pi / 64) = 314.033, pi r²
    ' (314.159) within 0.05%. Next stays off until a layer and an output, then a distance ("abc" is none), are given.
    <Fact>
    Public Sub Buffer_WritesACircleAroundEachPoint_AndAddsItToTheMap()
        Using wiz = Open(Of a.BufferOrEliminationWizard)(m_launcher.bndGeoproc, "a.BufferOrEliminationWizard(" & a.BufferOrElimination.sGBufferName & ")")
            Assert.False(wiz.Wizard1.btnNext.Enabled)
            Choose(wiz.cmbLay, "wells", wiz.cmdResultShape, Output("circles"))
            wiz.Wizard1.btnNext.PerformClick()
            Assert.Equal("wells", wiz.cmbLay1.Text)
            wiz.txtPar1.Text = "abc"
            Assert.False(wiz.Wizard1.btnNext.Enabled)
            wiz.txtPar1.Text = "10"
            wiz.Wizard1.btnNext.PerformClick()
            Answering(Sub() wiz.Wizard1.btnFinish.PerformClick())
            Assert.True(wiz.IsDisposed)
        End Using
        Dim circles = Shapefile.ReadAllGeometries(Output("circles"))
        Assert.Equal(2, circles.Length)
        Assert.All(circles, Sub(c) Assert.Equal(64 * 100 * Math.Sin(Math.PI / 64), c.Area, 6))
        Assert.Equal(100.0, circles(1).Centroid.X, 6)
        Assert.Contains("circles", LayerNames())
    End Sub

    ' Under the threshold 50, the strips of bits (20 and 10) join the squares they lie along (100 each):
    ' 120 and 110; the rectangle of 200 is not taken.
    <Fact>
    Public Sub Elimination_AbsorbsTheFirstLayersSmallPolygonsIntoTheSecondLayers()
        Using wiz = Open(Of a.BufferOrEliminationWizard)(m_launcher.bndPolygons, "a.BufferOrEliminationWizard(" & a.BufferOrElimination.sGEliminationName & ")")
            Choose(wiz.cmbLay, "bits", wiz.cmdResultShape, Output("absorbed"))
            wiz.Wizard1.btnNext.PerformClick()
            wiz.txtPar1.Text = "50"
            Assert.False(wiz.Wizard1.btnNext.Enabled)
            wiz.cmbLay1.SelectedItem = "parcels"
            wiz.Wizard1.btnNext.PerformClick()
            Answering(Sub() wiz.Wizard1.btnFinish.PerformClick())
        End Using
        Assert.Equal({120.0, 110.0}, Shapefile.ReadAllGeometries(Output("absorbed")).Select(Function(g) Math.Round(g.Area, 6)))
        Assert.Contains("absorbed", LayerNames())
    End Sub

    ' F1 pressed on each dialog's first list (the form sees the key first) opens the help; Cancel closes.
    <Fact>
    Public Sub BufferAndGrid_F1OpensTheHelp_CancelCloses()
        Dim f1 = Function(list As Control) HostTests.HostTests.HelpViewerOpened(Sub() LauncherTests.DialogLauncherTests.PressKey(list, Keys.F1))
        Using buffer = Open(Of a.BufferOrEliminationWizard)(m_launcher.bndGeoproc, "a.BufferOrEliminationWizard(" & a.BufferOrElimination.sGBufferName & ")"), grid = Open(Of a.VectorGridWizard)(m_launcher.bndMisc, "a.VectorGridWizard")
            Assert.EndsWith(Path.Combine("help", "VelriVan.chm"), f1(buffer.cmbLay))
            Assert.EndsWith(Path.Combine("help", "VelriVan.chm"), f1(grid.cmbLay))
            buffer.Wizard1.btnCancel.PerformClick()
            grid.Wizard1.btnCancel.PerformClick()
            Assert.True(buffer.IsDisposed AndAlso grid.IsDisposed)
        End Using
    End Sub

    ' The extent typed, 1..9 x 0..4, in cells of 2 by 2: 4 columns by 2 rows of squares of area 4.
    <Fact>
    Public Sub Grid_TakesAChangedExtentOnlyInOrder_AndWritesItsCells()
        Using wiz = Open(Of a.VectorGridWizard)(m_launcher.bndMisc, "a.VectorGridWizard")
            Assert.False(wiz.Wizard1.btnNext.Enabled)
            Choose(wiz.cmbLay, "parcels", wiz.cmdResultShape, Output("grid"))
            wiz.Wizard1.btnNext.PerformClick()
            wiz.chkChange.Checked = True
            wiz.txtXmin.Text = "5" : wiz.txtXmax.Text = "1" : wiz.txtYmin.Text = "0" : wiz.txtYmax.Text = "4"
            Assert.False(wiz.Wizard1.btnNext.Enabled)
            wiz.txtXmax.Text = "9"
            wiz.txtXmin.Text = "1"
            wiz.Wizard1.btnNext.PerformClick()
            wiz.txtX.Text = "0"
            wiz.btnY.PerformClick()
            Assert.False(wiz.Wizard1.btnFinish.Enabled)
            wiz.txtX.Text = "2"
            wiz.btnY.PerformClick()
            Answering(Sub() wiz.Wizard1.btnFinish.PerformClick())
        End Using
        Dim cells = Shapefile.ReadAllGeometries(Output("grid"))
        Assert.Equal(8, cells.Length)
        Assert.All(cells, Sub(c) Assert.Equal(4.0, c.Area, 6))
        Assert.Equal(New NetTopologySuite.Geometries.Envelope(1, 9, 0, 4), Factory.BuildGeometry(cells).EnvelopeInternal)
        Assert.Contains("grid", LayerNames())
    End Sub
End Class
End Namespace
