Imports NetTopologySuite.Geometries
Imports NetTopologySuite.IO.Esri
Imports Nts = NetTopologySuite.Features
Imports RaldeLia

Namespace WizardTests
' The point and polyline wizards, each opened from the launcher in the host started on point, polyline
' and polygon shapefiles (in a projected coordinate system, metres), run to Finish as a user would.
Public Class PointLineWizardsTests
    Inherits WizardFixture

    ' wells: (0,0) twice, (5,5), (12,3), ZONE A, A, A, B, DIST 10, DIR 90, ANG 90, W 4, H 2 each;
    ' posts: (5,5.05); streets: (0,0)-(5,0), (5,0)-(10,0), (10,0)-(10,5), KIND "main" for the first
    ' two, "side" for the third; rivers: (0,0)-(10,0) and (10,5)-(0,5); zones: the squares 0..10 (A)
    ' and 10..20 by 0..10 (B).
    Public Sub New()
        Write("wells", {P(0, 0), P(0, 0), P(5, 5), P(12, 3)}, Function(i) New Nts.AttributesTable From {{"ID", i + 1}, {"ZONE", If(i < 3, "A", "B")}, {"DIST", 10.0}, {"DIR", 90.0}, {"ANG", 90.0}, {"W", 4.0}, {"H", 2.0}})
        Write("posts", {P(5, 5.05)})
        Write("streets", {Line(0, 0, 5, 0), Line(5, 0, 10, 0), Line(10, 0, 10, 5)}, Function(i) New Nts.AttributesTable From {{"ID", i + 1}, {"KIND", If(i < 2, "main", "side")}})
        Write("rivers", {Line(0, 0, 10, 0), Line(10, 5, 0, 5)})
        Write("zones", {EnvelopeRect(0, 0, 10, 10), EnvelopeRect(10, 0, 20, 10)}, Function(i) New Nts.AttributesTable From {{"ID", i + 1}, {"ZONE", If(i = 0, "A", "B")}})
        Project("wells", "posts", "streets", "rivers", "zones")
        Start("wells", "posts", "streets", "rivers", "zones")
    End Sub

    Private Function LayerNames() As IEnumerable(Of String)
        Dim map = m_host.Application.MxDocument.FocusMap
        Return Enumerable.Range(0, map.LayerCount).Select(Function(i) map.Layer(i).Name).ToList()
    End Function

    ' Of the two wells at (0,0) the second is left out and written as the duplicate.
    <Fact>
    Public Sub CleanPoint_LeavesOutThePointAtAnEarlierPointsPlace()
        Using wiz = Open(Of CleanPointWizard)(m_launcher.bndPoints)
            wiz.cmbLay.SelectedItem = "wells"
            Answering(Sub() wiz.cmdResultShape.PerformClick(), Output("clean"))
            wiz.Wizard1.btnNext.PerformClick()
            wiz.chkOverlaps.Checked = True
            Assert.False(wiz.Wizard1.CurrentPage.FinishEnabled)
            Answering(Sub() wiz.cmdOverlapShape.PerformClick(), Output("dups"))
            Answering(Sub() wiz.Wizard1.btnFinish.PerformClick())
        End Using
        Assert.Equal({1, 3, 4}, Shapefile.ReadAllFeatures(Output("clean")).Select(Function(f) CInt(f.Attributes("ID"))))
        Assert.Equal(2, CInt(Shapefile.ReadAllFeatures(Output("dups")).Single().Attributes("ID")))
    End Sub

    ' The two main streets meet at a pseudo node and are joined; the side street, of another KIND
    ' (the field that must match), stays apart.
    <Fact>
    Public Sub CleanPseudo_JoinsTheLinesOfOneKindAtThePseudoNode()
        Using wiz = Open(Of CleanPseudoWizard)(m_launcher.bndPolylines)
            wiz.cmbLay.SelectedItem = "streets"
            Answering(Sub() wiz.cmdResultShape.PerformClick(), Output("joined"))
            wiz.Wizard1.btnNext.PerformClick()
            wiz.lst1.SelectedItem = "KIND"
            wiz.cmd0.PerformClick()
            wiz.Wizard1.btnNext.PerformClick()
            Answering(Sub() wiz.Wizard1.btnFinish.PerformClick())
        End Using
        Assert.Equal({10.0, 5.0}, Shapefile.ReadAllGeometries(Output("joined")).Select(Function(g) Math.Round(g.Length, 6)))
    End Sub

    ' Starting at the lower left, the second river is turned to start at x 0; the result is added to the map.
    <Fact>
    Public Sub FlipPolylines_TurnsTheLineThatStartsAwayFromTheLowerLeft()
        Using wiz = Open(Of FlipPolylinesWizard)(m_launcher.bndPolylines)
            wiz.cmbLay.SelectedItem = "rivers"
            Answering(Sub() wiz.cmdResultShape.PerformClick(), Output("flipped"))
            wiz.Wizard1.btnNext.PerformClick()
            Answering(Sub() wiz.Wizard1.btnFinish.PerformClick())
        End Using
        Assert.All(Shapefile.ReadAllGeometries(Output("flipped")), Sub(g) Assert.Equal(0.0, g.Coordinates(0).X))
        Assert.Contains("flipped", LayerNames())
    End Sub

    ' Square cells of 5 over the zones' extent 0..20 by 0..10: 5 columns by 3 rows, added to the map.
    <Fact>
    Public Sub PointGrid_PutsAPointEveryCellOverTheLayersExtent()
        Using wiz = Open(Of PointGridWizard)(m_launcher.bndMisc)
            wiz.cmbLay.SelectedItem = "zones"
            Answering(Sub() wiz.cmdResultShape.PerformClick(), Output("grid"))
            wiz.Wizard1.btnNext.PerformClick()
            wiz.Wizard1.btnNext.PerformClick()
            wiz.txtX.Text = "5"
            Answering(Sub() wiz.Wizard1.btnFinish.PerformClick())
        End Using
        Dim points = Shapefile.ReadAllGeometries(Output("grid"))
        Assert.Equal(15, points.Length)
        Assert.Equal(New Coordinate(20, 10), points.Last().Coordinate)
        Assert.Contains("grid", LayerNames())
    End Sub

    ' Only the well at (5,5) lies within 0.1 of the post.
    <Fact>
    Public Sub PointIntersection_KeepsThePointsOnTheOtherLayersFeatures()
        Using wiz = Open(Of PointIntersectionWizard)(m_launcher.bndPolylines)
            wiz.cmbLay.SelectedItem = "wells"
            wiz.cmbLay1.SelectedItem = "posts"
            Answering(Sub() wiz.cmdResultShape.PerformClick(), Output("meet"))
            wiz.txtFuzzy.Text = "0.1"
            Answering(Sub() wiz.Wizard1.btnFinish.PerformClick())
        End Using
        Assert.Equal(3, CInt(Shapefile.ReadAllFeatures(Output("meet")).Single().Attributes("ID")))
    End Sub

    ' The tolerance the wizard proposes for the wells, a millimetre, keeps the well at (5,5) half a
    ' millimetre from the pin.
    <Fact>
    Public Sub PointIntersection_ProposedTolerance_KeepsThePointHalfAMillimetreAway()
        Write("pins", {P(5, 5.0005)})
        Project("pins")
        AddLayers("pins")
        Using wiz = Open(Of PointIntersectionWizard)(m_launcher.bndPolylines)
            wiz.cmbLay.SelectedItem = "wells"
            wiz.cmbLay1.SelectedItem = "pins"
            Answering(Sub() wiz.cmdResultShape.PerformClick(), Output("near"))
            Answering(Sub() wiz.Wizard1.btnFinish.PerformClick())
        End Using
        Assert.Equal(3, CInt(Shapefile.ReadAllFeatures(Output("near")).Single().Attributes("ID")))
    End Sub

    ' Azimuth 90 degrees from north toward east, 10 long: from (5,5) to (15,5).
    <Fact>
    Public Sub Points2LinesDirDist_DrawsEachLineByItsDirectionAndDistance()
        Using wiz = Open(Of Points2LinesDirDistWizard)(m_launcher.bndConvert)
            wiz.cmbLay.SelectedItem = "wells"
            Answering(Sub() wiz.cmdResultShape.PerformClick(), Output("rays"))
            wiz.cmbDir.SelectedItem = "DIR"
            wiz.cmbDist.SelectedItem = "DIST"
            wiz.Wizard1.btnNext.PerformClick()
            wiz.opUnit3.Checked = True
            Answering(Sub() wiz.Wizard1.btnFinish.PerformClick())
        End Using
        Dim ray = Shapefile.ReadAllGeometries(Output("rays"))(2)
        Assert.Equal(0.0, ray.Coordinates.Last().Distance(New Coordinate(15, 5)), 9)
    End Sub

    ' A pie of radius 10 opening 90 degrees, centred on the east: a quarter of the circle's area,
    ' lying east of its point.
    <Fact>
    Public Sub Points2Pies_DrawsAQuarterCircleTowardTheDirection()
        Using wiz = Open(Of Points2PiesWizard)(m_launcher.bndConvert)
            wiz.cmbLay.SelectedItem = "wells"
            Answering(Sub() wiz.cmdResultShape.PerformClick(), Output("pies"))
            wiz.cmbDir.SelectedItem = "DIR"
            wiz.cmbDist.SelectedItem = "DIST"
            wiz.cmbAng.SelectedItem = "ANG"
            wiz.Wizard1.btnNext.PerformClick()
            Answering(Sub() wiz.Wizard1.btnFinish.PerformClick())
        End Using
        Dim pie = Shapefile.ReadAllGeometries(Output("pies"))(2)
        Assert.Equal(Math.PI * 100 / 4, pie.Area, 1)
        Assert.True(pie.Centroid.X > 5 AndAlso Math.Abs(pie.Centroid.Y - 5) < 0.000001)
    End Sub

    ' The unit buttons, picked by their labels: DMS reads the direction 45.3015 as 45 degrees 30
    ' minutes 15 seconds, DM as 45 degrees 30.15 minutes; the pie opens toward that azimuth.
    <Fact>
    Public Sub Points2Pies_DmsAndDmUnits_ReadTheDirectionAsDegreesAndMinutes()
        Write("bearings", {P(0, 0)}, Function(i) New Nts.AttributesTable From {{"ID", 1}, {"DIST", 10.0}, {"DIR", 45.3015}, {"ANG", 90.0}})
        Project("bearings")
        AddLayers("bearings")
        For Each unit In {("DMS", 45 + 30 / 60 + 15 / 3600), ("DM", 45 + 30.15 / 60)}
            Using wiz = Open(Of Points2PiesWizard)(m_launcher.bndConvert)
                wiz.cmbLay.SelectedItem = "bearings"
                Answering(Sub() wiz.cmdResultShape.PerformClick(), Output(unit.Item1 & "pies"))
                wiz.cmbDir.SelectedItem = "DIR"
                wiz.cmbDist.SelectedItem = "DIST"
                wiz.cmbAng.SelectedItem = "ANG"
                wiz.Wizard1.btnNext.PerformClick()
                wiz.fraDirUnits.Controls.OfType(Of RadioButton)().Single(Function(b) b.Text = unit.Item1).Checked = True
                Answering(Sub() wiz.Wizard1.btnFinish.PerformClick())
            End Using
            Dim centre = Shapefile.ReadAllGeometries(Output(unit.Item1 & "pies")).Single().Centroid
            Assert.Equal(unit.Item2, Math.Atan2(centre.X, centre.Y) * 180 / Math.PI, 4)
        Next
    End Sub

    ' Rectangles 4 by 2 centred on each well.
    <Fact>
    Public Sub PointsToRectangles_CentresARectangleOnEachPoint()
        Using wiz = Open(Of PointsToRectanglesWizard)(m_launcher.bndConvert)
            wiz.cmbLay.SelectedItem = "wells"
            Answering(Sub() wiz.cmdResultShape.PerformClick(), Output("rects"))
            wiz.Wizard1.btnNext.PerformClick()
            wiz.txtWidth.Text = "4"
            wiz.txtHeight.Text = "2"
            wiz.Wizard1.btnNext.PerformClick()
            wiz.txtAngle.Text = "0"
            Answering(Sub() wiz.Wizard1.btnFinish.PerformClick())
        End Using
        Dim rectangle = Shapefile.ReadAllGeometries(Output("rects"))(2)
        Assert.Equal(New Envelope(3, 7, 4, 6), rectangle.EnvelopeInternal)
        Assert.Equal(8.0, rectangle.Area, 9)
    End Sub

    ' The three wells of ZONE A link to zone A, the one of ZONE B to zone B.
    <Fact>
    Public Sub SpiderAttributes_CountsTheLinkedFeaturesOfEachPolygon()
        Using wiz = Open(Of SpiderAttributesWizard)(m_launcher.bndPoints)
            wiz.cmbLay.SelectedItem = "zones"
            wiz.cmbLay1.SelectedItem = "wells"
            wiz.cmbCentersLink.SelectedItem = "ZONE"
            wiz.cmbDestLink.SelectedItem = "ZONE"
            Answering(Sub() wiz.cmdResultShape.PerformClick(), Output("spidered"))
            wiz.Wizard1.btnNext.PerformClick()
            wiz.txtTolerance.Text = "0"
            Answering(Sub() wiz.Wizard1.btnFinish.PerformClick())
        End Using
        Assert.Equal({3, 1}, Shapefile.ReadAllFeatures(Output("spidered")).Select(Function(f) CInt(f.Attributes("SP_COUNT"))))
    End Sub

    ' Each well is linked to the centre of its zone: (5,5) sits on it and, shorter than 1, is left out.
    <Fact>
    Public Sub SpiderDiagram_LinksEachPointToTheCentreOfItsNearestPolygon()
        Using wiz = Open(Of SpiderDiagramWizard)(m_launcher.bndPoints)
            wiz.cmbLay.SelectedItem = "zones"
            wiz.cmbLay1.SelectedItem = "wells"
            Answering(Sub() wiz.cmdResultShape.PerformClick(), Output("spider"))
            wiz.Wizard1.btnNext.PerformClick()
            wiz.txtDistance.Text = "1"
            Answering(Sub() wiz.Wizard1.btnFinish.PerformClick())
        End Using
        Dim lines = Shapefile.ReadAllGeometries(Output("spider"))
        Assert.Equal({Math.Sqrt(50), Math.Sqrt(50), Math.Sqrt(13)}.Select(Function(d) Math.Round(d, 6)), lines.Select(Function(l) Math.Round(l.Length, 6)))
        Assert.Equal(New Coordinate(15, 5), lines(2).Coordinates(0))
    End Sub

    ' A lone decimal separator in the distance is no number: Finish stays off.
    <Fact>
    Public Sub SpiderDiagram_DistanceNotANumber_KeepsFinishOff()
        Using wiz = Open(Of SpiderDiagramWizard)(m_launcher.bndPoints)
            wiz.cmbLay.SelectedItem = "zones"
            wiz.cmbLay1.SelectedItem = "wells"
            Answering(Sub() wiz.cmdResultShape.PerformClick(), Output("spider"))
            wiz.Wizard1.btnNext.PerformClick()
            wiz.txtDistance.Text = "."
            Assert.False(wiz.Wizard1.CurrentPage.FinishEnabled)
        End Using
    End Sub

    ' The river along y 5 is cut where the post lies within 0.1 of it, at x 5.
    <Fact>
    Public Sub SplitPolyline_CutsTheLinesAtThePointsNearThem()
        Using wiz = Open(Of SplitPolylineWizard)(m_launcher.bndPolylines)
            wiz.cmbLay.SelectedItem = "rivers"
            Answering(Sub() wiz.cmdResultShape.PerformClick(), Output("pieces"))
            wiz.Wizard1.btnNext.PerformClick()
            wiz.cmbLay1.SelectedItem = "posts"
            wiz.txtTolerance.Text = "0.1"
            wiz.Wizard1.btnNext.PerformClick()
            Answering(Sub() wiz.Wizard1.btnFinish.PerformClick())
        End Using
        Assert.Equal({10.0, 5.0, 5.0}, Shapefile.ReadAllGeometries(Output("pieces")).Select(Function(g) Math.Round(g.Length, 6)))
    End Sub

    ' The checks the wizards make before they go on: an output chosen, a value that makes sense.
    <Fact>
    Public Sub Checks_KeepNextOrFinishOffUntilTheInputsAreRight()
        Using wiz = Open(Of CleanPointWizard)(m_launcher.bndPoints)
            wiz.cmbLay.SelectedItem = "wells"
            Assert.False(wiz.Wizard1.CurrentPage.NextEnabled)
        End Using
        Using wiz = Open(Of PointGridWizard)(m_launcher.bndMisc)
            wiz.cmbLay.SelectedItem = "zones"
            Answering(Sub() wiz.cmdResultShape.PerformClick(), Output("grid"))
            wiz.Wizard1.btnNext.PerformClick()
            wiz.Wizard1.btnNext.PerformClick()
            wiz.txtX.Text = "20"
            Assert.False(wiz.Wizard1.CurrentPage.FinishEnabled)
            Assert.Equal(System.Drawing.Color.Red, wiz.Wizard1.labDescription.ForeColor)
        End Using
        Using wiz = Open(Of Points2LinesDirDistWizard)(m_launcher.bndConvert)
            wiz.cmbLay.SelectedItem = "wells"
            Answering(Sub() wiz.cmdResultShape.PerformClick(), Output("rays"))
            wiz.cmbDir.SelectedItem = "DIR"
            Assert.False(wiz.Wizard1.CurrentPage.NextEnabled)
        End Using
        Using wiz = Open(Of PointsToRectanglesWizard)(m_launcher.bndConvert)
            wiz.cmbLay.SelectedItem = "wells"
            Answering(Sub() wiz.cmdResultShape.PerformClick(), Output("rects"))
            wiz.Wizard1.btnNext.PerformClick()
            wiz.txtWidth.Text = "0"
            wiz.txtHeight.Text = "2"
            Assert.False(wiz.Wizard1.CurrentPage.NextEnabled)
        End Using
        Using wiz = Open(Of SpiderDiagramWizard)(m_launcher.bndPoints)
            wiz.cmbLay.SelectedItem = "zones"
            wiz.cmbLay1.SelectedItem = "wells"
            Answering(Sub() wiz.cmdResultShape.PerformClick(), Output("spider"))
            wiz.Wizard1.btnNext.PerformClick()
            Assert.False(wiz.Wizard1.CurrentPage.FinishEnabled)
        End Using
        Using wiz = Open(Of SplitPolylineWizard)(m_launcher.bndPolylines)
            wiz.cmbLay.SelectedItem = "rivers"
            Answering(Sub() wiz.cmdResultShape.PerformClick(), Output("pieces"))
            wiz.Wizard1.btnNext.PerformClick()
            wiz.cmbLay1.SelectedItem = "posts"
            wiz.txtTolerance.Text = "0"
            Assert.False(wiz.Wizard1.CurrentPage.NextEnabled)
        End Using
        Using wiz = Open(Of SplitPolylineBasicWizard)(m_launcher.bndPolylines)
            wiz.cmbLay.SelectedItem = "rivers"
            Assert.False(wiz.Wizard1.CurrentPage.NextEnabled)
            Answering(Sub() wiz.cmdResultShape.PerformClick(), Output("parts"))
            wiz.Wizard1.btnNext.PerformClick()
            wiz.opLength.PerformClick()
            Assert.False(wiz.Wizard1.CurrentPage.NextEnabled)
        End Using
        Using wiz = Open(Of CleanPseudoWizard)(m_launcher.bndPolylines)
            wiz.cmbLay.SelectedItem = "streets"
            Answering(Sub() wiz.cmdResultShape.PerformClick(), Output("joined"))
            wiz.Wizard1.btnNext.PerformClick()
            While wiz.lst1.Items.Count > 0
                wiz.lst1.SelectedIndex = 0
                wiz.cmd0.PerformClick()
            End While
            Assert.False(wiz.Wizard1.CurrentPage.NextEnabled)
            Assert.True(wiz.Wizard1.CurrentPage.FinishEnabled)
        End Using
    End Sub

    ' Listers given the geometry in plain words: point intersection's second list offers the line
    ' layers too, points to rectangles lists the point layers only.
    <Fact>
    Public Sub LayerLists_NamingTheGeometry_ListThoseLayers()
        Using wiz = Open(Of PointIntersectionWizard)(m_launcher.bndPolylines)
            wiz.cmbLay.SelectedItem = "wells"
            Assert.Contains("streets", wiz.cmbLay1.Items.Cast(Of String)())
            Assert.DoesNotContain("zones", wiz.cmbLay1.Items.Cast(Of String)())
        End Using
        Using wiz = Open(Of PointsToRectanglesWizard)(m_launcher.bndConvert)
            Assert.Equal({"posts", "wells"}, wiz.cmbLay.Items.Cast(Of String)())
        End Using
    End Sub

    ' The wizards' point intersection keeps a tolerance that is a number of 0 or more.
    <Fact>
    Public Sub PointIntersection_ANegativeTolerance_KeepsFinishOff()
        Using wiz = Open(Of PointIntersectionWizard)(m_launcher.bndPolylines)
            wiz.cmbLay.SelectedItem = "wells"
            wiz.cmbLay1.SelectedItem = "posts"
            Answering(Sub() wiz.cmdResultShape.PerformClick(), Output("meet"))
            wiz.txtFuzzy.Text = "0.1"
            Assert.True(wiz.Wizard1.CurrentPage.FinishEnabled)
            wiz.txtFuzzy.Text = "-1"
            Assert.False(wiz.Wizard1.CurrentPage.FinishEnabled)
        End Using
    End Sub

    ' An output that exists is replaced once the user agrees.
    <Fact>
    Public Sub CleanPoint_AnOutputThatExists_IsReplaced()
        File.Copy(Output("posts"), Output("clean"))
        File.Copy(Path.Combine(m_folder, "posts.shx"), Path.Combine(m_folder, "clean.shx"))
        File.Copy(Path.Combine(m_folder, "posts.dbf"), Path.Combine(m_folder, "clean.dbf"))
        Using wiz = Open(Of CleanPointWizard)(m_launcher.bndPoints)
            wiz.cmbLay.SelectedItem = "wells"
            Answering(Sub() wiz.cmdResultShape.PerformClick(), Output("clean"))
            wiz.Wizard1.btnNext.PerformClick()
            Answering(Sub() wiz.Wizard1.btnFinish.PerformClick())
        End Using
        Assert.Equal(3, Shapefile.ReadAllGeometries(Output("clean")).Length)
    End Sub
End Class
End Namespace
