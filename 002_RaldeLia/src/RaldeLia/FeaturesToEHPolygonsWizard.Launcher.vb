Namespace RaldeLia
    Partial Class FeaturesToEHPolygonsWizard
        ''' <summary>
        ''' The launcher opens a wizard from its class alone: this one opens on the operation its
        ''' design shows ("Run the banding process").
        ''' </summary>
        Public Sub New()
            Me.New("banding")
        End Sub
    End Class
End Namespace
