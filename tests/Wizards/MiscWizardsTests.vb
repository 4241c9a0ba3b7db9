Imports NetTopologySuite.Geometries
Imports NetTopologySuite.IO.Esri
Imports Nts = NetTopologySuite.Features
Imports RaldeLia

Namespace WizardTests
' The misc wizards, each opened from the launcher in the host started on shapefiles, run to Finish as
' a user would.
Public Class MiscWizardsTests
    Inherits WizardFixture

    ' parcels: the squares of side 1000 at x 0, 1000 (the first two sharing a side) and 3000; wells:
    ' two points 1 apart and one far off; tin: a triangle rising from 0 to 10; track: two lines of
    ' points (TRACK 1 and 2) with a height ELEV.
    Public Sub New()
        Write("parcels", {Square(0, 1000), Square(1000, 1000), Square(3000, 1000)})
        Write("wells", {P(0, 0), P(1, 0), P(500, 500)})
        Write("tin", {Factory.CreatePolygon({New CoordinateZ(0, 0, 0), New CoordinateZ(10, 0, 10), New CoordinateZ(0, 10, 10), New CoordinateZ(0, 0, 0)})})
        ' Points 0 to 2 (i < 3) form TRACK 1, with ELEV 0, 10 and 20; points 3 and 4 form TRACK 2,
        ' with ELEV 30 and 40.
        Write("track", {P(0, 0), P(10, 0), P(0, 5), P(20, 0), P(20, 10)}, Function(i) New Nts.AttributesTable From {{"TRACK", If(i < 3, 1, 2)}, {"ELEV", i * 10.0}})
        Start("parcels", "wells", "tin", "track")
    End Sub

    <Fact>
    Public Sub PolygonCharacteristics_FromTheLauncher_WritesACopyWithAreaPerimeterAndVertices()
        Dim output = Path.Combine(m_folder, "chars.shp")
        Using wiz = Open(Of PolygonCharacteristicsWizard)(m_launcher.bndPolygons)
            wiz.cmbLay.SelectedItem = "parcels"
            Answering(Sub() wiz.cmdResultShape.PerformClick(), output)
            Answering(Sub() wiz.Wizard1.btnFinish.PerformClick())
        End Using
        Dim first = Shapefile.ReadAllFeatures(output).First()
        ' A square of 1000 by 1000 covers 1,000,000, which is expected as 100 hectares, and its
        ' perimeter of 4000 is expected as 4. Its closed ring has 5 coordinates, the first
        ' repeated at the end. The field names are cut to the 10 characters a dBase field name
        ' holds.
        Assert.Equal(100.0, CDbl(first.Attributes("Area_Hecta")), 6)
        Assert.Equal(4.0, CDbl(first.Attributes("Perimeter_")), 6)
        Assert.Equal(5.0, CDbl(first.Attributes("Coordinate")), 6)
        ' The input shapefile gains no Area_Hecta field, since the characteristics go only to the
        ' copy.
        Assert.False(Shapefile.ReadAllFeatures(Path.Combine(m_folder, "parcels.shp")).First().Attributes.Exists("Area_Hecta"))
    End Sub

    ' Same mode writes the characteristics into the layer's own shapefile, no output asked for.
    <Fact>
    Public Sub PolygonCharacteristics_SameLayer_WritesIntoTheInputItself()
        Using wiz = Open(Of PolygonCharacteristicsWizard)(m_launcher.bndPolygons)
            wiz.cmbLay.SelectedItem = "parcels"
            ' With no output chosen, Finish is off. opSame makes the input itself the target, so
            ' Finish comes on without any result path.
            Assert.False(wiz.Wizard1.CurrentPage.FinishEnabled)
            wiz.opSame.PerformClick()
            Assert.True(wiz.Wizard1.CurrentPage.FinishEnabled)
            Answering(Sub() wiz.Wizard1.btnFinish.PerformClick())
        End Using
        ' Last picks the third square, which gets the same 100 hectares, written into parcels.shp
        ' itself.
        Assert.Equal(100.0, CDbl(Shapefile.ReadAllFeatures(Path.Combine(m_folder, "parcels.shp")).Last().Attributes("Area_Hecta")), 6)
    End Sub

    <Fact>
    Public Sub DispersePoints_FromTheLauncher_SpreadsPointsCloserThanTheDistance()
        Dim output = Path.Combine(m_folder, "spread.shp")
        Using wiz = Open(Of DispersePointsWizard)(m_launcher.bndPoints)
            wiz.cmbLay.SelectedItem = "wells"
            Answering(Sub() wiz.cmdResultShape.PerformClick(), output)
            wiz.Wizard1.btnNext.PerformClick()
            wiz.txtTolerance.Text = "10"
            Answering(Sub() wiz.Wizard1.btnFinish.PerformClick())
        End Using
        Dim points = Shapefile.ReadAllGeometries(output)
        ' The two wells 1 apart are pushed out to exactly 10 apart, the distance given. The third
        ' well, far from both, keeps its place at (500,500).
        Assert.Equal(10.0, points(0).Distance(points(1)), 6)
        Assert.True(points(2).EqualsExact(P(500, 500)))
    End Sub

    <Fact>
    Public Sub ShapesToShapesZ_FromTheLauncher_GivesEachVertexTheHeightField()
        Dim output = Path.Combine(m_folder, "wellsz.shp")
        Using wiz = Open(Of ShapesToShapesZWizard)(m_launcher.bndSurface)
            wiz.cmbLay.SelectedItem = "wells"
            Answering(Sub() wiz.cmdResultShape.PerformClick(), output)
            ' Finish stays off until a height field is chosen. Choosing ID gives the three wells
            ' the Z values 1, 2 and 3 in order.
            Assert.False(wiz.Wizard1.CurrentPage.FinishEnabled)
            wiz.cmbZ.SelectedItem = "ID"
            Answering(Sub() wiz.Wizard1.btnFinish.PerformClick())
        End Using
        Assert.Equal({1.0, 2.0, 3.0}, Shapefile.ReadAllGeometries(output).Select(Function(g) g.Coordinate.Z))
    End Sub

    <Fact>
    Public Sub PolygonToPolylineAdvanced_FromTheLauncher_WritesEachSharedSideOnce()
        Dim output = Path.Combine(m_folder, "outlines.shp")
        Using wiz = Open(Of PolygonToPolylineAdvancedWizard)(m_launcher.bndConvert)
            wiz.cmbLay.SelectedItem = "parcels"
            Answering(Sub() wiz.cmdResultShape.PerformClick(), output)
            ' This wizard has three steps: the output, then the ID field after the first Next,
            ' then a second Next before Finish.
            wiz.Wizard1.btnNext.PerformClick()
            wiz.cmbField.SelectedItem = "ID"
            wiz.Wizard1.btnNext.PerformClick()
            Answering(Sub() wiz.Wizard1.btnFinish.PerformClick())
        End Using
        ' The three outlines together measure 3 × 4000 = 12000. The side shared by the first two
        ' squares is written once rather than twice, which takes off 1000.
        Assert.Equal(11000.0, Shapefile.ReadAllGeometries(output).Sum(Function(g) g.Length), 6)
    End Sub

    ' An existing shapefile chosen for the overlaps, then the overlaps unticked: it is left as it was.
    <Fact>
    Public Sub PolygonToPolylineAdvanced_OverlapsUnticked_LeavesTheChosenOverlapsFile()
        Dim output = Path.Combine(m_folder, "outlines.shp")
        Dim overlaps = Path.Combine(m_folder, "overlaps.shp")
        ' overlaps.shp is written beforehand with a single point, so that any change made by the
        ' run would show.
        Write("overlaps", {P(7, 7)})
        Using wiz = Open(Of PolygonToPolylineAdvancedWizard)(m_launcher.bndConvert)
            wiz.cmbLay.SelectedItem = "parcels"
            Answering(Sub() wiz.cmdResultShape.PerformClick(), output)
            wiz.Wizard1.btnNext.PerformClick()
            wiz.cmbField.SelectedItem = "ID"
            wiz.Wizard1.btnNext.PerformClick()
            wiz.chkOverlaps.Checked = True
            Answering(Sub() wiz.cmdOverlapShape.PerformClick(), overlaps)
            ' Unticking after the file has been chosen must drop that choice, so the file keeps
            ' its single point at (7,7).
            wiz.chkOverlaps.Checked = False
            Answering(Sub() wiz.Wizard1.btnFinish.PerformClick())
        End Using
        Assert.True(Shapefile.ReadAllGeometries(overlaps).Single().EqualsExact(P(7, 7)))
    End Sub

    ' The field ticked, Z or M, gives the heights as the lines' Z or M values, not both.
    <Fact>
    Public Sub PointsToPolylinesZM_FromTheLauncher_JoinsEachTracksPointsWithTheTickedValues()
        For Each asM In {False, True}
            ' asM joins the name as False or True, giving one file per run.
            Dim output = Path.Combine(m_folder, "tracks" & asM & ".shp")
            Using wiz = Open(Of PointsToPolylinesZMWizard)(m_launcher.bndSurface)
                wiz.cmbLay.SelectedItem = "track"
                Answering(Sub() wiz.cmdResultShape.PerformClick(), output)
                If asM Then wiz.chkM.Checked = True Else wiz.chkZ.Checked = True
                If asM Then wiz.cmbM.SelectedItem = "ELEV" Else wiz.cmbZ.SelectedItem = "ELEV"
                wiz.Wizard1.btnNext.PerformClick()
                wiz.cmbID.SelectedItem = "TRACK"
                Answering(Sub() wiz.Wizard1.btnFinish.PerformClick())
            End Using
            Dim lines = Shapefile.ReadAllGeometries(output)
            ' values(i, m) reads line i's M values when m is True and its Z values otherwise.
            Dim values = Function(i As Integer, m As Boolean) lines(i).Coordinates.Select(Function(c) If(m, c.M, c.Z))
            Assert.Equal({0.0, 10.0, 20.0}, values(0, asM))
            Assert.Equal({30.0, 40.0}, values(1, asM))
            ' The other ordinate must not carry track 1's heights; its third height, 20, is
            ' checked as a sample.
            Assert.DoesNotContain(20.0, values(0, Not asM))
        Next
    End Sub
End Class
End Namespace
