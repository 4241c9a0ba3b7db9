Imports NetTopologySuite.Geometries
Imports NetTopologySuite.IO.Esri
Imports Nts = NetTopologySuite.Features
Imports ArcMap
Imports GeoWizards
Imports RaldeLia

Namespace WizardTests
' What the wizard tests share: a temporary folder for their shapefiles, the geometries they are made
' of, and the host started on them with the extension loaded and the launcher shown; disposed, the
' launcher closes and the folder goes.
Public MustInherit Class WizardFixture
    Implements IDisposable

    Protected Shared ReadOnly Factory As New GeometryFactory
    ' A projected coordinate system (metres), as a shapefile's .prj holds it.
    Private Const Utm As String = "PROJCS[""WGS_1984_UTM_Zone_33N"",GEOGCS[""GCS_WGS_1984"",DATUM[""D_WGS_1984"",SPHEROID[""WGS_1984"",6378137.0,298.257223563]],PRIMEM[""Greenwich"",0.0],UNIT[""Degree"",0.0174532925199433]],PROJECTION[""Transverse_Mercator""],UNIT[""Meter"",1.0]]"
    Protected ReadOnly m_folder As String = Path.Combine(Path.GetTempPath(), Me.GetType().Name.ToLowerInvariant() & "_" & Guid.NewGuid().ToString("N"))
    Protected ReadOnly m_host As New Host
    Friend m_launcher As UI_Wizard

    Protected Sub New()
        Directory.CreateDirectory(m_folder)
    End Sub

    Public Overridable Sub Dispose() Implements IDisposable.Dispose
        If m_launcher IsNot Nothing Then m_launcher.Dispose()
        Directory.Delete(m_folder, True)
    End Sub

    ' The host started on the folder's shapefiles of these names, the launcher shown.
    Protected Sub Start(ByVal ParamArray names As String())
        AddLayers(names)
        Launch()
    End Sub

    ' Adds the folder's shapefiles of these names to the host's map, in this order.
    Protected Sub AddLayers(ByVal ParamArray names As String())
        For Each name In names
            m_host.AddShapefile(Output(name))
        Next
    End Sub

    ' Loads the extension in the host, then shows the launcher.
    Protected Sub Launch()
        LoadExtension()
        m_launcher = New UI_Wizard
        m_launcher.Show()
    End Sub

    ' Registers the extension in the host and loads it, as the host program does when it starts.
    Protected Sub LoadExtension()
        m_host.Register(GetType(ETGWCommand).Assembly)
        m_host.Load()
    End Sub

    ' Gives the shapefiles of these names the projected coordinate system.
    Protected Sub Project(ByVal ParamArray names As String())
        For Each name In names
            File.WriteAllText(Path.Combine(m_folder, name & ".prj"), Utm)
        Next
    End Sub

    ' The folder's shapefile of that name.
    Protected Function Output(ByVal name As String) As String
        Return Path.Combine(m_folder, name & ".shp")
    End Function

    ' Writes the shapes to the folder's shapefile of that name, each with the attributes given for its
    ' index; without them, with its ID (1, 2, ...).
    Protected Sub Write(ByVal name As String, ByVal shapes As Geometry(), Optional ByVal attributes As Func(Of Integer, Nts.AttributesTable) = Nothing)
        If attributes Is Nothing Then attributes = Function(i) New Nts.AttributesTable From {{"ID", i + 1}}
        Shapefile.WriteAllFeatures(shapes.Select(Function(g, i) New Nts.Feature(g, attributes(i))), Output(name))
    End Sub

    Protected Shared Function P(ByVal x As Double, ByVal y As Double) As Geometry
        Return Factory.CreatePoint(New Coordinate(x, y))
    End Function

    ' The line through the points (x0, y0), (x1, y1), ...
    Protected Shared Function Line(ByVal ParamArray xy As Double()) As LineString
        Return Factory.CreateLineString(Enumerable.Range(0, xy.Length \ 2).Select(Function(i) New Coordinate(xy(2 * i), xy(2 * i + 1))).ToArray())
    End Function

    ' The rectangle x0..x1 by y0..y1, its corners counterclockwise from (x0, y0).
    Protected Shared Function Rect(ByVal x0 As Double, ByVal y0 As Double, ByVal x1 As Double, ByVal y1 As Double) As Geometry
        Return Factory.CreatePolygon({New Coordinate(x0, y0), New Coordinate(x1, y0), New Coordinate(x1, y1), New Coordinate(x0, y1), New Coordinate(x0, y0)})
    End Function

    ' The rectangle x0..x1 by y0..y1 as NetTopologySuite makes it of the envelope: its corners
    ' clockwise from (x0, y0).
    Protected Shared Function EnvelopeRect(ByVal x0 As Double, ByVal y0 As Double, ByVal x1 As Double, ByVal y1 As Double) As Geometry
        Return Factory.ToGeometry(New Envelope(x0, x1, y0, y1))
    End Function

    ' The square of side size with its lower left corner at (x, y).
    Protected Shared Function Square(ByVal x As Double, ByVal y As Double, ByVal size As Double) As Geometry
        Return Rect(x, y, x + size, y + size)
    End Function

    ' The square of side size with its lower left corner at (x, 0).
    Protected Shared Function Square(ByVal x As Double, ByVal size As Double) As Geometry
        Return Square(x, 0, size)
    End Function

    ' Answers the modal windows that open while the press runs as the driver does; a class whose
    ' wizards want other answers overrides it.
    Protected Overridable Sub Answering(ByVal press As Action, Optional ByVal saveAs As String = "")
        WizardDriver.Answering(press, saveAs)
    End Sub

    ' Answers each modal window that opens while the press runs: a question or the report with
    ' Yes or OK (also the save dialog's question to replace a file), the save dialog with the file
    ' name, any other with its close.
    Protected Shared Sub AnsweringYesOrOK(ByVal press As Action, Optional ByVal saveAs As String = "")
        AnsweringEach(press, Sub(f)
                                 Dim buttons = AllControls(f).OfType(Of Button)().ToList()
                                 Dim yes = buttons.FirstOrDefault(Function(b) b.Text.Replace("&", "") = "Yes" OrElse b.Text = "OK")
                                 Dim save = buttons.FirstOrDefault(Function(b) b.Text.Replace("&", "") = "Save")
                                 If yes IsNot Nothing Then
                                     f.BeginInvoke(New Action(AddressOf yes.PerformClick))
                                 ElseIf save IsNot Nothing Then
                                     EnterFileName(f, saveAs, save)
                                 Else
                                     f.Close()
                                 End If
                             End Sub)
    End Sub

    ' Does the press while a timer hands the newest modal window, at each tick, to answer; a press
    ' that the answer makes (and the window it opens) comes after the tick.
    Protected Shared Sub AnsweringEach(ByVal press As Action, ByVal answer As Action(Of Form))
        Dim t As New Timer With {.Interval = 200}
        AddHandler t.Tick, Sub()
                               Dim f = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(x) x.Modal)
                               If f IsNot Nothing Then answer(f)
                           End Sub
        t.Start()
        Try
            press()
        Finally
            t.Stop()
            t.Dispose()
        End Try
    End Sub

    ' The button of the window whose text, without its access key's &, is text; Nothing if it has none.
    Protected Shared Function ButtonOf(ByVal f As Form, ByVal text As String) As Button
        Return AllControls(f).OfType(Of Button)().FirstOrDefault(Function(b) b.Text.Replace("&", "") = text)
    End Function

    ' Types the name into the file dialog's name box and presses its button (Save, Open) after the tick.
    Protected Shared Sub EnterFileName(ByVal dialog As Form, ByVal name As String, ByVal button As Button)
        AllControls(dialog).OfType(Of ComboBox)().First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = name
        dialog.BeginInvoke(New Action(AddressOf button.PerformClick))
    End Sub

    ' Chooses the layer and, through the save dialog, the output.
    Protected Sub Choose(ByVal layers As ComboBox, ByVal layer As String, ByVal browse As Button, ByVal output As String)
        layers.SelectedItem = layer
        Answering(Sub() browse.PerformClick(), output)
    End Sub
End Class
End Namespace
