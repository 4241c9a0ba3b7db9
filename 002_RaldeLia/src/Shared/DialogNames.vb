' The names that the smaller dialogs (a/, VelriVan/FieldMapper, VelriVan/frmWizard,
' GeoWizard/Create_Coding_Frequency_Table) reach and the shared layer did not have yet.

' Create_Coding_Frequency_Table's message texts, by key (hidden strings: no text restored).
Partial Public Module DialogNames
    Public ReadOnly Property i22 As String = Global.RaldeLia.ResourceText.GetText("i22")
    Public ReadOnly Property i27 As String = Global.RaldeLia.ResourceText.GetText("i27")
End Module

' Types that the dialogs name only as the type of a field they keep.
Public NotInheritable Class GWApp
End Class
Namespace FieldMapping
    Public NotInheritable Class fieldMapper
    End Class
End Namespace
Namespace VelriVan
    Partial Public NotInheritable Class Common
        Public NotInheritable Class WizardParam
        End Class
    End Class
End Namespace

Namespace a
    Public NotInheritable Class GeneralUtilities
    End Class
    Public NotInheritable Class LayerTools
    End Class

    ''' <summary>The function names that BufferOrEliminationWizard is opened with: a buffer, or an elimination.</summary>
    Public NotInheritable Class BufferOrElimination
        Public Const sGBufferName As String = "Buffer"
        Public Const sGEliminationName As String = "Elimination"
    End Class
End Namespace
