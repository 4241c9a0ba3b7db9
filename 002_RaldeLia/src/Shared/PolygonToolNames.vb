' The names under which the polygon tools (aggregate, partition, centerlines, adjacency, polygon to
' polyline advanced, smooth polygons, smooth T-spline, transfer attributes, disperse points, points to
' pie segments) reach the shared layer: one-line delegates to the tools' name objects
' (GPFunctionNames; GPToolNames.GetToolName), to DatasetPaths (a path's dataset name, the geodatabase it lies in, the fields an
' output of a kind holds), LayerMeasures.DefaultTolerance and SameSpatialReference. Written once here:
' the licensed level's name (SecurityLevels), FindCoOwnerFields (each field's name under its alias) and
' GetFeatureClassNameFromPath (the field rules an output path takes, by the geodatabase it lies in).
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing

Namespace RaldeLia
    ''' <summary>The level that the core's licence check returns for a licence (ET_Torbi's licensed code).</summary>
    Public Enum SecurityLevels
        ''' <summary>
        ''' The only named level. A licence result compared with SecurityLevels.Platinum must equal
        ''' 101 to match. Any other number still converts to this enum, just without a name.
        ''' </summary>
        Platinum = 101
    End Enum

    ''' <summary>The factory's numbers of the tools that reach them by name.</summary>
    Public Enum ETStdNames
        ''' <summary>
        ''' The only named index. Its value 88 is what reaches CreateFunctionName when this member
        ''' is passed to ETSystemFunctions.GetStdName.
        ''' </summary>
        LORBEVANDispersePoints = 88
    End Enum

    Partial Public Class LORBEVANFactory
        ''' <summary>
        ''' LORBEVANFactory and LORBEVANFunctionFactory give the same name for the same index,
        ''' because both pass the index unchanged to GPFunctionNames.CreateFunctionName. Nothing
        ''' here checks the range, so whatever that method does with an unknown index happens here
        ''' too.
        ''' </summary>
        Friend Shared Function CreateFunctionName(ByVal index As Integer) As IGPName
            Return GPFunctionNames.CreateFunctionName(index)
        End Function
    End Class

    Partial Friend NotInheritable Class LORBEVANFunctionFactory
        Public Shared Function CreateFunctionName(ByVal index As Integer) As IGPName
            Return GPFunctionNames.CreateFunctionName(index)
        End Function
    End Class

    ' LORBEVANSmoothPolygonsBS imports the core's namespace as ETGW, which the class ETgw hides there.
    Partial Friend NotInheritable Class ETgw
        ''' <summary>
        ''' Adds no members, so it behaves as the core's class. The Global prefix is required:
        ''' inside ETgw the bare name ETGW_Core would name this nested class itself, which would
        ''' then inherit from itself.
        ''' </summary>
        Public Class ETGW_Core
            Inherits Global.etgw_100_92.ETGW_Core
        End Class
        ''' <summary>
        ''' A second name for the same behaviour. It inherits ETGW_Core unchanged, so code that
        ''' writes the ...Class form of the name builds an equivalent object.
        ''' </summary>
        Public Class ETGW_CoreClass
            Inherits ETGW_Core
        End Class
    End Class

    Partial Friend Module GPFunctionNames
        ''' <summary>
        ''' The initializer runs once, when the module's shared members are first used. The text is
        ''' then fixed for the process, and a later change in ResourceText is not seen here.
        ''' </summary>
        Public ReadOnly Property ConvertPolygonToPolyline As String = ResourceText.GetText("ConvertPolygonToPolyline")
    End Module

    ''' <summary>
    ''' A module's members are in scope without the module's name, so code in RaldeLia calls these
    ''' as bare functions. Each of the two groups below maps CreateFunctionName plus the same four
    ''' DatasetPaths members under different names.
    ''' </summary>
    Friend Module PolygonToolNames
        ' LORBEVANSmoothPolygonsBS
        Public Function createFullName(ByVal index As Integer) As IGPName
            Return GPFunctionNames.CreateFunctionName(index)
        End Function
        Public Function ET_GetUncRoot(ByVal path As String) As String
            ' Returns DatasetName's result unchanged. Every DatasetName delegate in this file
            ' gives the same string for the same path, so names obtained by different tools
            ' compare equal.
            Return DatasetPaths.DatasetName(path)
        End Function
        Public Function ET_GetDirPath(ByVal path As String) As String
            ' GPFieldHelper.GetFeatureClassNameFromPath reads an empty result from GeodatabaseOf
            ' as "not in a geodatabase". Callers can make the same test on this value.
            Return DatasetPaths.GeodatabaseOf(path)
        End Function
        Public Function CheckForCField(ByVal fields As IFields) As IFields
            ' The shapefile form of the fields. CheckForBField is the geodatabase form; the two
            ' differ only in which DatasetPaths member builds the result.
            Return DatasetPaths.ShapefileFields(fields)
        End Function
        Public Function CheckForBField(ByVal fields As IFields) As IFields
            Return DatasetPaths.GeodatabaseFields(fields)
        End Function

        ' LORBEVANPointsToPieSegments
        Public Function ETName(ByVal index As Integer) As IGPName
            Return GPFunctionNames.CreateFunctionName(index)
        End Function
        Public Function LORBEVANTrimQuotes(ByVal path As String) As String
            Return DatasetPaths.DatasetName(path)
        End Function
        Public Function LORBEVANGetFileNameOnly(ByVal path As String) As String
            Return DatasetPaths.GeodatabaseOf(path)
        End Function
        Public Function LORBEVANRemoveNotNumericFields(ByVal fields As IFields) As IFields
            ' Returns the same fields as CheckForCField for the same input. A change to
            ' ShapefileFields reaches every shapefile-form delegate in this file at once.
            Return DatasetPaths.ShapefileFields(fields)
        End Function
        Public Function LORBEVANRemoveNotTextFields(ByVal fields As IFields) As IFields
            Return DatasetPaths.GeodatabaseFields(fields)
        End Function
    End Module

    ' LORBEVANAggregatePolygons
    Partial Public NotInheritable Class ET_Basic
        Public Shared Function CleanFC(ByVal path As String) As String
            Return DatasetPaths.DatasetName(path)
        End Function
        Public Shared Function GetFcNameFromPath(ByVal path As String) As String
            Return DatasetPaths.GeodatabaseOf(path)
        End Function
        Public Shared Function GetLevelGroupFields(ByVal fields As IFields) As IFields
            Return DatasetPaths.ShapefileFields(fields)
        End Function
        Public Shared Function GetBoundaryGroupFields(ByVal fields As IFields) As IFields
            Return DatasetPaths.GeodatabaseFields(fields)
        End Function
    End Class

    ' LORBEVANPartitionPolygons
    Partial Public NotInheritable Class ET
        Public Shared Function RemoveTextDelimeters(ByVal path As String) As String
            Return DatasetPaths.DatasetName(path)
        End Function
        Public Shared Function ReturnDirectoryPathForFileGDB(ByVal path As String) As String
            Return DatasetPaths.GeodatabaseOf(path)
        End Function
        Public Shared Function AddIntersectGUIDFields(ByVal fields As IFields) As IFields
            Return DatasetPaths.ShapefileFields(fields)
        End Function
        Public Shared Function AddIntersectGUIDAndOverlapAreaFields(ByVal fields As IFields) As IFields
            Return DatasetPaths.GeodatabaseFields(fields)
        End Function
        Partial Public NotInheritable Class VelriVanClass
            ''' <summary>
            ''' A shared auto-property initializer: the text is read from ResourceText once, when
            ''' VelriVanClass's shared members are first used.
            ''' </summary>
            Public Shared ReadOnly Property GUID_Fieldselector As String = ResourceText.GetText("GUID_Fieldselector")
        End Class
    End Class

    Friend NotInheritable Class ET_Geoprocessing_Helper
        Public Shared Function InitialDatasetsProjectionMatch(ByVal a As ISpatialReference, ByVal b As ISpatialReference) As Boolean
            ' Passes a and b in the same order and returns SameSpatialReference's Boolean
            ' unchanged. SpatialReferences.ExtentOfSpatialReferencesEqual therefore gives the same
            ' answer for the same pair.
            Return SameSpatialReference(a, b)
        End Function
    End Class

    ' LORBEVANCreateCenterlines
    Partial Public NotInheritable Class functions
        Public Shared Function ReplacePathSlash(ByVal path As String) As String
            Return DatasetPaths.DatasetName(path)
        End Function
        Public Shared Function GetValueAfterSeparator(ByVal path As String) As String
            Return DatasetPaths.GeodatabaseOf(path)
        End Function
        Public Shared Function CreateFieldsMemory(ByVal fields As IFields) As IFields
            Return DatasetPaths.ShapefileFields(fields)
        End Function
        Public Shared Function CreateFields(ByVal fields As IFields) As IFields
            Return DatasetPaths.GeodatabaseFields(fields)
        End Function
    End Class

    ' LORBEVANDispersePoints
    Partial Friend NotInheritable Class LORBEVANTools
        Public Shared Function CleanString(ByVal path As String) As String
            Return DatasetPaths.DatasetName(path)
        End Function
        Public Shared Function GetNameFromPath(ByVal path As String) As String
            Return DatasetPaths.GeodatabaseOf(path)
        End Function
        Public Shared Function CreateGPDispersePointsFieldList(ByVal fields As IFields) As IFields
            Return DatasetPaths.ShapefileFields(fields)
        End Function
        Public Shared Function CreateGPDispersePointsFieldList2(ByVal fields As IFields) As IFields
            Return DatasetPaths.GeodatabaseFields(fields)
        End Function
    End Class

    Friend NotInheritable Class ETSystemFunctions
        Public Shared Function GetStdName(ByVal index As ETStdNames) As IGPName
            ' The enum argument widens implicitly to the Integer parameter. Any ETStdNames value,
            ' named or cast from a number, is passed on as its underlying number.
            Return GPFunctionNames.CreateFunctionName(index)
        End Function
    End Class

    Friend NotInheritable Class ETModGlobals
        Public Shared ReadOnly Property pExtension As My.MyApplication
            Get
                ' Returns My.Application on each read; nothing is stored in this class.
                Return My.Application
            End Get
        End Property
    End Class

    ' LORBEVANPolygonToPolylineAdvanced
    Friend NotInheritable Class LORBEVAN_Functions
        Public Shared Function JoinServer(ByVal path As String) As String
            Return DatasetPaths.DatasetName(path)
        End Function
        Public Shared Function GetNameFromPath(ByVal path As String) As String
            Return DatasetPaths.GeodatabaseOf(path)
        End Function
        Public Shared Function ShapeFileFields(ByVal fields As IFields) As IFields
            Return DatasetPaths.ShapefileFields(fields)
        End Function
        Public Shared Function FileGeodatabaseFields(ByVal fields As IFields) As IFields
            Return DatasetPaths.GeodatabaseFields(fields)
        End Function
    End Class

    Friend NotInheritable Class g_ZUG_Functions
        Public Shared Function GetLinearUnitToMeter(ByVal fc As IFeatureClass) As Double
            ' The value is LayerMeasures.DefaultTolerance(fc) exactly as it comes back; this
            ' method applies no unit conversion.
            Return LayerMeasures.DefaultTolerance(fc)
        End Function
    End Class

    ' LORBEVANSmoothTSpline
    Friend NotInheritable Class ET_BaseTools
        Friend NotInheritable Class ET_Base_File
            Public Shared Function StringReplace(ByVal path As String) As String
                Return DatasetPaths.DatasetName(path)
            End Function
            Public Shared Function StringPath(ByVal path As String) As String
                Return DatasetPaths.GeodatabaseOf(path)
            End Function
            Public Shared Function CloneFieldsAndDeleteOID(ByVal fields As IFields) As IFields
                Return DatasetPaths.ShapefileFields(fields)
            End Function
            Public Shared Function CloneFields(ByVal fields As IFields) As IFields
                Return DatasetPaths.GeodatabaseFields(fields)
            End Function
        End Class
    End Class

    ' LORBEVANTransferAttributes
    Friend NotInheritable Class GPFunctionFactoryHelper
        Public Shared Function GetFunctionName(ByVal index As Integer) As IGPName
            ' Gives the same name for the same index as every other CreateFunctionName delegate in
            ' this file.
            Return GPFunctionNames.CreateFunctionName(index)
        End Function
    End Class

    Friend NotInheritable Class SpatialReferences
        Public Shared Function ExtentOfSpatialReferencesEqual(ByVal a As ISpatialReference, ByVal b As ISpatialReference) As Boolean
            ' Gives the same answer as ET_Geoprocessing_Helper.InitialDatasetsProjectionMatch for
            ' the same pair, because both return SameSpatialReference(a, b).
            Return SameSpatialReference(a, b)
        End Function
    End Class

    Friend NotInheritable Class GPFieldHelper
        Public Shared Function Unqualify(ByVal path As String) As String
            ' One more DatasetName delegate. Its result matches ET_GetEnv, CleanString and the
            ' others for the same path.
            Return DatasetPaths.DatasetName(path)
        End Function
        ''' <summary>The field rules that an output path takes: "nooverride" for a shapefile, "ignorelength" in a geodatabase.</summary>
        Public Shared Function GetFeatureClassNameFromPath(ByVal path As String) As String
            ' Only an empty GeodatabaseOf result gives "nooverride"; any non-empty one, whatever
            ' geodatabase it names, gives "ignorelength". VB's string = treats Nothing as equal to
            ' "", so a Nothing result also gives "nooverride".
            Return If(DatasetPaths.GeodatabaseOf(path) = "", "nooverride", "ignorelength")
        End Function
        Public Shared Function SetOutPutFields(ByVal fields As IFields) As IFields
            Return DatasetPaths.ShapefileFields(fields)
        End Function
        Public Shared Function SetOutPutFieldsNoLength(ByVal fields As IFields) As IFields
            Return DatasetPaths.GeodatabaseFields(fields)
        End Function

        ''' <summary>Puts each field's name into aliasToName under its alias (a field here is known by its name); returns the fields.</summary>
        Public Shared Function FindCoOwnerFields(ByVal fields As IFields, ByVal aliasToName As Dictionary(Of String, String)) As IFields
            ' Key and value are both the field's Name, so each entry maps a name to itself. The
            ' indexer overwrites, so a name already in aliasToName is replaced rather than
            ' throwing as Add would. With FieldCount 0 the loop never runs and aliasToName is left
            ' as it was. A Nothing fields throws at FieldCount.
            For i = 0 To fields.FieldCount - 1
                aliasToName(fields.Field(i).Name) = fields.Field(i).Name
            Next
            ' Returns the same IFields it was given, unchanged; only aliasToName is filled.
            Return fields
        End Function
    End Class
End Namespace

' LORBEVANPartitionPolygons reaches the tools' names as ETGW_Common.ET_Common.
Namespace ETGW_Common
    Friend NotInheritable Class ET_Common
        Public Shared Function GetFunctionName(ByVal index As Integer) As ESRI.ArcGIS.Geoprocessing.IGPName
            ' The Global prefix makes the path resolve from the root namespace, since this code
            ' lies in ETGW_Common, outside RaldeLia.
            Return Global.RaldeLia.GPFunctionNames.CreateFunctionName(index)
        End Function
    End Class
End Namespace

' LORBEVANPolygonAdjacency
Partial Public NotInheritable Class AO
    Partial Public NotInheritable Class Assistant
        Public Shared Function GetGPName(ByVal index As Integer) As ESRI.ArcGIS.esriSystem.IName
            ' Returns the same object viewed through IName. The cast throws InvalidCastException
            ' when the returned name object does not implement IName.
            Return CType(Global.RaldeLia.GPFunctionNames.CreateFunctionName(index), ESRI.ArcGIS.esriSystem.IName)
        End Function
    End Class
End Class

Partial Public NotInheritable Class ClsMain
    Public Shared Function ET_GetEnv(ByVal path As String) As String
        ' ClsMain lies outside RaldeLia, so each call here is written with Global.RaldeLia to
        ' reach DatasetPaths.
        Return Global.RaldeLia.DatasetPaths.DatasetName(path)
    End Function
    Public Shared Function ET_GetNameFromPath(ByVal path As String) As String
        Return Global.RaldeLia.DatasetPaths.GeodatabaseOf(path)
    End Function
    Public Shared Function ET_clsGW_Core_IsValidLinkSearchFieldName(ByVal fields As ESRI.ArcGIS.Geodatabase.IFields) As ESRI.ArcGIS.Geodatabase.IFields
        Return Global.RaldeLia.DatasetPaths.ShapefileFields(fields)
    End Function
    Public Shared Function ET_clsGW_Core_IsValidLinkRelationFieldName(ByVal fields As ESRI.ArcGIS.Geodatabase.IFields) As ESRI.ArcGIS.Geodatabase.IFields
        Return Global.RaldeLia.DatasetPaths.GeodatabaseFields(fields)
    End Function
End Class

Partial Public Module StringLookups
    ''' <summary>
    ''' Read from ResourceText once, when StringLookups is first used. As a public module member in
    ''' the root namespace, it is reachable as a bare cidx3 wherever that namespace is in scope.
    ''' </summary>
    Public ReadOnly Property cidx3 As String = Global.RaldeLia.ResourceText.GetText("cidx3")
End Module
