' The names under which the surface, grid and Z tools (build Thiessen, build TIN, point and vector
' grids, points to points ZM, polylines and polygons ZM to points, Z characteristics) reach the shared
' layer: one-line delegates to the tools' name objects, to DatasetPaths (a dataset's name, the
' geodatabase a path lies in, the kind of workspace that holds it, the fields an output of a kind
' holds), to ShapeValues and to RemoveQuotes (the texts that the tools test for a quote mark by a
' hidden-string key, 41678, they clean as the build Thiessen tool cleans a path holding a quote mark).
' Written once here: the licence key and code of the point grid tool, CleanQuoteMarks (a text without
' ' and "), StripParameterPrefix, GetWorkspace (the kind of geodatabase a path lies in), RemoveMemory
' and ExtractWorkspace (the in-memory part of a path; its workspace as "File" or "Geodatabase"), the
' polygon class checks and IsValidInput (a class of lines or polygons with Z values).
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geoprocessing

Namespace RaldeLia
    Partial Friend Module SurfaceToolNames
        ' LORBEVANBuildTIN
        Public Function GetFullName(ByVal index As Integer) As IGPName
            Return GPFunctionNames.CreateFunctionName(index)
        End Function
        Public Function AliasGet(ByVal path As String) As String
            Return RemoveQuotes(path)
        End Function
        Public Function GetName(ByVal path As String) As String
            Return DatasetPaths.GeodatabaseOf(path)
        End Function
    End Module

    ' LORBEVANPointGridExtents reads the folder it runs from as Installer.Info.DirectoryPath.
    Friend NotInheritable Class Installer
        Friend Shared ReadOnly Property Info() As Microsoft.VisualBasic.ApplicationServices.AssemblyInfo
            Get
                Return My.Application.Info
            End Get
        End Property
    End Class

    Friend NotInheritable Class ETBaglanti
        Public Shared Function ET_GetPathFromTOC(ByVal path As String) As String
            Return RemoveQuotes(path)
        End Function
        Public Shared Function ET_GetLastWord(ByVal path As String) As String
            Return DatasetPaths.DatasetName(path)
        End Function
    End Class

    ' LORBEVANVectorGridExtents
    Partial Friend Module SurfaceToolNames
        Public Function getInMem(ByVal path As String) As String
            Return DatasetPaths.DatasetName(path)
        End Function
        Public Function ET_BufferFileName(ByVal path As String) As String
            Return DatasetPaths.DatasetName(path)
        End Function

        ' LORBEVANVectorGridOrigin
        ''' <summary>A text such as "name=path" without its prefix: what follows the first "=".</summary>
        Public Function StripParameterPrefix(ByVal text As String) As String
            Return text.Substring(text.IndexOf("="c) + 1)
        End Function
    End Module

    ' LORBEVANPointToPointZM
    Friend NotInheritable Class m_metadata
        Public Shared Function toolboxObjectFullName(ByVal index As Integer) As IGPName
            Return GPFunctionNames.CreateFunctionName(index)
        End Function
    End Class

    Friend NotInheritable Class m_globals
        Friend Shared ReadOnly Property m_ET_Application() As My.MyApplication
            Get
                Return My.Application
            End Get
        End Property
    End Class

    Friend NotInheritable Class m_ET_General
        Public Shared Function ReplaceChars(ByVal path As String) As String
            Return CleanQuoteMarks(path)
        End Function
        Public Shared Function GetName(ByVal path As String) As String
            Return DatasetPaths.GeodatabaseOf(path)
        End Function
        Public Shared Function GetNumericFields(ByVal fields As IFields) As IFields
            Return DatasetPaths.ShapefileFields(fields)
        End Function
        Public Shared Function GetTextFields(ByVal fields As IFields) As IFields
            Return DatasetPaths.GeodatabaseFields(fields)
        End Function
    End Class

    ' LORBEVANPolylineZMToPoints
    Partial Friend Module SurfaceToolNames
        ''' <summary>The text without its quote marks (' and ").</summary>
        Public Function CleanQuoteMarks(ByVal text As String) As String
            Return RemoveQuotes(text).Replace("'", "")
        End Function
        Public Function GetCleanVariable(ByVal path As String) As String
            Return CleanQuoteMarks(path)
        End Function
        Public Function IsFeatureClassH3D(ByVal fc As IFeatureClass) As Boolean
            Return ShapeValues.HasZ(fc)
        End Function
        Public Function IsFeatureClassM(ByVal fc As IFeatureClass) As Boolean
            Return ShapeValues.HasM(fc)
        End Function
        ''' <summary>
        ''' The kind of geodatabase a path lies in: "File Geodatabase" (.gdb), "Personal Geodatabase"
        ''' (.mdb), "Enterprise Geodatabase" (another), or "" for a path in a folder (a shapefile).
        ''' </summary>
        Public Function GetWorkspace(ByVal path As String) As String
            Select Case System.IO.Path.GetExtension(DatasetPaths.GeodatabaseOf(path)).ToLowerInvariant()
                Case "" : Return ""
                Case ".gdb" : Return "File Geodatabase"
                Case ".mdb" : Return "Personal Geodatabase"
                Case Else : Return "Enterprise Geodatabase"
            End Select
        End Function
        Public Function CreateFields(ByVal fields As IFields) As IFields
            Return DatasetPaths.GeodatabaseFields(fields)
        End Function
        Public Function FieldsGDB(ByVal fields As IFields) As IFields
            Return DatasetPaths.GeodatabaseFields(fields)
        End Function
    End Module

    Friend NotInheritable Class UTILITY_GP_TOOLS_ARCGIS10_NUMERIC_ID
        Public Shared ReadOnly Property LORBEVANPolylineToPoints_MetaData As String = ResourceText.GetText("LORBEVANPolylineToPoints_MetaData")
    End Class

    ' LORBEVANPolygonZMToPoints
    Friend NotInheritable Class clsETWGeneral
        ''' <summary>The path without its in-memory workspace part (what follows "memory\").</summary>
        Public Shared Function RemoveMemory(ByVal path As String) As String
            Return path.Substring(path.LastIndexOf("memory\", StringComparison.OrdinalIgnoreCase) + "memory\".Length)
        End Function
        ''' <summary>The kind of workspace a path lies in: "File" (a folder), "Geodatabase", or "".</summary>
        Public Shared Function ExtractWorkspace(ByVal path As String) As String
            Select Case DatasetPaths.WorkspaceKind(path)
                Case "FileSystem" : Return "File"
                Case "" : Return ""
                Case Else : Return "Geodatabase"
            End Select
        End Function
        Public Shared Function RemoveShapeFields(ByVal fields As IFields) As IFields
            Return DatasetPaths.ShapefileFields(fields)
        End Function
        Public Shared Function RemoveShapeFieldsGdb(ByVal fields As IFields) As IFields
            Return DatasetPaths.GeodatabaseFields(fields)
        End Function
    End Class

    Friend NotInheritable Class clsETWFeatureClassCheck
        Public Shared Function IsPolygonFClass(ByVal fc As IFeatureClass) As Boolean
            Return fc.ShapeType = ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPolygon
        End Function
        Public Shared Function isZMPolygonFClass(ByVal fc As IFeatureClass) As Boolean
            Return IsPolygonFClass(fc) AndAlso (ShapeValues.HasZ(fc) OrElse ShapeValues.HasM(fc))
        End Function
    End Class

    ' LORBEVANGetZChars
    Partial Public NotInheritable Class Common
        Friend NotInheritable Class GPNames
            Public Shared Function GetFunctionName(ByVal index As Integer) As IGPName
                Return GPFunctionNames.CreateFunctionName(index)
            End Function
        End Class

        Friend NotInheritable Class FieldTools
            Public Shared Function CleanName(ByVal path As String) As String
                Return RemoveQuotes(path)
            End Function
            Public Shared Function GetBaseName(ByVal path As String) As String
                Return DatasetPaths.GeodatabaseOf(path)
            End Function
            Public Shared Function AddChainageFields(ByVal fields As IFields) As IFields
                Return DatasetPaths.ShapefileFields(fields)
            End Function
            Public Shared Function AddSideFields(ByVal fields As IFields) As IFields
                Return DatasetPaths.GeodatabaseFields(fields)
            End Function
        End Class

        Friend NotInheritable Class Checks
            ''' <summary>Whether a class holds polylines or polygons with Z values.</summary>
            Public Shared Function IsValidInput(ByVal fc As IFeatureClass) As Boolean
                Return (fc.ShapeType = ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPolyline OrElse fc.ShapeType = ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPolygon) AndAlso ShapeValues.HasZ(fc)
            End Function
        End Class
    End Class

    ' LORBEVANPointGridOrigin: the key its licence check passes (that of the other tools) and the
    ' licensed code (101), under the names it reads them by.
    Friend NotInheritable Class etKeys
        Public Const etLORBEVANPointGridOrg As Integer = 552988
    End Class

    Friend NotInheritable Class etErrorCode
        Public Const etNoError As Short = 101
    End Class

    Friend NotInheritable Class etSpecialCharacters
        Public Const etSTR_QUOTE As String = ChrW(34)
    End Class

    Partial Friend NotInheritable Class GPHelpers
        Public Shared Function GetIntegerFieldOptions(ByVal fields As IFields) As IFields
            Return DatasetPaths.ShapefileFields(fields)
        End Function
        Public Shared Function GetRemoveFieldOptions(ByVal fields As IFields) As IFields
            Return DatasetPaths.GeodatabaseFields(fields)
        End Function
    End Class

    Partial Public NotInheritable Class ET
        ' LORBEVANBuildThiessen
        Partial Public NotInheritable Class Core
            Public Shared Function ET_PR_CreateGPFunction(ByVal index As Integer) As IGPName
                Return GPFunctionNames.CreateFunctionName(index)
            End Function
            Public Shared Function ET_TX_RemoveQuotes(ByVal path As String) As String
                Return RemoveQuotes(path)
            End Function
            Public Shared Function ET_TX_GetFeatureName(ByVal path As String) As String
                Return DatasetPaths.DatasetName(path)
            End Function
        End Class
    End Class
End Namespace

Namespace VelriVan
    ' LORBEVANPointGridOrigin
    Friend NotInheritable Class etModuleName
        Public Shared Function etToolbox(ByVal index As Integer) As ESRI.ArcGIS.Geoprocessing.IGPName
            Return Global.RaldeLia.GPFunctionNames.CreateFunctionName(index)
        End Function
    End Class

    Friend NotInheritable Class etModuleFunctions
        Public Shared Function etReplaceChars(ByVal path As String) As String
            Return Global.RaldeLia.RemoveQuotes(path)
        End Function
        Public Shared Function etGetPathOrFileName(ByVal path As String) As String
            Return Global.RaldeLia.DatasetPaths.DatasetName(path)
        End Function
    End Class
End Namespace
