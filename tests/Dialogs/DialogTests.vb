Imports NetTopologySuite.Geometries
Imports NetTopologySuite.IO.Esri
Imports Nts = NetTopologySuite.Features
Imports ArcMap
Imports RaldeLia

Namespace DialogTests
' The smaller dialogs, opened where the program opens them: the licence dialogs from the host's
' commands, the wizard dialogs on the layers of the host's focus map.
Public Class DialogTests
    Implements IDisposable

    Private ReadOnly m_folder As String = Path.Combine(Path.GetTempPath(), "dialogs_" & Guid.NewGuid().ToString("N"))
    Private Shared ReadOnly Factory As New GeometryFactory

    Public Sub New()
        Directory.CreateDirectory(m_folder)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(m_folder, True)
    End Sub

    ' The host as it starts on the given shapefiles (none for an empty map).
    Private Shared Function Started(ByVal ParamArray files() As String) As Host
        Dim h As New Host
        For Each f In files
            h.AddShapefile(f)
        Next
        h.Register(GetType(ETGWCommand).Assembly)
        h.Load()
        Return h
    End Function

    Private Function Parcels() As String
        Dim file = Path.Combine(m_folder, "parcels.shp")
        Dim square = Factory.CreatePolygon({New Coordinate(0, 0), New Coordinate(4, 0), New Coordinate(4, 4), New Coordinate(0, 4), New Coordinate(0, 0)})
        Shapefile.WriteAllFeatures({New Nts.Feature(square, New Nts.AttributesTable From {{"NAME", "p"}})}, file)
        Return file
    End Function

    ' Does the press; each modal window that opens meanwhile is handed to answer, as a user would
    ' answer it, then closed if answer left it open, so that no test waits for a person.
    Private Shared Function Answering(ByVal press As Action, ByVal answer As Action(Of Form)) As List(Of Form)
        Dim seen As New List(Of Form)
        Dim t As New Timer With {.Interval = 100}
        AddHandler t.Tick, Sub()
                               For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                                   If Not f.Modal OrElse seen.Contains(f) Then Continue For
                                   seen.Add(f)
                                   answer(f)
                                   If f.Visible Then f.Close()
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

    Private Shared Function Click(ByVal command As Type, ByVal answer As Action(Of Form)) As List(Of Form)
        Dim h = Started()
        Dim cmd = h.Commands.Single(Function(c) c.GetType() Is command)
        Return Answering(AddressOf cmd.OnClick, answer)
    End Function

    <Fact>
    Public Sub Settings_ShowsTheLicenceServerOfThisMachine_TestsItAndSavesWhatIsGiven()
        Dim listener As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        listener.Start()
        Dim port = CType(listener.LocalEndpoint, Net.IPEndPoint).Port
        Dim server As String = Nothing, reached As String = Nothing, unreached As String = Nothing
        Try
            Dim seen = Click(GetType(ETGWSettings), Sub(f)
                                                        Dim s = CType(f, a.ServerSettingsForm)
                                                        s.cmdReset.PerformClick()
                                                        server = s.txtServer.Text
                                                        s.txtTCPPort.Text = port.ToString()
                                                        s.cmbTest.PerformClick()
                                                        reached = s.labResult.Text
                                                        s.txtTCPPort.Text = "1"
                                                        s.cmbTest.PerformClick()
                                                        unreached = s.labResult.Text
                                                        s.txtServer.Text = "localhost"
                                                        s.cmdOK.PerformClick()
                                                    End Sub)
            Assert.IsType(Of VelriVanSettingsForm)(seen.Single())
        Finally
            listener.Stop()
        End Try
        Assert.Equal("127.0.0.1", server)
        ' Reached, the server is asked for the licence, and there is none to be had here.
        Assert.Equal("", reached)
        Assert.NotEqual("", unreached)
        ' The saved server shows the next time.
        Click(GetType(ETGWSettings), Sub(f)
                                         Dim s = CType(f, a.ServerSettingsForm)
                                         server = s.txtServer.Text
                                         s.cmdReset.PerformClick()
                                         s.cmdOK.PerformClick()
                                     End Sub)
        Assert.Equal("localhost", server)
    End Sub

    ' The save dialog of an output, answered with the given file.
    Private Shared Sub SaveAs(ByVal f As Form, ByVal file As String)
        AllControls(f).OfType(Of ComboBox)().First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = file
        AllControls(f).OfType(Of Button)().First(Function(b) b.Text.Replace("&", "") = "Save").PerformClick()
    End Sub

    Private Shared Function AllControls(ByVal c As Control) As IEnumerable(Of Control)
        Return c.Controls.Cast(Of Control)().SelectMany(Function(x) {x}.Concat(AllControls(x)))
    End Function

    <Fact>
    Public Sub RegisterAndRequest_OpenTheirDialogs_AndNoLicenceComesOfThem()
        Dim register = Click(GetType(ETGWRegister), Sub(f) CType(f, a.REM_VERTICES_WIZARD_REMOVE_NULL_ARCS_CONTAINER).Command1.PerformClick())
        Assert.Equal(DialogResult.OK, register.Single().DialogResult)
        Dim request = Click(GetType(ETGWRequest), Sub(f) Return)
        Assert.IsType(Of VelriVanRequestForm)(request.Single())
        Assert.False(m_isPropertyCreated)
    End Sub

    <Fact>
    Public Sub EliminationDialog_AsksForTheTargetLayer_TheBufferDialogDoesNot()
        Started(Parcels())
        Using buffer As New a.af(a.mc6.sGBufferName), elimination As New a.af(a.mc6.sGEliminationName)
            buffer.Show()
            elimination.Show()
            Assert.Equal(New Object() {"parcels"}, buffer.cmbLay.Items.Cast(Of Object)().ToArray())
            buffer.Wizard1.btnNext.PerformClick()
            elimination.Wizard1.btnNext.PerformClick()
            Assert.False(buffer.txtPar4.Visible)
            Assert.True(elimination.txtPar4.Visible)
            Assert.Equal(a.mc6.sGEliminationName, elimination.Wizard1.HelpTitle)
        End Using
    End Sub

    <Fact>
    Public Sub ADialogOnAnEmptyMap_SaysSoAndCloses()
        Started()
        Dim dialog As a.ET_Snap_Tol = Nothing
        Dim seen = Answering(Sub() dialog = New a.ET_Snap_Tol(), Sub(f) Return)
        Assert.Single(seen)
        Assert.True(dialog.IsDisposed)
    End Sub

    <Theory>
    <InlineData(GetType(a.ET_Snap_Shape))>
    <InlineData(GetType(a.ET_Snap_Tol))>
    <InlineData(GetType(VelriVan.FieldMapper))>
    <InlineData(GetType(GeoWizard.Create_Coding_Frequency_Table))>
    Public Sub LayerDialogs_OfferTheLayersOfTheMap(ByVal dialog As Type)
        Started(Parcels())
        Using f As Form = Activator.CreateInstance(dialog)
            Dim cmbLay As ComboBox = dialog.GetField("_cmbLay", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f)
            Assert.Equal(New Object() {"parcels"}, cmbLay.Items.Cast(Of Object)().ToArray())
        End Using
    End Sub

    <Fact>
    Public Sub FieldsWizard_NeedsAnOutputUnlessTheLayerIsKept_AndEndsWithTheChosenField()
        Started(Parcels())
        Using wiz As New VelriVan.frmWizard
            wiz.Show()
            wiz.cmbLay.SelectedIndex = 0
            Assert.False(wiz.WizardPage1.NextEnabled)
            Answering(Sub() wiz.cmdResultShape.PerformClick(), Sub(f) SaveAs(f, Path.Combine(m_folder, "out.shp")))
            Assert.True(wiz.WizardPage1.NextEnabled)
            wiz.txtResult.Text = ""
            wiz.opSame.PerformClick()
            Assert.True(wiz.WizardPage1.NextEnabled)
            wiz.Wizard1.btnNext.PerformClick()
            Assert.Contains("NAME", wiz.lstFields.Items.Cast(Of String)())
            Assert.False(wiz.WizardPage2.FinishEnabled)
            wiz.lstFields.SelectedItem = "NAME"
            wiz.Wizard1.btnFinish.PerformClick()
            Assert.Equal(DialogResult.OK, wiz.DialogResult)
        End Using
    End Sub

    <Fact>
    Public Sub ListWizard_MovesFieldsBetweenItsLists_AndGivesEachChosenOneARow()
        Started(Parcels())
        Using wiz As New a.Form8
            wiz.Show()
            wiz.cmbLay.SelectedIndex = 0
            Answering(Sub() wiz.cmdResultShape.PerformClick(), Sub(f) SaveAs(f, Path.Combine(m_folder, "out.shp")))
            wiz.Wizard1.btnNext.PerformClick()
            Assert.Contains("NAME", wiz.lst1.Items.Cast(Of String)())
            Assert.False(wiz.WizardPage2.NextEnabled)
            wiz.lst1.SelectedItem = "NAME"
            wiz.cmd0.PerformClick()
            Assert.Equal(New Object() {"NAME"}, wiz.lst2.Items.Cast(Of Object)().ToArray())
            wiz.cmd3.PerformClick()
            wiz.cmd4.PerformClick()
            Assert.Empty(wiz.lst2.Items)
            Assert.False(wiz.WizardPage2.NextEnabled)
            wiz.lst1.SelectedItem = "NAME"
            wiz.cmd0.PerformClick()
            wiz.Wizard1.btnNext.PerformClick()
            Assert.Equal("NAME", wiz.pFlexGrid.Rows(0).Cells(0).Value)
            wiz.Wizard1.btnFinish.PerformClick()
            Assert.Equal(DialogResult.OK, wiz.DialogResult)
        End Using
    End Sub

    <Fact>
    Public Sub GridWizard_TakesAChangedExtentOnlyInOrder_AndCellSizesAboveZero()
        Started(Parcels())
        Using wiz As New a.ah
            wiz.Show()
            wiz.cmbLay.SelectedIndex = 1
            Answering(Sub() wiz.cmdResultShape.PerformClick(), Sub(f) SaveAs(f, Path.Combine(m_folder, "grid.shp")))
            Assert.True(wiz.WizardPage1.NextEnabled)
            wiz.Wizard1.btnNext.PerformClick()
            Assert.True(wiz.WizardPage2.NextEnabled)
            wiz.chkChange.Checked = True
            Assert.False(wiz.WizardPage2.NextEnabled)
            wiz.txtXmin.Text = "5" : wiz.txtXmax.Text = "1" : wiz.txtYmin.Text = "0" : wiz.txtYmax.Text = "4"
            Assert.False(wiz.WizardPage2.NextEnabled)
            wiz.txtXmax.Text = "9"
            Assert.True(wiz.WizardPage2.NextEnabled)
            wiz.Wizard1.btnNext.PerformClick()
            wiz.txtX.Text = "0"
            wiz.btnY.PerformClick()
            Assert.Equal("0", wiz.txtY.Text)
            Assert.False(wiz.WizardPage3.FinishEnabled)
            wiz.txtX.Text = "2"
            wiz.btnY.PerformClick()
            Assert.True(wiz.WizardPage3.FinishEnabled)
            wiz.Wizard1.btnFinish.PerformClick()
            Assert.Equal(DialogResult.OK, wiz.DialogResult)
        End Using
    End Sub

    ' Raises a control's event as a click of the user does (OnClick, OnCellClick, ...).
    Private Shared Sub Raise(ByVal c As Control, ByVal method As String, ByVal e As EventArgs)
        c.GetType().GetMethod(method, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(c, {e})
    End Sub

    <Fact>
    Public Sub NewDatasetWizard_TakesTheMapsSpatialReference_AndPicksFieldTypesInItsGrid()
        Dim parcels = Me.Parcels()
        File.WriteAllText(Path.ChangeExtension(parcels, ".prj"), "PROJCS[""Grid 32"",GEOGCS[""GCS"",DATUM[""D"",SPHEROID[""S"",6378137,298.257]],PRIMEM[""Greenwich"",0],UNIT[""Degree"",0.0174532925199433]],PROJECTION[""Transverse_Mercator""],UNIT[""Meter"",1]]")
        Started(parcels)
        Using wiz As New a.ac
            wiz.Show()
            Assert.Equal("Grid 32", wiz.labSRef.Text)
            Assert.Equal(3, wiz.cmbType.Items.Count)
            wiz.cmbType.SelectedIndex = 1
            Assert.False(wiz.chkZ.Enabled)
            Assert.False(wiz.WizardPage1.NextEnabled)
            Answering(Sub() wiz.cmdResultShape.PerformClick(), Sub(f) SaveAs(f, Path.Combine(m_folder, "new.shp")))
            Assert.True(wiz.WizardPage1.NextEnabled)
            wiz.Wizard1.btnNext.PerformClick()
            Raise(wiz.pFlexGrid, "OnCellClick", New DataGridViewCellEventArgs(wiz.Column2.Index, 0))
            Assert.True(wiz.lstOptions.Visible)
            wiz.lstOptions.SelectedItem = "Double"
            Raise(wiz.lstOptions, "OnClick", EventArgs.Empty)
            Assert.Equal("Double", wiz.pFlexGrid.Rows(0).Cells(wiz.Column2.Index).Value)
            Assert.False(wiz.lstOptions.Visible)
            wiz.Wizard1.btnFinish.PerformClick()
            Assert.Equal(DialogResult.OK, wiz.DialogResult)
        End Using
    End Sub

    <Theory>
    <InlineData(GetType(a.rem_crosses))>
    <InlineData(GetType(a.rem_oph_oph_TRIPLE_polygon_POINTS_wizard))>
    <InlineData(GetType(a.REM_CONTOUR_POLYGON_ISLANDS_WIZARD_info))>
    Public Sub InfoDialogs_EndWithOK(ByVal dialog As Type)
        Using f As Form = Activator.CreateInstance(dialog)
            Answering(Sub() f.ShowDialog(), Sub(shown) shown.AcceptButton.PerformClick())
            Assert.Equal(DialogResult.OK, f.DialogResult)
        End Using
    End Sub
End Class
End Namespace
