Imports NetTopologySuite.IO.Esri
Imports RaldeLia

Namespace WizardTests
' The import from Google wizard, opened from the launcher in the host, its file and output folder
' chosen in their dialogs, run to Finish as a user would.
Public Class ImportFromGoogleWizardTests
    Inherits WizardFixture

    Private ReadOnly m_directory As String = Environment.CurrentDirectory

    Public Sub New()
        Launch()
    End Sub

    Public Overrides Sub Dispose()
        Environment.CurrentDirectory = m_directory
        MyBase.Dispose()
    End Sub

    ' Answers each modal window that opens while the press runs: the file dialog with the file's
    ' path and Open, the folder dialog (opening at the current folder) with OK, any other with its close.
    Private Shared Shadows Sub Answering(ByVal press As Action, Optional ByVal file As String = "")
        AnsweringEach(press, Sub(f)
                                 Dim open = ButtonOf(f, "Open")
                                 Dim ok = ButtonOf(f, "OK")
                                 If open IsNot Nothing Then
                                     EnterFileName(f, file, open)
                                 ElseIf ok IsNot Nothing AndAlso AllControls(f).OfType(Of TreeView)().Any() Then
                                     f.BeginInvoke(New Action(AddressOf ok.PerformClick))
                                 Else
                                     f.Close()
                                 End If
                             End Sub)
    End Sub

    <Fact>
    Public Sub Finish_ImportsThePlacemarksAndLoadsTheirLayersIntoTheMap()
        Dim kml = Path.Combine(m_folder, "places.kml")
        File.WriteAllText(kml, "<kml xmlns=""http://www.opengis.net/kml/2.2""><Document><name>Places</name>" &
            "<Placemark><name>Hut</name><Point><coordinates>7,46,2000</coordinates></Point></Placemark></Document></kml>")
        m_launcher.bndInout.PerformClick()
        Dim row = m_launcher.dgvWizards.Rows.Cast(Of DataGridViewRow)().Single(Function(r) CStr(r.Cells(0).Value) = "ImportFromGoogleWizard")
        m_launcher.dgvWizards.CurrentCell = row.Cells(0)
        m_launcher.btnGo.PerformClick()
        Using wiz = Application.OpenForms.OfType(Of ImportFromGoogleWizard)().Single()
            Assert.False(wiz.Wizard1.btnFinish.Enabled)
            Answering(Sub() wiz.cmdInput.PerformClick(), kml)
            Environment.CurrentDirectory = m_folder
            Answering(Sub() wiz.cmdResultShape.PerformClick())
            Assert.True(wiz.Wizard1.btnFinish.Enabled)
            wiz.chkLoad.Checked = True
            Answering(Sub() wiz.Wizard1.btnFinish.PerformClick())
        End Using
        Dim hut = Shapefile.ReadAllFeatures(Path.Combine(m_folder, "Places.shp")).Single()
        Assert.Equal("Hut", hut.Attributes("NAME"))
        Assert.Equal(2000.0, hut.Geometry.Coordinate.Z)
        Assert.Equal("Places", m_host.Application.MxDocument.FocusMap.Layer(0).Name)
    End Sub

    ' KML writes its coordinates with a decimal point, whatever the user's culture (here one with a decimal comma).
    <Fact>
    Public Sub Finish_ReadsTheDecimalPointOfTheCoordinatesInACultureWithADecimalComma()
        Dim kml = Path.Combine(m_folder, "places.kml")
        File.WriteAllText(kml, "<kml xmlns=""http://www.opengis.net/kml/2.2""><Document><name>Places</name>" &
            "<Placemark><name>Hut</name><Point><coordinates>7.25,46.5,2000.5</coordinates></Point></Placemark></Document></kml>")
        Dim culture = Threading.Thread.CurrentThread.CurrentCulture
        Using wiz = Open(Of ImportFromGoogleWizard)(m_launcher.bndInout)
            Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
            Try
                Answering(Sub() wiz.cmdInput.PerformClick(), kml)
                Environment.CurrentDirectory = m_folder
                Answering(Sub() wiz.cmdResultShape.PerformClick())
                Answering(Sub() wiz.Wizard1.btnFinish.PerformClick())
            Finally
                Threading.Thread.CurrentThread.CurrentCulture = culture
            End Try
        End Using
        Dim hut = Shapefile.ReadAllFeatures(Path.Combine(m_folder, "Places.shp")).Single().Geometry.Coordinate
        Assert.Equal({7.25, 46.5, 2000.5}, {hut.X, hut.Y, hut.Z})
    End Sub
End Class
End Namespace
