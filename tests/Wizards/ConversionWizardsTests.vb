Imports NetTopologySuite.Geometries
Imports NetTopologySuite.IO.Esri
Imports Nts = NetTopologySuite.Features
Imports RaldeLia

Namespace WizardTests
' The conversion wizards, each opened from the launcher in the host started on a polygon and a
' polyline shapefile, run to Finish as a user would.
Public Class ConversionWizardsTests
    Inherits WizardFixture

    ' Two parcels, the first with a hole; roads meeting at (10,0) (three ends), (20,0) (two ends),
    ' with dead ends at (0,0), (10,10) and (30,0).
    Public Sub New()
        ' The first parcel is the square 0 to 10 with the square 2 to 4 cut out as a hole, so its
        ' area is 100 - 4 = 96. The second parcel is the square 20 to 24, with an area of 16.
        ' These are the areas the last test checks stay untouched.
        Dim parcels = {Factory.CreatePolygon(Ring(0, 0, 10), {Ring(2, 2, 2)}), Factory.CreatePolygon(Ring(20, 0, 4))}
        Write("parcels", parcels)
        ' (10,0) is an end of the first three lines and (20,0) of the last two. (0,0), (10,10) and
        ' (30,0) are each an end of one line only. Together they give the five nodes the node
        ' tests expect.
        Dim roads = {Line(0, 0, 10, 0), Line(10, 0, 10, 10), Line(10, 0, 20, 0), Line(20, 0, 30, 0)}
        ' Each road gets ROAD = its index plus 1, so the values run from 1 to 4.
        Write("roads", roads, Function(i) New Nts.AttributesTable From {{"ROAD", i + 1}})
        Start("parcels", "roads")
    End Sub

    ''' <summary>
    ''' The ring is a square of the given side from its lower left corner. Its first coordinate is
    ''' repeated at the end to close the ring.
    ''' </summary>
    Private Shared Function Ring(ByVal x As Double, ByVal y As Double, ByVal size As Double) As LinearRing
        Return Factory.CreateLinearRing({New Coordinate(x, y), New Coordinate(x + size, y), New Coordinate(x + size, y + size), New Coordinate(x, y + size), New Coordinate(x, y)})
    End Function

    ' A question or the report is answered with Yes or OK.
    Protected Overrides Sub Answering(ByVal press As Action, Optional ByVal saveAs As String = "")
        ' Every test of this class goes through this override, so each dialog a Finish opens is
        ' accepted.
        AnsweringYesOrOK(press, saveAs)
    End Sub

    Private Function Input(ByVal name As String) As Geometry()
        Return Shapefile.ReadAllGeometries(Path.Combine(m_folder, name & ".shp"))
    End Function

    ''' <summary>
    ''' Only the first coordinate of each shape is taken, which is the point itself in a point file.
    ''' The strings are sorted as text, not as numbers, so "10 10" comes before "2 2". The expected
    ''' arrays are written in that order, and the order the wizard writes its points in doesn't
    ''' matter.
    ''' </summary>
    Private Shared Function Places(ByVal file As String) As String()
        Return Shapefile.ReadAllGeometries(file).Select(Function(g) g.Coordinate.X & " " & g.Coordinate.Y).OrderBy(Function(s) s).ToArray()
    End Function

    <Fact>
    Public Sub PolygonToPolyline_WritesTheRingsOfEachPolygon()
        Dim output = Path.Combine(m_folder, "outlines.shp")
        Using wiz = Open(Of PolygonToPolylineWizard)(m_launcher.bndConvert)
            Choose(wiz.cmbLay, "parcels", wiz.cmdResultShape, output)
            Answering(Sub() wiz.Wizard1.btnFinish.PerformClick())
        End Using
        Dim lines = Shapefile.ReadAllGeometries(output)
        Dim parcels = Input("parcels")
        Assert.Equal(parcels.Length, lines.Length)
        For i = 0 To parcels.Length - 1
            ' EqualsTopologically compares point sets, so where a ring starts and which way it
            ' runs don't count. The first parcel's boundary holds both its shell and its hole.
            Assert.True(lines(i).EqualsTopologically(parcels(i).Boundary))
        Next
    End Sub

    <Fact>
    Public Sub PolylinesToPoints_WritesEachNodeOnce()
        Dim output = Path.Combine(m_folder, "nodes.shp")
        Using wiz = Open(Of PolylinesToPointsWizard)(m_launcher.bndConvert)
            Choose(wiz.cmbLay, "roads", wiz.cmdResultShape, output)
            wiz.Wizard1.btnNext.PerformClick()
            wiz.opNodes.Checked = True
            Answering(Sub() wiz.Wizard1.btnFinish.PerformClick())
        End Using
        ' (10,0), shared by three lines, and (20,0), shared by two, each appear only once.
        Assert.Equal({"0 0", "10 0", "10 10", "20 0", "30 0"}, Places(output))
    End Sub

    ' Each style: Verices (the default) the 4 corners of each ring, 12 in all; Interior a point
    ' inside each parcel; Centroids the centroid of each.
    <Fact>
    Public Sub PolygonsToPoints_EachStyle_WritesItsPointsOfEachPolygon()
        For Each style In {"opVerices", "opCentersIn", "opCenters"}
            Dim output = Path.Combine(m_folder, style & ".shp")
            Using wiz = Open(Of PolygonsToPointsWizard)(m_launcher.bndConvert)
                Choose(wiz.cmbLay, "parcels", wiz.cmdResultShape, output)
                wiz.Wizard1.btnNext.PerformClick()
                ' The radio button is looked up by its control name in GroupBox1, so the names in
                ' the loop must match the control names as they stand, opVerices included.
                CType(wiz.GroupBox1.Controls(style), RadioButton).Checked = True
                Answering(Sub() wiz.Wizard1.btnFinish.PerformClick())
            End Using
            Dim points = Shapefile.ReadAllGeometries(output)
            Dim parcels = Input("parcels")
            If style = "opVerices" Then
                ' The 12 points are 4 corners of the shell, 4 of the hole and 4 of the second
                ' parcel; the closing point of each ring is not written again.
                Assert.Equal({"0 0", "0 10", "10 0", "10 10", "2 2", "2 4", "20 0", "20 4", "24 0", "24 4", "4 2", "4 4"}, Places(output))
            ElseIf style = "opCentersIn" Then
                ' Contains needs each point in the interior, so a point in the first parcel's hole
                ' or on a border would fail.
                Assert.Equal({True, True}, parcels.Select(Function(p, i) p.Contains(points(i))))
            Else
                ' The centroids are compared exactly. The first parcel's is (100*5 - 4*3)/96 ≈
                ' 5.083 on each axis, pulled away from the hole; the second's is (22,2).
                Assert.Equal(parcels.Select(Function(p) p.Centroid.Coordinate), points.Select(Function(p) p.Coordinate))
            End If
        Next
    End Sub

    <Fact>
    Public Sub ExportNodes_WritesTheDanglersAndPseudoNodesAsked()
        Dim output = Path.Combine(m_folder, "ends.shp")
        Using wiz = Open(Of ExportNodesWizard)(m_launcher.bndPolylines)
            Choose(wiz.cmbLay, "roads", wiz.cmdResultShape, output)
            wiz.Wizard1.btnNext.PerformClick()
            UserClick(wiz.chkDangling)
            Assert.False(wiz.chkAll.Checked)
            Answering(Sub() wiz.Wizard1.btnFinish.PerformClick())
        End Using
        ' The three ends that meet no other line are written, and so is (20,0), where two ends
        ' meet. (10,0), where three ends meet, is left out.
        Assert.Equal({"0 0", "10 10", "20 0", "30 0"}, Places(output))
    End Sub

    <Fact>
    Public Sub FillPolygonHoles_WritesThePolygonsWithoutHolesAndALog()
        Dim output = Path.Combine(m_folder, "filled.shp")
        Using wiz = Open(Of FillPolygonHolesWizard)(m_launcher.bndPolygons)
            Choose(wiz.cmbLay, "parcels", wiz.cmdResultShape, output)
            wiz.Wizard1.btnNext.PerformClick()
            Answering(Sub() wiz.Wizard1.btnFinish.PerformClick())
        End Using
        Dim filled = Shapefile.ReadAllGeometries(output)
        ' Each parcel is read back as its first polygon, and only the area of its shell is
        ' expected. That is 100 for the first, whose hole of 4 gets filled, and 16 for the second.
        ' The log is written beside the output, named after it with _log.txt.
        Assert.Equal(Input("parcels").Select(Function(p) Factory.CreatePolygon(DirectCast(p.GetGeometryN(0), Polygon).Shell).Area), filled.Select(Function(p) p.Area))
        Assert.True(File.Exists(Path.Combine(m_folder, "filled_log.txt")))
    End Sub

    <Fact>
    Public Sub ExportNodes_FinishStaysOffWhileNoNodeTypeIsTicked()
        Using wiz = Open(Of ExportNodesWizard)(m_launcher.bndPolylines)
            Choose(wiz.cmbLay, "roads", wiz.cmdResultShape, Path.Combine(m_folder, "none.shp"))
            wiz.Wizard1.btnNext.PerformClick()
            ' Each of the three type boxes is clicked once, which leaves Finish off. One more
            ' click on chkRegular turns Finish back on.
            For Each box In {wiz.chkDangling, wiz.chkPseudo, wiz.chkRegular}
                UserClick(box)
            Next
            Assert.False(wiz.Wizard1.CurrentPage.FinishEnabled)
            UserClick(wiz.chkRegular)
            Assert.True(wiz.Wizard1.CurrentPage.FinishEnabled)
        End Using
    End Sub

    <Fact>
    Public Sub PolygonToPolyline_ReplacesAnOutputThatExists()
        Dim output = Path.Combine(m_folder, "outlines.shp")
        ' A point shapefile with an ID field takes the output's name first, so the wizard has to
        ' replace a file of another shape type.
        Shapefile.WriteAllFeatures({New Nts.Feature(Factory.CreatePoint(New Coordinate(1, 1)), New Nts.AttributesTable From {{"ID", 1}})}, output)
        Using wiz = Open(Of PolygonToPolylineWizard)(m_launcher.bndConvert)
            Choose(wiz.cmbLay, "parcels", wiz.cmdResultShape, output)
            Answering(Sub() wiz.Wizard1.btnFinish.PerformClick())
        End Using
        ' Counting MultiLineStrings shows the file now holds the two outlines and not the point.
        Assert.Equal(Input("parcels").Length, Shapefile.ReadAllGeometries(output).OfType(Of MultiLineString)().Count())
    End Sub
    <Fact>
    Public Sub FeaturesToEHPolygons_WritesTheRectangleOfEachFeature()
        Dim output = Path.Combine(m_folder, "bands.shp")
        Using wiz = Open(Of FeaturesToEHPolygonsWizard)(m_launcher.bndConvert)
            Choose(wiz.cmbLay, "parcels", wiz.cmdResultShape, output)
            Answering(Sub() wiz.Wizard1.btnFinish.PerformClick())
        End Using
        ' An envelope ignores holes, so the first rectangle's area is 100, not 96, and the
        ' second's is 16.
        Assert.Equal(Input("parcels").Select(Function(p) Factory.ToGeometry(p.EnvelopeInternal).Area), Shapefile.ReadAllGeometries(output).Select(Function(p) p.Area))
    End Sub

    <Fact>
    Public Sub FeaturesToEHPolygons_RefusesAnOutputThatALayerOfTheMapShows()
        Dim parcels = Path.Combine(m_folder, "parcels.shp")
        Using wiz = Open(Of FeaturesToEHPolygonsWizard)(m_launcher.bndConvert)
            ' The output chosen is parcels.shp, the file behind the map's parcels layer.
            Choose(wiz.cmbLay, "roads", wiz.cmdResultShape, parcels)
            Answering(Sub() wiz.Wizard1.btnFinish.PerformClick())
            Assert.False(wiz.IsDisposed)
            ' The wizard stays open, and the chosen path is cleared from txtResult.
            Assert.Equal("", wiz.txtResult.Text)
        End Using
        ' 96 and 16 are the areas written by the constructor, which shows parcels.shp was not
        ' written over.
        Assert.Equal({96.0, 16.0}, Input("parcels").Select(Function(p) p.Area))
    End Sub
End Class
End Namespace
