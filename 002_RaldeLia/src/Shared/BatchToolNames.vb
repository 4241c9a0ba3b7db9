' The names under which the batch, merge and TIN/ZM tools (batch erase and clip, batch drop ZM, merge
' multi, advanced merge, analyze TIN, interpolate contours, ESRI TIN to polygons Z, points to
' polylines and polygons ZM, shapes to shapes Z) reach the shared layer: one-line delegates to the
' tools' name objects, to DatasetPaths (a dataset's name, the geodatabase a path lies in, the fields an
' output of a kind holds), RemoveQuotes (the texts the tools test for a quote mark by a hidden-string
' key, cleaned as the other tools clean them), LayerMeasures, SameSpatialReference and ShapeValues.
' Written once here: the check that a class holds polygons with Z values (a TIN's triangles).
Imports System.Runtime.CompilerServices
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing

Namespace RaldeLia
    ' LORBEVANBatchErase
    Friend NotInheritable Class Info
        ''' <summary>
        ''' Every function-name alias in these files passes the index straight to
        ''' GPFunctionNames.CreateFunctionName, so all of them give the same name for the same
        ''' index.
        ''' </summary>
        Public Shared Function info_Renamed(ByVal index As Integer) As IGPName
            Return GPFunctionNames.CreateFunctionName(index)
        End Function
    End Class

    ''' <summary>
    ''' A Module, so the &lt;Extension&gt; methods below are allowed and its other members can be
    ''' called without qualification anywhere in RaldeLia.
    ''' </summary>
    Friend Module BatchToolNames
        ' LORBEVANMergeMulti
        Public Function GPFunction(ByVal index As Integer) As IGPName
            Return GPFunctionNames.CreateFunctionName(index)
        End Function

        ' LORBEVANAnalyzeTIN
        Public Function GetLocalFullName(ByVal index As Integer) As IGPName
            Return GPFunctionNames.CreateFunctionName(index)
        End Function

        ' LORBEVANInterpolateContours
        Public Function CreateToolName(ByVal index As Integer) As IGPName
            Return GPFunctionNames.CreateFunctionName(index)
        End Function
        ''' <summary>
        ''' Returns My.Application, this project's own application object, not the host's
        ''' application that the other name files return.
        ''' </summary>
        Public ReadOnly Property gMyAddins() As My.MyApplication
            Get
                Return My.Application
            End Get
        End Property
        Public Function OleDBTableName(ByVal path As String) As String
            ' Strips quotes as RemoveQuotes does; nothing here treats the path as a table name.
            Return RemoveQuotes(path)
        End Function
        Public Function FreeCurvesName(ByVal path As String) As String
            Return DatasetPaths.GeodatabaseOf(path)
        End Function
        <Extension>
        Public Function Add_User_ArcSDE_ESRI(ByVal fields As IFieldsEdit) As IFields
            Return DatasetPaths.GeodatabaseFields(fields)
        End Function
        <Extension>
        Public Function Add_User_ArcSDE_ESRI_2009(ByVal fields As IFieldsEdit) As IFields
            Return DatasetPaths.ShapefileFields(fields)
        End Function

        ' LORBEVANPointToPolylineZM
        Public Function ET_SteuerungsString(ByVal path As String) As String
            Return RemoveQuotes(path)
        End Function
        Public Function LORBEVAN_FName(ByVal path As String) As String
            Return DatasetPaths.GeodatabaseOf(path)
        End Function
        ''' <summary>
        ''' Returns the shapefile field set, not a Boolean.
        ''' </summary>
        Public Function IsShapeField(ByVal fields As IFields) As IFields
            Return DatasetPaths.ShapefileFields(fields)
        End Function
        ''' <summary>
        ''' Returns the geodatabase field set, not the result of a test.
        ''' </summary>
        Public Function ETIsMeterageField(ByVal fields As IFields) As IFields
            Return DatasetPaths.GeodatabaseFields(fields)
        End Function

        ' LORBEVANShapeToShapeZ
        Public Function GetMacroName(ByVal path As String) As String
            Return DatasetPaths.GeodatabaseOf(path)
        End Function
        <Extension>
        Public Function ET_AddZAttribute(ByVal fields As IFieldsEdit) As IFields
            Return DatasetPaths.ShapefileFields(fields)
        End Function
        <Extension>
        Public Function ET_MZ_AddZAttribute(ByVal fields As IFieldsEdit) As IFields
            Return DatasetPaths.GeodatabaseFields(fields)
        End Function
    End Module

    ' LORBEVANShapeToShapeZ
    Friend NotInheritable Class ET_Base
        ''' <summary>
        ''' Differs from GetMacroName in BatchToolNames by one letter and in result: this one strips
        ''' quotes, while GetMacroName returns the geodatabase of a path.
        ''' </summary>
        Public Shared Function GetMicroName(ByVal path As String) As String
            Return RemoveQuotes(path)
        End Function
    End Class

    ' LORBEVANAdvancedMerge
    Friend NotInheritable Class FunctionNames
        Public Shared Function GetFunctionName(ByVal index As Integer) As IGPName
            Return GPFunctionNames.CreateFunctionName(index)
        End Function
    End Class

    Partial Friend NotInheritable Class GPHelpers
        Public Shared Function FixQuotes(ByVal path As String) As String
            Return RemoveQuotes(path)
        End Function
        Public Shared Function GetOutputType(ByVal path As String) As String
            Return DatasetPaths.GeodatabaseOf(path)
        End Function
        ''' <summary>
        ''' PrepareFieldsA gives the geodatabase field set and PrepareFieldsB the shapefile set.
        ''' </summary>
        Public Shared Function PrepareFieldsA(ByVal fields As IFields) As IFields
            Return DatasetPaths.GeodatabaseFields(fields)
        End Function
        Public Shared Function PrepareFieldsB(ByVal fields As IFields) As IFields
            Return DatasetPaths.ShapefileFields(fields)
        End Function
    End Class

    Friend NotInheritable Class SpatialHelpers
        Public Shared Function GetDefaultTolerance(ByVal fc As IFeatureClass) As Double
            ' Delegates to LayerMeasures, so this alias and any direct call of DefaultTolerance
            ' give the same value for the same class.
            Return LayerMeasures.DefaultTolerance(fc)
        End Function
        Public Shared Function SameSpatialReference(ByVal a As ISpatialReference, ByVal b As ISpatialReference) As Boolean
            ' Calls DatasetPathFunctions, not DatasetPaths like its neighbours, and returns that
            ' function's comparison of a and b unchanged.
            Return DatasetPathFunctions.SameSpatialReference(a, b)
        End Function
    End Class

    ' LORBEVANAnalyzeTIN
    Friend NotInheritable Class ET_GPstring
        Public Shared Function ShortToLongPath(ByVal path As String) As String
            Return RemoveQuotes(path)
        End Function
        Public Shared Function ParseFolderName(ByVal path As String) As String
            Return DatasetPaths.GeodatabaseOf(path)
        End Function
        Public Shared Function GDB_Polygon_Fields(ByVal fields As IFields) As IFields
            Return DatasetPaths.GeodatabaseFields(fields)
        End Function
        ''' <summary>
        ''' The GDB and PGDB names both return the geodatabase field set; there is no separate
        ''' variant for personal geodatabases here.
        ''' </summary>
        Public Shared Function PGDB_Polygon_Fields(ByVal fields As IFields) As IFields
            Return DatasetPaths.GeodatabaseFields(fields)
        End Function
    End Class

    Friend NotInheritable Class LORBEVANFeatureClass
        ''' <summary>Whether a class is a surface the tool takes: the TIN check of String_Generales (its error text is the same).</summary>
        Public Shared Function IsMultiPatchFeatureClass(ByVal fc As IFeatureClass) As Boolean
            ' Forwards to Fast_CheckClassFC, so a multipatch class returns False despite this
            ' method's name; only polygon classes with Z pass.
            Return String_Generales.Fast_CheckClassFC(fc)
        End Function
    End Class

    ' LORBEVANInterpolateContours
    Friend NotInheritable Class String_Generales
        ''' <summary>Whether a class holds polygons with Z values (the triangles of a TIN).</summary>
        Public Shared Function Fast_CheckClassFC(ByVal fc As IFeatureClass) As Boolean
            ' AndAlso stops at the first False, so Nothing returns False without ShapeType being
            ' read, and HasZ is asked only of polygon classes; a polyline class with Z, or a
            ' polygon class without Z, returns False.
            Return fc IsNot Nothing AndAlso fc.ShapeType = esriGeometryType.esriGeometryPolygon AndAlso ShapeValues.HasZ(fc)
        End Function
    End Class

    ' LORBEVANPointToPolylineZM
    Friend NotInheritable Class LORBEVAN_Tbx_Manager
        Public Shared Function ET_GetGPFunctionName(ByVal index As Integer) As IGPName
            Return GPFunctionNames.CreateFunctionName(index)
        End Function
    End Class

    ' LORBEVANEsriTINToPolygonZ
    Partial Friend NotInheritable Class ET_String
        Public Shared Function CleanString(ByVal text As String) As String
            ' Goes through CleanQuoteMarks rather than the RemoveQuotes used by the other quote
            ' aliases.
            Return CleanQuoteMarks(text)
        End Function
        Public Shared Function ExtractFileNameFromPath(ByVal path As String) As String
            ' Returns the geodatabase that the path lies in; no file name is extracted here.
            Return DatasetPaths.GeodatabaseOf(path)
        End Function
    End Class

    ' LORBEVANMergeMulti
    Friend NotInheritable Class ET_Gen
        Public Shared Function FLBGetFields(ByVal fields As IFields) As IFields
            Return DatasetPaths.GeodatabaseFields(fields)
        End Function
    End Class

    Friend NotInheritable Class ET_ADO
        Public Shared Function ADOGetFields(ByVal fields As IFields) As IFields
            Return DatasetPaths.ShapefileFields(fields)
        End Function
    End Class
