Imports NetTopologySuite.Geometries
Imports NetTopologySuite.IO.Esri
Imports NetTopologySuite.IO.Esri.Dbf
Imports NetTopologySuite.IO.Esri.Dbf.Fields
Imports Nts = NetTopologySuite.Features
Imports RaldeLia

Namespace WizardTests
' The route, event and text wizards, each opened from the launcher in the host started on shapefiles
' (and two event tables), run to Finish as a user would.
Public Class RouteTextWizardsTests
    Inherits WizardFixture

    ' streets: lines of ROUTE 1 from (0,0) to (100,0) and on to (100,50), of ROUTE 2 from (50,100) to
    ' (0,100); routes: route A along y = 0 from x 0 to 100 through x 50, its M values the x values;
    ' marks: points of route A at x 20 (1 off it, measure 40) and x 80 (measure 160); wells: points 3
    ' off route A at x 30 (ID 7) and far off (ID 8); zones: the square from x 20 to 40 across route A
    ' (ZONE Z5, ZIP 12345, TOWN Rome); events: line events of route A of TYPE 1 from M 0 to 20 and from 10 to 30, and of TYPE
    ' 2 from 50 to 60; tables pavement (asphalt from 0 to 50, gravel from 50 to 100) and speed (limit
    ' 30 from 25 to 75) of route A.
    Public Sub New()
        ' Route 1 is stored as two separate features that share ROUTE 1, so CreateRoutes has to
        ' join them into one route of length 100 + 50 = 150. Route 2 is drawn from its right end
        ' towards x 0.
        Shapefile.WriteAllFeatures({Feature(Line(P(0, 0), P(100, 0)), "ROUTE", 1), Feature(Line(P(100, 0), P(100, 50)), "ROUTE", 1), Feature(Line(P(50, 100), P(0, 100)), "ROUTE", 2)}, Shp("streets"))
        ' Because every M value equals its x value, a measure read back from a derived shape is
        ' the x position along route A. For example, the well at x 30 is expected at measure 30.
        Shapefile.WriteAllFeatures({Feature(Line(M(0, 0, 0), M(50, 0, 50), M(100, 0, 100)), "NAME", "A")}, Shp("routes"))
        ' The mark at (20, 1) lies 1 unit off the route, so it is used only when the calibration
        ' distance is at least 1. The test sets that distance to 5.
        Shapefile.WriteAllFeatures({New Nts.Feature(P(20, 1), New Nts.AttributesTable From {{"ROUTE", "A"}, {"KM", 40.0}}), New Nts.Feature(P(80, 0), New Nts.AttributesTable From {{"ROUTE", "A"}, {"KM", 160.0}})}, Shp("marks"))
        ' Well 8 at (500, 500) is far from both route A and the zone. It is therefore expected to
        ' be dropped by LocatePoints and to get no ZONE in the reverse geocode test.
        Shapefile.WriteAllFeatures({Feature(P(30, 3), "ID", 7), Feature(P(500, 500), "ID", 8)}, Shp("wells"))
        ' ZIP is given as the string "12345", so it is written as a text field and read back with
        ' CStr.
        Shapefile.WriteAllFeatures({New Nts.Feature(Rect(20, -10, 40, 10), New Nts.AttributesTable From {{"ZONE", "Z5"}, {"ZIP", "12345"}, {"TOWN", "Rome"}})}, Shp("zones"))
        ' The two TYPE 1 events overlap from measure 10 to 20, and their union runs from 0 to 30.
        ' TYPE 2 has a single event, so it has nothing to overlap with.
        Shapefile.WriteAllFeatures({EventFeature(0, 20, 1), EventFeature(10, 30, 1), EventFeature(50, 60, 2)}, Shp("events"))
        ' Pavement splits at measure 50, and the speed event spans 25 to 75. This is why the
        ' overlay gives two rows, 25–50 and 50–75.
        WriteTable("pavement", New DbfCharacterField("SURF", 20), {({"A", 0.0, 50.0, "asphalt"}), ({"A", 50.0, 100.0, "gravel"})})
        WriteTable("speed", New DbfNumericDoubleField("LIMIT"), {({"A", 25.0, 75.0, 30.0})})
        Project("streets", "routes", "marks", "wells", "zones", "events")
        AddLayers("streets", "routes", "marks", "wells", "zones", "events")
        ' The two event tables have no shapes, so they are added as tables rather than as layers.
        m_host.AddTable(Path.Combine(m_folder, "pavement.dbf"))
        m_host.AddTable(Path.Combine(m_folder, "speed.dbf"))
        ' Launch runs only after every layer and table has been added to the host.
        Launch()
    End Sub

    ' The folder's shapefile of that name (the tests' own outputs are named output).
    Private Function Shp(ByVal name As String) As String
        Return Output(name)
    End Function

    ''' <summary>
    ''' Builds a CoordinateM, so the line written from these coordinates carries M values that
    ''' Measures can read back.
    ''' </summary>
    Private Shared Function M(ByVal x As Double, ByVal y As Double, ByVal measure As Double) As Coordinate
        Return New CoordinateM(x, y, measure)
    End Function

    ''' <summary>
    ''' Shadows hides any inherited member named Line, so calls in this class use this one. A
    ''' Geometry argument contributes its own Coordinate, which lets shapes and measured coordinates
    ''' be mixed. An argument of any other type makes DirectCast throw an InvalidCastException.
    ''' </summary>
    Private Shared Shadows Function Line(ByVal ParamArray points As Object()) As Geometry
        Return Factory.CreateLineString(points.Select(Function(p) If(TypeOf p Is Coordinate, DirectCast(p, Coordinate), DirectCast(p, Geometry).Coordinate)).ToArray())
    End Function

    Private Shared Function Feature(ByVal shape As Geometry, ByVal field As String, ByVal value As Object) As Nts.Feature
        Return New Nts.Feature(shape, New Nts.AttributesTable From {{field, value}})
    End Function

    ''' <summary>
    ''' The event lies on y = 0 from x fromM to x toM, with x equal to the measure, so it sits
    ''' exactly on route A. Its RID of "A" names that route.
    ''' </summary>
    Private Shared Function EventFeature(ByVal fromM As Double, ByVal toM As Double, ByVal type As Integer) As Nts.Feature
        Return New Nts.Feature(Line(M(fromM, 0, fromM), M(toM, 0, toM)), New Nts.AttributesTable From {{"RID", "A"}, {"TYPE", type}})
    End Function

    ' An event table: RID, FMEAS, TMEAS and one field of values.
    Private Sub WriteTable(ByVal name As String, ByVal valueField As DbfField, ByVal rows As Object()())
        ' The fields are always RID, FMEAS, TMEAS and then the value field, in that order. The
        ' same UTF-8 encoding is used when the overlay output is read back.
        Using writer As New DbfWriter(Path.Combine(m_folder, name & ".dbf"), {New DbfCharacterField("RID", 10), New DbfNumericDoubleField("FMEAS"), New DbfNumericDoubleField("TMEAS"), valueField}, Text.Encoding.UTF8)
            For Each row In rows
                ' Each row must supply exactly these four values, in field order. A shorter row
                ' throws an IndexOutOfRangeException.
                For i = 0 To 3
                    writer.Fields(i).Value = row(i)
                Next
                ' Writes the values just assigned as one record. Without this call the next row
                ' would overwrite them.
                writer.Write()
            Next
        End Using
    End Sub

    Private Shared Function Measures(ByVal shape As Geometry) As Double()
        ' Each part is cast to a LineString. A single LineString has one geometry, itself, so
        ' plain and multi-part lines are both handled.
        Dim parts = Enumerable.Range(0, shape.NumGeometries).Select(Function(g) DirectCast(shape.GetGeometryN(g), LineString))
        ' Flattens the M values of all parts in part order. For example, parts (0, 50) and (50,
        ' 100) give 0, 50, 50, 100.
        Return parts.SelectMany(Function(l) Enumerable.Range(0, l.NumPoints).Select(Function(i) l.CoordinateSequence.GetM(i))).ToArray()
    End Function

    <Fact>
    Public Sub CreateRoutes_FromTheLauncher_MeasuresEachRouteByLengthFromItsLowerLeftEnd()
        Dim output = Shp("made")
        Using wiz = Open(Of CreateRoutesWizard)(m_launcher.bndLinref)
            wiz.cmbLay.SelectedItem = "streets"
            wiz.cmbIdField.SelectedItem = "ROUTE"
            ' Answers the save dialog that the button opens with the output path.
            Answering(Sub() wiz.cmdResultShape.PerformClick(), output)
            wiz.Wizard1.btnNext.PerformClick()
            wiz.op0.PerformClick()
            wiz.Wizard1.btnNext.PerformClick()
            Answering(Sub() wiz.Wizard1.btnFinish.PerformClick())
        End Using
        Dim routes = Shapefile.ReadAllFeatures(output)
        ' Route 1 joined from (0,0) through (100,0) to (100,50) is measured by length: 0, then
        ' 100, then 100 + 50 = 150.
        Assert.Equal({0.0, 100.0, 150.0}, Measures(routes.Single(Function(r) CInt(r.Attributes("ROUTE")) = 1).Geometry))
        Dim second = routes.Single(Function(r) CInt(r.Attributes("ROUTE")) = 2).Geometry
        ' Route 2 is 50 long, so it gets measures 0 and 50.
        Assert.Equal({0.0, 50.0}, Measures(second))
        ' The first X of 0 shows that route 2 now starts at its left end, the reverse of the
        ' direction it was drawn in (from x 50 to x 0).
        Assert.Equal(0.0, second.Coordinates(0).X)
    End Sub

    <Fact>
    Public Sub CalibrateRoutes_FromTheLauncher_MeasuresTheRouteFromItsMarksAndAddsItToTheMap()
        Dim output = Shp("calibrated")
        Using wiz = Open(Of CalibrateRoutesWizard)(m_launcher.bndLinref)
            wiz.cmbLay.SelectedItem = "routes"
            wiz.cmbIdField.SelectedItem = "NAME"
            Answering(Sub() wiz.cmdResultShape.PerformClick(), output)
            wiz.Wizard1.btnNext.PerformClick()
            wiz.cmbLay1.SelectedItem = "marks"
            wiz.cmbPointId.SelectedItem = "ROUTE"
            wiz.cmbM.SelectedItem = "KM"
            ' A distance of 5 is enough to take in the mark at (20, 1), which lies 1 unit off the
            ' route.
            wiz.txtDistance.Text = "5"
            wiz.Wizard1.btnNext.PerformClick()
            Answering(Sub() wiz.Wizard1.btnFinish.PerformClick())
        End Using
        ' The marks at 20 and 80 along measure 40 and 160: 2 a unit, carried on beyond them.
        Assert.Equal({0.0, 100.0, 200.0}, Measures(Shapefile.ReadAllFeatures(output).Single().Geometry))
        ' The new layer sits at index 0 of the focus map and is named after the output file
        ' without its extension.
        Assert.Equal("calibrated", CType(ESRI.ArcGIS.Framework.AppRef.Running.Document, ESRI.ArcGIS.ArcMapUI.IMxDocument).FocusMap.Layer(0).Name)
    End Sub

    <Fact>
    Public Sub LocatePoints_FromTheLauncher_GivesAPointWithinTheDistanceItsRouteAndMeasure()
        Dim output = Shp("located")
        Using wiz = Open(Of LocatePointsWizard)(m_launcher.bndPoints)
            wiz.cmbLay.SelectedItem = "wells"
            wiz.cmbIdField.SelectedItem = "ID"
            Answering(Sub() wiz.cmdResultShape.PerformClick(), output)
            wiz.Wizard1.btnNext.PerformClick()
            wiz.cmbLay1.SelectedItem = "routes"
            ' 10 covers well 7, which is 3 units off the route, but is far short of well 8's
            ' distance, so only one feature is expected.
            wiz.txtDistance.Text = "10"
            Answering(Sub() wiz.Wizard1.btnFinish.PerformClick())
        End Using
        Dim located = Shapefile.ReadAllFeatures(output).Single()
        Assert.Equal(7, CInt(located.Attributes("ID")))
        Assert.Equal("A", CStr(located.Attributes("RID")))
        ' Well 7 at (30, 3) projects onto y = 0 at x 30, which is measure 30, at a distance of 3.
        ' Both are compared to 6 decimal places.
        Assert.Equal(30.0, CDbl(located.Attributes("MEAS")), 6)
        Assert.Equal(3.0, CDbl(located.Attributes("DISTANCE")), 6)
    End Sub

    <Fact>
    Public Sub LocatePolygons_FromTheLauncher_GivesTheRoutesStretchInsideThePolygon()
        Dim output = Shp("inzones")
        Using wiz = Open(Of LocatePolygonsWizard)(m_launcher.bndPolygons)
            wiz.cmbLay.SelectedItem = "zones"
            wiz.cmbIdField.SelectedItem = "ZONE"
            Answering(Sub() wiz.cmdResultShape.PerformClick(), output)
            wiz.Wizard1.btnNext.PerformClick()
            wiz.cmbLay1.SelectedItem = "routes"
            Answering(Sub() wiz.Wizard1.btnFinish.PerformClick())
        End Using
        Dim stretch = Shapefile.ReadAllFeatures(output).Single()
        Assert.Equal("Z5", stretch.Attributes("ZONE"))
        ' The square spans x 20 to 40 across route A, so the stretch runs from measure 20 to 40.
        ' MEAS is expected to be 40 as well.
        Assert.Equal({20.0, 40.0, 40.0}, {"FMEAS", "TMEAS", "MEAS"}.Select(Function(f) CDbl(stretch.Attributes(f))))
        Assert.Equal({20.0, 40.0}, Measures(stretch.Geometry))
    End Sub

    ' Merge (the default) spans each value's events from the least to the greatest measure;
    ' Intersect keeps where events of a value overlap.
    <Fact>
    Public Sub DissolveEvents_MergeAndIntersect_SpanOrOverlapEachValuesEvents()
        ' Concatenating the Boolean gives the output names "dissolvedFalse" and "dissolvedTrue",
        ' so the two runs write separate files.
        For Each intersect In {False, True}
            Dim output = Shp("dissolved" & intersect)
            Using wiz = Open(Of DissolveEventsWizard)(m_launcher.bndLinref)
                wiz.cmbLay.SelectedItem = "events"
                Answering(Sub() wiz.cmdResultShape.PerformClick(), output)
                wiz.Wizard1.btnNext.PerformClick()
                wiz.cmbIdField.SelectedItem = "TYPE"
                ' Leaving op1 unchecked keeps the default Merge; checking it selects Intersect.
                wiz.op1.Checked = intersect
                Answering(Sub() wiz.Wizard1.btnFinish.PerformClick())
            End Using
            ' Each field is converted to Double and joined with spaces. All the values are whole
            ' numbers, so, for example, 1.0 prints as "1" with no decimal separator.
            Dim events = Shapefile.ReadAllFeatures(output).Select(Function(e) String.Join(" ", {"TYPE", "FMEAS", "TMEAS"}.Select(Function(f) CDbl(e.Attributes(f)))))
            ' Merge takes TYPE 1's events 0–20 and 10–30 to 0–30 and keeps TYPE 2 as 50–60.
            ' Intersect keeps only TYPE 1's overlap, 10–20. TYPE 2 has one event and nothing to
            ' overlap with, so it gives no row.
            Assert.Equal(If(intersect, {"1 10 20"}, {"1 0 30", "2 50 60"}), events)
        Next
    End Sub

    ' The second page keeps Finish off until a field to dissolve by is chosen.
    <Fact>
    Public Sub DissolveEvents_NoFieldChosen_KeepsFinishOff()
        Using wiz = Open(Of DissolveEventsWizard)(m_launcher.bndLinref)
            wiz.cmbLay.SelectedItem = "events"
            Answering(Sub() wiz.cmdResultShape.PerformClick(), Shp("dissolved"))
            wiz.Wizard1.btnNext.PerformClick()
            ' Finish stays disabled on the second page because no dissolve field has been picked
            ' yet.
            Assert.False(wiz.Wizard1.CurrentPage.FinishEnabled)
            wiz.cmbIdField.SelectedItem = "TYPE"
            Assert.True(wiz.Wizard1.CurrentPage.FinishEnabled)
        End Using
    End Sub

    <Fact>
    Public Sub OverlayEvents_FromTheLauncher_WritesTheTableOfWhereBothTablesHaveEvents()
        Dim output = Shp("overlay")
        Using wiz = Open(Of OverlayEventsWizard)(m_launcher.bndLinref)
            wiz.cmbLay.SelectedItem = "pavement"
            Answering(Sub() wiz.cmdResultShape.PerformClick(), output)
            wiz.Wizard1.btnNext.PerformClick()
            wiz.cmbLay1.SelectedItem = "speed"
            Answering(Sub() wiz.Wizard1.btnFinish.PerformClick())
        End Using
        Dim rows As New List(Of String)
        ' The output's attribute table is read directly from the .dbf file next to the output
        ' shapefile.
        Using reader As New DbfReader(Path.Combine(m_folder, "overlay.dbf"), Text.Encoding.UTF8)
            While reader.Read()
                ' The invariant culture makes doubles such as 25.0 print as "25", whatever the
                ' machine's culture is.
                rows.Add(String.Join(" ", reader.Fields.Select(Function(f) Convert.ToString(f.Value, Globalization.CultureInfo.InvariantCulture))))
            End While
        End Using
        ' Asphalt 0–50 meets limit 25–75 on 25–50, and gravel 50–100 meets it on 50–75. Each row
        ' carries RID, both measures, SURF and LIMIT.
        Assert.Equal({"A 25 50 asphalt 30", "A 50 75 gravel 30"}, rows)
    End Sub

    <Fact>
    Public Sub ReverseGeocode_FromTheLauncher_GivesAPointTheAddressOfTheAreaItLiesIn()
        Dim output = Shp("addressed")
        Using wiz = Open(Of ReverseGeocodeWizard)(m_launcher.bndMisc)
            wiz.cmbLay.SelectedItem = "wells"
            wiz.cmbLay1.SelectedItem = "zones"
            Answering(Sub() wiz.cmdResultShape.PerformClick(), output)
            wiz.Wizard1.btnNext.PerformClick()
            ' With opTyp2 chosen, the assertions below expect ZIP to come back as Zip5 and TOWN as
            ' City.
            wiz.opTyp2.PerformClick()
            wiz.lstFields1.SelectedItem = "ZIP"
            wiz.lstFields2.SelectedItem = "TOWN"
            wiz.txtTolerance.Text = "100"
            wiz.Wizard1.btnNext.PerformClick()
            ' ZONE is picked from lstRest and is expected to be carried over under its own name.
            wiz.lstRest.SelectedItem = "ZONE"
            Answering(Sub() wiz.Wizard1.btnFinish.PerformClick())
        End Using
        Dim wells = Shapefile.ReadAllFeatures(output)
        Assert.Equal({"12345", "Rome", "Z5"}, {"Zip5", "City", "ZONE"}.Select(Function(f) CStr(wells(0).Attributes(f))))
        ' Well 7 at (30, 3) lies inside the square from x 20 to 40 and y −10 to 10, so its
        ' distance is 0.
        Assert.Equal(0.0, CDbl(wells(0).Attributes("DIST")))
        ' Well 8 at (500, 500) is hundreds of units from the square, far beyond the tolerance of
        ' 100, so it gets no ZONE.
        Assert.Null(wells(1).Attributes("ZONE"))
    End Sub

    <Fact>
    Public Sub Generate_FromTheLauncher_ReadsTheLinesOfAGenerateTextAndAddsThemToTheMap()
        Dim source = Path.Combine(m_folder, "lines.txt")
        ' In this text, each line is an ID, its x,y pairs and then END, and a final END closes the
        ' file. The first line is 10 + 10 = 20 long and the second is 5 long.
        File.WriteAllLines(source, {"1", "0,0", "10,0", "10,10", "END", "2", "0,20", "5,20", "END", "END"})
        Dim output = Shp("generated")
        Using wiz = Open(Of GenerateWizard)(m_launcher.bndInout)
            AnsweringOpen(Sub() wiz.cmdSource.PerformClick(), source)
            wiz.cmbType.SelectedIndex = 0
            Answering(Sub() wiz.cmdResultShape.PerformClick(), output)
            wiz.Wizard1.btnNext.PerformClick()
            Answering(Sub() wiz.Wizard1.btnFinish.PerformClick())
        End Using
        ' The lengths come back in file order, 20 and then 5.
        Assert.Equal({20.0, 5.0}, Shapefile.ReadAllGeometries(output).Select(Function(g) g.Length))
        Assert.Equal("generated", CType(ESRI.ArcGIS.Framework.AppRef.Running.Document, ESRI.ArcGIS.ArcMapUI.IMxDocument).FocusMap.Layer(0).Name)
    End Sub

    ' With the attributes box checked, Finish writes the table's columns as fields of the shapes.
    <Fact>
    Public Sub Generate_WithAttributes_WritesTheColumnsAsFields()
        Dim source = Path.Combine(m_folder, "table.txt")
        ' A semicolon-separated table with a header row, whose X and Y columns give the point
        ' positions.
        File.WriteAllLines(source, {"ID;X;Y;NAME", "1;0;0;north", "2;5;5;south"})
        Dim output = Shp("joined")
        Using wiz = Open(Of GenerateWizard)(m_launcher.bndInout)
            AnsweringOpen(Sub() wiz.cmdSource.PerformClick(), source)
            wiz.cmbType.SelectedIndex = 0
            Answering(Sub() wiz.cmdResultShape.PerformClick(), output)
            wiz.Wizard1.btnNext.PerformClick()
            UserClick(wiz.chkAtt)
            Answering(Sub() wiz.Wizard1.btnFinish.PerformClick())
        End Using
        ' The NAME values are expected in the same order as the rows of the source table.
        Assert.Equal({"north", "south"}, Shapefile.ReadAllFeatures(output).Select(Function(f) CStr(f.Attributes("NAME"))))
    End Sub

    <Fact>
    Public Sub Ungenerate_FromTheLauncher_WritesTheLayersCoordinatesTabSeparated()
        Dim output = Path.Combine(m_folder, "coords.txt")
        Using wiz = Open(Of UngenerateWizard)(m_launcher.bndInout)
            wiz.cmbLay.SelectedItem = "wells"
            Answering(Sub() wiz.cmdResultShape.PerformClick(), output)
            wiz.Wizard1.btnNext.PerformClick()
            Answering(Sub() wiz.Wizard1.btnFinish.PerformClick())
        End Using
        ' The first column is 0 and then 1, not the IDs 7 and 8, followed by x and y separated by
        ' tabs. A single END closes the file.
        Assert.Equal({"0" & vbTab & "30" & vbTab & "3", "1" & vbTab & "500" & vbTab & "500", "END"}, File.ReadAllLines(output))
    End Sub

    ' The checks of the wizards' own code: Next or Finish stays off until a value is given (an output,
    ' a distance, a tolerance other than 0).
    <Fact>
    Public Sub RouteAndTextWizards_KeepNextOrFinishOffUntilTheirValuesAreGiven()
        Using wiz = Open(Of CreateRoutesWizard)(m_launcher.bndLinref)
            wiz.cmbLay.SelectedItem = "streets"
            wiz.cmbIdField.SelectedItem = "ROUTE"
            ' Picking a layer and an ID field is not enough; Next waits for an output.
            Assert.False(wiz.Wizard1.CurrentPage.NextEnabled)
            Answering(Sub() wiz.cmdResultShape.PerformClick(), Shp("unused"))
            Assert.True(wiz.Wizard1.CurrentPage.NextEnabled)
        End Using
        Using wiz = Open(Of LocatePointsWizard)(m_launcher.bndPoints)
            wiz.cmbLay.SelectedItem = "wells"
            wiz.cmbIdField.SelectedItem = "ID"
            Answering(Sub() wiz.cmdResultShape.PerformClick(), Shp("unused"))
            wiz.Wizard1.btnNext.PerformClick()
            wiz.cmbLay1.SelectedItem = "routes"
            ' With the distance box still empty, Finish stays disabled.
            Assert.False(wiz.Wizard1.CurrentPage.FinishEnabled)
            wiz.txtDistance.Text = "10"
            Assert.True(wiz.Wizard1.CurrentPage.FinishEnabled)
        End Using
        Using wiz = Open(Of ReverseGeocodeWizard)(m_launcher.bndMisc)
            wiz.cmbLay.SelectedItem = "wells"
            wiz.cmbLay1.SelectedItem = "zones"
            Answering(Sub() wiz.cmdResultShape.PerformClick(), Shp("unused"))
            wiz.Wizard1.btnNext.PerformClick()
            ' A tolerance of 0 counts as no value, so Next stays disabled; 5 enables it.
            wiz.txtTolerance.Text = "0"
            Assert.False(wiz.Wizard1.CurrentPage.NextEnabled)
            wiz.txtTolerance.Text = "5"
            Assert.True(wiz.Wizard1.CurrentPage.NextEnabled)
        End Using
        Using wiz = Open(Of GenerateWizard)(m_launcher.bndInout)
            ' Any existing file serves as the source here, because the check is only that Next
            ' waits for an output.
            AnsweringOpen(Sub() wiz.cmdSource.PerformClick(), Shp("streets"))
            Assert.False(wiz.Wizard1.CurrentPage.NextEnabled)
            Answering(Sub() wiz.cmdResultShape.PerformClick(), Shp("unused"))
            Assert.True(wiz.Wizard1.CurrentPage.NextEnabled)
        End Using
    End Sub

    ' Answers the open dialog that a press opens with a file name, as the driver answers a save dialog.
    Private Shared Sub AnsweringOpen(ByVal press As Action, ByVal fileName As String)
        ' A WinForms Timer ticks on the UI thread. It keeps ticking while the modal dialog runs
        ' its own message loop inside press.
        Dim t As New Timer With {.Interval = 200}
        AddHandler t.Tick, Sub()
                               ' The last modal form is taken to be the dialog most recently
                               ' opened.
                               Dim f = Application.OpenForms.Cast(Of Form).LastOrDefault(Function(x) x.Modal)
                               ' Removing "&" lets a button captioned "&Open" match "Open".
                               Dim open = If(f Is Nothing, Nothing, AllControls(f).OfType(Of Button)().FirstOrDefault(Function(b) b.Text.Replace("&", "") = "Open"))
                               ' If the dialog is not up yet, the handler waits for the next tick,
                               ' 200 ms later.
                               If open Is Nothing Then Return
                               ' The timer is stopped before anything is done, so the dialog is
                               ' answered only once.
                               t.Stop()
                               ' The first combo box with the editable DropDown style receives the
                               ' file name.
                               AllControls(f).OfType(Of ComboBox)().First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = fileName
                               ' BeginInvoke queues the click to run after the tick handler
                               ' returns, rather than clicking inside the handler.
                               f.BeginInvoke(New Action(AddressOf open.PerformClick))
                           End Sub
        t.Start()
        Try
            ' press does not return until the dialog it opens has closed, so the timer answers it
            ' from within this call.
            press()
        Finally
            ' The Finally block disposes the timer even if press throws, so it cannot go on to
            ' answer a dialog opened by a later step.
            t.Dispose()
        End Try
    End Sub
End Class
End Namespace
