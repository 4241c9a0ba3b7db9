' Stand-in for the host's ESRI.ArcGIS.Geodatabase.ISelectionSet: a set of selected features' object ids,
' and how many it holds.
Namespace ESRI.ArcGIS.Geodatabase
    Public Interface ISelectionSet
        ReadOnly Property Count() As Integer
    End Interface

    Public Class SelectionSet
        Implements ISelectionSet

        Friend ReadOnly Property Ids() As New HashSet(Of Integer)

        Public ReadOnly Property Count() As Integer Implements ISelectionSet.Count
            Get
                Return Ids.Count
            End Get
        End Property
    End Class
End Namespace
