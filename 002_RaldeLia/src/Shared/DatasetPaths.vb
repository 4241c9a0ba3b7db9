' What the tools' Validate reads from a dataset path, written once (DatasetPaths) and reached by the
' tools under many names: a dataset's name (the path's last part, which the host resolves in the
' current workspace), the geodatabase a path lies in (VelriVan.gExtension: "" for a shapefile), the
' kind of workspace that holds a path, and the fields that an output of a kind holds.
Imports System.IO
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

Namespace RaldeLia
    Public NotInheritable Class DatasetPaths
        ''' <summary>The path's last part (after the last "\" or "/").</summary>
        Public Shared Function DatasetName(ByVal path As String) As String
            ' LastIndexOfAny gives -1 when there is no separator, so adding 1 starts at 0 and the
            ' whole string comes back. "C:\data\roads.shp" gives "roads.shp", "a/b\c" gives "c",
            ' and a path ending in a separator gives "". A Nothing path throws
            ' NullReferenceException.
            Return path.Substring(path.LastIndexOfAny({"\"c, "/"c}) + 1)
        End Function

        ''' <summary>The geodatabase that a path lies in, or "" (a shapefile, a bare name).</summary>
        Public Shared Function GeodatabaseOf(ByVal path As String) As String
            ' Every geodatabase lookup in these files ends here, so whatever VelriVan.gExtension
            ' returns for a path is what every alias and WorkspaceKind see.
            Return VelriVan.gExtension.GetGeodatabaseNameFromTableOrFCName(path)
        End Function

        ''' <summary>
        ''' The kind of workspace that holds a path: "SdeWorkspaceFactory" (an .sde connection),
        ''' "LocalDatabase" (a .gdb or .mdb), "FileSystem" (a folder), or "" when it names no folder.
        ''' </summary>
        Public Shared Function WorkspaceKind(ByVal text As String) As String
            ' In VB, comparing Nothing with "" counts as equal, so a Nothing result from the
            ' lookup falls through to the folder test just like "".
            Dim gdb = GeodatabaseOf(text)
            ' The extension test is on the geodatabase part and ignores case. A value such as
            ' "C:\conn\Prod.SDE" gives ".sde" and so "SdeWorkspaceFactory"; ".gdb", ".mdb", no
            ' extension or any other gives "LocalDatabase".
            If gdb <> "" Then Return If(Path.GetExtension(gdb).ToLowerInvariant() = ".sde", "SdeWorkspaceFactory", "LocalDatabase")
            ' GetDirectoryName gives "" for a bare name such as "roads" and Nothing for a root
            ' such as "C:\", and both lead to "". "C:\data\roads.shp" gives "C:\data" and so
            ' "FileSystem".
            Return If(String.IsNullOrEmpty(Path.GetDirectoryName(text)), "", "FileSystem")
        End Function

        ''' <summary>The fields that a shapefile can hold: those of a type that a dbf column or the shape keeps.</summary>
        Public Shared Function ShapefileFields(ByVal fields As IFields) As IFields
            ' A new field set is built, and the input collection is only read.
            Dim result As IFieldsEdit = New Fields
            For i = 0 To fields.FieldCount - 1
                ' The test leans on esriFieldType order. Small integer, integer, single, double,
                ' string, date, OID and geometry sit at or before Geometry and are kept; blob,
                ' raster, GUID, global ID, XML and anything later are dropped. An empty input
                ' yields an empty set, since the loop runs from 0 to -1.
                If fields.Field(i).Type <= esriFieldType.esriFieldTypeGeometry Then result.AddField(fields.Field(i))
            Next
            Return result
        End Function

        ''' <summary>The fields with those a geodatabase feature class requires added where missing.</summary>
        Public Shared Function GeodatabaseFields(ByVal fields As IFields) As IFields
            ' The geometry type passed is always esriGeometryNull and the workspace type is always
            ' local database, whether the caller's output is a file or personal geodatabase.
            Return VelriVan.pGeodatabaseUtilities.ReturnRequiredFields(fields, esriGeometryType.esriGeometryNull, esriWorkspaceType.esriLocalDatabaseWorkspace)
        End Function
    End Class

    Partial Public NotInheritable Class ET_Wizard
        ''' <summary>
        ''' Returns the path's last part as a String, not a Boolean test.
        ''' </summary>
        Public Shared Function IsShapeFile(ByVal path As String) As String
            Return DatasetPaths.DatasetName(path)
        End Function
        Public Shared Function GetFileNameFromPath(ByVal path As String) As String
            Return DatasetPaths.GeodatabaseOf(path)
        End Function
        Public Shared Function CreatePGDBFields(ByVal fields As IFields) As IFields
            Return DatasetPaths.GeodatabaseFields(fields)
        End Function
        Public Shared Function CreateFGDBFields(ByVal fields As IFields) As IFields
            Return DatasetPaths.GeodatabaseFields(fields)
        End Function
    End Class

    Partial Public NotInheritable Class GPHelper
        Public Shared Function NormalizePath(ByVal path As String) As String
            Return DatasetPaths.DatasetName(path)
        End Function
        Public Shared Function GetOutputDataType(ByVal path As String) As String
            Return DatasetPaths.GeodatabaseOf(path)
        End Function
        Public Shared Function ConvertFieldsForShapefile(ByVal fields As IFields) As IFields
            Return DatasetPaths.ShapefileFields(fields)
        End Function
        Public Shared Function ConvertFieldsForGeodatabase(ByVal fields As IFields) As IFields
            Return DatasetPaths.GeodatabaseFields(fields)
        End Function
    End Class

    Partial Public NotInheritable Class ET_Basic
        Public Shared Function ET_StringRight(ByVal path As String) As String
            Return DatasetPaths.DatasetName(path)
        End Function
        Public Shared Function ET_StringFilename(ByVal path As String) As String
            Return DatasetPaths.GeodatabaseOf(path)
        End Function
        Public Shared Function ET_DistrictsTemplateFields(ByVal fields As IFields) As IFields
            Return DatasetPaths.GeodatabaseFields(fields)
        End Function
        Public Shared Function ET_CountiesTemplateFields(ByVal fields As IFields) As IFields
            Return DatasetPaths.GeodatabaseFields(fields)
        End Function
    End Class

    Partial Public NotInheritable Class ET_FNC
        Public Shared Function GetFileNameFromPath(ByVal path As String) As String
            Return DatasetPaths.DatasetName(path)
        End Function
        Public Shared Function GetDirectoryFromPath(ByVal path As String) As String
            ' GetDirectoryName returns Nothing for a root or a Nothing path, and If turns that
            ' into "", so callers never get Nothing back.
            Return If(System.IO.Path.GetDirectoryName(path), "")
        End Function
    End Class

    Partial Public NotInheritable Class ModUtilFunctions
        Public Shared Function NormalizePath(ByVal path As String) As String
            Return DatasetPaths.DatasetName(path)
        End Function
        Public Shared Function GetOutputFormat(ByVal path As String) As String
            Return DatasetPaths.GeodatabaseOf(path)
        End Function
        Public Shared Function FieldsForFirstFormat(ByVal fields As IFields) As IFields
            Return DatasetPaths.ShapefileFields(fields)
        End Function
        Public Shared Function FieldsForSecondFormat(ByVal fields As IFields) As IFields
            Return DatasetPaths.GeodatabaseFields(fields)
        End Function
    End Class

    Partial Public NotInheritable Class ETW
        ''' <summary>
        ''' Read once, when ETW's shared members initialize, from ResourceText.GetText with that
        ''' key; later reads return the stored value without another lookup.
        ''' </summary>
        Public Shared ReadOnly Property TableReferencString As String = ResourceText.GetText("TableReferencString")
        ''' <summary>
        ''' No reference string is stripped despite the names: the table name is the path's last
        ''' part, and the field name is the geodatabase lookup.
        ''' </summary>
        Public Shared Function GetTableNameWithoutRef(ByVal path As String) As String
            Return DatasetPaths.DatasetName(path)
        End Function
        Public Shared Function GetFieldNameWithoutRef(ByVal path As String) As String
            Return DatasetPaths.GeodatabaseOf(path)
        End Function
        Public Shared Function GetOIDField(ByVal fields As IFields) As IFields
            Return DatasetPaths.GeodatabaseFields(fields)
        End Function
        Public Shared Function GetUniqueIDField(ByVal fields As IFields) As IFields
            Return DatasetPaths.GeodatabaseFields(fields)
        End Function
    End Class

    ''' <summary>
    ''' Friend keeps these functions to this assembly, and as module members they can be called by
    ''' bare name anywhere in RaldeLia.
    ''' </summary>
    Friend Module LORBEVAN_File_Functions
        Public Function RemoveGPPath(ByVal path As String) As String
            Return DatasetPaths.DatasetName(path)
        End Function
        Public Function GetFGDBPath(ByVal path As String) As String
            Return DatasetPaths.GeodatabaseOf(path)
        End Function
        Public Function FGDBCorrectFieldType(ByVal fields As IFields) As IFields
            Return DatasetPaths.GeodatabaseFields(fields)
        End Function
        Public Function MDBCorrectFieldType(ByVal fields As IFields) As IFields
            Return DatasetPaths.GeodatabaseFields(fields)
        End Function
    End Module

    Partial Public NotInheritable Class ET
        Partial Public NotInheritable Class General
            Public Shared Function AfterPathProject_Path(ByVal path As String) As String
                Return DatasetPaths.DatasetName(path)
            End Function
            Public Shared Function PathToName(ByVal path As String) As String
                Return DatasetPaths.GeodatabaseOf(path)
            End Function
            Public Shared Function CreateCustomFields(ByVal fields As IFields) As IFields
                Return DatasetPaths.GeodatabaseFields(fields)
            End Function
            ''' <summary>
            ''' Only the DBF variant filters to shapefile-storable types; the plain
            ''' CreateCustomFields runs the geodatabase required-fields step.
            ''' </summary>
            Public Shared Function CreateCustomFields_DBF(ByVal fields As IFields) As IFields
                Return DatasetPaths.ShapefileFields(fields)
            End Function
        End Class
    End Class
End Namespace
