' Stand-in for the host's ESRI.ArcGIS.Geodatabase.IFields, IFieldsEdit and the class Fields
' (FieldsClass): the ordered fields of a table or feature class.
Imports ESRI.ArcGIS.esriSystem

Namespace ESRI.ArcGIS.Geodatabase
    Public Interface IFields
        ReadOnly Property FieldCount() As Integer
        ReadOnly Property Field(ByVal index As Integer) As IField
        Function FindField(ByVal name As String) As Integer
    End Interface

    Public Interface IFieldsEdit
        Inherits IFields
        Sub AddField(ByVal field As IField)
    End Interface

    Public Class Fields
        Implements IFieldsEdit, IClone

        Private ReadOnly m_fields As New List(Of IField)

        Public ReadOnly Property FieldCount() As Integer Implements IFields.FieldCount
            Get
                Return m_fields.Count
            End Get
        End Property

        Public ReadOnly Property Field(ByVal index As Integer) As IField Implements IFields.Field
            Get
                Return m_fields(index)
            End Get
        End Property

        ''' <summary>The index of the field with the name (case does not matter), or -1.</summary>
        Public Function FindField(ByVal name As String) As Integer Implements IFields.FindField
            Return m_fields.FindIndex(Function(f) String.Equals(f.Name, name, StringComparison.OrdinalIgnoreCase))
        End Function

        Public Sub AddField(ByVal field As IField) Implements IFieldsEdit.AddField
            m_fields.Add(field)
        End Sub

        ''' <summary>A copy holding a copy of each field.</summary>
        Public Function Clone() As IClone Implements IClone.Clone
            Dim copy As New Fields
            For Each f In m_fields
                copy.AddField(DirectCast(DirectCast(f, IClone).Clone(), IField))
            Next
            Return copy
        End Function
    End Class

    Public Class FieldsClass
        Inherits Fields
    End Class
End Namespace
