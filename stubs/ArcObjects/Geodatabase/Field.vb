' Stand-in for the host's ESRI.ArcGIS.Geodatabase.IField, IFieldEdit and the class Field (FieldClass):
' a field's name, type, size and, for a shape field, its geometry definition. A Field is also the
' value of a tool's field parameter (IGPValue), its text the field's name.
Namespace ESRI.ArcGIS.Geodatabase
    ''' <summary>
    ''' Unlike ArcObjects' IField, this interface has no AliasName, IsNullable, DefaultValue or
    ''' Required. The stub's Field keeps IsNullable and DefaultValue only as public fields of the
    ''' class, so they can be reached through a Field but not through an IField.
    ''' </summary>
    Public Interface IField
        ReadOnly Property Name() As String
        ReadOnly Property Type() As esriFieldType
        ReadOnly Property Length() As Integer
        ReadOnly Property Precision() As Integer
        ReadOnly Property Scale() As Integer
        ReadOnly Property GeometryDef() As IGeometryDef
        ReadOnly Property Editable() As Boolean
    End Interface

    Public Interface IFieldEdit
        Inherits IField
        ''' <summary>
        ''' Unlike ArcObjects, whose IFieldEdit sets these only through the write-only Name_2 and
        ''' Type_2, this stub also lets Name and Type be set through IFieldEdit.
        ''' FeatureClass.AlterFieldName renames a field that way.
        ''' </summary>
        Shadows Property Name() As String
        Shadows Property Type() As esriFieldType
        WriteOnly Property Name_2() As String
        WriteOnly Property Type_2() As esriFieldType
        WriteOnly Property Length_2() As Integer
        WriteOnly Property Precision_2() As Integer
        WriteOnly Property Scale_2() As Integer
        WriteOnly Property GeometryDef_2() As IGeometryDef
        WriteOnly Property Editable_2() As Boolean
        WriteOnly Property IsNullable_2() As Boolean
        WriteOnly Property DefaultValue_2() As Object
    End Interface

    Public Class Field
        Implements IFieldEdit, ESRI.ArcGIS.esriSystem.IClone, IGPValue

        Private m_name As String = ""
        Private m_type As esriFieldType
        Private m_length, m_precision, m_scale As Integer
        Private m_geometryDef As IGeometryDef
        Private m_editable As Boolean = True
        ''' <summary>Whether the field takes null values, and the value a new row starts with.</summary>
        Public IsNullable As Boolean, DefaultValue As Object

        Public Property Name() As String Implements IField.Name, IFieldEdit.Name
            Get
                Return m_name
            End Get
            Set(ByVal value As String)
                m_name = value
            End Set
        End Property
        Public Property Type() As esriFieldType Implements IField.Type, IFieldEdit.Type
            Get
                Return m_type
            End Get
            Set(ByVal value As esriFieldType)
                m_type = value
            End Set
        End Property
        ''' <summary>Whether the field's values can be edited: all but the object id and shape fields.</summary>
        Public ReadOnly Property Editable() As Boolean Implements IField.Editable
            Get
                Return m_editable AndAlso m_type <> esriFieldType.esriFieldTypeOID AndAlso m_type <> esriFieldType.esriFieldTypeGeometry
            End Get
        End Property
        Public ReadOnly Property Length() As Integer Implements IField.Length
            Get
                Return m_length
            End Get
        End Property
        Public ReadOnly Property Precision() As Integer Implements IField.Precision
            Get
                Return m_precision
            End Get
        End Property
        Public ReadOnly Property Scale() As Integer Implements IField.Scale
            Get
                Return m_scale
            End Get
        End Property
        Public ReadOnly Property GeometryDef() As IGeometryDef Implements IField.GeometryDef
            Get
                Return m_geometryDef
            End Get
        End Property

        Public WriteOnly Property Name_2() As String Implements IFieldEdit.Name_2
            Set(ByVal value As String)
                m_name = value
            End Set
        End Property
        Public WriteOnly Property Type_2() As esriFieldType Implements IFieldEdit.Type_2
            Set(ByVal value As esriFieldType)
                m_type = value
            End Set
        End Property
        Public WriteOnly Property Length_2() As Integer Implements IFieldEdit.Length_2
            Set(ByVal value As Integer)
                m_length = value
            End Set
        End Property
        Public WriteOnly Property Precision_2() As Integer Implements IFieldEdit.Precision_2
            Set(ByVal value As Integer)
                m_precision = value
            End Set
        End Property
        Public WriteOnly Property Scale_2() As Integer Implements IFieldEdit.Scale_2
            Set(ByVal value As Integer)
                m_scale = value
            End Set
        End Property
        Public WriteOnly Property GeometryDef_2() As IGeometryDef Implements IFieldEdit.GeometryDef_2
            Set(ByVal value As IGeometryDef)
                m_geometryDef = value
            End Set
        End Property
        Public WriteOnly Property Editable_2() As Boolean Implements IFieldEdit.Editable_2
            Set(ByVal value As Boolean)
                m_editable = value
            End Set
        End Property
        Public WriteOnly Property IsNullable_2() As Boolean Implements IFieldEdit.IsNullable_2
            Set(ByVal value As Boolean)
                IsNullable = value
            End Set
        End Property
        Public WriteOnly Property DefaultValue_2() As Object Implements IFieldEdit.DefaultValue_2
            Set(ByVal value As Object)
                DefaultValue = value
            End Set
        End Property

        Public Function Clone() As ESRI.ArcGIS.esriSystem.IClone Implements ESRI.ArcGIS.esriSystem.IClone.Clone
            Return DirectCast(MemberwiseClone(), Field)
        End Function

        ''' <summary>As a tool's field parameter value: the field's name.</summary>
        Public Function GetAsText() As String Implements IGPValue.GetAsText
            Return m_name
        End Function

        Public Function SetAsText(ByVal text As String) As IGPMessage Implements IGPValue.SetAsText
            m_name = If(text, "")
            Return New GPMessage
        End Function

        Public Function IsEmpty() As Boolean Implements IGPValue.IsEmpty
            Return m_name = ""
        End Function
    End Class

    Public Class FieldClass
        Inherits Field
    End Class
End Namespace
