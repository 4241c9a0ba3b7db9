Imports NetTopologySuite.Geometries
Imports NetTopologySuite.IO.Esri
Imports Nts = NetTopologySuite.Features
Imports RaldeLia

Namespace WizardTests
' The surface and TIN wizards and the transformation form, each opened from the launcher in the host
' started on shapefiles (and a TIN), run to Finish as a user would.
Public Class SurfaceWizardsTests
    Inherits WizardFixture

    ' tin: the triangle (0,0,0) (10,0,10) (0,10,0), on the plane z = x (45 degrees steep, facing west);
    ' heights: the points with Z at the corners of the square 0..10 on that plane, and terrain the same
    ' points named as a TIN; road: a line from (2,5) to (8,5); wells: points at (5,2) and (30,0);
    ' spots: points with Z 0 at (0,0), 10 at (10,0), 5 at (100,100) and one of no data (9999999);
    ' track: points with ID 1 and ELEV 1, 2, 3 at (0,0), (10,0), (0,10).
    Public Sub New()
        Write("tin", {Factory.CreatePolygon({New CoordinateZ(0, 0, 0), New CoordinateZ(10, 0, 10), New CoordinateZ(0, 10, 0), New CoordinateZ(0, 0, 0)})})
        Dim corners = {PZ(0, 0, 0), PZ(10, 0, 10), PZ(0, 10, 0), PZ(10, 10, 10)}
        Write("heights", corners)
        Write("terrain", corners)
        Write("road", {Line(2, 5, 8, 5)})
        Write("wells", {P(5, 2), P(30, 0)})
        Write("spots", {PZ(0, 0, 0), PZ(10, 0, 10), PZ(100, 100, 5), PZ(50, 50, 9999999)})
        Write("track", {P(0, 0), P(10, 0), P(0, 10)}, Function(i) New Nts.AttributesTable From {{"ID", 1}, {"ELEV", i + 1.0}})
        AddLayers("tin", "heights", "road", "wells", "spots", "track")
        m_host.AddTin(Output("terrain"))
        Launch()
    End Sub

    Private Shared Function PZ(ByVal x As Double, ByVal y As Double, ByVal z As Double) As Geometry
        Return Factory.CreatePoint(New CoordinateZ(x, y, z))
    End Function

    ' Finish with an output that exists: the wizard stays open, the output's name cleared.
    Private Sub AssertRefused(ByVal wiz As Form, ByVal finish As Button, ByVal result As TextBox)
        Answering(Sub() finish.PerformClick())
        Assert.False(wiz.IsDisposed)
        Assert.Equal("", result.Text)
    End Sub

    ' Answers the open dialog that a press opens with a file name (the driver answers save dialogs).
    Private Shared Sub AnsweringOpen(ByVal press As Action, ByVal fileName As String)
        AnsweringEach(press, Sub(f)
                                 Dim open = ButtonOf(f, "Open")
                                 If open IsNot Nothing Then EnterFileName(f, fileName, open)
                             End Sub)
    End Sub

    <Fact>
    Public Sub AnalizeTIN_FromTheLauncher_WritesTheTrianglesWithTheirCharacteristics()
        Using wiz = Open(Of AnalizeTINWizard)(m_launcher.bndSurface)
            wiz.cmbLay.SelectedItem = "tin"
            Answering(Sub() wiz.cmdResultShape.PerformClick(), Output("analysed"))
            wiz.Wizard1.btnNext.PerformClick()
            For Each box In {wiz.chkElevation, wiz.chkSlope, wiz.chkAspect, wiz.chkHill, wiz.chkArea}
                box.Checked = True
            Next
            wiz.txtAltitude.Text = "45"
            Answering(Sub() wiz.Wizard1.btnFinish.PerformClick())
        End Using
        ' The plane z = x: 45 degrees steep, facing west; lit from 315 at 45 degrees:
        ' 255 * (cos 45 cos 45 + sin 45 sin 45 cos(315 - 270)) = 218; corners' mean Z 10 / 3; area
        ' 50 in plan, 50 / cos 45 along the slope.
        Dim values = Shapefile.ReadAllFeatures(Output("analysed")).Single().Attributes
        Assert.Equal(10 / 3, CDbl(values("ET_ELEV")), 6)
        Assert.Equal(45.0, CDbl(values("ET_SLOPE")), 6)
        Assert.Equal(270.0, CDbl(values("ET_ASPECT")), 6)
        Assert.Equal(218, CInt(values("ET_HILLSH")))
        Assert.Equal(50 * Math.Sqrt(2), CDbl(values("ET_AREA3D")), 6)
    End Sub

    ' Next needs an output; Finish needs a function and, with hillshade, both angles; an output that
    ' exists is refused (the wizard stays open with the output cleared).
    <Fact>
    Public Sub AnalizeTIN_Checks()
        Shapefile.WriteAllFeatures(Shapefile.ReadAllFeatures(Output("tin")), Output("taken"))
        Using wiz = Open(Of AnalizeTINWizard)(m_launcher.bndSurface)
            wiz.cmbLay.SelectedItem = "tin"
            Assert.False(wiz.Wizard1.CurrentPage.NextEnabled)
            Answering(Sub() wiz.cmdResultShape.PerformClick(), Output("taken"))
            wiz.Wizard1.btnNext.PerformClick()
            Assert.False(wiz.Wizard1.CurrentPage.FinishEnabled)
            wiz.chkHill.Checked = True
            Assert.True(wiz.Wizard1.CurrentPage.FinishEnabled)
            wiz.txtAzimuth.Text = ""
            Assert.False(wiz.Wizard1.CurrentPage.FinishEnabled)
            wiz.txtAzimuth.Text = "315"
            AssertRefused(wiz, wiz.Wizard1.btnFinish, wiz.txtResult)
        End Using
    End Sub

    <Fact>
    Public Sub CalculateSurfaceArea_FromTheLauncher_WritesACopyWithTheAreaAlongTheSlope()
        Using wiz = Open(Of CalculateSurfaceAreaWizard)(m_launcher.bndSurface)
            wiz.cmbLay.SelectedItem = "tin"
            Assert.False(wiz.Wizard1.CurrentPage.FinishEnabled)
            Answering(Sub() wiz.cmdResultShape.PerformClick(), Output("areas"))
            Answering(Sub() wiz.Wizard1.btnFinish.PerformClick())
        End Using
        ' The triangle of 50 in plan on a 45 degree slope.
        Assert.Equal(50 * Math.Sqrt(2), CDbl(Shapefile.ReadAllFeatures(Output("areas")).Single().Attributes("ET_AREA3D")), 6)
        Assert.False(Shapefile.ReadAllFeatures(Output("tin")).Single().Attributes.Exists("ET_AREA3D"))
    End Sub

    ' Update same needs no output and writes into the layer's own shapefile.
    <Fact>
    Public Sub CalculateSurfaceArea_SameLayer_WritesIntoTheInputItself()
        Using wiz = Open(Of CalculateSurfaceAreaWizard)(m_launcher.bndSurface)
            wiz.cmbLay.SelectedItem = "tin"
            wiz.opSame.PerformClick()
            Assert.True(wiz.Wizard1.CurrentPage.FinishEnabled)
            Answering(Sub() wiz.Wizard1.btnFinish.PerformClick())
        End Using
        Assert.Equal(50 * Math.Sqrt(2), CDbl(Shapefile.ReadAllFeatures(Output("tin")).Single().Attributes("ET_AREA3D")), 6)
    End Sub

    <Fact>
    Public Sub ESRITINToPolygonZ_FromTheLauncher_WritesTheTrianglesOfTheTINLayer()
        Using wiz = Open(Of ESRITINToPolygonZWizard)(m_launcher.bndSurface)
            Assert.Equal({"terrain"}, wiz.cmbLay.Items.Cast(Of String)())
            wiz.cmbLay.SelectedItem = "terrain"
            Answering(Sub() wiz.cmdResultShape.PerformClick(), Output("triangles"))
            wiz.Wizard1.btnNext.PerformClick()
            Assert.False(wiz.Wizard1.CurrentPage.FinishEnabled)
            For Each box In {wiz.chkElevation, wiz.chkSlope, wiz.chkAspect, wiz.chkHill, wiz.chkArea}
                box.Checked = True
            Next
            Answering(Sub() wiz.Wizard1.btnFinish.PerformClick())
        End Using
        ' The square's corners on the plane z = x make two triangles, each 45 degrees steep facing
        ' west (hillshade 218 from 315 at 45); their corners' mean heights add up to 10 (either
        ' diagonal) and their areas to 100 / cos 45.
        Dim written = Shapefile.ReadAllFeatures(Output("triangles"))
        Assert.Equal(2, written.Length)
        Assert.All(written, Sub(f)
                                Assert.Equal(45.0, CDbl(f.Attributes("ET_SLOPE")), 6)
                                Assert.Equal(270.0, CDbl(f.Attributes("ET_ASPECT")), 6)
                                Assert.Equal(218, CInt(f.Attributes("ET_HILLSH")))
                                Assert.All(f.Geometry.Coordinates, Sub(c) Assert.Equal(c.X, c.Z, 6))
                            End Sub)
        Assert.Equal(10.0, written.Sum(Function(f) CDbl(f.Attributes("ET_ELEV"))), 6)
        Assert.Equal(100 * Math.Sqrt(2), written.Sum(Function(f) CDbl(f.Attributes("ET_AREA3D"))), 6)
    End Sub

    ' An output that exists, whose replacement the save dialog confirmed, is replaced by the triangles.
    <Fact>
    Public Sub ESRITINToPolygonZ_ConfirmedReplacement_ReplacesTheOutputThatExists()
        Write("triangles", {Line(0, 0, 1, 1)})
        Using wiz = Open(Of ESRITINToPolygonZWizard)(m_launcher.bndSurface)
            wiz.cmbLay.SelectedItem = "terrain"
            Answering(Sub() wiz.cmdResultShape.PerformClick(), Output("triangles"))
            wiz.Wizard1.btnNext.PerformClick()
            wiz.chkElevation.Checked = True
            Answering(Sub() wiz.Wizard1.btnFinish.PerformClick())
        End Using
        Assert.Equal(2, Shapefile.ReadAllGeometries(Output("triangles")).Length)
    End Sub

    <Fact>
    Public Sub FeaturesTo3D_FromTheLauncher_GivesTheLineTheHeightsOfThePointsSurface()
        Using wiz = Open(Of FeaturesTo3DWizard)(m_launcher.bndSurface)
            Assert.Equal({"road", "tin"}, wiz.cmbLay.Items.Cast(Of String)().OrderBy(Function(n) n))
            wiz.cmbLay.SelectedItem = "road"
            wiz.cmbLay1.SelectedItem = "heights"
            Assert.False(wiz.Wizard1.CurrentPage.FinishEnabled)
            Answering(Sub() wiz.cmdResultShape.PerformClick(), Output("road3d"))
            Answering(Sub() wiz.Wizard1.btnFinish.PerformClick())
        End Using
        ' The heights' surface is the plane z = x.
        Assert.Equal({2.0, 8.0}, Shapefile.ReadAllGeometries(Output("road3d")).Single().Coordinates.Select(Function(c) Math.Round(c.Z, 6)))
    End Sub

    <Fact>
    Public Sub InterpolateZforPoints_FromTheLauncher_GivesThePointsTheHeightOfTheTriangles()
        Using wiz = Open(Of InterpolateZforPointsWizard)(m_launcher.bndSurface)
            Assert.Equal({"tin"}, wiz.cmbLay.Items.Cast(Of String)())
            wiz.cmbLay.SelectedItem = "tin"
            wiz.cmbLay1.SelectedItem = "wells"
            Assert.False(wiz.Wizard1.CurrentPage.FinishEnabled)
            Answering(Sub() wiz.cmdResultShape.PerformClick(), Output("wells3d"))
            Answering(Sub() wiz.Wizard1.btnFinish.PerformClick())
        End Using
        ' (5,2) lies on the triangle (z = x); (30,0) outside it takes the Z of the nearest corner, (10,0).
        Assert.Equal({5.0, 10.0}, Shapefile.ReadAllGeometries(Output("wells3d")).Select(Function(g) Math.Round(g.Coordinate.Z, 6)))
    End Sub

    <Fact>
    Public Sub ZChars_FromTheLauncher_MarksThePointsSteeperThanTheAngleToANeighbour()
        Using wiz = Open(Of ZCharsWizard)(m_launcher.bndSurface)
            wiz.cmbLay.SelectedItem = "spots"
            wiz.txtLin.Text = "20"
            wiz.txtAng.Text = "30"
            wiz.opNew.PerformClick()
            Assert.False(wiz.Wizard1.CurrentPage.FinishEnabled)
            Answering(Sub() wiz.cmdResultShape.PerformClick(), Output("checked"))
            Answering(Sub() wiz.Wizard1.btnFinish.PerformClick())
        End Using
        ' (0,0,0) and (10,0,10) lie 10 apart: 45 degrees, over 30; (100,100,5) has no point within 20;
        ' the last point's Z is the no-data value.
        Dim written = Shapefile.ReadAllFeatures(Output("checked"))
        Assert.Equal({1, 1, 0, 1}, written.Select(Function(f) CInt(f.Attributes("ET_CHECK"))))
        Assert.Equal({45.0, 45.0, 0.0, 0.0}, written.Select(Function(f) Math.Round(CDbl(f.Attributes("ET_ANGLE")), 6)))
        Assert.Equal({10.0, 10.0, 0.0, 0.0}, written.Select(Function(f) CDbl(f.Attributes("ET_ZDIFF"))))
        Assert.Equal({0.0, 10.0, 5.0, 9999999.0}, written.Select(Function(f) CDbl(f.Attributes("ET_Z"))))
    End Sub

    ' Finish needs both tolerances above 0 and, for a new class, an output; an output that exists is refused.
    <Fact>
    Public Sub ZChars_Checks()
        Shapefile.WriteAllFeatures(Shapefile.ReadAllFeatures(Output("spots")), Output("taken"))
        Using wiz = Open(Of ZCharsWizard)(m_launcher.bndSurface)
            wiz.cmbLay.SelectedItem = "spots"
            Assert.False(wiz.Wizard1.CurrentPage.FinishEnabled)
            wiz.txtLin.Text = "20"
            wiz.txtAng.Text = "30"
            Assert.True(wiz.Wizard1.CurrentPage.FinishEnabled)
            wiz.opNew.PerformClick()
            Assert.False(wiz.Wizard1.CurrentPage.FinishEnabled)
            Answering(Sub() wiz.cmdResultShape.PerformClick(), Output("taken"))
            AssertRefused(wiz, wiz.Wizard1.btnFinish, wiz.txtResult)
        End Using
    End Sub

    <Fact>
    Public Sub PointsToPolygonsZM_FromTheLauncher_ClosesEachGroupsPointsWithTheirHeights()
        Using wiz = Open(Of PointsToPolygonsZMWizard)(m_launcher.bndSurface)
            wiz.cmbLay.SelectedItem = "track"
            Answering(Sub() wiz.cmdResultShape.PerformClick(), Output("areas3d"))
            wiz.chkZ.Checked = True
            Assert.False(wiz.Wizard1.CurrentPage.NextEnabled)
            wiz.cmbZ.SelectedItem = "ELEV"
            wiz.Wizard1.btnNext.PerformClick()
            Assert.False(wiz.Wizard1.CurrentPage.FinishEnabled)
            wiz.cmbID.SelectedItem = "ID"
            Answering(Sub() wiz.Wizard1.btnFinish.PerformClick())
        End Using
        ' One ring through the group's points, each corner with its ELEV: (0,0) 1, (10,0) 2, (0,10) 3.
        Dim ring = Shapefile.ReadAllGeometries(Output("areas3d")).Single().Coordinates
        Assert.Equal(4, ring.Length)
        Assert.All(ring, Sub(c) Assert.Equal(1 + c.X / 10 + 2 * c.Y / 10, c.Z, 6))
    End Sub

    <Fact>
    Public Sub Transformation_FromTheLauncher_MovesTheShapefileByTheHelmertParameters()
        Using form = Open(Of ET_GeoWizards.FrmTransformation)(m_launcher.bndBasic)
            ' The shapefiles have no .prj: the map's one coordinate system is unknown.
            Assert.Equal({"Unknown"}, form.cmbLay.Items.Cast(Of String)())
            AnsweringOpen(Sub() form.cmdResultShape.PerformClick(), Output("road"))
            form.cmbLay1.Text = Output("moved")
            form.Wizard1.btnNext.PerformClick()
            ' Only Helmert sends the rotation and the scale: only it lets them be typed.
            form.op1.PerformClick()
            form.op3.PerformClick()
            Assert.True(form.txtPar3.Enabled)
            form.op2.PerformClick()
            Assert.False(form.txtPar3.Enabled)
            form.op3.PerformClick()
            form.txtPar1.Text = "100"
            form.txtPar2.Text = "200"
            form.txtPar3.Text = "90"
            form.Wizard1.btnNext.PerformClick()
            form.Wizard1.btnFinish.PerformClick()
            Assert.True(form.IsDisposed)
        End Using
        ' Turned a quarter about the origin, then shifted by (100, 200): (2,5) to (95,202), (8,5) to (95,208).
        Dim moved = Shapefile.ReadAllGeometries(Output("moved")).Single().Coordinates
        Assert.Equal({95.0, 95.0}, moved.Select(Function(c) Math.Round(c.X, 6)))
        Assert.Equal({202.0, 208.0}, moved.Select(Function(c) Math.Round(c.Y, 6)))
    End Sub

    ' Next needs four numbers (leaving the first page without the names only warns).
    <Fact>
    Public Sub Transformation_Checks()
        Using form = Open(Of ET_GeoWizards.FrmTransformation)(m_launcher.bndBasic)
            Answering(Sub() form.Wizard1.btnNext.PerformClick())
            form.txtPar1.Text = "x"
            Assert.False(form.Wizard1.NextEnabled)
            form.txtPar1.Text = "1.5"
            Assert.True(form.Wizard1.NextEnabled)
        End Using
    End Sub

    <Fact>
    Public Sub InterpolateContours_FromTheLauncher_WritesALineForEachHeightOfTheTriangles()
        Using wiz = Open(Of InterpolateContoursWizard)(m_launcher.bndSurface)
            wiz.cmbLay.SelectedItem = "tin"
            Answering(Sub() wiz.cmdResultShape.PerformClick(), Output("contours"))
            wiz.Wizard1.btnNext.PerformClick()
            wiz.txtInterval.Text = "4"
            Answering(Sub() wiz.Wizard1.btnFinish.PerformClick())
        End Using
        ' Interval 4 from 0 on the plane z = x: the lines x = 4 and x = 8, each across the triangle.
        Dim written = Shapefile.ReadAllFeatures(Output("contours"))
        Assert.Equal({4.0, 8.0}, written.Select(Function(f) CDbl(f.Attributes("CONTOUR"))))
        Assert.Equal({6.0, 2.0}, written.Select(Function(f) Math.Round(f.Geometry.Length, 6)))
    End Sub
End Class
End Namespace
