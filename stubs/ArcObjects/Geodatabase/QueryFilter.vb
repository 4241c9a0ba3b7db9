' Stand-in for the host's ESRI.ArcGIS.Geodatabase.QueryFilter: a where clause on
' the attributes of a feature class, which a search with the filter applies. The clause is evaluated
' as a System.Data row filter over the features' attribute values: a field name bare or in double
' quotes, text in single quotes, =, <>, <, >, <=, >=, LIKE (% and * as wildcards), IN, IS NULL,
' AND, OR, NOT.
Imports System.Text.RegularExpressions

Namespace ESRI.ArcGIS.Geodatabase
    Public Class QueryFilter
        Implements IQueryFilter2

        ''' <summary>The where clause; an empty one passes every feature.</summary>
        Public Property WhereClause() As String = "" Implements IQueryFilter.WhereClause

        ''' <summary>The features (of a class with these fields) whose attribute values meet the where clause.</summary>
        Friend Function Filter(ByVal fields As IFields, ByVal features As List(Of Feature)) As List(Of Feature)
            If String.IsNullOrWhiteSpace(WhereClause) Then Return features.ToList()
            Dim table As New Global.System.Data.DataTable
            Dim columns As New List(Of Integer)
            For i = 0 To fields.FieldCount - 1
                Dim f = fields.Field(i)
                If f.Type = esriFieldType.esriFieldTypeGeometry Then Continue For
                columns.Add(i)
                table.Columns.Add(f.Name, ColumnType(f.Type))
            Next
            table.Columns.Add(ChrW(1) & "row", GetType(Integer))
            For r = 0 To features.Count - 1
                Dim values = columns.Select(Function(c) ColumnValue(features(r).Values(c), table.Columns(columns.IndexOf(c)).DataType)).ToList()
                values.Add(r)
                table.Rows.Add(values.ToArray())
            Next
            ' Quoted field names ("NAME") as a row filter names them ([NAME]); text in single quotes stays.
            Dim clause = Regex.Replace(WhereClause, "('(?:[^']|'')*')|""([^""]*)""", Function(m) If(m.Groups(1).Success, m.Value, "[" & m.Groups(2).Value & "]"))
            Return table.Select(clause).Select(Function(row) features(CInt(row(ChrW(1) & "row")))).ToList()
        End Function

        Private Shared Function ColumnType(ByVal type As esriFieldType) As Type
            Select Case type
                Case esriFieldType.esriFieldTypeSmallInteger, esriFieldType.esriFieldTypeInteger, esriFieldType.esriFieldTypeOID
                    Return GetType(Long)
                Case esriFieldType.esriFieldTypeSingle, esriFieldType.esriFieldTypeDouble
                    Return GetType(Double)
                Case esriFieldType.esriFieldTypeDate
                    Return GetType(DateTime)
            End Select
            Return GetType(String)
        End Function

        Private Shared Function ColumnValue(ByVal value As Object, ByVal type As Type) As Object
            If value Is Nothing OrElse IsDBNull(value) Then Return DBNull.Value
            Return Convert.ChangeType(value, type, Globalization.CultureInfo.InvariantCulture)
        End Function
    End Class
End Namespace
