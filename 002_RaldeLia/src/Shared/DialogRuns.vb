Namespace RaldeLia
    ''' <summary>
    ''' The end of the run of a smaller dialog (a.BufferOrEliminationWizard, a.VectorGridWizard), as the wizards end theirs: the log's lines of
    ''' the outcome, the report (the run's reason when it failed) placed on the dialog, then the dialog closed.
    ''' </summary>
    Public Module DialogRuns
        Public Sub Ended(ByVal dialog As Form, ByVal result As Boolean, ByVal message As String)
            ETGWLog.WriteToLog(ResourceText.GetText(If(result, 109219, 109519)), dialog.Text, True)
            ETGWLog.WriteToLog(ResourceText.GetText(109238), "", False)
            Using report As New WizardReport
                report.Text = dialog.Text
                report.Box.Text = If(result, ResourceText.GetText(53674), If(message = String.Empty, ResourceText.GetText(109329), message))
                report.StartPosition = FormStartPosition.Manual
                report.Location = dialog.Location
                report.ShowDialog()
            End Using
            dialog.Close()
        End Sub
    End Module
End Namespace
