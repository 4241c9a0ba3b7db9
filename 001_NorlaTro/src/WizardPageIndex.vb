Partial Public Class WizardPage

    ''' <summary>
    ''' Position of the page among its wizard's pages, from 0; -1 when no wizard holds it.
    ''' </summary>
    Public ReadOnly Property Index() As Integer
        Get
            Dim wiz As Wizard = TryCast(Me.Parent, Wizard)
            If wiz Is Nothing Then Return -1
            Return wiz.Pages.IndexOf(Me)
        End Get
    End Property

End Class 'WizardPage
