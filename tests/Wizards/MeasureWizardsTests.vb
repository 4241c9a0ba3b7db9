Imports NetTopologySuite.Geometries
Imports NetTopologySuite.IO.Esri
Imports Nts = NetTopologySuite.Features
Imports RaldeLia

Namespace WizardTests
' The measure wizards, each opened from the launcher in the host started on point and polyline
' shapefiles, run to Finish as a user would.
Public Class MeasureWizardsTests
    Inherits WizardFixture

    ' stops: (0,0), (3,4), (20,0), ID 1 to 3 (object ids 0 to 2); roads: the line from (0,1) to (30,1);
    ' lots: the squares 0..10 and 20..30 by 0..10. Each feature's N is twice its ID. roads has a
    ' projected coordinate system.
    Public Sub New()
        ' Of the three stops only the first two lie within 6 of each other: (0,0) to (3,4) is 5,
        ' (3,4) to (20,0) is about 17.5 and (0,0) to (20,0) is 20. Stops 1 and 3 lie 1 below the
        ' road at y 1 and stop 2 lies 3 above it, so a tolerance of 2 keeps stops 1 and 3 and
        ' drops stop 2.
        Write("stops", {P(0, 0), P(3, 4), P(20, 0)})
        Write("roads", {Line(0, 1, 30, 1)})
        Write("lots", {Rect(0, 0, 10, 10), Rect(20, 0, 30, 10)})
        Project("roads")
        ' Start comes last, once every shapefile is written and roads is projected, so the host is
        ' started on the finished files.
        Start("stops", "roads", "lots")
    End Sub

    ''' <summary>
    ''' Shadows the base Write so that every layer here gets the same attributes, computed from the
    ''' feature's index i: ID is i + 1 and N is 2 × (i + 1). The third stop (i = 2) therefore has ID
    ''' 3 and N 6, and the lone road has N 2.
    ''' </summary>
    Private Shadows Sub Write(ByVal name As String, ByVal shapes As Geometry())
        MyBase.Write(name, shapes, Function(i) New Nts.AttributesTable From {{"ID", i + 1}, {"N", 2 * (i + 1)}})
    End Sub

    <Fact>
    Public Sub PointDistance_FromTheLauncher_PairsThePointsWithinTheTolerance()
        ' stops is both the input and the near layer, yet the expected pairs hold no point paired
        ' with itself. FROM_ID and NEAR_FID are object ids counted from 0, so stops 1 and 2, 5
        ' apart and within the tolerance of 6, come out once in each direction, as 0-1 and 1-0.
        Dim output = Path.Combine(m_folder, "pairs.shp")
        Using wiz = Open(Of PointDistanceWizard)(m_launcher.bndPoints)
            wiz.cmbLay.SelectedItem = "stops"
            Answering(Sub() wiz.cmdResultShape.PerformClick(), output)
            wiz.Wizard1.btnNext.PerformClick()
            wiz.cmbLay1.SelectedItem = "stops"
            wiz.txtTolerance.Text = "6"
            Answering(Sub() wiz.Wizard1.btnFinish.PerformClick())
        End Using
        Dim pairs = Shapefile.ReadAllFeatures(output)
        Assert.Equal({"0-1", "1-0"}, pairs.Select(Function(f) f.Attributes("FROM_ID").ToString() & "-" & f.Attributes("NEAR_FID").ToString()))
        ' Both directions carry the same distance, 5, the hypotenuse of the 3-by-4 step from (0,0)
        ' to (3,4), compared to 6 decimals.
        Assert.All(pairs, Sub(f) Assert.Equal(5.0, CDbl(f.Attributes("NEAR_DIST")), 6))
    End Sub

    ' An output chosen to replace a dataset that exists stops the run: the path is cleared, the
    ' wizard stays open and the dataset is left as it was.
    <Fact>
    Public Sub PointDistance_ReplacingAnExistingOutput_StopsWithThePathCleared()
        ' roads.shp already exists as one of the host's layers, so choosing it as the output means
        ' replacing that dataset.
        Dim output = Path.Combine(m_folder, "roads.shp")
        Using wiz = Open(Of PointDistanceWizard)(m_launcher.bndPoints)
            wiz.cmbLay.SelectedItem = "stops"
            Answering(Sub() wiz.cmdResultShape.PerformClick(), output)
            wiz.Wizard1.btnNext.PerformClick()
            wiz.cmbLay1.SelectedItem = "stops"
            Answering(Sub() wiz.Wizard1.btnFinish.PerformClick())
            ' An emptied txtResult and a wizard that is not yet disposed show that the run stopped
            ' before anything was written.
            Assert.Equal("", wiz.txtResult.Text)
            Assert.False(wiz.IsDisposed)
        End Using
        ' The road still holds its single line from x 0 to x 30, length 30, so nothing was written
        ' over it.
        Assert.Equal(30.0, Shapefile.ReadAllGeometries(output).Single().Length, 6)
    End Sub

    <Fact>
    Public Sub PointAngleAndPosition_FromTheLauncher_GivesTheSideOfTheNearestLine()
        ' Stops 1 at (0,0) and 3 at (20,0) lie 1 below the road at y 1, within the tolerance of 2,
        ' while stop 2 at (3,4) is 3 away and drops out. Below a road running from x 0 to x 30 is
        ' its right side, and along this level road both angles are expected as 0.
        Dim output = Path.Combine(m_folder, "sides.shp")
        Using wiz = Open(Of PointAngleAndPositionWizard)(m_launcher.bndPoints)
            wiz.cmbLay.SelectedItem = "stops"
            Answering(Sub() wiz.cmdResultShape.PerformClick(), output)
            wiz.Wizard1.btnNext.PerformClick()
            wiz.cmbLay1.SelectedItem = "roads"
            wiz.txtTolerance.Text = "2"
            Answering(Sub() wiz.Wizard1.btnFinish.PerformClick())
        End Using
        Dim sides = Shapefile.ReadAllFeatures(output)
        Assert.Equal({"1 RIGHT", "3 RIGHT"}, sides.Select(Function(f) f.Attributes("ID").ToString() & " " & CStr(f.Attributes("POSITION"))))
        Assert.All(sides, Sub(f) Assert.Equal(0.0, CDbl(f.Attributes("ANGLE")), 6))
    End Sub

    <Fact>
    Public Sub MeasurePoints_FromTheLauncher_MeasuresThePointsNearTheLine()
        ' The measure is the distance along the road from its start (0,1) to the point's foot on
        ' it. (0,0) falls at (0,1), measure 0, and (20,0) falls at (20,1), measure 20; stop 2, 3
        ' from the road, lies outside the tolerance of 2.
        Dim output = Path.Combine(m_folder, "measured.shp")
        Using wiz = Open(Of MeasurePointsWizard)(m_launcher.bndPoints)
            wiz.cmbLay.SelectedItem = "stops"
            Answering(Sub() wiz.cmdResultShape.PerformClick(), output)
            wiz.Wizard1.btnNext.PerformClick()
            wiz.cmbLay1.SelectedItem = "roads"
            wiz.txtTolerance.Text = "2"
            Answering(Sub() wiz.Wizard1.btnFinish.PerformClick())
        End Using
        Dim measured = Shapefile.ReadAllFeatures(output)
        Assert.Equal({1, 3}, measured.Select(Function(f) CInt(f.Attributes("ID"))))
        Assert.Equal({0.0, 20.0}, measured.Select(Function(f) CDbl(f.Attributes("MEASURE"))))
    End Sub

    ' Finish stays off while no tolerance is given.
    <Fact>
    Public Sub MeasurePoints_NoTolerance_TurnsFinishOff()
        Using wiz = Open(Of MeasurePointsWizard)(m_launcher.bndPoints)
            wiz.cmbLay.SelectedItem = "stops"
            Answering(Sub() wiz.cmdResultShape.PerformClick(), Path.Combine(m_folder, "m.shp"))
            wiz.Wizard1.btnNext.PerformClick()
            wiz.cmbLay1.SelectedItem = "roads"
            ' Choosing the near layer alone enables Finish while the tolerance box still holds its
            ' first text; clearing the box turns Finish off again without Finish ever being
            ' pressed.
            Assert.True(wiz.Wizard1.CurrentPage.FinishEnabled)
            wiz.txtTolerance.Text = ""
            Assert.False(wiz.Wizard1.CurrentPage.FinishEnabled)
        End Using
    End Sub

    <Fact>
    Public Sub RandomPointsOnPolyline_FromTheLauncher_PlacesTheCountOnTheLine()
        ' However the three points are spread at random, each one lies on the road, so every Y
        ' must equal the road's 1 to 6 decimals.
        Dim output = Path.Combine(m_folder, "random.shp")
        Using wiz = Open(Of RandomPointsOnPolylineWizard)(m_launcher.bndPolylines)
            wiz.cmbLay.SelectedItem = "roads"
            Answering(Sub() wiz.cmdResultShape.PerformClick(), output)
            wiz.Wizard1.btnNext.PerformClick()
            wiz.txtNumPoints.Text = "3"
            Answering(Sub() wiz.Wizard1.btnFinish.PerformClick())
        End Using
        Dim points = Shapefile.ReadAllGeometries(output)
        Assert.Equal(3, points.Length)
        Assert.All(points, Sub(g) Assert.Equal(1.0, g.Coordinate.Y, 6))
    End Sub

    ' With the count read from a field, choosing the field in its drop-down list enables Finish; each
    ' road gets its N (2) points.
    <Fact>
    Public Sub RandomPointsOnPolyline_CountFromAField_FinishOnChoosingIt()
        Dim output = Path.Combine(m_folder, "byfield.shp")
        Using wiz = Open(Of RandomPointsOnPolylineWizard)(m_launcher.bndPolylines)
            wiz.cmbLay.SelectedItem = "roads"
            Answering(Sub() wiz.cmdResultShape.PerformClick(), output)
            wiz.Wizard1.btnNext.PerformClick()
            ' Ticking chkNumField turns Finish off until a field is picked. N of the one road is 2
            ' (2 × (0 + 1)), so two points are written.
            wiz.chkNumField.Checked = True
            Assert.False(wiz.Wizard1.CurrentPage.FinishEnabled)
            wiz.lstFields.SelectedItem = "N"
            Assert.True(wiz.Wizard1.CurrentPage.FinishEnabled)
            Answering(Sub() wiz.Wizard1.btnFinish.PerformClick())
        End Using
        Assert.Equal(2, Shapefile.ReadAllGeometries(output).Length)
    End Sub

    ' The largest shift allowed between neighbouring points: 0 puts the three in one place, 1 keeps
    ' them in order along the line no more than 1 apart.
    <Fact>
    Public Sub RandomPointsOnPolyline_MaxShift_KeepsNeighboursThatClose()
        ' With a shift of 0 all three X values coincide, giving one distinct value. With a shift
        ' of 1 they give three distinct values, ascending along the line, each gap from 0 to 1;
        ' the extra 0.000001 allows for rounding.
        For Each shift In {0, 1}
            ' Each shift writes its own file, because an output replacing an existing dataset
            ' stops the run, as the replacing test shows.
            Dim output = Path.Combine(m_folder, "shift" & shift & ".shp")
            Using wiz = Open(Of RandomPointsOnPolylineWizard)(m_launcher.bndPolylines)
                wiz.cmbLay.SelectedItem = "roads"
                Answering(Sub() wiz.cmdResultShape.PerformClick(), output)
                wiz.Wizard1.btnNext.PerformClick()
                wiz.txtNumPoints.Text = "3"
                wiz.txtMax.Text = CStr(shift)
                Answering(Sub() wiz.Wizard1.btnFinish.PerformClick())
            End Using
            Dim xs = Shapefile.ReadAllGeometries(output).Select(Function(g) g.Coordinate.X).ToArray()
            Assert.Equal(If(shift = 0, 1, 3), xs.Distinct().Count())
            Assert.All({xs(1) - xs(0), xs(2) - xs(1)}, Sub(gap) Assert.InRange(gap, 0, shift + 0.000001))
        Next
    End Sub

    ' 5 points a polygon: with the maximum number of points left at 500, 5 in each lot; with a
    ' maximum of 7, the 5 of the first lot and 2 of the second.
    <Fact>
    Public Sub RandomPointsInPolygons_FiveAPolygon_PlacesFiveInEachUpToTheMaximum()
        ' With a maximum of 7, the first lot (x 0 to 10) gets its 5 points and the second lot (x
        ' 20 to 30) gets the remaining 2; with 500 both lots get 5. Each maximum writes its own
        ' file.
        For Each max In {500, 7}
            Dim output = Path.Combine(m_folder, "inside" & max & ".shp")
            Using wiz = Open(Of RandomPointsInPolygonsWizard)(m_launcher.bndPolygons)
                wiz.cmbLay.SelectedItem = "lots"
                Answering(Sub() wiz.cmdResultShape.PerformClick(), output)
                wiz.Wizard1.btnNext.PerformClick()
                wiz.txtNumPoints.Text = "5"
                wiz.txtMax.Text = CStr(max)
                Answering(Sub() wiz.Wizard1.btnFinish.PerformClick())
            End Using
            Dim points = Shapefile.ReadAllGeometries(output)
            ' Points are told apart by X: those below 10 lie in the first lot and those above 20
            ' in the second.
            Assert.Equal({5, If(max = 7, 2, 5)}, {points.Count(Function(g) g.Coordinate.X < 10), points.Count(Function(g) g.Coordinate.X > 20)})
            ' Every point lies strictly inside a lot: Y is between 0 and 10, and X is inside one
            ' of the two squares' spans, never on an edge.
            Assert.All(points, Sub(g) Assert.True(g.Coordinate.Y > 0 AndAlso g.Coordinate.Y < 10 AndAlso (g.Coordinate.X > 0 AndAlso g.Coordinate.X < 10 OrElse g.Coordinate.X > 20 AndAlso g.Coordinate.X < 30)))
        Next
    End Sub

    <Fact>
    Public Sub Perpendiculars_FromTheLauncher_DrawsThePerpendicularsWithinTheTolerance()
        ' The wizard is opened from the polylines band yet takes the point layer stops as input,
        ' with roads as its lines. Stops 1 and 3, each 1 below the road, get a line of length 1 to
        ' their foot on it; stop 2, 3 away, is beyond the tolerance of 2.
        Dim output = Path.Combine(m_folder, "perp.shp")
        Using wiz = Open(Of PerpendicularsWizard)(m_launcher.bndPolylines)
            wiz.cmbLay.SelectedItem = "stops"
            Answering(Sub() wiz.cmdResultShape.PerformClick(), output)
            wiz.Wizard1.btnNext.PerformClick()
            wiz.cmbLay1.SelectedItem = "roads"
            wiz.txtTolerance.Text = "2"
            Answering(Sub() wiz.Wizard1.btnFinish.PerformClick())
        End Using
        Dim lines = Shapefile.ReadAllFeatures(output)
        Assert.Equal({1, 3}, lines.Select(Function(f) CInt(f.Attributes("ID"))))
        Assert.All(lines, Sub(f) Assert.Equal(1.0, f.Geometry.Length, 6))
    End Sub

    ' Each segment of the line with its length and its azimuth, to the decimals given.
    <Fact>
    Public Sub CogoInverse_FromTheLauncher_WritesEachSegmentsDistanceAndDirection()
        ' roads holds one segment, from (0,1) to (30,1). Its length is 30, and heading due east
        ' its direction is 90, written as the text 90.00 for the two decimals set in txtAngular.
        Dim output = Path.Combine(m_folder, "cogo.shp")
        Using wiz = Open(Of CogoInverseWizard)(m_launcher.bndBasic)
            wiz.cmbLay.SelectedItem = "roads"
            Answering(Sub() wiz.cmdResultShape.PerformClick(), output)
            wiz.Wizard1.btnNext.PerformClick()
            wiz.txtAngular.Text = "2"
            Answering(Sub() wiz.Wizard1.btnFinish.PerformClick())
        End Using
        Dim segment = Shapefile.ReadAllFeatures(output).Single()
        Assert.Equal(30.0, CDbl(segment.Attributes("DISTANCE")), 6)
        Assert.Equal("90.00", CStr(segment.Attributes("DIRECTION")))
    End Sub

    ' Directed station lines every 10 along the line, 2 long to either side.
    <Fact>
    Public Sub StationLines_FromTheLauncher_DrawsALineAcrossEachStation()
        ' On the line of 30, stations every 10 fall at 0, 10, 20 and 30, the end being a multiple
        ' of 10. Each tick reaches 2 to either side, 4 in all, and its two ends share one X, so it
        ' runs straight across the level road.
        Dim output = Path.Combine(m_folder, "ticks.shp")
        Using wiz = Open(Of StationLinesWizard)(m_launcher.bndPolylines)
            wiz.cmbLay.SelectedItem = "roads"
            Answering(Sub() wiz.cmdResultShape.PerformClick(), output)
            wiz.Wizard1.btnNext.PerformClick()
            wiz.txtStationDist.Text = "10"
            wiz.txtLen.Text = "2"
            Answering(Sub() wiz.Wizard1.btnFinish.PerformClick())
        End Using
        Dim ticks = Shapefile.ReadAllFeatures(output)
        Assert.Equal({0.0, 10.0, 20.0, 30.0}, ticks.Select(Function(f) CDbl(f.Attributes("STATION"))))
        Assert.All(ticks, Sub(f) Assert.Equal(4.0, f.Geometry.Length, 6))
        Assert.All(ticks, Sub(f) Assert.Equal(f.Geometry.Coordinates(0).X, f.Geometry.Coordinates(1).X, 6))
    End Sub

    ' Vertical takes no length: a lone separator in the length box is left unread, and each tick
    ' reaches the station distance, 10, to either side.
    <Fact>
    Public Sub StationLines_VerticalWithALoneSeparatorAsTheLength_DrawsTheTicksOfTheStationDistance()
        Dim output = Path.Combine(m_folder, "ticks.shp")
        Using wiz = Open(Of StationLinesWizard)(m_launcher.bndPolylines)
            wiz.cmbLay.SelectedItem = "roads"
            Answering(Sub() wiz.cmdResultShape.PerformClick(), output)
            wiz.Wizard1.btnNext.PerformClick()
            ' opLen2 picks the vertical mode before the length box gets its lone separator. Each
            ' tick is then 2 × 10 = 20 long.
            wiz.opLen2.PerformClick()
            wiz.txtStationDist.Text = "10"
            wiz.txtLen.Text = "."
            Answering(Sub() wiz.Wizard1.btnFinish.PerformClick())
        End Using
        Dim ticks = Shapefile.ReadAllFeatures(output)
        Assert.Equal({0.0, 10.0, 20.0, 30.0}, ticks.Select(Function(f) CDbl(f.Attributes("STATION"))))
        Assert.All(ticks, Sub(f) Assert.Equal(20.0, f.Geometry.Length, 6))
    End Sub

    ' A point every 12 along the line from its start, and one at its end.
    <Fact>
    Public Sub StationPoints_FromTheLauncher_PlacesAPointEveryIntervalAndAtTheEnd()
        ' 12 and 24 are the stations before 30. The end is not a multiple of 12, yet it gets its
        ' own point, 6 past 24. Since the road starts at x 0 and runs along x, each point's X
        ' equals its station.
        Dim output = Path.Combine(m_folder, "stations.shp")
        Using wiz = Open(Of StationPointsWizard)(m_launcher.bndPolylines)
            wiz.cmbLay.SelectedItem = "roads"
            Answering(Sub() wiz.cmdResultShape.PerformClick(), output)
            wiz.Wizard1.btnNext.PerformClick()
            wiz.txtDistance.Text = "12"
            Answering(Sub() wiz.Wizard1.btnFinish.PerformClick())
        End Using
        Dim stations = Shapefile.ReadAllFeatures(output)
        Assert.Equal({0.0, 12.0, 24.0, 30.0}, stations.Select(Function(f) CDbl(f.Attributes("STATION"))))
        Assert.Equal({0.0, 12.0, 24.0, 30.0}, stations.Select(Function(f) f.Geometry.Coordinate.X))
    End Sub

    ' A lone separator is no distance: Finish stays off.
    <Fact>
    Public Sub StationPoints_ALoneSeparatorAsTheDistance_KeepsFinishOff()
        Dim output = Path.Combine(m_folder, "stations.shp")
        Using wiz = Open(Of StationPointsWizard)(m_launcher.bndPolylines)
            wiz.cmbLay.SelectedItem = "roads"
            Answering(Sub() wiz.cmdResultShape.PerformClick(), output)
            wiz.Wizard1.btnNext.PerformClick()
            wiz.txtDistance.Text = "."
            Assert.False(wiz.Wizard1.CurrentPage.FinishEnabled)
        End Using
    End Sub

    <Fact>
    Public Sub FeatureDistance_FromTheLauncher_PairsTheLayersPointsWithinTheDistance()
        ' No near layer is chosen, so stops is compared with itself. The result is the same pairs
        ' as in the point distance test, 0-1 and 1-0, the only stops within 6 of each other.
        Dim output = Path.Combine(m_folder, "near.shp")
        Using wiz = Open(Of FeatureDistanceWizard)(m_launcher.bndBasic)
            wiz.cmbLay.SelectedItem = "stops"
            Answering(Sub() wiz.cmdResultShape.PerformClick(), output)
            wiz.Wizard1.btnNext.PerformClick()
            wiz.txtInterval.Text = "6"
            Answering(Sub() wiz.Wizard1.btnFinish.PerformClick())
        End Using
        Assert.Equal({"0-1", "1-0"}, Shapefile.ReadAllFeatures(output).Select(Function(f) f.Attributes("FROM_ID").ToString() & "-" & f.Attributes("NEAR_FID").ToString()))
    End Sub

    ' A distance of 0 keeps Finish off.
    <Fact>
    Public Sub FeatureDistance_ZeroDistance_TurnsFinishOff()
        Using wiz = Open(Of FeatureDistanceWizard)(m_launcher.bndBasic)
            wiz.cmbLay.SelectedItem = "stops"
            Answering(Sub() wiz.cmdResultShape.PerformClick(), Path.Combine(m_folder, "n.shp"))
            wiz.Wizard1.btnNext.PerformClick()
            ' The text reads as the number zero, so Finish stays off, just as it does for an empty
            ' box or a lone separator.
            wiz.txtInterval.Text = "0.0"
            Assert.False(wiz.Wizard1.CurrentPage.FinishEnabled)
        End Using
    End Sub

    ' Reaching the distance page checks its distance too: the box's first text, 0, keeps Finish off.
    <Fact>
    Public Sub FeatureDistance_DistancePageReached_KeepsFinishOffForItsFirstDistance()
        Using wiz = Open(Of FeatureDistanceWizard)(m_launcher.bndBasic)
            wiz.cmbLay.SelectedItem = "stops"
            Answering(Sub() wiz.cmdResultShape.PerformClick(), Path.Combine(m_folder, "n.shp"))
            wiz.Wizard1.btnNext.PerformClick()
            Assert.Equal("0", wiz.txtInterval.Text)
            Assert.False(wiz.Wizard1.CurrentPage.FinishEnabled)
        End Using
    End Sub

    ' The station distance is a share of each line's length. The wizard's defaults (1, tolerance 0): the
    ' two ends of the line of 30. 0.25: 0, 7.5, 15, 22.5 and the end, once. 0.3 with tolerance 4: 0, 9,
    ' 18, 27, the end 3 further snapped away.
    <Fact>
    Public Sub PointsOnPolylines_FromTheLauncher_PlacesAPointEveryShareOfTheLine()
        ' The empty entry leaves the wizard's defaults untouched; the other two set the share and
        ' a tolerance of 4. On the line of 30, a share of 0.25 gives steps of 7.5, and the end
        ' lies 7.5 past 22.5, more than 4, so it is kept. A share of 0.3 gives steps of 9, and the
        ' end lies 3 past 27, less than 4, so it is dropped.
        For Each station In {"", "0.25", "0.3"}
            ' The station text names each file (along.shp, along0.25.shp, along0.3.shp), so no run
            ' replaces another run's output.
            Dim output = Path.Combine(m_folder, "along" & station & ".shp")
            Using wiz = Open(Of PointsOnPolylinesWizard)(m_launcher.bndPolylines)
                wiz.cmbLay.SelectedItem = "roads"
                Answering(Sub() wiz.cmdResultShape.PerformClick(), output)
                wiz.Wizard1.btnNext.PerformClick()
                If station <> "" Then
                    wiz.txtStationDist.Text = station
                    wiz.txtTolerance.Text = "4"
                End If
                Answering(Sub() wiz.Wizard1.btnFinish.PerformClick())
            End Using
            Dim expected = If(station = "", {0.0, 30}, If(station = "0.25", {0.0, 7.5, 15, 22.5, 30}, {0.0, 9, 18, 27}))
            ' Distances are rounded to 6 decimals before comparing, since a step such as 0.3 × 30
            ' need not come out as exactly 9 in floating point.
            Assert.Equal(expected, Shapefile.ReadAllFeatures(output).Select(Function(f) Math.Round(CDbl(f.Attributes("DISTANCE")), 6)))
        Next
    End Sub
End Class
End Namespace
