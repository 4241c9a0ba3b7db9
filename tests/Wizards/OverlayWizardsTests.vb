Imports NetTopologySuite.Geometries
Imports NetTopologySuite.IO.Esri
Imports Nts = NetTopologySuite.Features
Imports RaldeLia

Namespace WizardTests
' The overlay wizards, each opened from the launcher in the host started on polygon shapefiles, run to
' Finish as a user would.
Public Class OverlayWizardsTests
    Inherits WizardFixture

    ' parcels: the squares 0..10 (KIND "a") and 20..30 (KIND "b") along x; zones: the square 5..15;
    ' wells: the corners of the square 0..10 and its centre, ID 1 to 5.
    Public Sub New()
        ' Only the first parcel meets the zone, over 5..10 along x, so a clip keeps a single
        ' feature of KIND "a" while the second parcel lies wholly outside the zone.
        Write("parcels", {Square(0, 10), Square(20, 10)}, {"a", "b"})
        Write("zones", {Square(5, 10)}, {"z"})
        ' The well at the centre gets ID 5, which the TIN and ZM tests read back as its height and
        ' measure.
        Write("wells", {P(0, 0), P(10, 0), P(0, 10), P(10, 10), P(5, 5)}, {"p", "q", "r", "s", "t"})
        ' Start is given the names of the shapefiles just written, and the tests pick layers in
        ' the wizards by these same names.
        Start("parcels", "zones", "wells")
    End Sub

    ''' <summary>
    ''' Feature i gets ID i + 1 and KIND kinds(i), so kinds needs an entry for every shape; the
    ''' builder is handed to the inherited Write.
    ''' </summary>
    Private Overloads Sub Write(ByVal name As String, ByVal shapes As Geometry(), ByVal kinds As String())
        Write(name, shapes, Function(i) New Nts.AttributesTable From {{"ID", i + 1}, {"KIND", kinds(i)}})
    End Sub

    ' The wizard as the launcher opens it: its band (Geoproc unless named) pressed, its row chosen, Go.
    Private Function Open(Of T As Form)(Optional ByVal band As Button = Nothing) As T
        ' If falls back to the Geoproc band when band is Nothing, and the band is pressed before
        ' its row is sought.
        Call If(band, m_launcher.bndGeoproc).PerformClick()
        ' The row is matched by its first cell against the form type's name; Single throws unless
        ' exactly one such row is listed.
        Dim row = m_launcher.dgvWizards.Rows.Cast(Of DataGridViewRow)().Single(Function(r) CStr(r.Cells(0).Value) = GetType(T).Name)
        m_launcher.dgvWizards.CurrentCell = row.Cells(0)
        m_launcher.btnGo.PerformClick()
        ' Single throws unless exactly one form of type T is open, so each earlier wizard of that
        ' type must be gone first, as the tests' Using blocks see to.
        Return Application.OpenForms.OfType(Of T)().Single()
    End Function

    ' Answers each modal window that opens while the press runs: a question with Yes (OK: Mono's
    ' question whether to replace a file), the save dialog with the file name, the folder dialog with OK
    ' (it opens at the current folder), any other (the report) with its close.
    Protected Overrides Sub Answering(ByVal press As Action, Optional ByVal saveAs As String = "")
        AnsweringEach(press, Sub(f)
                                 Dim save = ButtonOf(f, "Save")
                                 ' Yes is matched with any & mnemonic stripped; OK counts as yes
                                 ' only on a form whose type is named MessageBoxForm, and a yes
                                 ' wins over every check below.
                                 Dim yes = AllControls(f).OfType(Of Button)().FirstOrDefault(Function(b) b.Text.Replace("&", "") = "Yes" OrElse (f.GetType().Name = "MessageBoxForm" AndAlso b.Text = "OK"))
                                 Dim ok = ButtonOf(f, "OK")
                                 If yes IsNot Nothing Then
                                     yes.PerformClick()
                                 ElseIf ok IsNot Nothing AndAlso AllControls(f).OfType(Of TreeView)().Any() Then
                                     ok.PerformClick()
                                 ElseIf save IsNot Nothing Then
                                     ' saveAs is empty unless the caller passes an output path, so
                                     ' presses that open no save dialog need not give one.
                                     EnterFileName(f, saveAs, save)
                                 Else
                                     f.Close()
                                 End If
                             End Sub)
    End Sub

    ' Runs a clip, erase or symmetrical difference wizard of parcels with zones to Finish.
    Private Sub RunClipErase(ByVal wiz As ClipEraseWizard, ByVal output As String)
        ' The input layer and output are given on the first page; the second layer is chosen only
        ' after Next, on the page that follows.
        wiz.cmbLay.SelectedItem = "parcels"
        Answering(Sub() wiz.cmdResultShape.PerformClick(), output)
        wiz.Wizard1.btnNext.PerformClick()
        wiz.cmbLay2.SelectedItem = "zones"
        Answering(Sub() wiz.Wizard1.btnFinish.PerformClick())
    End Sub

    <Fact>
    Public Sub ClipErase_FromTheLauncher_ClipsTheInputWithTheSecondLayer()
        Dim output = Path.Combine(m_folder, "clip.shp")
        Using wiz = Open(Of ClipEraseWizard)()
            RunClipErase(wiz, output)
        End Using
        ' Single fails the test if the clip wrote anything other than exactly one feature.
        Dim clipped = Shapefile.ReadAllFeatures(output).Single()
        ' Square 0..10 meets 5..15 along x in the half 5..10, area 50, and the written shape must
        ' match it topologically.
        Assert.True(clipped.Geometry.EqualsTopologically(Square(0, 10).Intersection(Square(5, 10))))
        Assert.Equal("a", clipped.Attributes("KIND"))
    End Sub

    ' The symmetrical difference (its function key 23035): the parts of either layer the other misses.
    <Fact>
    Public Sub ClipErase_SymmetricalDifference_WritesThePartsOfEitherLayerOutsideTheOther()
        Dim output = Path.Combine(m_folder, "symm.shp")
        ' Built directly from its key as text and shown, instead of opened from the launcher,
        ' since the launcher row is not used here.
        Using wiz As New ClipEraseWizard(CStr(23035))
            wiz.Show()
            RunClipErase(wiz, output)
        End Using
        ' Parcel a outside the zone (50), the zone outside parcel a (50) and parcel b whole (100):
        ' 200, to six decimals.
        Assert.Equal(100 + 50 + 50, Shapefile.ReadAllGeometries(output).Sum(Function(g) g.Area), 6)
    End Sub

    ' A tolerance that is no number turns Next and Finish off.
    <Fact>
    Public Sub ClipErase_ToleranceNotANumber_TurnsNextOff()
        Using wiz = Open(Of ClipEraseWizard)()
            wiz.cmbLay.SelectedItem = "parcels"
            Answering(Sub() wiz.cmdResultShape.PerformClick(), Path.Combine(m_folder, "clip.shp"))
            ' With a layer and an output given, Next is on; only the tolerance text changes after
            ' this.
            Assert.True(wiz.Wizard1.CurrentPage.NextEnabled)
            wiz.txtFuzzy.Text = "-"
            Assert.False(wiz.Wizard1.CurrentPage.NextEnabled)
        End Using
    End Sub

    <Fact>
    Public Sub MergeLayers_FromTheLauncher_WritesTheTargetsFeaturesThenTheSources()
        Dim output = Path.Combine(m_folder, "merged.shp")
        Using wiz = Open(Of MergeLayersWizard)()
            wiz.cmbLay.SelectedItem = "parcels"
            ' The first source in lst1 is chosen; the expected KIND order (a, b, z) shows the
            ' target parcels are written before the zones.
            wiz.lst1.SetSelected(0, True)
            wiz.Wizard1.btnNext.PerformClick()
            Answering(Sub() wiz.cmdResultShape.PerformClick(), output)
            Answering(Sub() wiz.Wizard1.btnFinish.PerformClick())
        End Using
        Assert.Equal({"a", "b", "z"}, Shapefile.ReadAllFeatures(output).Select(Function(f) CStr(f.Attributes("KIND"))))
        ' Three squares of area 100 each give 300.
        Assert.Equal(300, Shapefile.ReadAllGeometries(output).Sum(Function(g) g.Area), 6)
    End Sub

    ' Chooses the output folder: the test's folder, where the folder dialog opens.
    Private Sub ChooseFolder(ByVal browse As Button)
        Dim current = Environment.CurrentDirectory
        ' The current directory is switched so the folder dialog opens on m_folder and its OK
        ' picks that folder.
        Environment.CurrentDirectory = m_folder
        Try
            Answering(Sub() browse.PerformClick())
        Finally
            ' Restored in Finally, even when the press throws, so later tests keep the original
            ' directory.
            Environment.CurrentDirectory = current
        End Try
    End Sub

    <Fact>
    Public Sub SplitByAttributes_FromTheLauncher_WritesAShapefileForEachValueAndAddsThemToTheMap()
        Using wiz = Open(Of SplitByAttributesWizard)()
            wiz.cmbLay.SelectedItem = "parcels"
            wiz.txtPrefix.Text = "kind_"
            wiz.lstFields.Text = "KIND"
            wiz.chkLoad.Checked = True
            ChooseFolder(wiz.cmdResultShape)
            Answering(Sub() wiz.Wizard1.btnFinish.PerformClick())
        End Using
        ' Each KIND value v gives the file prefix & v; kind_a holds parcel a, area 100.
        Assert.Equal(Square(0, 10).Area, Shapefile.ReadAllGeometries(Path.Combine(m_folder, "kind_a.shp")).Single().Area, 6)
        Assert.Equal("b", Shapefile.ReadAllFeatures(Path.Combine(m_folder, "kind_b.shp")).Single().Attributes("KIND"))
        ' Both new layers must be in the map, since chkLoad was ticked; names are sorted so the
        ' order of loading does not matter.
        Assert.Equal({"kind_a", "kind_b"}, MapLayers.Names("").Cast(Of String)().Where(Function(n) n.StartsWith("kind_")).OrderBy(Function(n) n))
    End Sub

    <Fact>
    Public Sub SplitByLocation_FromTheLauncher_ClipsTheInputByTheSplitLayersValues()
        Using wiz = Open(Of SplitByLocationWizard)()
            wiz.cmbLay.SelectedItem = "parcels"
            ' Here the folder is chosen on the first page, before Next, unlike the split by
            ' attributes wizard.
            ChooseFolder(wiz.cmdResultShape)
            wiz.Wizard1.btnNext.PerformClick()
            wiz.cmbLay1.SelectedItem = "zones"
            wiz.txtPrefix.Text = "in_"
            wiz.lstFields.Text = "KIND"
            Answering(Sub() wiz.Wizard1.btnFinish.PerformClick())
        End Using
        ' The file is named after the prefix and the zone's KIND value z, and holds parcel a
        ' clipped to the zone.
        Dim parts = Shapefile.ReadAllFeatures(Path.Combine(m_folder, "in_z.shp"))
        Assert.Equal("a", parts.Single().Attributes("KIND"))
        Assert.True(parts.Single().Geometry.EqualsTopologically(Square(0, 10).Intersection(Square(5, 10))))
    End Sub

    <Fact>
    Public Sub BuildThiessen_FromTheLauncher_WritesACellForEachPointInTheBufferedExtent()
        Dim output = Path.Combine(m_folder, "cells.shp")
        ' The Thiessen wizard is listed under the Points band, so that band is passed instead of
        ' the Geoproc default.
        Using wiz = Open(Of BuildThiessenWizard)(m_launcher.bndPoints)
            wiz.cmbLay.SelectedItem = "wells"
            Answering(Sub() wiz.cmdResultShape.PerformClick(), output)
            wiz.Wizard1.btnNext.PerformClick()
            wiz.chkBuffer.Checked = True
            wiz.txtTolerance.Text = "5"
            wiz.chkAttributes.Checked = True
            Answering(Sub() wiz.Wizard1.btnFinish.PerformClick())
        End Using
        Dim cells = Shapefile.ReadAllFeatures(output)
        ' The wells span 0..10; a buffer of 5 grows the extent to -5..15, 20 by 20, and the cells
        ' tile it: 400.
        Assert.Equal(400, cells.Sum(Function(c) c.Geometry.Area), 6)
        ' The cell containing the centre point belongs to well t, which shows attributes were
        ' carried over.
        Assert.Equal("t", cells.Single(Function(c) c.Geometry.Contains(P(5, 5))).Attributes("KIND"))
    End Sub

    <Fact>
    Public Sub BuildTIN_FromTheLauncher_TriangulatesThePointsWithTheirHeights()
        Dim output = Path.Combine(m_folder, "tin.shp")
        Using wiz = Open(Of BuildTINWizard)(m_launcher.bndSurface)
            wiz.cmbLay.SelectedItem = "wells"
            Answering(Sub() wiz.cmdResultShape.PerformClick(), output)
            wiz.cmbZ.SelectedItem = "ID"
            Answering(Sub() wiz.Wizard1.btnFinish.PerformClick())
        End Using
        Dim triangles = Shapefile.ReadAllGeometries(output)
        ' The square's four corners and its centre triangulate into four triangles that together
        ' cover 100.
        Assert.Equal(4, triangles.Length)
        Assert.Equal(100, triangles.Sum(Function(t) t.Area), 6)
        ' Every triangle has the centre as a vertex, lifted to Z 5 from the centre well's ID.
        Assert.All(triangles, Sub(t) Assert.Contains(t.Coordinates, Function(c) c.X = 5 AndAlso c.Y = 5 AndAlso c.Z = 5))
    End Sub

    ' With both Z and M checked each point takes its Z from one field and its M from the other.
    <Fact>
    Public Sub PointsToPointsZM_FromTheLauncher_GivesEachPointItsFieldsValuesAsZAndM()
        Dim output = Path.Combine(m_folder, "wellszm.shp")
        Using wiz = Open(Of PointsToPointsZMWizard)(m_launcher.bndSurface)
            wiz.cmbLay.SelectedItem = "wells"
            Answering(Sub() wiz.cmdResultShape.PerformClick(), output)
            wiz.chkZ.Checked = True
            wiz.cmbZ.SelectedItem = "ID"
            wiz.chkM.Checked = True
            wiz.cmbM.SelectedItem = "ID"
            Answering(Sub() wiz.Wizard1.btnFinish.PerformClick())
        End Using
        Dim points = Shapefile.ReadAllGeometries(output)
        ' Each expected string is X,Y,Z,M in file order, with Z and M both equal to the well's ID.
        Assert.Equal({"0,0,1,1", "10,0,2,2", "0,10,3,3", "10,10,4,4", "5,5,5,5"}, points.Select(Function(g) String.Join(",", g.Coordinate.X, g.Coordinate.Y, g.Coordinate.Z, g.Coordinate.M)))
    End Sub
End Class
End Namespace
