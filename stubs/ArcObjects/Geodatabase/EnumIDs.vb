' Stand-in for the host's ESRI.ArcGIS.Geodatabase.IEnumIDs: the object ids of a selection set in turn,
' -1 after the last.
Namespace ESRI.ArcGIS.Geodatabase
    Public Interface IEnumIDs
        Function [Next]() As Integer
        Sub Reset()
    End Interface

    Friend Class EnumIDs
        Implements IEnumIDs

        Private ReadOnly m_ids As Integer()
        Private m_at As Integer

        Public Sub New(ByVal ids As IEnumerable(Of Integer))
            m_ids = ids.ToArray()
        End Sub

        Public Function [Next]() As Integer Implements IEnumIDs.Next
            If m_at >= m_ids.Length Then Return -1
            m_at += 1
            Return m_ids(m_at - 1)
        End Function

        Public Sub Reset() Implements IEnumIDs.Reset
            m_at = 0
        End Sub
    End Class
End Namespace
