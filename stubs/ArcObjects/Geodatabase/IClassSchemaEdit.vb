' Stand-in for the host's ESRI.ArcGIS.Geodatabase.IClassSchemaEdit: changes to the schema of a
' feature class; FeatureClass implements it.
Namespace ESRI.ArcGIS.Geodatabase
    Public Interface IClassSchemaEdit
        Sub AlterFieldName(ByVal oldFieldName As String, ByVal newFieldName As String)
    End Interface
End Namespace
