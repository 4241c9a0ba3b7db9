' The names under which the tools that build features from points and lines (points to polylines,
' polygons, multipoints and rectangles, polylines to polygons, build polygons, features to rectangles,
' split polylines, connect points) reach the shared layer: one-line delegates to DatasetPaths (a
' dataset's name, the geodatabase a path lies in, the fields an output of a kind holds) and to the
' tools' name objects. Written once here: RemoveInlineVariables
' (a path without its inline variables) and GetCellSizeFromFeatCls (a feature class's cell size).
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geoprocessing

Namespace RaldeLia
    Friend Module BuilderToolNames
        ''' <summary>The path with its inline variables (the %name% parts) taken out.</summary>
        Public Function RemoveInlineVariables(ByVal path As String) As String
            ' Each %...% pair is removed together with what it holds, matching from left to right:
            ' "C:\out\%n%_a.shp" becomes "C:\out\_a.shp", and "a%b%c%d" becomes "ac%d" because the
            ' last % has no partner; "%%" is removed too, and a Nothing path makes Regex.Replace
            ' throw.
            Return System.Text.RegularExpressions.Regex.Replace(path, "%[^%]*%", "")
        End Function

        ''' <summary>
        ''' A feature class's cell size: the shorter side of its extent divided by 250 (the longer side
        ''' when the features lie on one line), the default the host gives a raster of that extent.
        ''' </summary>
        Public Function GetCellSizeFromFeatCls(ByVal fc As IFeatureClass) As Double
            ' Throws InvalidCastException if the class doesn't implement IGeoDataset.
            Dim extent = CType(fc, IGeoDataset).Extent
            ' For an extent 1000 wide and 500 high, the shorter side is 500, giving 500 / 250 = 2.
            Dim side = Math.Min(extent.Width, extent.Height)
            ' Points along a horizontal line give a height of 0, so the width is used instead: a
            ' width of 1000 gives 4; if both sides are 0, as for a single point, the result is 0.
            If side = 0 Then side = Math.Max(extent.Width, extent.Height)
            Return side / 250
        End Function

        ' LORBEVANPointToPolyline
        Public Function ValidatePersonalGdbFields(ByVal fields As IFields) As IFields
            ' The personal and file geodatabase validators return the same geodatabase field set.
            Return DatasetPaths.GeodatabaseFields(fields)
        End Function
        Public Function ValidateFileGdbFields(ByVal fields As IFields) As IFields
            Return DatasetPaths.GeodatabaseFields(fields)
        End Function

        ' LORBEVANPointsToPolygons
        Public Function _AddDoubleSlashToPath(ByVal path As String) As String
            ' Returns the dataset name; no slashes are doubled here.
            Return DatasetPaths.DatasetName(path)
        End Function
        Public Function _RetrieveFirstWordOfPathWithoutSlashes(ByVal path As String) As String
            ' Returns the geodatabase that holds the path, not the path's first word.
            Return DatasetPaths.GeodatabaseOf(path)
        End Function
        ''' <summary>
        ''' _ResetFieldsToDefault gives the shapefile field set and _ResetFieldsToNone the
        ''' geodatabase set.
        ''' </summary>
        Public Function _ResetFieldsToDefault(ByVal fields As IFields) As IFields
            Return DatasetPaths.ShapefileFields(fields)
        End Function
        Public Function _ResetFieldsToNone(ByVal fields As IFields) As IFields
            Return DatasetPaths.GeodatabaseFields(fields)
        End Function

        ' LORBEVANBuildPolygons
        Public Function GetTypeName(ByVal path As String) As String
            Return DatasetPaths.GeodatabaseOf(path)
        End Function
        ''' <summary>
        ''' FNone gives the shapefile field set and FPolygonPointLine the geodatabase set.
        ''' </summary>
        Public Function FNone(ByVal fields As IFields) As IFields
            Return DatasetPaths.ShapefileFields(fields)
        End Function
        Public Function FPolygonPointLine(ByVal fields As IFields) As IFields
            Return DatasetPaths.GeodatabaseFields(fields)
        End Function

        ' LORBEVANPointToMultipoint
        Public Function GeodatabaseNameCheck(ByVal path As String) As String
            Return DatasetPaths.DatasetName(path)
        End Function
        Public Function GetWorkspacename(ByVal path As String) As String
            Return DatasetPaths.GeodatabaseOf(path)
        End Function
        Public Function GetPointIDFields(ByVal fields As IFields) As IFields
            Return DatasetPaths.ShapefileFields(fields)
        End Function
        Public Function GetNoNewFields(ByVal fields As IFields) As IFields
            Return DatasetPaths.GeodatabaseFields(fields)
        End Function

        ' LORBEVANSplitPolylines
        Public ReadOnly Property g_pExt() As My.MyApplication
            Get
                ' My.Application of this project, not the host's application.
                Return My.Application
            End Get
        End Property
        Public Function ETSeparateGPString(ByVal path As String) As String
            Return DatasetPaths.DatasetName(path)
        End Function
        Public Function ETGetFileNameFromPath(ByVal path As String) As String
            Return DatasetPaths.GeodatabaseOf(path)
        End Function
        Public Function ETAppendCalculateFields(ByVal fields As IFields) As IFields
            Return DatasetPaths.ShapefileFields(fields)
        End Function
        Public Function ETAppendPolylineFields(ByVal fields As IFields) As IFields
            Return DatasetPaths.GeodatabaseFields(fields)
        End Function
    End Module

    Friend NotInheritable Class ModGPFunctionFactory
        ''' <summary>
        ''' Like every other function-name alias here, this passes the index through unchanged, so
        ''' the same index gives the same name.
        ''' </summary>
        Public Shared Function _CreateFunctionName(ByVal index As Integer) As IGPName
            Return GPFunctionNames.CreateFunctionName(index)
        End Function
    End Class

    Friend NotInheritable Class Plugin
        Public Shared Function GetFunctionName(ByVal index As Integer) As IGPName
            Return GPFunctionNames.CreateFunctionName(index)
        End Function
    End Class

    Friend NotInheritable Class ModFunctionNames
        Public Shared Function GPFunctionNameGet(ByVal index As Integer) As IGPName
            Return GPFunctionNames.CreateFunctionName(index)
        End Function
    End Class

    Friend NotInheritable Class LORBEVANFunctionFactory
        Public Shared Function GetFunctionName(ByVal index As Integer) As IGPName
            Return GPFunctionNames.CreateFunctionName(index)
        End Function
    End Class

    Friend NotInheritable Class GPDataHelper
        Public Shared Function CleanPath(ByVal path As String) As String
            Return DatasetPaths.DatasetName(path)
        End Function
        Public Shared Function GetWorkspaceType(ByVal path As String) As String
            Return DatasetPaths.GeodatabaseOf(path)
        End Function
        Public Shared Function PrepareShapefileFields(ByVal fields As IFields) As IFields
            Return DatasetPaths.ShapefileFields(fields)
        End Function
        Public Shared Function PrepareGeodatabaseFields(ByVal fields As IFields) As IFields
            Return DatasetPaths.GeodatabaseFields(fields)
        End Function
    End Class

    Partial Public NotInheritable Class ET
        Partial Public NotInheritable Class GeodatabaseTools
            ''' <summary>
            ''' Returns the dataset name, while GetFileNameWithoutExtension below returns the
            ''' geodatabase; no extension is removed here.
            ''' </summary>
            Public Shared Function ConvertGeodatabasePath(ByVal path As String) As String
                Return DatasetPaths.DatasetName(path)
            End Function
            Public Shared Function GetFileNameWithoutExtension(ByVal path As String) As String
                Return DatasetPaths.GeodatabaseOf(path)
            End Function
            Public Shared Function FieldExcludeStandardID1(ByVal fields As IFields) As IFields
                Return DatasetPaths.ShapefileFields(fields)
            End Function
            Public Shared Function FieldExcludeStandardID2(ByVal fields As IFields) As IFields
                Return DatasetPaths.GeodatabaseFields(fields)
            End Function
        End Class
    End Class
