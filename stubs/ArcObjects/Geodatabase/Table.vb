' Stand-in for the host's ESRI.ArcGIS.Geodatabase.ITable, ICursor and IRow, and a table read from a
' .dbf file (DbfTable): its fields (as a shapefile's attribute fields show them) and its rows, read
' into memory with NetTopologySuite.IO.Esri's DbfReader and searched row by row.
Imports System.IO
Imports ESRI.ArcGIS.DataSourcesFile
Imports NetTopologySuite.IO.Esri.Dbf

Namespace ESRI.ArcGIS.Geodatabase
    Public Interface ITable
        ReadOnly Property Fields() As IFields
        Function FindField(ByVal name As String) As Integer
        Function Search(ByVal filter As IQueryFilter, ByVal recycling As Boolean) As ICursor
    End Interface

    Public Interface ICursor
        Function NextRow() As IRow
    End Interface

    Public Interface IRow
        ReadOnly Property Value(ByVal index As Integer) As Object
    End Interface

    ''' <summary>A table of a .dbf file: an object id field (OID) and the file's columns.</summary>
    Public Class DbfTable
        Implements ITable, IDataset

        Private ReadOnly m_fields As New Fields
        Private ReadOnly m_rows As New List(Of Object())
        Private ReadOnly m_path As String

        ''' <summary>Reads the rows of the .dbf file at path.</summary>
        Public Sub New(ByVal path As String)
            m_path = IO.Path.GetFullPath(path)
            Dim oid As New Field
            oid.Name_2 = "OID"
            oid.Type_2 = esriFieldType.esriFieldTypeOID
            m_fields.AddField(oid)
            Using reader As New DbfReader(m_path, Nothing)
                For Each column In reader.Fields
                    m_fields.AddField(ShapefileWorkspace.FieldOf(column))
                Next
                Dim deleted As Boolean
                While reader.Read(deleted)
                    If deleted Then Continue While
                    Dim values As New List(Of Object) From {m_rows.Count}
                    values.AddRange(reader.Fields.Select(Function(c) If(c.Value, DBNull.Value)))
                    m_rows.Add(values.ToArray())
                End While
            End Using
        End Sub

        Public ReadOnly Property Fields() As IFields Implements ITable.Fields
            Get
                Return m_fields
            End Get
        End Property

        Public Function FindField(ByVal name As String) As Integer Implements ITable.FindField
            Return m_fields.FindField(name)
        End Function

        ''' <summary>Every row in order; a where clause is not evaluated on a table here (NotSupportedException).</summary>
        Public Function Search(ByVal filter As IQueryFilter, ByVal recycling As Boolean) As ICursor Implements ITable.Search
            Dim query = TryCast(filter, QueryFilter)
            If query IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(query.WhereClause) Then Throw New NotSupportedException("A where clause on a table")
            Return New RowCursor(m_rows)
        End Function

        Public ReadOnly Property Name() As String Implements IDataset.Name
            Get
                Return Path.GetFileNameWithoutExtension(m_path)
            End Get
        End Property

        ''' <summary>The folder of the file, as a shapefile workspace.</summary>
        Public ReadOnly Property Workspace() As IWorkspace Implements IDataset.Workspace
            Get
                Return New ShapefileWorkspace(Path.GetDirectoryName(m_path))
            End Get
        End Property

        Private Class RowCursor
            Implements ICursor

            Private ReadOnly m_rows As List(Of Object())
            Private m_next As Integer

            Public Sub New(ByVal rows As List(Of Object()))
                m_rows = rows
            End Sub

            Public Function NextRow() As IRow Implements ICursor.NextRow
                If m_next >= m_rows.Count Then Return Nothing
                m_next += 1
                Return New Row(m_rows(m_next - 1))
            End Function
        End Class

        Private Class Row
            Implements IRow

            Private ReadOnly m_values As Object()

            Public Sub New(ByVal values As Object())
                m_values = values
            End Sub

            Public ReadOnly Property Value(ByVal index As Integer) As Object Implements IRow.Value
                Get
                    Return m_values(index)
                End Get
            End Property
        End Class
    End Class
End Namespace
