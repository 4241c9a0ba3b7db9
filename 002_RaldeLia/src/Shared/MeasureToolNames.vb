' The names under which the measure tools (point distance, point angle and position, measure points,
' station points, station lines, points along polylines, random points on polylines and in polygons,
' perpendiculars to polylines, lines from point direction and distance) reach the shared
' layer: one-line delegates to the tools' name objects (GPFunctionNames), the running application, the
' hidden-string lookup (ResourceText), DatasetPaths (a dataset's name, the geodatabase a path lies in,
' the fields an output of a kind holds), LayerMeasures.FirstOfMultivalue, RemoveQuotes and
' SameSpatialReference. Written once here: whether a class holds one line or several, and whether it
' holds polylines or multipatches.
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing

Namespace RaldeLia
    ''' <summary>
    ''' Members of a Friend Module are in scope across the project without a prefix, so tools call
    ''' these names bare; each member here passes its argument on unchanged, and the name a tool
    ''' writes decides which shared routine the call reaches.
    ''' </summary>
    Friend Module MeasureToolNames
        ' LORBEVANPointDistance
        Public Function getfirstValue(ByVal text As String) As String
            ' The text reaches LayerMeasures.FirstOfMultivalue as it is, so how empty or Nothing
            ' text is handled there is what getfirstValue gives.
            Return LayerMeasures.FirstOfMultivalue(text)
        End Function
        Public Function areSpatialrefEqual(ByVal a As ISpatialReference, ByVal b As ISpatialReference) As Boolean
            ' Returns SameSpatialReference's answer as it is; SpatialTools, Gis, cSpatialReference
            ' and ET_SpatialReferences below make the same call, so every tool's equality test
            ' follows one rule.
            Return SameSpatialReference(a, b)
        End Function
        Public Function getFileNameFromPath(ByVal path As String) As String
            ' The result is DatasetPaths.GeodatabaseOf's, whatever the member name says;
            ' ET_C_cutlastdir and the other names that call it return the same value for the same
            ' path.
            Return DatasetPaths.GeodatabaseOf(path)
        End Function
        Public Function addMindistancetoOutfields(ByVal fields As IFields) As IFields
            ' Paired with addMaxdistancetoOutfields: this one gives the fields as
            ' DatasetPaths.ShapefileFields returns them and the other as GeodatabaseFields returns
            ' them, so choosing between the two picks the output's kind.
            Return DatasetPaths.ShapefileFields(fields)
        End Function
        Public Function addMaxdistancetoOutfields(ByVal fields As IFields) As IFields
            Return DatasetPaths.GeodatabaseFields(fields)
        End Function

        ' LORBEVANLinesFromPointDirDist
        Public Function ET_GetGPFunctionName(ByVal index As Integer) As IGPName
            ' The index reaches GPFunctionNames.CreateFunctionName unchanged; each function-name
            ' member in this file makes that call, so one index names one tool whichever alias a
            ' caller uses.
            Return GPFunctionNames.CreateFunctionName(index)
        End Function
        ''' <summary>
        ''' gETGW, gGWAToolInfoObj and ETgw.Globals.g_Addin all return My.Application typed as
        ''' ApplicationBase, so callers reach only that type's members through them.
        ''' </summary>
        Public ReadOnly Property gETGW() As Microsoft.VisualBasic.ApplicationServices.ApplicationBase
            Get
                Return My.Application
            End Get
        End Property
        Public Function ET_cutquotes(ByVal text As String) As String
            ' ET_cutquotes and NorlaTro.EtStrings.RemoveHyphens both end in RemoveQuotes, so the
            ' same text gives the same result through either name.
            Return RemoveQuotes(text)
        End Function
        Public Function ET_C_cutlastdir(ByVal path As String) As String
            Return DatasetPaths.GeodatabaseOf(path)
        End Function
        Public Function ET_FieldsForPolygons(ByVal fields As IFields) As IFields
            ' ET_FieldsForPolygons goes to GeodatabaseFields and ET_FieldsForLines to
            ' ShapefileFields; the geometry named in each plays no part in the result.
            Return DatasetPaths.GeodatabaseFields(fields)
        End Function
        Public Function ET_FieldsForLines(ByVal fields As IFields) As IFields
            Return DatasetPaths.ShapefileFields(fields)
        End Function

        ' LORBEVANStationLines
        Public ReadOnly Property gGWAToolInfoObj() As Microsoft.VisualBasic.ApplicationServices.ApplicationBase
            Get
                Return My.Application
            End Get
        End Property
    End Module

    ' LORBEVANPointAngleAndPosition
    Friend NotInheritable Class ETgw
        ''' <summary>
        ''' Visual Basic names are case-insensitive, so a tool writing ETGW.StringTable or
        ''' ETGW.DataTools reaches these nested classes; their Shared members need no instance.
        ''' </summary>
        Public NotInheritable Class StringTable
            Public Shared Function GetText(ByVal key As Integer) As String
                ' The key goes unchanged to ResourceText.GetText, so the text for a key, and what
                ' an unknown key gives, are decided by that lookup.
                Return ResourceText.GetText(key)
            End Function
        End Class
        Public NotInheritable Class GpNames
            Public Shared Function CreateFunctionName(ByVal index As Integer) As IGPName
                Return GPFunctionNames.CreateFunctionName(index)
            End Function
        End Class
        Public NotInheritable Class DataTools
            Public Shared Function CleanPath(ByVal path As String) As String
                ' CleanPath, GdbUtils.RepChar, cETShared.getParentString,
                ' fGPModule.LORBEVANGetSECONDPATH and the other members calling
                ' DatasetPaths.DatasetName give one value for one path.
                Return DatasetPaths.DatasetName(path)
            End Function
            Public Shared Function GetWorkspaceKind(ByVal path As String) As String
                Return DatasetPaths.GeodatabaseOf(path)
            End Function
            Public Shared Function AdjustFieldsForShapefile(ByVal fields As IFields) As IFields
                Return DatasetPaths.ShapefileFields(fields)
            End Function
            Public Shared Function AdjustFieldsForGeodatabase(ByVal fields As IFields) As IFields
                Return DatasetPaths.GeodatabaseFields(fields)
            End Function
        End Class
        Public NotInheritable Class SpatialTools
            Public Shared Function SpatialReferencesEqual(ByVal a As ISpatialReference, ByVal b As ISpatialReference) As Boolean
                Return SameSpatialReference(a, b)
            End Function
        End Class
        ' LORBEVANPointsAlongPolylines reaches these as ETGW.* (its alias of a namespace that this class shadows).
        Public NotInheritable Class LORBEVANFunctionFactory
            ''' <summary>
            ''' Gives the same result as GpNames.CreateFunctionName for the same index; the two
            ''' differ only in the name a tool writes.
            ''' </summary>
            Public Shared Function GetFunctionName(ByVal index As Integer) As IGPName
                Return GPFunctionNames.CreateFunctionName(index)
            End Function
        End Class
        Public NotInheritable Class Globals
            Public Shared ReadOnly Property g_Addin() As Microsoft.VisualBasic.ApplicationServices.ApplicationBase
                Get
                    Return My.Application
                End Get
            End Property
        End Class
    End Class

    ' LORBEVANMeasurePoints
    Friend NotInheritable Class GPNames
        Public Shared Function GetFunctionName(ByVal index As Integer) As IGPName
            Return GPFunctionNames.CreateFunctionName(index)
        End Function
    End Class

    ''' <summary>
    ''' Both field members of GdbUtils go to GeodatabaseFields, so a measure points output gets
    ''' geodatabase-shaped fields whether it calls the mdb or the gdb name.
    ''' </summary>
    Friend NotInheritable Class GdbUtils
        Public Shared Function RepChar(ByVal path As String) As String
            Return DatasetPaths.DatasetName(path)
        End Function
        Public Shared Function StrToGDBPath(ByVal path As String) As String
            Return DatasetPaths.GeodatabaseOf(path)
        End Function
        Public Shared Function mdbFC_FieldsExpand(ByVal fields As IFields) As IFields
            Return DatasetPaths.GeodatabaseFields(fields)
        End Function
        Public Shared Function gdbFC_FieldsExpand(ByVal fields As IFields) As IFields
            Return DatasetPaths.GeodatabaseFields(fields)
        End Function
    End Class

    Friend NotInheritable Class Gis
        ''' <summary>Whether the class holds polylines.</summary>
        Public Shared Function isPolylineLayer(ByVal fc As IFeatureClass) As Boolean
            ' AndAlso stops at a Nothing class, so Nothing gives False instead of an exception;
            ' only esriGeometryPolyline matches, so a polygon or multipoint class is False too.
            Return fc IsNot Nothing AndAlso fc.ShapeType = esriGeometryType.esriGeometryPolyline
        End Function
        ''' <summary>Whether the class holds multipatches.</summary>
        Public Shared Function isMultipatchLayer(ByVal fc As IFeatureClass) As Boolean
            ' The same guard as isPolylineLayer: Nothing is False, and only the multipatch shape
            ' type passes.
            Return fc IsNot Nothing AndAlso fc.ShapeType = esriGeometryType.esriGeometryMultiPatch
        End Function
        Public Shared Function SpatialRef_Isequal(ByVal a As ISpatialReference, ByVal b As ISpatialReference) As Boolean
            Return SameSpatialReference(a, b)
        End Function
    End Class

    ' LORBEVANStationPoints
    Friend NotInheritable Class ETShared
        ''' <summary>
        ''' Nested in ETShared, so the station points tool names these as ETShared.cETShared; the
        ''' 222 and 312 field members differ only in the DatasetPaths routine they call.
        ''' </summary>
        Public NotInheritable Class cETShared
            Public Shared Function getParentString(ByVal path As String) As String
                Return DatasetPaths.DatasetName(path)
            End Function
            Public Shared Function getLastFolder(ByVal path As String) As String
                Return DatasetPaths.GeodatabaseOf(path)
            End Function
            Public Shared Function getFieldsPoints222(ByVal fields As IFields) As IFields
                Return DatasetPaths.ShapefileFields(fields)
            End Function
            Public Shared Function getFieldsPoints312(ByVal fields As IFields) As IFields
                Return DatasetPaths.GeodatabaseFields(fields)
            End Function
        End Class
        Public NotInheritable Class cSpatialReference
            ''' <summary>
            ''' isCompatible gives SameSpatialReference's answer unchanged and applies no looser
            ''' test of its own.
            ''' </summary>
            Public Shared Function isCompatible(ByVal a As ISpatialReference, ByVal b As ISpatialReference) As Boolean
                Return SameSpatialReference(a, b)
            End Function
        End Class
    End Class

    ' LORBEVANStationLines
    Friend Module fGPNameModule
        Public Function LORBEVANGetFunctionName(ByVal index As Integer) As IGPName
            ' Declared in a module, so LORBEVANGetFunctionName is callable without a prefix,
            ' unlike fGPModule's members, which are Shared members of a class and need the
            ' fGPModule prefix.
            Return GPFunctionNames.CreateFunctionName(index)
        End Function
    End Module

    Friend NotInheritable Class fGPModule
        Public Shared Function LORBEVANGetSECONDPATH(ByVal path As String) As String
            Return DatasetPaths.DatasetName(path)
        End Function
        Public Shared Function LORBEVANGetFIRSTPATH(ByVal path As String) As String
            Return DatasetPaths.GeodatabaseOf(path)
        End Function
        Public Shared Function LORBEVANPointTopolineCreateFieldsShape(ByVal fields As IFields) As IFields
            Return DatasetPaths.ShapefileFields(fields)
        End Function
        Public Shared Function LORBEVANPointTopolineCreateFieldsShapeLength(ByVal fields As IFields) As IFields
            Return DatasetPaths.GeodatabaseFields(fields)
        End Function
    End Class

    Friend NotInheritable Class fLayerModule
        ''' <summary>Whether the class holds exactly one feature.</summary>
        Public Shared Function ET_PolylineLayerOneLine(ByVal fc As IFeatureClass) As Boolean
            ' FeatureCount(Nothing) counts every feature with no filter; there is no Nothing
            ' guard, so a Nothing class throws. Example: a class of 1 feature gives True here and
            ' False in ET_PolylineLayerSeveralLine.
            Return fc.FeatureCount(Nothing) = 1
        End Function
        ''' <summary>Whether the class holds more than one feature.</summary>
        Public Shared Function ET_PolylineLayerSeveralLine(ByVal fc As IFeatureClass) As Boolean
            ' Example: 0 features gives False in both members, and 3 gives True here; the count
            ' ignores shape type, so a point class of two features passes too.
            Return fc.FeatureCount(Nothing) > 1
        End Function
    End Class

    ' LORBEVANRandomPointsInPolygons
    Partial Friend NotInheritable Class LORBEVANFunctionNames
        Public Shared Function createFunctionName(ByVal index As Integer) As IGPName
            Return GPFunctionNames.CreateFunctionName(index)
        End Function
    End Class

    Friend NotInheritable Class ETSharedFunctions
        Public Shared Function convertFileNameWithPathToShortPath(ByVal path As String) As String
            Return DatasetPaths.DatasetName(path)
        End Function
        Public Shared Function getFeatureName(ByVal path As String) As String
            Return DatasetPaths.GeodatabaseOf(path)
        End Function
        ''' <summary>
        ''' createShapeFile creates no file: like the other field members, it only returns the
        ''' IFields that ShapefileFields gives.
        ''' </summary>
        Public Shared Function createShapeFile(ByVal fields As IFields) As IFields
            Return DatasetPaths.ShapefileFields(fields)
        End Function
        Public Shared Function createPersonalGeodatabaseFeatureClass(ByVal fields As IFields) As IFields
            Return DatasetPaths.GeodatabaseFields(fields)
        End Function
    End Class

    ' LORBEVANRandomPointsOnPolylines (and LORBEVANReleaseLicense: ETGPFName)
    Friend NotInheritable Class LORBEVAN_Wizard
        Public Shared Function ETGPFName(ByVal index As Integer) As IGPName
            ' The wizard class holds only this lookup; one index gives the same name here as
            ' through every other alias.
            Return GPFunctionNames.CreateFunctionName(index)
        End Function
    End Class

    ' LORBEVANPerpendicularsToPolylines
    Friend NotInheritable Class LORBEVANTools
        Public Shared Function CleanGPvalue(ByVal path As String) As String
            Return DatasetPaths.DatasetName(path)
        End Function
        Public Shared Function GetNewFeatureClassName(ByVal path As String) As String
            Return DatasetPaths.GeodatabaseOf(path)
        End Function
        Public Shared Function GetPointFields(ByVal fields As IFields) As IFields
            Return DatasetPaths.ShapefileFields(fields)
        End Function
        Public Shared Function GetPolylineFields(ByVal fields As IFields) As IFields
            Return DatasetPaths.GeodatabaseFields(fields)
        End Function
    End Class

    Friend NotInheritable Class ET_SpatialReferences
        Public Shared Function CheckSpatialReferences(ByVal a As ISpatialReference, ByVal b As ISpatialReference) As Boolean
            Return SameSpatialReference(a, b)
        End Function
    End Class
End Namespace

' LORBEVANRandomPointsOnPolylines
Partial Public NotInheritable Class ETHelper
    Public Shared Function RemoveLayerIDNumber(ByVal path As String) As String
        ' ETHelper lies outside Namespace RaldeLia, so each call names its target from
        ' Global.RaldeLia; the Global prefix starts the lookup at the root, so a same-named type
        ' nearer this class cannot capture the call.
        Return Global.RaldeLia.DatasetPaths.DatasetName(path)
    End Function
    Public Shared Function GetBasePath(ByVal path As String) As String
        Return Global.RaldeLia.DatasetPaths.GeodatabaseOf(path)
    End Function
    Public Shared Function GetNoPropFields(ByVal fields As IFields) As IFields
        Return Global.RaldeLia.DatasetPaths.ShapefileFields(fields)
    End Function
    Public Shared Function GetDefaultPropFields(ByVal fields As IFields) As IFields
        Return Global.RaldeLia.DatasetPaths.GeodatabaseFields(fields)
    End Function
End Class

' LORBEVANPointsAlongPolylines
Namespace NorlaTro
    ''' <summary>
    ''' NorlaTro is a separate namespace, so each target is named from Global.RaldeLia; the
    ''' groundwater and sensor field names differ only in the DatasetPaths routine they call.
    ''' </summary>
    Friend NotInheritable Class EtStrings
        Public Shared Function RemoveHyphens(ByVal path As String) As String
            ' RemoveHyphens returns RemoveQuotes' result, so no hyphen handling beyond that
            ' routine's takes place here.
            Return Global.RaldeLia.RemoveQuotes(path)
        End Function
        Public Shared Function GetFileFromPath(ByVal path As String) As String
            Return Global.RaldeLia.DatasetPaths.GeodatabaseOf(path)
        End Function
        Public Shared Function SkipGroundwaterFieldnames(ByVal fields As IFields) As IFields
            Return Global.RaldeLia.DatasetPaths.ShapefileFields(fields)
        End Function
        Public Shared Function SkipSensorFieldnames(ByVal fields As IFields) As IFields
            Return Global.RaldeLia.DatasetPaths.GeodatabaseFields(fields)
        End Function
    End Class
End Namespace
