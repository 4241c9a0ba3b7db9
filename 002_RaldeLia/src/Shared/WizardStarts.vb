' The launcher makes each wizard from its class with no arguments. ZMToPlainWizard is made for one of
' its functions: from the launcher it opens on ZM shapes to plain shapes, the function whose hidden
' name (OTHE_FUN_15) its Finish matches for ET_ZMshapeToShapeRun.
Namespace RaldeLia
    Partial Class ZMToPlainWizard
        Public Sub New()
            Me.New(ReadResString(OTHE_FUN_15))
        End Sub
    End Class
    ' FeaturesToEHPolygonsWizard is made for one operation key: from the launcher it opens on the
    ' operation its design shows ("Run the banding process").
    Partial Class FeaturesToEHPolygonsWizard
        Public Sub New()
            Me.New("banding")
        End Sub
    End Class
End Namespace