End Namespace

' LORBEVANBuildPolygons and LORBEVANFeaturesToRectangles reach these from the global namespace.
Partial Public NotInheritable Class EngineGeoWizards10
    ''' <summary>
    ''' Outside namespace RaldeLia, hence the Global.RaldeLia qualifier; it returns the dataset name
    ''' and doubles no backslashes.
    ''' </summary>
    Public Shared Function DoubleBackslash(ByVal path As String) As String
        Return Global.RaldeLia.DatasetPaths.DatasetName(path)
    End Function
End Class

Partial Public NotInheritable Class ModETGlobals
    Public Shared Function CreateTableRefName(ByVal path As String) As String
        Return Global.RaldeLia.DatasetPaths.DatasetName(path)
    End Function
    Public Shared Function UnqualifiedTableNameGet(ByVal path As String) As String
        Return Global.RaldeLia.DatasetPaths.GeodatabaseOf(path)
    End Function
    Public Shared Function EditableOrRequiredFieldsListGet(ByVal fields As IFields) As IFields
        Return Global.RaldeLia.DatasetPaths.ShapefileFields(fields)
    End Function
    Public Shared Function EditableFieldsListGet(ByVal fields As IFields) As IFields
        Return Global.RaldeLia.DatasetPaths.GeodatabaseFields(fields)
    End Function
End Class

' LORBEVANPolylineToPolygon reaches these as NORLATRO.*, LORBEVANSplitPolylinesBasic as gp_core10.Mod_Tablas.*.
Namespace NorlaTro
    Friend Module PathFunctions
        ''' <summary>
        ''' VB lifts module members to their namespace and ignores case in names, so
        ''' NORLATRO.ReplaceArcPath also reaches this function.
        ''' </summary>
        Public Function ReplaceArcPath(ByVal path As String) As String
            Return Global.RaldeLia.DatasetPaths.DatasetName(path)
        End Function
        Public Function GetWorkspaceFromPath(ByVal path As String) As String
            Return Global.RaldeLia.DatasetPaths.GeodatabaseOf(path)
        End Function
        Public Function GetFilteredFields(ByVal fields As IFields) As IFields
            Return Global.RaldeLia.DatasetPaths.ShapefileFields(fields)
        End Function
        Public Function GetValidatedFields(ByVal fields As IFields) As IFields
            Return Global.RaldeLia.DatasetPaths.GeodatabaseFields(fields)
        End Function
    End Module
End Namespace

Namespace gp_core10
    Friend Module Mod_Tablas
        ''' <summary>
        ''' Returns the dataset name; no characters are replaced here.
        ''' </summary>
        Public Function TES_CambiarCaracter(ByVal path As String) As String
            Return Global.RaldeLia.DatasetPaths.DatasetName(path)
        End Function
        Public Function TES_Carpeta(ByVal path As String) As String
            Return Global.RaldeLia.DatasetPaths.GeodatabaseOf(path)
        End Function
        ''' <summary>
        ''' TES_Campos gives the shapefile field set and ETG_Campos the geodatabase set.
        ''' </summary>
        Public Function TES_Campos(ByVal fields As IFields) As IFields
            Return Global.RaldeLia.DatasetPaths.ShapefileFields(fields)
        End Function
        Public Function ETG_Campos(ByVal fields As IFields) As IFields
            Return Global.RaldeLia.DatasetPaths.GeodatabaseFields(fields)
        End Function
    End Module
End Namespace
