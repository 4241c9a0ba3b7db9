Imports System.IO
Imports RaldeLia

Namespace GeoWizards
Partial Friend Class UI_Wizard

    ' The category bands from top to bottom; band index i (from 1) shows category m_Categories(i - 1).
    Private m_Bands As Button()
    Private ReadOnly m_Categories As String() = {"Point", "Polyline", "Polygon", "Convert", "Basic", "Inout", "Linref", "Misc", "Geoproc", "Surface"}

    ' The wizards of each category, by the name of their class RaldeLia.<name>: a band holds the
    ' wizards that work on its geometry, convert between geometries, or do its kind of work. A
    ' dialog of another namespace goes by its full class name, with the function name that it is
    ' made with in brackets after it.
    Private ReadOnly m_CategoryWizards As String() = {
        "CleanPoint ConnectPoints DispersePoints LocatePoints MeasurePoints PointAngleAndPosition PointDistance SnapPoints SpiderAttributes SpiderDiagram ThinPoints BuildThiessen",
        "CleanDangle CleanPolyline CleanPseudo Densify ExportNodes FlipPolylines Generalize Perpendiculars PointIntersection PointsOnPolylines RandomPointsOnPolyline Renode SmoothPolylines SnapPolyline SplitPolyline SplitPolylineBasic StationLines StationPoints a.rem_crosses",
        "AggregatePolygons CleanGaps CleanPolygon CreateCenterlines DissolvePolygons EliminatePolygons FillPolygonHoles GeneralizePolygons GetAdjacentPolygons LocatePolygons PartitionPolygonsWithPolylines PolygonCharacteristics RandomPointsInPolygons SmoothPolygons SnapPolygons TransferPolygonAttributes TriangulatePolygons a.BufferOrEliminationWizard(" & a.BufferOrElimination.sGEliminationName & ")",
        "BuildPolygons FeaturesToEHPolygons MultipointToPoint Points2LinesDirDist Points2Pies PointsToMultipoints PointsToPolygons PointsToPolylines PointsToRectangles PolygonToPolyline PolygonToPolylineAdvanced PolygonsToPoints PolylinesToPoints PolylinesToPolygons a.rem_oph_oph_TRIPLE_polygon_POINTS_wizard",
        "BuildConvexHull CogoInverse FeatureDistance RemoveExactDuplicates ET_GeoWizards.FrmTransformation a.ET_Snap_Shape a.ET_Snap_Tol a.Form8 VelriVan.frmWizard GeoWizard.Create_Coding_Frequency_Table",
        "ExportToGoogle Generate ImportFromGoogle Ungenerate",
        "CalibrateRoutes CreateRoutes DissolveEvents OverlayEvents",
        "PointGrid ReverseGeocode a.NewDatasetWizard a.VectorGridWizard",
        "AdvancedMerge ClipErase MergeLayers SplitByAttributes SplitByLocation a.BufferOrEliminationWizard(" & a.BufferOrElimination.sGBufferName & ") VelriVan.FieldMapper",
        "AnalizeTIN BuildTIN CalculateSurfaceArea CleanContours ESRITINToPolygonZ FeaturesTo3D InterpolateContours InterpolateZforPoints PointsToPointsZM PointsToPolygonsZM PointsToPolylinesZM ShapesToShapesZ ZChars ZMToPlain a.REM_CONTOUR_POLYGON_ISLANDS_WIZARD_info"}

    ''' <summary>
    ''' Fills m_Wizards (wizard class name to category) and lays out the window: the logo on top,
    ''' the bands, the wizards' grid and the help in pnlWizards, the buttons below.
    ''' </summary>
    Private Sub InitializeBands()
        m_Bands = New Button() {bndPoints, bndPolylines, bndPolygons, bndConvert, bndBasic, bndInout, bndLinref, bndMisc, bndGeoproc, bndSurface}
        For i As Integer = 0 To m_Bands.Length - 1
            m_Bands(i).Text = "  " & m_Categories(i)
            m_Bands(i).Visible = True
            m_Bands(i).Height = 24
            pnlWizards.Controls.Add(m_Bands(i))
            For Each name As String In m_CategoryWizards(i).Split(" "c)
                m_Wizards(If(name.Contains("."), name, name & "Wizard")) = m_Categories(i)
            Next
        Next
        pnlHelp.Controls.Add(helpBrowser)
        pnlHelp.Dock = DockStyle.Fill
        grpHelp.Dock = DockStyle.Right
        grpHelp.Visible = My.Settings.helpDisplay
        grpGo.Dock = DockStyle.Top
        dgvWizards.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
        pnlWizards.Dock = DockStyle.Fill
        Me.Padding = New Padding(0, 38, 0, 36)
        Me.Controls.Add(pnlWizards)
        ' The buttons' row at the foot of a window of the launcher's size: the designer's width
        ' (1584) put the register and request buttons out of sight, and its height (34) is less
        ' than Mono gives a window. The saved place is kept only with a manual start position.
        Me.ClientSize = New Size(199, 520)
        For Each button As Button In New Button() {btnLog, btnSettings, btnExpand, btnAbout, btnRegister, btnRequest}
            button.Top = 489
        Next
        btnRegister.Left = 143
        btnRequest.Left = 171
        ' Mono draws no text on a button whose height its font does not fit.
        btnGo.Height = 24
        Me.StartPosition = FormStartPosition.Manual
        SetActiveBand(m_ActiveIndex)
    End Sub

    ''' <summary>Docks the bands up to band index at the top and the rest at the bottom, the grid between.</summary>
    Private Sub SetActiveBand(ByVal index As Integer)
        m_ActiveIndex = index
        For b As Integer = 0 To index - 1
            m_Bands(b).Dock = DockStyle.Top
            m_Bands(b).BringToFront()
        Next
        For b As Integer = m_Bands.Length - 1 To index Step -1
            m_Bands(b).Dock = DockStyle.Bottom
            m_Bands(b).BringToFront()
        Next
        For b As Integer = 0 To m_Bands.Length - 1
            m_Bands(b).Image = If(b = index - 1, m_ImageHover, m_ImageNormal)
        Next
        dgvWizards.BringToFront()
    End Sub

    ''' <summary>
    ''' Lists the category's wizards: one that the build holds with the run image, any other with
    ''' the not-enabled image (it cannot open).
    ''' </summary>
    Private Sub ShowCategory(ByVal category As String)
        m_ActiveCategory = category
        dgvWizards.Rows.Clear()
        For Each wizard As KeyValuePair(Of String, String) In m_Wizards
            If wizard.Value = category Then
                dgvWizards.Rows.Add(wizard.Key, If(WizardType(wizard.Key) Is Nothing, My.Resources.notenabled, My.Resources.Run))
            End If
        Next
    End Sub

    Private Function WizardType(ByVal name As String) As Type
        Return GetType(UI_Wizard).Assembly.GetType(If(name.Contains("."), name.Split("("c)(0), "RaldeLia." & name))
    End Function

    Private Sub Band_Click(ByVal sender As Object, ByVal e As EventArgs) Handles bndPoints.Click, bndPolylines.Click, bndPolygons.Click, bndConvert.Click, bndBasic.Click, bndInout.Click, bndLinref.Click, bndMisc.Click, bndGeoproc.Click, bndSurface.Click
        Dim index As Integer = Array.IndexOf(m_Bands, sender) + 1
        SetActiveBand(index)
        ShowCategory(m_Categories(index - 1))
    End Sub

    ''' <summary>The selected wizard becomes the current row, and the help shows its page.</summary>
    Private Sub dgvWizards_SelectionChanged(ByVal sender As Object, ByVal e As EventArgs) Handles dgvWizards.SelectionChanged
        m_CurrentRow = If(dgvWizards.SelectedRows.Count = 0, -1, dgvWizards.SelectedRows(0).Index)
        If m_CurrentRow < 0 Then Exit Sub
        helpBrowser.Navigate(Path.Combine(m_HelpFolder, dgvWizards.Rows(m_CurrentRow).Cells(0).Value & ".htm"))
    End Sub

    Private Sub dgvWizards_CellClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles dgvWizards.CellClick
        If e.ColumnIndex = wizRun.Index AndAlso e.RowIndex >= 0 Then Go(sender, e)
    End Sub

    ''' <summary>
    ''' Opens the current row's wizard, made from its class (with its function name, if it has one);
    ''' one the build lacks does not open.
    ''' </summary>
    Private Sub Go(ByVal sender As Object, ByVal e As EventArgs) Handles btnGo.Click
        If m_CurrentRow < 0 Then Exit Sub
        Dim name As String = dgvWizards.Rows(m_CurrentRow).Cells(0).Value
        Dim wizard As Type = WizardType(name)
        If wizard Is Nothing Then Exit Sub
        Dim form As Form = Activator.CreateInstance(wizard, If(name.EndsWith(")"), {name.Split("("c)(1).TrimEnd(")"c)}, Nothing))
        ' A wizard that finds nothing to work on closes itself in its constructor.
        If form.IsDisposed Then Exit Sub
        ' A dialog that its accept button ends (by its DialogResult) ends so only when shown as one.
        ' Go also closes the launcher (it is its cancel button): the wizard is shown over the window the launcher returns to,
        ' and activated when the launcher's window is destroyed, as Mono activates that window just before (FormClosed came
        ' earlier, when the button set the DialogResult).
        If form.AcceptButton Is Nothing Then
            form.Show(Me.Owner)
            AddHandler Me.HandleDestroyed, Sub() form.Activate()
        Else
            form.ShowDialog(Me)
            form.Dispose()
        End If
    End Sub

    ''' <summary>Shows or hides the help beside the wizards, as the constructor does for the saved choice.</summary>
    Private Sub btnExpand_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnExpand.Click
        m_HelpDisplay = Not m_HelpDisplay
        grpHelp.Visible = m_HelpDisplay
        If m_HelpDisplay Then
            ' Mono never takes a size limit back from the window system, so an empty maximum would leave
            ' the collapsed one in force: the largest a window can be dragged to replaces it.
            Me.MinimumSize = Size.Empty
            Me.MaximumSize = SystemInformation.MaxWindowTrackSize
            ' At least the list's collapsed width beside the help (a session that ended collapsed saved only 215).
            Me.Width = Math.Max(My.Settings.wizWidth, 215 + grpHelp.Width)
            btnExpand.Image = My.Resources.arrows_close
        Else
            Me.MaximumSize = New Size(215, 1500)
            Me.MinimumSize = New Size(215, 450)
            Me.Width = 215
            btnExpand.Image = My.Resources.arrows_open
        End If
    End Sub

    ' The buttons open what the host's commands open.
    Private Sub btnSettings_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSettings.Click
        Call New ETGWSettings().OnClick()
    End Sub

    Private Sub btnAbout_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAbout.Click
        Call New ETGWAbout().OnClick()
    End Sub

    Private Sub btnLog_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnLog.Click
        Call New ETGWViewlog().OnClick()
    End Sub

    Private Sub btnRegister_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnRegister.Click
        Call New ETGWRegister().OnClick()
    End Sub

    Private Sub btnRequest_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnRequest.Click
        Call New ETGWRequest().OnClick()
    End Sub

End Class
End Namespace
