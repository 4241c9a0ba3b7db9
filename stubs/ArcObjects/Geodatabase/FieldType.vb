' Stand-in for the host's data type of a field parameter, ESRI.ArcGIS.Geodatabase.FieldType
' (FieldTypeClass); the parameter's value is a Field whose text is the field's name.
Namespace ESRI.ArcGIS.Geodatabase
    Public Class FieldType
        Implements IGPDataType
    End Class

    Public Class FieldTypeClass
        Inherits FieldType
    End Class
End Namespace