End Namespace

' LORBEVANMergeMulti
Namespace ET_Extension.VelriVan
    Friend NotInheritable Class ET_BASE
        Friend NotInheritable Class Base
            ''' <summary>
            ''' Global.RaldeLia is required because the namespace ET_Extension.VelriVan lies outside
            ''' RaldeLia.
            ''' </summary>
            Public Shared Function ET_Decode(ByVal path As String) As String
                Return Global.RaldeLia.RemoveQuotes(path)
            End Function
            Public Shared Function ET_MinName(ByVal fc As IFeatureClass) As String
                ' Gets the class's name from MergeToolNames, unlike its neighbours, which go to
                ' RemoveQuotes and DatasetPaths.
                Return Global.RaldeLia.MergeToolNames.GP_FeatureClassName(fc)
            End Function
            Public Shared Function ET_MinPathNameFromName(ByVal path As String) As String
                Return Global.RaldeLia.DatasetPaths.GeodatabaseOf(path)
            End Function
        End Class
    End Class
End Namespace

' LORBEVANPointToPolylineZM
Namespace RaldeLia
    Friend NotInheritable Class Localize_ET
        ''' <summary>
        ''' The initializer runs once, the first time Localize_ET is used, and the text is kept
        ''' afterwards, so later changes to the resource text aren't picked up.
        ''' </summary>
        Public Shared ReadOnly Property LS_ET_PointToPolylineZM As String = ResourceText.GetText("LS_ET_PointToPolylineZM")
    End Class
End Namespace
