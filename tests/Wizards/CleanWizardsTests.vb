Imports NetTopologySuite.Geometries
Imports NetTopologySuite.IO.Esri
Imports Nts = NetTopologySuite.Features
Imports RaldeLia

Namespace WizardTests
' The clean wizards, each opened from the launcher in the host started on polygon and polyline
' shapefiles, run to Finish as a user would.
Public Class CleanWizardsTests
    Inherits WizardFixture

    ' Two squares overlapping by 5x10; a C-shaped parcel whose mouth a strip closes, leaving a 6x2
    ' gap; two streets crossing at (5,5); two mains overlapping by 5; a track with a spur 1 long at
    ' x=5 and a branch at x=10 that stops 0.3 short of it; a road ending 0.4 left of a rail; two
    ' contours of 100 with a gap of 0.5 between them; wells near the rail's end, near its middle and
    ' far from it.
    Public Sub New()
        Write("lots", {EnvelopeRect(0, 0, 10, 10), EnvelopeRect(5, 0, 15, 10)})
        Write("parcels", {Poly(0, 0, 10, 0, 10, 4, 4, 4, 4, 6, 10, 6, 10, 10, 0, 10), EnvelopeRect(10, 0, 14, 10)})
        Write("streets", {Line(0, 5, 10, 5), Line(5, 0, 5, 10)})
        Write("mains", {Line(0, 0, 10, 0), Line(5, 0, 15, 0)})
        Write("tracks", {Line(0, 0, 20, 0), Line(5, 0, 5, 1), Line(10, 0.3, 10, 5)})
        Write("roads", {Line(0, 0.4, 9.6, 0.4)})
        Write("rails", {Line(10, -5, 10, 5)})
        Write("contours", {Line(0, 0, 5, 0), Line(5.5, 0, 10, 0)}, Function(i) New Nts.AttributesTable From {{"ELEV", 100.0}})
        Write("wells", {P(9.5, 4.6), P(9.5, 0), P(20, 20)})
        Start("lots", "parcels", "streets", "mains", "tracks", "roads", "rails", "contours", "wells")
    End Sub

    Private Shared Function Poly(ParamArray xy As Double()) As Geometry
        Dim ring = Enumerable.Range(0, xy.Length \ 2).Select(Function(i) New Coordinate(xy(2 * i), xy(2 * i + 1))).ToList()
        ring.Add(ring(0))
        Return Factory.CreatePolygon(ring.ToArray())
    End Function

    Private Shared Function Areas(ByVal file As String) As Double()
        Return Shapefile.ReadAllGeometries(file).Select(Function(g) Math.Round(g.Area, 6)).ToArray()
    End Function

    ' The second square loses the part the first covers; that part is written as the overlaps and,
    ' asked for, added to the map.
    <Fact>
    Public Sub CleanPolygon_TakesTheOverlapOutOfTheLaterPolygon()
        Dim output = Path.Combine(m_folder, "clean.shp")
        Dim overlaps = Path.Combine(m_folder, "overlaps.shp")
        Using wiz = Open(Of CleanPolygonWizard)(m_launcher.bndPolygons)
            Choose(wiz.cmbLay, "lots", wiz.cmdResultShape, output)
            wiz.Wizard1.btnNext.PerformClick()
            wiz.txtFuzzy.Text = "0"
            wiz.Wizard1.btnNext.PerformClick()
            wiz.chkOverlaps.Checked = True
            Assert.False(wiz.Wizard1.CurrentPage.FinishEnabled)
            Answering(Sub() wiz.cmdOverlapShape.PerformClick(), overlaps)
            wiz.chkUpdateAP.Checked = True
            Answering(Sub() wiz.Wizard1.btnFinish.PerformClick())
        End Using
        Assert.Equal({100.0, 50.0}, Areas(output))
        Assert.Equal(50.0, Areas(overlaps).Sum())
        Dim map = m_host.Application.MxDocument.FocusMap
        Assert.Contains("overlaps", Enumerable.Range(0, map.LayerCount).Select(Function(i) map.Layer(i).Name))
    End Sub

    ' An overlaps output chosen and then unchecked is not written: the dataset that exists there is
    ' left as it was.
    <Fact>
    Public Sub CleanPolygon_OverlapsChosenThenUnchecked_LeavesThatDatasetAlone()
        Write("kept", {EnvelopeRect(0, 0, 1, 1)})
        Using wiz = Open(Of CleanPolygonWizard)(m_launcher.bndPolygons)
            Choose(wiz.cmbLay, "lots", wiz.cmdResultShape, Path.Combine(m_folder, "clean.shp"))
            wiz.Wizard1.btnNext.PerformClick()
            wiz.txtFuzzy.Text = "0"
            wiz.Wizard1.btnNext.PerformClick()
            wiz.chkOverlaps.Checked = True
            Answering(Sub() wiz.cmdOverlapShape.PerformClick(), Output("kept"))
            wiz.chkOverlaps.Checked = False
            Answering(Sub() wiz.Wizard1.btnFinish.PerformClick())
        End Using
        Assert.Equal({100.0, 50.0}, Areas(Path.Combine(m_folder, "clean.shp")))
        Assert.Equal({1.0}, Areas(Output("kept")))
    End Sub

    ' A tolerance that is no number of 0 or more keeps the wizard from going on, in red.
    <Fact>
    Public Sub CleanPolygon_ANegativeTolerance_KeepsNextOff()
        Using wiz = Open(Of CleanPolygonWizard)(m_launcher.bndPolygons)
            Choose(wiz.cmbLay, "lots", wiz.cmdResultShape, Path.Combine(m_folder, "clean.shp"))
            wiz.Wizard1.btnNext.PerformClick()
            wiz.txtFuzzy.Text = "-1"
            Assert.False(wiz.Wizard1.CurrentPage.NextEnabled)
            Assert.Equal(System.Drawing.Color.Red, wiz.Wizard1.labDescription.ForeColor)
        End Using
    End Sub

    ' The gap in the C joins the C, with which it shares the longer border.
    <Fact>
    Public Sub CleanGaps_FillsTheGapIntoTheNeighbourOfTheLongestBorder()
        Dim output = Path.Combine(m_folder, "nogaps.shp")
        Using wiz = Open(Of CleanGapsWizard)(m_launcher.bndPolygons)
            Choose(wiz.cmbLay, "parcels", wiz.cmdResultShape, output)
            Answering(Sub() wiz.Wizard1.btnFinish.PerformClick())
        End Using
        Assert.Equal({100.0, 40.0}, Areas(output))
    End Sub

    ' The crossing streets are cut where they cross.
    <Fact>
    Public Sub Renode_CutsTheLinesWhereTheyCross()
        Dim output = Path.Combine(m_folder, "renoded.shp")
        Using wiz = Open(Of RenodeWizard)(m_launcher.bndPolylines)
            Choose(wiz.cmbLay, "streets", wiz.cmdResultShape, output)
            Answering(Sub() wiz.Wizard1.btnFinish.PerformClick())
        End Using
        Dim lines = Shapefile.ReadAllGeometries(output)
        Assert.Equal(4, lines.Length)
        Assert.All(lines, Sub(l) Assert.Equal(5.0, l.Length, 6))
    End Sub

    Private Shared Function Lengths(ByVal file As String) As Double()
        Return Shapefile.ReadAllGeometries(file).Select(Function(g) Math.Round(g.Length, 6)).ToArray()
    End Function

    ' The later main loses the stretch the first covers; that stretch is written as the overlaps.
    <Fact>
    Public Sub CleanPolyline_TakesTheSharedStretchOutOfTheLaterLine()
        Dim output = Path.Combine(m_folder, "cleanmains.shp")
        Dim overlaps = Path.Combine(m_folder, "mainoverlaps.shp")
        Using wiz = Open(Of CleanPolylineWizard)(m_launcher.bndPolylines)
            Choose(wiz.cmbLay, "mains", wiz.cmdResultShape, output)
            wiz.Wizard1.btnNext.PerformClick()
            wiz.txtFuzzy.Text = "0"
            wiz.Wizard1.btnNext.PerformClick()
            wiz.chkOverlaps.Checked = True
            Answering(Sub() wiz.cmdOverlapShape.PerformClick(), overlaps)
            Answering(Sub() wiz.Wizard1.btnFinish.PerformClick())
        End Using
        Assert.Equal({10.0, 5.0}, Lengths(output))
        Assert.Equal(5.0, Lengths(overlaps).Sum())
    End Sub

    ' With overlaps left unchecked (the default), no overlaps output is chosen: each wizard finishes
    ' and writes its cleaned layer.
    <Fact>
    Public Sub CleanPolygonAndPolyline_OverlapsUnchecked_WriteTheCleanedLayer()
        Using wiz = Open(Of CleanPolygonWizard)(m_launcher.bndPolygons)
            Choose(wiz.cmbLay, "lots", wiz.cmdResultShape, Output("cleanlots"))
            wiz.Wizard1.btnNext.PerformClick()
            wiz.txtFuzzy.Text = "0"
            wiz.Wizard1.btnNext.PerformClick()
            Answering(Sub() wiz.Wizard1.btnFinish.PerformClick())
        End Using
        Using wiz = Open(Of CleanPolylineWizard)(m_launcher.bndPolylines)
            Choose(wiz.cmbLay, "mains", wiz.cmdResultShape, Output("cleanlines"))
            wiz.Wizard1.btnNext.PerformClick()
            wiz.txtFuzzy.Text = "0"
            wiz.Wizard1.btnNext.PerformClick()
            Answering(Sub() wiz.Wizard1.btnFinish.PerformClick())
        End Using
        Assert.Equal({100.0, 50.0}, Areas(Output("cleanlots")))
        Assert.Equal({10.0, 5.0}, Lengths(Output("cleanlines")))
    End Sub

    ' Snapping to the nearest feature, the branch's end moves onto the track; the spur, shorter than
    ' the dangle tolerance, is left out.
    <Fact>
    Public Sub CleanDangle_SnapsTheUndershootAndLeavesOutTheShortSpur()
        Dim output = Path.Combine(m_folder, "nodangles.shp")
        Using wiz = Open(Of CleanDangleWizard)(m_launcher.bndPolylines)
            Choose(wiz.cmbLay, "tracks", wiz.cmdResultShape, output)
            wiz.Wizard1.btnNext.PerformClick()
            wiz.txtDanglingTol.Text = "2"
            wiz.chkNearest.Checked = True
            Assert.True(wiz.chkNode.Checked)
            Answering(Sub() wiz.Wizard1.btnFinish.PerformClick())
        End Using
        Dim lines = Shapefile.ReadAllGeometries(output)
        Assert.Equal(2, lines.Length)
        Assert.Equal(New Coordinate(10, 0), lines(1).Coordinates(0))
    End Sub

    ' Without snapping, a dangle tolerance of 5: the end 0.3 short of the main track is free with a
    ' fuzzy tolerance of 0.1 (the line, free at both ends, is left out with the spur), and meets the
    ' track with one of 0.5 (moved onto it, the line is kept).
    <Fact>
    Public Sub CleanDangle_FuzzyTolerance_JoinsTheEndsThatNear()
        For Each fuzzy In {"0.1", "0.5"}
            Dim output = Path.Combine(m_folder, "fuzzy" & fuzzy.Replace(".", "") & ".shp")
            Using wiz = Open(Of CleanDangleWizard)(m_launcher.bndPolylines)
                Choose(wiz.cmbLay, "tracks", wiz.cmdResultShape, output)
                wiz.Wizard1.btnNext.PerformClick()
                wiz.txtDanglingTol.Text = "5"
                wiz.txtFuzzy.Text = fuzzy
                wiz.chkNode.Checked = False
                Answering(Sub() wiz.Wizard1.btnFinish.PerformClick())
            End Using
            Dim lines = Shapefile.ReadAllGeometries(output)
            Assert.Equal(If(fuzzy = "0.1", 1, 2), lines.Length)
            If fuzzy = "0.5" Then Assert.Equal(New Coordinate(10, 0), lines(1).Coordinates(0))
        Next
    End Sub

    ' A dangle tolerance of 0 keeps Finish off.
    <Fact>
    Public Sub CleanDangle_AZeroTolerance_KeepsFinishOff()
        Using wiz = Open(Of CleanDangleWizard)(m_launcher.bndPolylines)
            Choose(wiz.cmbLay, "tracks", wiz.cmdResultShape, Path.Combine(m_folder, "nodangles.shp"))
            wiz.Wizard1.btnNext.PerformClick()
            wiz.txtDanglingTol.Text = "2"
            Assert.True(wiz.Wizard1.CurrentPage.FinishEnabled)
            wiz.txtDanglingTol.Text = "0"
            Assert.False(wiz.Wizard1.CurrentPage.FinishEnabled)
        End Using
    End Sub

    ' Inserting new vertices (the default), the road's end moves onto the nearest point of the rail.
    <Fact>
    Public Sub SnapPolyline_MovesTheEndOntoTheTargetLine()
        Dim output = Path.Combine(m_folder, "snapped.shp")
        Using wiz = Open(Of SnapPolylineWizard)(m_launcher.bndPolylines)
            wiz.cmbLay1.SelectedItem = "rails"
            Choose(wiz.cmbLay, "roads", wiz.cmdResultShape, output)
            wiz.Wizard1.btnNext.PerformClick()
            wiz.txtTolerance.Text = "1"
            Answering(Sub() wiz.Wizard1.btnFinish.PerformClick())
        End Using
        Assert.Equal(0.0, Shapefile.ReadAllGeometries(output).Single().Coordinates.Last().Distance(New Coordinate(10, 0.4)), 9)
    End Sub

    ' Nodes first: the end moves onto the rail's nearest end, none within 1 here, so it stays.
    <Fact>
    Public Sub SnapPolyline_NodesFirst_MovesOnlyOntoAnEndOfTheTarget()
        Dim output = Path.Combine(m_folder, "snapped2.shp")
        Using wiz = Open(Of SnapPolylineWizard)(m_launcher.bndPolylines)
            wiz.cmbLay1.SelectedItem = "rails"
            Choose(wiz.cmbLay, "roads", wiz.cmdResultShape, output)
            wiz.Wizard1.btnNext.PerformClick()
            wiz.txtTolerance.Text = "1"
            wiz.opNodes.Checked = True
            wiz.opE1.Checked = True
            Answering(Sub() wiz.Wizard1.btnFinish.PerformClick())
        End Using
        Assert.Equal(New Coordinate(9.6, 0.4), Shapefile.ReadAllGeometries(output).Single().Coordinates.Last())
    End Sub

    Private Function SnapWells(ByVal output As String, ByVal options As Action(Of SnapPointsWizard)) As String()
        Using wiz = Open(Of SnapPointsWizard)(m_launcher.bndPoints)
            wiz.cmbLay1.SelectedItem = "rails"
            Choose(wiz.cmbLay, "wells", wiz.cmdResultShape, output)
            wiz.Wizard1.btnNext.PerformClick()
            wiz.txtTolerance.Text = "1"
            options(wiz)
            Answering(Sub() wiz.Wizard1.btnFinish.PerformClick())
        End Using
        Return Shapefile.ReadAllGeometries(output).Select(Function(g) g.Coordinate.X & "," & g.Coordinate.Y).ToArray()
    End Function

    ' Vertex and edge (the default): the well near the rail's end moves onto it, the one near its
    ' middle onto the nearest point of the rail; the far one stays.
    <Fact>
    Public Sub SnapPoints_MovesEachPointOntoTheNearestVertexElseTheEdge()
        Assert.Equal({"10,5", "10,0", "20,20"}, SnapWells(Path.Combine(m_folder, "snapwells.shp"), Sub(w)
                                                                                                   End Sub))
    End Sub

    ' Vertices only: the well near the middle of the rail has no vertex within 1 and stays.
    <Fact>
    Public Sub SnapPoints_VerticesOnly_LeavesThePointNearAnEdge()
        Assert.Equal({"10,5", "9.5,0", "20,20"}, SnapWells(Path.Combine(m_folder, "snapwells2.shp"), Sub(w) w.opV1.Checked = True))
    End Sub

    ' The two contours of 100 are joined across their gap into one line.
    <Fact>
    Public Sub CleanContours_JoinsTheLinesOfOneValueAcrossTheGap()
        Dim output = Path.Combine(m_folder, "joined.shp")
        Using wiz = Open(Of CleanContoursWizard)(m_launcher.bndSurface)
            Choose(wiz.cmbLay, "contours", wiz.cmdResultShape, output)
            wiz.Wizard1.btnNext.PerformClick()
            wiz.lstFields.SelectedItem = "ELEV"
            wiz.txtTolerance.Text = "1"
            Answering(Sub() wiz.Wizard1.btnFinish.PerformClick())
        End Using
        Assert.Equal({10.0}, Lengths(output))
    End Sub
End Class
End Namespace
