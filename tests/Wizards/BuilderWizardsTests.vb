Imports NetTopologySuite.Geometries
Imports NetTopologySuite.IO.Esri
Imports Nts = NetTopologySuite.Features
Imports RaldeLia

Namespace WizardTests
' The builder wizards, each opened from the launcher in the host started on a point and a polyline
' shapefile, run to Finish as a user would.
Public Class BuilderWizardsTests
    Inherits WizardFixture

    ' Stations: track 1 at (0,0), (2,0), (1,0) stored out of their order SEQ 1, 3, 2; track 2 at
    ' (10,0), (10,5). Fences: a square closed by one line, and a square of four lines, the first
    ' reaching 1 past its corner, the last stopping 0.5 short of the first.
    Public Sub New()
        ' Each tuple is x, y, TRACK, SEQ. Track 1 is stored as (0,0), (2,0), (1,0).
        Dim stations = {(0, 0, 1, 1), (2, 0, 1, 3), (1, 0, 1, 2), (10, 0, 2, 1), (10, 5, 2, 2)}
        Shapefile.WriteAllFeatures(stations.Select(Function(s) New Nts.Feature(Factory.CreatePoint(New Coordinate(s.Item1, s.Item2)), New Nts.AttributesTable From {{"TRACK", s.Item3}, {"SEQ", s.Item4}})), Path.Combine(m_folder, "stations.shp"))
        ' The second square has corners (10,0) and (14,4). Its first line starts at 9,0, one past
        ' the corner, and its last ends at 10,0.5, half a unit short.
        Dim fences = {Line(0, 0, 4, 0, 4, 4, 0, 4, 0, 0), Line(9, 0, 14, 0), Line(14, 0, 14, 4), Line(14, 4, 10, 4), Line(10, 4, 10, 0.5)}
        Write("fences", fences, Function(i) New Nts.AttributesTable From {{"FENCE", i + 1}})
        Start("stations", "fences")
    End Sub

    ' A question or the report is answered with Yes or OK.
    Protected Overrides Sub Answering(ByVal press As Action, Optional ByVal saveAs As String = "")
        ' Every dialog in these wizards is answered with Yes or OK through the base helper; saveAs
        ' is passed through unchanged.
        AnsweringYesOrOK(press, saveAs)
    End Sub

    Private Shared Function Vertices(ByVal g As Geometry) As String
        ' Vertices are written as "x,y" pairs separated by spaces, so whole-number coordinates
        ' compare as plain integers.
        Return String.Join(" ", g.Coordinates.Select(Function(c) c.X & "," & c.Y))
    End Function

    <Fact>
    Public Sub PointsToPolylines_JoinsEachTrackInTheOrderOfItsField()
        Dim output = Path.Combine(m_folder, "tracks.shp")
        Using wiz = Open(Of PointsToPolylinesWizard)(m_launcher.bndConvert)
            Choose(wiz.cmbLay, "stations", wiz.cmdResultShape, output)
            wiz.Wizard1.btnNext.PerformClick()
            wiz.cmbID.SelectedItem = "TRACK"
            wiz.chkOrder.Checked = True
            wiz.cmbOrder.SelectedItem = "SEQ"
            Answering(Sub() wiz.Wizard1.btnFinish.PerformClick())
        End Using
        ' Ordering by SEQ gives 0,0 1,0 2,0 even though the points were stored as 0,0 2,0 1,0.
        Assert.Equal({"0,0 1,0 2,0", "10,0 10,5"}, Shapefile.ReadAllGeometries(output).Select(AddressOf Vertices))
    End Sub

    <Fact>
    Public Sub ConnectPoints_EndsAChainWhereTheNextPointIsBeyondTheCutOff()
        Dim output = Path.Combine(m_folder, "chains.shp")
        Using wiz = Open(Of ConnectPointsWizard)(m_launcher.bndPoints)
            Choose(wiz.cmbLay, "stations", wiz.cmdResultShape, output)
            ' The gap from (2,0) to (10,0) is 8, above the cut-off of 6, so the chain breaks
            ' there. The gaps of 1 and 5 inside each track stay linked.
            wiz.txtCutOff.Text = "6"
            Answering(Sub() wiz.Wizard1.btnFinish.PerformClick())
        End Using
        Assert.Equal({"0,0 1,0 2,0", "10,0 10,5"}, Shapefile.ReadAllGeometries(output).Select(AddressOf Vertices))
    End Sub

    <Fact>
    Public Sub PolylinesToPolygons_ClosesEachClosedLine()
        Dim output = Path.Combine(m_folder, "closed.shp")
        Using wiz = Open(Of PolylinesToPolygonsWizard)(m_launcher.bndConvert)
            Choose(wiz.cmbLay, "fences", wiz.cmdResultShape, output)
            wiz.Wizard1.btnNext.PerformClick()
            Answering(Sub() wiz.Wizard1.btnFinish.PerformClick())
        End Using
        ' Only the first fence is closed, and it gives one 4 by 4 polygon of area 16. The four
        ' open lines give no polygon.
        Assert.Equal({16.0}, Shapefile.ReadAllGeometries(output).Select(Function(g) g.Area))
    End Sub

    <Fact>
    Public Sub PolylinesToPolygons_ChainedAndForcedClosesTheFacesOfSeveralLines()
        Dim output = Path.Combine(m_folder, "faces.shp")
        Using wiz = Open(Of PolylinesToPolygonsWizard)(m_launcher.bndConvert)
            Choose(wiz.cmbLay, "fences", wiz.cmdResultShape, output)
            wiz.Wizard1.btnNext.PerformClick()
            wiz.chkChain.Checked = True
            wiz.chkForce.Checked = True
            ' Chaining and forcing need a tolerance, so Finish is disabled until one is typed.
            Assert.False(wiz.Wizard1.CurrentPage.FinishEnabled)
            ' A tolerance of 1 covers both the 1-unit overshoot and the 0.5 gap, so the four lines
            ' close into the 10..14 by 0..4 square.
            wiz.txtTolerance.Text = "1"
            Answering(Sub() wiz.Wizard1.btnFinish.PerformClick())
        End Using
        ' Sorting the areas keeps the check independent of the order the polygons are written in.
        Assert.Equal({16.0, 16.0}, Shapefile.ReadAllGeometries(output).Select(Function(g) g.Area).OrderBy(Function(a) a))
    End Sub

    <Fact>
    Public Sub PointsToMultipoints_GathersThePointsOfEachTrack()
        Dim output = Path.Combine(m_folder, "gathered.shp")
        Using wiz = Open(Of PointsToMultipointsWizard)(m_launcher.bndConvert)
            Choose(wiz.cmbLay, "stations", wiz.cmdResultShape, output)
            wiz.Wizard1.btnNext.PerformClick()
            wiz.cmbID.SelectedItem = "TRACK"
            Answering(Sub() wiz.Wizard1.btnFinish.PerformClick())
        End Using
        ' Without an order field, each multipoint keeps the points in stored order, so track 1
        ' reads 0,0 2,0 1,0.
        Assert.Equal({"0,0 2,0 1,0", "10,0 10,5"}, Shapefile.ReadAllGeometries(output).Select(AddressOf Vertices))
    End Sub
End Class
End Namespace
