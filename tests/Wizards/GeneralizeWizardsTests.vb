Imports System.Reflection
Imports NetTopologySuite.Geometries
Imports NetTopologySuite.IO.Esri
Imports RaldeLia

Namespace WizardTests
' The generalize, smooth and duplicates wizards, each opened from the launcher in the host started on
' polyline (one with Z and M values), polygon and point shapefiles, run to Finish as a user would.
Public Class GeneralizeWizardsTests
    Inherits WizardFixture

    ' A road with a bend of 0.1 at (5,0.1); a square parcel with a vertex 0.1 off its bottom side;
    ' wells, the first two at one place, the third 1 from them; towns at (0,0) and (50,50).
    Public Sub New()
        ' The bend at (5,0.1) lies 0.1 from the straight line from (0,0) to (10,0), so a tolerance
        ' of 1 drops it. The road's three segments are about 5.001, 5.001 and 10 long.
        Write("roads", {Factory.CreateLineString({New Coordinate(0, 0), New Coordinate(5, 0.1), New Coordinate(10, 0), New Coordinate(10, 10)})})
        ' The same bend on the parcel's bottom side points inward and cuts a triangle of
        ' 0.5*10*0.1 = 0.5 off the square. That makes the area 99.5 as written, and 100 once the
        ' vertex is dropped.
        Write("parcels", {Factory.CreatePolygon({New Coordinate(0, 0), New Coordinate(5, 0.1), New Coordinate(10, 0), New Coordinate(10, 10), New Coordinate(0, 10), New Coordinate(0, 0)})})
        ' Of the six wells, two are both at (0,0), so removing exact duplicates leaves 5. Thinning
        ' within 2 also drops (1,0), leaving 4. The extent is 50 by 50, which sets the thinning
        ' limit at 10.
        Write("wells", {P(0, 0), P(0, 0), P(1, 0), P(50, 0), P(0, 50), P(50, 50)})
        ' Both towns lie on wells, at (0,0) and at (50,50).
        Write("towns", {P(0, 0), P(50, 50)})
        ' Each vertex carries a Z (5, 6, 7) and an M (1, 2, 3), which the point test reads back as
        ' fields.
        Write("pipes", {Factory.CreateLineString({New CoordinateZM(0, 0, 5, 1), New CoordinateZM(10, 0, 6, 2), New CoordinateZM(10, 10, 7, 3)})})
        Write("lots", {Ring(0, 0, 0, 10, 11, 10, 10, 4, 10.8, 2, 10, 0), Ring(10, 0, 10.8, 2, 10, 4, 14, 4, 14, 0)})
        Start("roads", "parcels", "wells", "towns", "pipes", "lots")
    End Sub

    ' The x,y of the vertices of a file's one shape.
    Private Shared Function Xs(ByVal file As String) As String
        ' Single throws unless the file holds exactly one shape, so a test using this also checks
        ' that count.
        Return String.Join(" ", Shapefile.ReadAllGeometries(file).Single().Coordinates.Select(Function(c) c.X & "," & c.Y))
    End Function

    <Fact>
    Public Sub Densify_CutsEachSegmentIntoPartsNoLongerThanTheInterval()
        Dim output = Path.Combine(m_folder, "dense.shp")
        Using wiz = Open(Of DensifyWizard)(m_launcher.bndPolylines)
            Choose(wiz.cmbLay, "roads", wiz.cmdResultShape, output)
            wiz.Wizard1.btnNext.PerformClick()
            wiz.opDistance.Checked = True
            wiz.txtDeviation.Text = "0"
            wiz.txtTolerance.Text = "4"
            Answering(Sub() wiz.Wizard1.btnFinish.PerformClick())
        End Using
        Dim line = Shapefile.ReadAllGeometries(output).Single().Coordinates
        Dim road = Shapefile.ReadAllGeometries(Path.Combine(m_folder, "roads.shp")).Single().Coordinates
        ' Parts of at most 4 cut each 5.001 segment into 2 of about 2.5, and the 10 segment into 3
        ' of about 3.33. That is 7 parts in all, hence 8 vertices, with every part between 2.5 and
        ' 4.
        Assert.Equal(8, line.Length)
        ' All four vertices of the road stay among the new ones.
        Assert.All(road, Sub(c) Assert.Contains(c, line))
        Assert.All(Enumerable.Range(1, 7), Sub(i) Assert.InRange(line(i).Distance(line(i - 1)), 2.5, 4.0))
    End Sub

    <Fact>
    Public Sub Generalize_DropsTheVerticesWithinTheTolerance()
        Dim output = Path.Combine(m_folder, "general.shp")
        Using wiz = Open(Of GeneralizeWizard)(m_launcher.bndPolylines)
            Choose(wiz.cmbLay, "roads", wiz.cmdResultShape, output)
            wiz.Wizard1.btnNext.PerformClick()
            wiz.txtTolerance.Text = "1"
            Answering(Sub() wiz.Wizard1.btnFinish.PerformClick())
        End Using
        Assert.Equal("0,0 10,0 10,10", Xs(output))
    End Sub

    ' The one Generalize wizard takes polygon layers too: they are written as polygons.
    <Fact>
    Public Sub Generalize_OfAPolygonLayer_WritesPolygons()
        Dim output = Path.Combine(m_folder, "generalparcels.shp")
        Using wiz = Open(Of GeneralizeWizard)(m_launcher.bndPolylines)
            Choose(wiz.cmbLay, "parcels", wiz.cmdResultShape, output)
            wiz.Wizard1.btnNext.PerformClick()
            wiz.txtTolerance.Text = "1"
            Answering(Sub() wiz.Wizard1.btnFinish.PerformClick())
        End Using
        Dim parcel = Shapefile.ReadAllGeometries(output).Single()
        ' Dimension.Surface means the shape came back as a polygon. An area of 100, up from 99.5,
        ' shows the inward vertex is gone.
        Assert.Equal(Dimension.Surface, parcel.Dimension)
        Assert.Equal(100.0, parcel.Area, 6)
    End Sub

    <Fact>
    Public Sub GeneralizePolygons_DropsTheVerticesWithinTheTolerance()
        Dim output = Path.Combine(m_folder, "genparcels.shp")
        Using wiz = Open(Of GeneralizePolygonsWizard)(m_launcher.bndPolygons)
            Choose(wiz.cmbLay, "parcels", wiz.cmdResultShape, output)
            wiz.Wizard1.btnNext.PerformClick()
            wiz.txtTolerance.Text = "1"
            Answering(Sub() wiz.Wizard1.btnFinish.PerformClick())
        End Using
        Dim parcel = Shapefile.ReadAllGeometries(output).Single()
        ' The 5 points are the four corners plus the ring's closing point.
        Assert.Equal(5, parcel.NumPoints)
        Assert.True(parcel.EqualsTopologically(Factory.ToGeometry(New Envelope(0, 10, 0, 10))))
    End Sub

    Private Shared Function Ring(ByVal ParamArray xy As Double()) As Geometry
        Dim points = Enumerable.Range(0, xy.Length \ 2).Select(Function(i) New Coordinate(xy(2 * i), xy(2 * i + 1))).ToList()
        ' The ring is closed by adding the first point again at the end.
        Return Factory.CreatePolygon(points.Concat({points(0)}).ToArray())
    End Function

    ' lots: a square widened to (11, 10) at its top right, and a square of side 4 on its right side,
    ' their border bent out to (10.8, 2). Standalone, the first drops its corner (10, 4) too and
    ' takes the straight side to (11, 10), over the second one's corner; not standalone, the shared
    ' stretch is generalized once, straight from (10, 0) to (10, 4): 103 and 16, no overlap.
    <Fact>
    Public Sub GeneralizePolygons_StandAlone_SharedBordersStaySharedOnlyWithoutIt()
        For Each standAlone In {True, False}
            ' Concatenating the Boolean gives genlotsTrue.shp and genlotsFalse.shp, one file per
            ' run.
            Dim output = Path.Combine(m_folder, "genlots" & standAlone & ".shp")
            Using wiz = Open(Of GeneralizePolygonsWizard)(m_launcher.bndPolygons)
                Choose(wiz.cmbLay, "lots", wiz.cmdResultShape, output)
                wiz.Wizard1.btnNext.PerformClick()
                wiz.txtTolerance.Text = "1"
                wiz.chkStandAlone.Checked = standAlone
                Answering(Sub() wiz.Wizard1.btnFinish.PerformClick())
            End Using
            Dim lots = Shapefile.ReadAllGeometries(output)
            ' The overlap is the area the two generalized lots share. In the standalone run it
            ' only has to exceed 0.5, not match a fixed number.
            Dim overlap = lots(0).Intersection(lots(1)).Area
            ' Rounding to 6 decimals takes up floating error in the areas before they are compared
            ' exactly.
            If standAlone Then Assert.True(overlap > 0.5) Else Assert.Equal({103.0, 16.0, 0.0}, {lots(0).Area, lots(1).Area, overlap}.Select(Function(a) Math.Round(a, 6)))
        Next
    End Sub

    <Fact>
    Public Sub RemoveExactDuplicates_LeavesOutTheSecondPointAtOnePlace()
        Dim output = Path.Combine(m_folder, "unique.shp")
        Using wiz = Open(Of RemoveExactDuplicatesWizard)(m_launcher.bndBasic)
            Choose(wiz.cmbLay, "wells", wiz.cmdResultShape, output)
            ' With wells chosen, the roads layer is not offered as the second layer.
            Assert.DoesNotContain("roads", wiz.cmbLay1.Items.Cast(Of String)())
            Answering(Sub() wiz.Wizard1.btnFinish.PerformClick())
        End Using
        ' Six wells, less the second one at (0,0), leave 5.
        Assert.Equal(5, Shapefile.ReadAllGeometries(output).Length)
    End Sub

    ' With a second layer chosen, the points that lie on one of its points are left out too.
    <Fact>
    Public Sub RemoveExactDuplicates_OfAReferenceLayer_LeavesOutItsPointsToo()
        Dim output = Path.Combine(m_folder, "unique2.shp")
        Using wiz = Open(Of RemoveExactDuplicatesWizard)(m_launcher.bndBasic)
            Choose(wiz.cmbLay, "wells", wiz.cmdResultShape, output)
            wiz.cmbLay1.SelectedItem = "towns"
            Answering(Sub() wiz.Wizard1.btnFinish.PerformClick())
        End Using
        Dim places = Shapefile.ReadAllGeometries(output).Select(Function(g) g.Coordinate.X & "," & g.Coordinate.Y)
        ' Both points at (0,0) and the one at (50,50) lie on towns and are left out. The rest keep
        ' their input order.
        Assert.Equal({"1,0", "50,0", "0,50"}, places)
    End Sub

    <Fact>
    Public Sub ThinPoints_LeavesOutThePointsWithinTheDistanceOfAKeptOne()
        Dim output = Path.Combine(m_folder, "thin.shp")
        Using wiz = Open(Of ThinPointsWizard)(m_launcher.bndPoints)
            Choose(wiz.cmbLay, "wells", wiz.cmdResultShape, output)
            wiz.Wizard1.btnNext.PerformClick()
            wiz.txtTolerance.Text = "2"
            Answering(Sub() wiz.Wizard1.btnFinish.PerformClick())
        End Using
        ' The kept points are (0,0), (50,0), (0,50) and (50,50); the second (0,0) and (1,0) lie
        ' within 2 of the first.
        Assert.Equal(4, Shapefile.ReadAllGeometries(output).Length)
    End Sub

    ' The distance may be at most a fifth of the shorter side of the layer's extent (50 here).
    <Fact>
    Public Sub ThinPoints_ADistanceAboveAFifthOfTheExtent_KeepsFinishOff()
        Using wiz = Open(Of ThinPointsWizard)(m_launcher.bndPoints)
            Choose(wiz.cmbLay, "wells", wiz.cmdResultShape, Path.Combine(m_folder, "thin.shp"))
            wiz.Wizard1.btnNext.PerformClick()
            ' 10 is exactly a fifth of 50 and passes. 10.5 is over the limit and turns the
            ' description red.
            wiz.txtTolerance.Text = "10"
            Assert.True(wiz.Wizard1.CurrentPage.FinishEnabled)
            wiz.txtTolerance.Text = "10.5"
            Assert.False(wiz.Wizard1.CurrentPage.FinishEnabled)
            Assert.Equal(System.Drawing.Color.Red, wiz.Wizard1.labDescription.ForeColor)
        End Using
    End Sub

    <Fact>
    Public Sub SmoothPolylines_WritesACurveFromTheLineStartToItsEnd()
        Dim output = Path.Combine(m_folder, "smooth.shp")
        Using wiz = Open(Of SmoothPolylinesWizard)(m_launcher.bndPolylines)
            Choose(wiz.cmbLay, "roads", wiz.cmdResultShape, output)
            wiz.Wizard1.btnNext.PerformClick()
            Answering(Sub() wiz.Wizard1.btnFinish.PerformClick())
        End Using
        Dim curve = Shapefile.ReadAllGeometries(output).Single()
        Dim road = Shapefile.ReadAllGeometries(Path.Combine(m_folder, "roads.shp")).Single()
        Assert.True(curve.NumPoints > road.NumPoints)
        Assert.Equal(road.Coordinates.First(), curve.Coordinates.First())
        Assert.Equal(road.Coordinates.Last(), curve.Coordinates.Last())
        ' road.Coordinates(2) is the corner (10,0). The curve has more vertices and keeps both
        ' ends, but it rounds that corner off instead of passing through it.
        Assert.False(curve.Coordinates.Contains(road.Coordinates(2)))
    End Sub

    <Fact>
    Public Sub MultipointToPoint_WritesEachVertexAsAPointWithItsZAndM()
        Dim output = Path.Combine(m_folder, "vertices.shp")
        Using wiz = Open(Of MultipointToPointWizard)(m_launcher.bndConvert)
            Choose(wiz.cmbLay, "pipes", wiz.cmdResultShape, output)
            Answering(Sub() wiz.Wizard1.btnFinish.PerformClick())
        End Using
        ' ReadAllFeatures is used instead of ReadAllGeometries because the Z and M values are
        ' checked as attribute fields.
        Dim points = Shapefile.ReadAllFeatures(output)
        ' The wizard writes one point per vertex of the pipe, in the pipe's order.
        Assert.Equal({"0,0", "10,0", "10,10"}, points.Select(Function(f) f.Geometry.Coordinate.X & "," & f.Geometry.Coordinate.Y))
        Assert.Equal({5.0, 6.0, 7.0}, points.Select(Function(f) CDbl(f.Attributes("Z"))))
        Assert.Equal({1.0, 2.0, 3.0}, points.Select(Function(f) CDbl(f.Attributes("M"))))
    End Sub

    ' An output that is open as a layer of the map is not replaced: the wizard says so in red and stays open.
    <Fact>
    Public Sub MultipointToPoint_OntoALayerOfTheMap_RunsNot()
        ' wells.shp is the file behind the map's wells layer.
        Dim output = Path.Combine(m_folder, "wells.shp")
        Using wiz = Open(Of MultipointToPointWizard)(m_launcher.bndConvert)
            Choose(wiz.cmbLay, "pipes", wiz.cmdResultShape, output)
            Answering(Sub() wiz.Wizard1.btnFinish.PerformClick())
            Assert.Equal(System.Drawing.Color.Red, wiz.Wizard1.labDescription.ForeColor)
            Assert.Equal("", wiz.txtResult.Text)
            Assert.False(wiz.IsDisposed)
        End Using
        ' The file still holds the six wells written in the constructor.
        Assert.Equal(6, Shapefile.ReadAllGeometries(output).Length)
    End Sub

    <Fact>
    Public Sub ZMToPlain_WritesTheShapesWithoutZAndM()
        Dim output = Path.Combine(m_folder, "plain.shp")
        Using wiz = Open(Of ZMToPlainWizard)(m_launcher.bndSurface)
            Choose(wiz.cmbLay, "pipes", wiz.cmdResultShape, output)
            Answering(Sub() wiz.Wizard1.btnFinish.PerformClick())
        End Using
        Dim line = Shapefile.ReadAllGeometries(output).Single()
        Assert.Equal("0,0 10,0 10,10", Xs(output))
        Assert.All(line.Coordinates, Sub(c)
                                         ' NaN is how NetTopologySuite marks a coordinate with no
                                         ' Z or M.
                                         Assert.True(Double.IsNaN(c.Z))
                                         Assert.True(Double.IsNaN(c.M))
                                     End Sub)
    End Sub
End Class
End Namespace
