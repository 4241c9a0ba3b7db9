Namespace GeoWizards
    ''' <summary>Globals that the launcher reads.</summary>
    Friend Module Globals
        ''' <summary>
        ''' True while a licence is in force: the licence state that ETGWSystem keeps from the core
        ''' component (no licence can be had here, so it stays False).
        ''' </summary>
        Friend ReadOnly Property IsRegistered() As Boolean
            Get
                Return RaldeLia.ETGWSystem.IsPropertyCreated()
            End Get
        End Property
    End Module
End Namespace
