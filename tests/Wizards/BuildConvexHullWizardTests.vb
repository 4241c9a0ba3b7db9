Imports System.Reflection
Imports NetTopologySuite.Geometries
Imports NetTopologySuite.IO.Esri
Imports Nts = NetTopologySuite.Features
Imports RaldeLia

Namespace WizardTests
''' <summary>
''' The convex hull wizard is driven through its pages as a user would, answering each modal dialog
''' it opens.
''' </summary>
Public Class BuildConvexHullWizardTests
    Inherits WizardFixture

    ' The host as it starts on a points shapefile: the wizard finds the layer in its focus map.
    Private Sub StartedOnPoints()
        ' The point (5,2) lies inside the triangle of the other three, so the hull ends up as that
        ' triangle alone.
        Write("towns", {P(0, 0), P(10, 0), P(5, 8), P(5, 2)}, Function(i) New Nts.AttributesTable From {{"NAME", "t"}})
        AddLayers("towns")
        LoadExtension()
    End Sub

    ' Answers each modal window that opens while the press runs, as a user would: the save dialog
    ' with the given file name, a question with Yes, any other (the report) with its close.
    Private Shared Shadows Function Answering(ByVal press As Action, ByVal saveAs As String) As List(Of String)
        Dim seen As New List(Of String)
        ' The timer ticks on the UI thread's message loop, which keeps running while a modal
        ' dialog is up, so the handler can reach dialogs that press opened.
        Dim t As New Timer With {.Interval = 200}
        AddHandler t.Tick, Sub()
                               ' The forms are copied to a list first, since clicking or closing a
                               ' form changes OpenForms while it is being walked.
                               For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                                   ' Non-modal forms, such as the wizard itself, are left alone. A
                                   ' modal form still open on a later tick is answered and
                                   ' recorded again.
                                   If Not f.Modal Then Continue For
                                   seen.Add(f.GetType().Name)
                                   Dim buttons = AllControls(f).OfType(Of Button)().ToList()
                                   ' Removing "&" strips the mnemonic marker, so a caption like
                                   ' "&Yes" still matches.
                                   Dim yes = buttons.FirstOrDefault(Function(b) b.Text.Replace("&", "") = "Yes")
                                   Dim save = buttons.FirstOrDefault(Function(b) b.Text.Replace("&", "") = "Save")
                                   If save IsNot Nothing Then
                                       ' The file name goes into the first editable combo box. If
                                       ' a Save dialog has none, First throws inside the tick
                                       ' handler.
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

    <Fact>
    Public Sub Finish_WritesTheHullOfTheChosenLayerAndShowsTheReport()
        StartedOnPoints()
        Dim output = Path.Combine(m_folder, "hull.shp")
        Using wiz As New BuildConvexHullWizard
            wiz.Show()
            Assert.Equal(New Object() {"towns"}, wiz.cmbLay.Items.Cast(Of Object)().ToArray())
            ' Next stays disabled until a layer and an output path are both chosen.
            Assert.False(wiz.Wizard1.CurrentPage.NextEnabled)
            wiz.cmbLay.SelectedIndex = 0
            Answering(Sub() wiz.cmdResultShape.PerformClick(), output)
            Assert.Equal(output, wiz.txtResult.Text)
            Assert.True(wiz.Wizard1.CurrentPage.NextEnabled)
            wiz.Wizard1.btnNext.PerformClick()
            Assert.True(wiz.Wizard1.CurrentPage.FinishEnabled)
            ' An empty tolerance disables Finish, and the text "0" enables it again.
            wiz.txtTolerance.Text = ""
            Assert.False(wiz.Wizard1.CurrentPage.FinishEnabled)
            wiz.txtTolerance.Text = "0"
            Dim seen = Answering(Sub() wiz.Wizard1.btnFinish.PerformClick(), output)
            ' frm_Help is the report window shown after the hull is written.
            Assert.Contains("frm_Help", seen)
        End Using
        Dim hull = Shapefile.ReadAllGeometries(output).Single()
        ' The hull is the triangle (0,0), (10,0), (5,8), since the inner point adds no vertex.
        Assert.True(hull.EqualsTopologically(Factory.CreatePolygon({New Coordinate(0, 0), New Coordinate(10, 0), New Coordinate(5, 8), New Coordinate(0, 0)})))
    End Sub
End Class
End Namespace
