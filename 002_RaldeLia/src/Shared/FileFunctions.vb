' The output path helpers that the export tool's Validate calls: ET_Functions.ET_FileFunctions (the
' kind of workspace an output path lies in, the fields that kind of workspace takes, the path with
' the separator mark taken out), the workspace kinds ESRIObjects.esriFields (a folder of shapefiles)
' and esriGDBFields (a geodatabase), the mark ETGWStringConstants.separator (a hidden string), and
' the tool names ETGWToolName, GPToolUtils.GetGPFunctionName (the factory's names).
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geoprocessing

Partial Public NotInheritable Class ETGWStringConstants
    Public Shared ReadOnly Property separator As String = Global.RaldeLia.ResourceText.GetText("separator")
End Class

Partial Public NotInheritable Class ESRIObjects
    Public Const esriFields As String = "esriFields"
    Public Const esriGDBFields As String = "esriGDBFields"
End Class

Partial Public NotInheritable Class ETGWToolName
    Public Shared ReadOnly Property GPExportToShapefile As String = Global.RaldeLia.GPFunctionNames.CreateFunctionName(48).Name
End Class

Partial Public NotInheritable Class GPToolUtils
    Public Shared Function GetGPFunctionName(ByVal index As Integer) As IGPName
        Return Global.RaldeLia.GPFunctionNames.CreateFunctionName(index)
    End Function
End Class

Namespace ET_Functions
    Partial Public NotInheritable Class ET_FileFunctions
        ''' <summary>The path with the separator mark taken out.</summary>
        Public Shared Function RemoveSeparator(ByVal path As String) As String
            Return If(ETGWStringConstants.separator = "", path, path.Replace(ETGWStringConstants.separator, ""))
        End Function

        ''' <summary>
        ''' The kind of workspace the folder of a dataset path is: esriGDBFields in a geodatabase (.gdb,
        ''' .mdb, .sde), esriFields in a folder of shapefiles, "" for a bare name.
        ''' </summary>
        Public Shared Function GetFilePathDir(ByVal path As String) As String
            If String.IsNullOrEmpty(IO.Path.GetDirectoryName(path)) Then Return ""
            If VelriVan.gExtension.GetGeodatabaseNameFromTableOrFCName(path) <> "" Then Return ESRIObjects.esriGDBFields
            Return ESRIObjects.esriFields
        End Function

        ''' <summary>Copies of the fields as a shapefile keeps them: names cut to 10 letters.</summary>
        Public Shared Function GetValidFields(ByVal fields As IFields) As IFields
            Dim result As IFieldsEdit = New Fields
            For i = 0 To fields.FieldCount - 1
                Dim field = DirectCast(DirectCast(fields.Field(i), ESRI.ArcGIS.esriSystem.IClone).Clone(), IFieldEdit)
                If field.Name.Length > 10 Then field.Name = field.Name.Substring(0, 10)
                result.AddField(field)
            Next
            Return result
        End Function

        ''' <summary>The fields as they are: a geodatabase takes each of them.</summary>
        Public Shared Function GetValidGdbFields(ByVal fields As IFields) As IFields
            Return fields
        End Function
    End Class
End Namespace
