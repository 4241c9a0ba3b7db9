' The misc wizards' own gaps: a handler their controls need and the code lacks.
Namespace RaldeLia
    ' GetAdjacentPolygonsWizard's Finish needs a field (changeState), but no handler rechecks it when
    ' the field is chosen after the output.
    Partial Class GetAdjacentPolygonsWizard
        Private Sub cmbField_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cmbField.SelectedIndexChanged
            changeState()
        End Sub
    End Class
End Namespace
