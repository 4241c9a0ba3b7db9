' Stand-in for the host's value table of a tool parameter: ESRI.ArcGIS.Geoprocessing.IGPValueTableType
' (GPValueTableTypeClass: its columns' data types) and IGPValueTable (GPValueTableClass: rows of values,
' one a column). As text the table is its rows separated by ";", each row its values separated by
' spaces; a value of a field column is a Field, of a feature layer column a GPFeatureLayer, any other a
' GPString. GPValueTableType and GPValueTable: the same, under the names tools also create them by.
Imports ESRI.ArcGIS.Geodatabase

Namespace ESRI.ArcGIS.Geoprocessing
    Public Interface IGPValueTableType
        Sub AddDataType(ByVal dataType As IGPDataType, ByVal name As String, ByVal width As Integer, ByVal controlCLSID As ESRI.ArcGIS.esriSystem.UID)
    End Interface

    Public Class GPValueTableTypeClass
        Implements IGPValueTableType, IGPDataType

        Public ReadOnly Property Columns() As New List(Of IGPDataType)

        Public Sub AddDataType(ByVal dataType As IGPDataType, ByVal name As String, ByVal width As Integer, ByVal controlCLSID As ESRI.ArcGIS.esriSystem.UID) Implements IGPValueTableType.AddDataType
            Columns.Add(dataType)
        End Sub
    End Class

    Public Interface IGPValueTable
        Inherits IGPValue
        Sub AddDataType(ByVal dataType As IGPDataType)
        ReadOnly Property RecordCount() As Integer
        Function GetValue(ByVal record As Integer, ByVal column As Integer) As IGPValue
        Sub SetValue(ByVal record As Integer, ByVal column As Integer, ByVal value As IGPValue)
        Sub RemoveRecord(ByVal record As Integer)
    End Interface

    Public Class GPValueTableClass
        Implements IGPValueTable

        Private ReadOnly m_columns As New List(Of IGPDataType)
        Private m_rows As New List(Of String())

        Public Sub AddDataType(ByVal dataType As IGPDataType) Implements IGPValueTable.AddDataType
            m_columns.Add(dataType)
        End Sub

        Public ReadOnly Property RecordCount() As Integer Implements IGPValueTable.RecordCount
            Get
                Return m_rows.Count
            End Get
        End Property

        ''' <summary>A new value of the column's type holding the text at that place ("" where the row has none).</summary>
        Public Function GetValue(ByVal record As Integer, ByVal column As Integer) As IGPValue Implements IGPValueTable.GetValue
            Dim row = m_rows(record)
            Dim value As IGPValue = If(TypeOf m_columns(column) Is FieldType, CType(New Field, IGPValue), If(TypeOf m_columns(column) Is GPFeatureLayerType, New GPFeatureLayer, New GPString))
            value.SetAsText(If(column < row.Length, row(column), ""))
            Return value
        End Function

        Public Sub SetValue(ByVal record As Integer, ByVal column As Integer, ByVal value As IGPValue) Implements IGPValueTable.SetValue
            Dim row = m_rows(record)
            If row.Length <= column Then ReDim Preserve row(column)
            row(column) = value.GetAsText()
            m_rows(record) = row
        End Sub

        Public Sub RemoveRecord(ByVal record As Integer) Implements IGPValueTable.RemoveRecord
            m_rows.RemoveAt(record)
        End Sub

        Public Function GetAsText() As String Implements IGPValue.GetAsText
            Return String.Join(";", m_rows.Select(Function(r) String.Join(" ", r.Where(Function(v) Not String.IsNullOrEmpty(v)))))
        End Function

        Public Function SetAsText(ByVal text As String) As IGPMessage Implements IGPValue.SetAsText
            m_rows = If(text, "").Split(";"c).Where(Function(r) r.Trim() <> "").Select(Function(r) r.Trim().Split({" "c}, StringSplitOptions.RemoveEmptyEntries)).ToList()
            Return New GPMessage
        End Function

        Public Function IsEmpty() As Boolean Implements IGPValue.IsEmpty
            Return m_rows.Count = 0
        End Function
    End Class

    Public Class GPValueTableType
        Inherits GPValueTableTypeClass
    End Class

    Public Class GPValueTable
        Inherits GPValueTableClass
    End Class
End Namespace
