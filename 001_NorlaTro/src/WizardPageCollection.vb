''' <summary>
''' The pages of a wizard, in order. Adding a page lets the wizard follow its state.
''' </summary>
Public Class WizardPageCollection
    Inherits CollectionBase

    Private m_Wizard As Wizard

    Friend Sub New(ByVal owner As Wizard)
        m_Wizard = owner
    End Sub

    Public Function Add(ByVal page As WizardPage) As Integer
        Dim i As Integer = List.Add(page)
        m_Wizard.PageAdded(page)
        Return i
    End Function
    Public Sub Remove(ByVal page As WizardPage)
        List.Remove(page)
        m_Wizard.PageRemoved(page)
    End Sub
    Public Function IndexOf(ByVal page As WizardPage) As Integer
        Return List.IndexOf(page)
    End Function
    Default Public ReadOnly Property Item(ByVal index As Integer) As WizardPage
        Get
            Return CType(List(index), WizardPage)
        End Get
    End Property

End Class 'WizardPageCollection
