' Stand-in for the host's ESRI.ArcGIS.Carto.IStandaloneTable (StandaloneTableClass) and the map's
' IStandaloneTableCollection: the tables of a map (not drawn), each a name over a table, in the order
' added.
Imports ESRI.ArcGIS.Geodatabase

Namespace ESRI.ArcGIS.Carto
    Public Interface IStandaloneTable
        Property Name() As String
        Property Table() As ITable
    End Interface

    Public Class StandaloneTableClass
        Implements IStandaloneTable

        Public Property Name() As String = "" Implements IStandaloneTable.Name
        Public Property Table() As ITable Implements IStandaloneTable.Table
    End Class

    ''' <summary>
    ''' Unlike the host's interface, this stub can only add and read tables; it has no members to
    ''' add several tables at once or to remove one or all of them.
    ''' </summary>
    Public Interface IStandaloneTableCollection
        ReadOnly Property StandaloneTableCount() As Integer
        ReadOnly Property StandaloneTable(ByVal index As Integer) As IStandaloneTable
        Sub AddStandaloneTable(ByVal table As IStandaloneTable)
    End Interface

    Partial Public Class MapClass
        Implements IStandaloneTableCollection

        Private ReadOnly m_tables As New List(Of IStandaloneTable)

        Public ReadOnly Property StandaloneTableCount() As Integer Implements IStandaloneTableCollection.StandaloneTableCount
            Get
                Return m_tables.Count
            End Get
        End Property

        Public ReadOnly Property StandaloneTable(ByVal index As Integer) As IStandaloneTable Implements IStandaloneTableCollection.StandaloneTable
            Get
                Return m_tables(index)
            End Get
        End Property

        Public Sub AddStandaloneTable(ByVal table As IStandaloneTable) Implements IStandaloneTableCollection.AddStandaloneTable
            m_tables.Add(table)
        End Sub
    End Class
End Namespace
