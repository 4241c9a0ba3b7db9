Namespace RaldeLia
    ''' <summary>
    ''' The report dialog a wizard shows when it ends: the wizard sets the caption and the report
    ''' text, places the dialog and shows it; OK closes it. Every report dialog name the wizards use
    ''' inherits this form and names its text box as the wizard does.
    ''' </summary>
    Public Class WizardReport
        Inherits Form

        Public ReadOnly Box As New TextBox
        Public ReadOnly OK As New Button

        Public Sub New()
            Box.Multiline = True
            Box.ReadOnly = True
            Box.ScrollBars = ScrollBars.Vertical
            Box.Dock = DockStyle.Fill
            OK.Text = "OK"
            OK.DialogResult = DialogResult.OK
            OK.Dock = DockStyle.Bottom
            Controls.Add(Box)
            Controls.Add(OK)
            AcceptButton = OK
            CancelButton = OK
            ClientSize = New Size(420, 240)
            FormBorderStyle = FormBorderStyle.SizableToolWindow
            ShowInTaskbar = False
        End Sub
    End Class
End Namespace
