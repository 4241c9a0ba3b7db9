Imports NetTopologySuite.Geometries
Imports NetTopologySuite.IO.Esri
Imports Nts = NetTopologySuite.Features
Imports ArcMap
Imports GeoWizards
Imports RaldeLia

Namespace WizardTests
' The builder wizards, each opened from the launcher in the host started on a point and a polyline
' shapefile, run to Finish as a user would.
Public Class BuilderWizardsTests
    Implements IDisposable

    Private ReadOnly m_folder As String = Path.Combine(Path.GetTempPath(), "buildwizard_" & Guid.NewGuid().ToString("N"))
    Private Shared ReadOnly Factory As New GeometryFactory
    Private ReadOnly m_launcher As UI_Wizard

    ' Stations: track 1 at (0,0), (2,0), (1,0) stored out of their order SEQ 1, 3, 2; track 2 at
    ' (10,0), (10,5). Fences: a square closed by one line, and a square of four lines, the first
    ' reaching 1 past its corner, the last stopping 0.5 short of the first.
    Public Sub New()
        Directory.CreateDirectory(m_folder)
        Dim stations = {(0, 0, 1, 1), (2, 0, 1, 3), (1, 0, 1, 2), (10, 0, 2, 1), (10, 5, 2, 2)}
        Shapefile.WriteAllFeatures(stations.Select(Function(s) New Nts.Feature(Factory.CreatePoint(New Coordinate(s.Item1, s.Item2)), New Nts.AttributesTable From {{"TRACK", s.Item3}, {"SEQ", s.Item4}})), Path.Combine(m_folder, "stations.shp"))
        Dim fences = {Line(0, 0, 4, 0, 4, 4, 0, 4, 0, 0), Line(9, 0, 14, 0), Line(14, 0, 14, 4), Line(14, 4, 10, 4), Line(10, 4, 10, 0.5)}
        Shapefile.WriteAllFeatures(fences.Select(Function(f, i) New Nts.Feature(f, New Nts.AttributesTable From {{"FENCE", i + 1}})), Path.Combine(m_folder, "fences.shp"))
        Dim h As New Host
        h.AddShapefile(Path.Combine(m_folder, "stations.shp"))
        h.AddShapefile(Path.Combine(m_folder, "fences.shp"))
        h.Register(GetType(ETGWCommand).Assembly)
        h.Load()
        m_launcher = New UI_Wizard
        m_launcher.Show()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        m_launcher.Dispose()
        Directory.Delete(m_folder, True)
    End Sub

    Private Shared Function Line(ByVal ParamArray xy() As Double) As LineString
        Return Factory.CreateLineString(Enumerable.Range(0, xy.Length \ 2).Select(Function(i) New Coordinate(xy(2 * i), xy(2 * i + 1))).ToArray())
    End Function

    ' Chooses the layer and, through the save dialog, the output.
    Private Sub Choose(ByVal layers As ComboBox, ByVal layer As String, ByVal browse As Button, ByVal output As String)
        layers.SelectedItem = layer
        Answering(Sub() browse.PerformClick(), output)
    End Sub

    ' Answers each modal window that opens while the press runs: a question or the report with
    ' Yes or OK (also the save dialog's question to replace a file), the save dialog with the file
    ' name, any other with its close.
    Private Sub Answering(ByVal press As Action, Optional ByVal saveAs As String = "")
        Dim t As New Timer With {.Interval = 200}
        AddHandler t.Tick, Sub()
                               Dim f = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(x) x.Modal)
                               If f Is Nothing Then Return
                               Dim buttons = AllControls(f).OfType(Of Button)().ToList()
                               Dim yes = buttons.FirstOrDefault(Function(b) b.Text.Replace("&", "") = "Yes" OrElse b.Text = "OK")
                               Dim save = buttons.FirstOrDefault(Function(b) b.Text.Replace("&", "") = "Save")
                               If yes IsNot Nothing Then
                                   f.BeginInvoke(New Action(AddressOf yes.PerformClick))
                               ElseIf save IsNot Nothing Then
                                   AllControls(f).OfType(Of ComboBox)().First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = saveAs
                                   f.BeginInvoke(New Action(AddressOf save.PerformClick))
                               Else
                                   f.Close()
                               End If
                           End Sub
        t.Start()
        Try
            press()
        Finally
            t.Stop()
            t.Dispose()
        End Try
    End Sub

    Private Shared Function AllControls(ByVal c As Control) As IEnumerable(Of Control)
        Return c.Controls.Cast(Of Control)().SelectMany(Function(x) {x}.Concat(AllControls(x)))
    End Function

    Private Shared Function Vertices(ByVal g As Geometry) As String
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
        Assert.Equal({"0,0 1,0 2,0", "10,0 10,5"}, Shapefile.ReadAllGeometries(output).Select(AddressOf Vertices))
    End Sub

    <Fact>
    Public Sub ConnectPoints_EndsAChainWhereTheNextPointIsBeyondTheCutOff()
        Dim output = Path.Combine(m_folder, "chains.shp")
        Using wiz = Open(Of ConnectPointsWizard)(m_launcher.bndPoints)
            Choose(wiz.cmbLay, "stations", wiz.cmdResultShape, output)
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
            Assert.False(wiz.Wizard1.CurrentPage.FinishEnabled)
            wiz.txtTolerance.Text = "1"
            Answering(Sub() wiz.Wizard1.btnFinish.PerformClick())
        End Using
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
        Assert.Equal({"0,0 2,0 1,0", "10,0 10,5"}, Shapefile.ReadAllGeometries(output).Select(AddressOf Vertices))
    End Sub
End Class
End Namespace
