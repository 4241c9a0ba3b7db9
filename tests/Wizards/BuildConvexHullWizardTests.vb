Imports System.Reflection
Imports NetTopologySuite.Geometries
Imports NetTopologySuite.IO.Esri
Imports Nts = NetTopologySuite.Features
Imports ArcMap
Imports RaldeLia

Namespace WizardTests
Public Class BuildConvexHullWizardTests
    Implements IDisposable

    Private ReadOnly m_folder As String = Path.Combine(Path.GetTempPath(), "hullwizard_" & Guid.NewGuid().ToString("N"))
    Private Shared ReadOnly Factory As New GeometryFactory

    Public Sub New()
        Directory.CreateDirectory(m_folder)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(m_folder, True)
    End Sub

    ' The host as it starts on a points shapefile: the wizard finds the layer in its focus map.
    Private Function StartedOnPoints() As Host
        Dim file = Path.Combine(m_folder, "towns.shp")
        Dim points = {New Coordinate(0, 0), New Coordinate(10, 0), New Coordinate(5, 8), New Coordinate(5, 2)}
        Shapefile.WriteAllFeatures(points.Select(Function(c) New Nts.Feature(Factory.CreatePoint(c), New Nts.AttributesTable From {{"NAME", "t"}})), file)
        Dim h As New Host
        h.AddShapefile(file)
        h.Register(GetType(ETGWCommand).Assembly)
        h.Load()
        Return h
    End Function

    ' Answers each modal window that opens while the press runs, as a user would: the save dialog
    ' with the given file name, a question with Yes, any other (the report) with its close.
    Private Shared Function Answering(ByVal press As Action, ByVal saveAs As String) As List(Of String)
        Dim seen As New List(Of String)
        Dim t As New Timer With {.Interval = 200}
        AddHandler t.Tick, Sub()
                               For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                                   If Not f.Modal Then Continue For
                                   seen.Add(f.GetType().Name)
                                   Dim buttons = AllControls(f).OfType(Of Button)().ToList()
                                   Dim yes = buttons.FirstOrDefault(Function(b) b.Text.Replace("&", "") = "Yes")
                                   Dim save = buttons.FirstOrDefault(Function(b) b.Text.Replace("&", "") = "Save")
                                   If save IsNot Nothing Then
                                       AllControls(f).OfType(Of ComboBox)().First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = saveAs
                                       save.PerformClick()
                                   ElseIf yes IsNot Nothing Then
                                       yes.PerformClick()
                                   Else
                                       f.Close()
                                   End If
                               Next
                           End Sub
        t.Start()
        Try
            press()
        Finally
            t.Stop()
            t.Dispose()
        End Try
        Return seen
    End Function

    Private Shared Function AllControls(ByVal c As Control) As IEnumerable(Of Control)
        Return c.Controls.Cast(Of Control)().SelectMany(Function(x) {x}.Concat(AllControls(x)))
    End Function

    <Fact>
    Public Sub Finish_WritesTheHullOfTheChosenLayerAndShowsTheReport()
        StartedOnPoints()
        Dim output = Path.Combine(m_folder, "hull.shp")
        Using wiz As New BuildConvexHullWizard
            wiz.Show()
            Assert.Equal(New Object() {"towns"}, wiz.cmbLay.Items.Cast(Of Object)().ToArray())
            Assert.False(wiz.Wizard1.CurrentPage.NextEnabled)
            wiz.cmbLay.SelectedIndex = 0
            Answering(Sub() wiz.cmdResultShape.PerformClick(), output)
            Assert.Equal(output, wiz.txtResult.Text)
            Assert.True(wiz.Wizard1.CurrentPage.NextEnabled)
            wiz.Wizard1.btnNext.PerformClick()
            Assert.True(wiz.Wizard1.CurrentPage.FinishEnabled)
            wiz.txtTolerance.Text = ""
            Assert.False(wiz.Wizard1.CurrentPage.FinishEnabled)
            wiz.txtTolerance.Text = "0"
            Dim seen = Answering(Sub() wiz.Wizard1.btnFinish.PerformClick(), output)
            Assert.Contains("frm_Help", seen)
        End Using
        Dim hull = Shapefile.ReadAllGeometries(output).Single()
        Assert.True(hull.EqualsTopologically(Factory.CreatePolygon({New Coordinate(0, 0), New Coordinate(10, 0), New Coordinate(5, 8), New Coordinate(0, 0)})))
    End Sub
End Class
End Namespace
