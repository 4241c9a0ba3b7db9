' The extension's geodatabase helpers that a tool's Validate reaches as VelriVan.gExtension
' (the geodatabase that a table or feature class lies in) and VelriVan.pGeodatabaseUtilities (the
' fields that a geodatabase feature class requires).
Imports System.IO
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

Namespace VelriVan
    Friend Module GeodatabaseGlobals
        Friend ReadOnly gExtension As New GeodatabaseNames
        Friend ReadOnly pGeodatabaseUtilities As New GeodatabaseUtilities
    End Module

    Friend Class GeodatabaseNames
        ''' <summary>
        ''' The geodatabase (.gdb, .mdb or .sde) on the path of a table or feature class, or "" when it
        ''' lies in none (a shapefile, a bare name).
        ''' </summary>
        Public Function GetGeodatabaseNameFromTableOrFCName(ByVal name As String) As String
            Dim folder = name
            While Not String.IsNullOrEmpty(folder)
                Select Case Path.GetExtension(folder).ToLowerInvariant()
                    Case ".gdb", ".mdb", ".sde"
                        Return folder
                End Select
                folder = Path.GetDirectoryName(folder)
            End While
            Return ""
        End Function
    End Class

    Friend Class GeodatabaseUtilities
        ''' <summary>
        ''' The fields with those a geodatabase feature class requires added where missing: an object
        ''' id field and a shape field of the shape type.
        ''' </summary>
        Public Function ReturnRequiredFields(ByVal fields As IFields, ByVal shapeType As esriGeometryType, ByVal workspaceType As esriWorkspaceType) As IFields
            Dim result As IFieldsEdit = New Fields
            Dim hasOid, hasShape As Boolean
            For i = 0 To fields.FieldCount - 1
                hasOid = hasOid OrElse fields.Field(i).Type = esriFieldType.esriFieldTypeOID
                hasShape = hasShape OrElse fields.Field(i).Type = esriFieldType.esriFieldTypeGeometry
            Next
            If Not hasOid Then
                Dim oid As IFieldEdit = New Field
                oid.Name_2 = "OBJECTID"
                oid.Type_2 = esriFieldType.esriFieldTypeOID
                result.AddField(oid)
            End If
            If Not hasShape Then
                Dim def As IGeometryDefEdit = New GeometryDef
                def.GeometryType_2 = shapeType
                Dim shape As IFieldEdit = New Field
                shape.Name_2 = "SHAPE"
                shape.Type_2 = esriFieldType.esriFieldTypeGeometry
                shape.GeometryDef_2 = def
                result.AddField(shape)
            End If
            For i = 0 To fields.FieldCount - 1
                result.AddField(fields.Field(i))
            Next
            Return result
        End Function
    End Class
End Namespace
