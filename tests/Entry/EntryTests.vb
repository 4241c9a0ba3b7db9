Imports RaldeLia

Namespace EntryTests
Public Class EntryTests

    ' Closes the first dialog of the given type that opens, and tells whether one did.
    Private Shared Function CloseWhenOpen(ByVal dialog As Type) As Func(Of Boolean)
        ' The timer handler captures seen, and the returned function reads it after the click has
        ' run.
        Dim seen As Boolean = False
        Dim t As New Timer With {.Interval = 100}
        AddHandler t.Tick, Sub()
                               For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                                   ' Only an exact type match counts. Stopping the timer at the
                                   ' first match means only the first such dialog is closed.
                                   If f.GetType() Is dialog Then
                                       seen = True
                                       t.Stop()
                                       f.Close()
                                   End If
                               Next
                           End Sub
        t.Start()
        Return Function() seen
    End Function

    <Fact>
    Public Sub ToolControl_RunButtonOpensTheToolsDialog()
        Dim opened = CloseWhenOpen(GetType(GeoWizards.UI_Wizard))
        ' The form is shown only for the click and hidden again in Finally, even if the click
        ' throws.
        m_mainForm.Show()
        Try
            m_mainForm.cmdCYVOVORun.PerformClick()
        Finally
            m_mainForm.Hide()
        End Try
        Assert.True(opened())
    End Sub

    <Fact>
    Public Sub LogViewer_ShowsTheLogAndClearEmptiesIt()
        Dim data As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Dim before As String = Environment.GetEnvironmentVariable("XDG_DATA_HOME")
        ' XDG_DATA_HOME is pointed at a fresh temporary path for the log test and restored in
        ' Finally, along with deleting the directory, so other tests see the old value.
        Environment.SetEnvironmentVariable("XDG_DATA_HOME", data)
        Try
            WriteToLog("Process started: ", "Wizard", True)
            WriteToLog("----------", "", False)
            Using viewer As New a.frmViewLog
                viewer.Show()
                Assert.EndsWith("Process started: Wizard" & Environment.NewLine & "----------" & Environment.NewLine, viewer.logTB.Text)
                viewer.cmdClear.PerformClick()
                Assert.Equal("", viewer.logTB.Text)
            End Using
            ' Clear must empty the log file as well as the viewer's box.
            Assert.Equal("", File.ReadAllText(ETLog10File))
        Finally
            Environment.SetEnvironmentVariable("XDG_DATA_HOME", before)
            If Directory.Exists(data) Then Directory.Delete(data, True)
        End Try
    End Sub
End Class
End Namespace
