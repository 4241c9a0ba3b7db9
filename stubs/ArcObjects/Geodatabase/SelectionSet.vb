' Stand-in for the host's ESRI.ArcGIS.Geodatabase.ISelectionSet: a set of selected features' object ids,
' how many it holds, the ids in turn (IEnumIDs, EnumIDs.vb), and Add, which selects one.
Namespace ESRI.ArcGIS.Geodatabase
    Public Interface ISelectionSet
        ReadOnly Property Count() As Integer
        ReadOnly Property IDs() As IEnumIDs
        Sub Add(ByVal OID As Integer)
    End Interface

    Public Class SelectionSet
        Implements ISelectionSet

        Friend ReadOnly Property Ids() As New HashSet(Of Integer)

        Public ReadOnly Property Count() As Integer Implements ISelectionSet.Count
            Get
                Return Ids.Count
            End Get
        End Property

        Private ReadOnly Property IdsInTurn() As IEnumIDs Implements ISelectionSet.IDs
            Get
                Return New EnumIDs(Ids.OrderBy(Function(i) i))
            End Get
        End Property

        Public Sub Add(ByVal OID As Integer) Implements ISelectionSet.Add
            Ids.Add(OID)
        End Sub
    End Class
End Namespace
