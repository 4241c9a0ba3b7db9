' The names under which the overlay, split and merge tools (erase, symmetrical difference, split by
' attributes, split by location, merge, select and export, point intersection, spatial join, sort
' shapes) reach the shared layer: the tools' name objects
' (GPFunctionNames), the application's info, DatasetPaths, LayerMeasures and SameSpatialReference:
' one-line delegates; and the text put in double quotes (ET_String.QuoteString) and the text without
' its single quotes (VelriVan.ET.getTextStringParts), written once.
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing

Namespace RaldeLia
    ' LORBEVANErase
    Partial Public NotInheritable Class basFunctions
        ''' <summary>
        ''' Passes the index unchanged to GPFunctionNames.CreateFunctionName. getFullNameHelp,
        ''' GP_FunctionName, Get_FunctionName, GPFullName and ETFunctionFactory.CreateFunctionName
        ''' make the same call, so they give the same result for the same index and differ only in
        ''' the name each tool calls.
        ''' </summary>
        Public NotInheritable Class GPFunctions
            Public Shared Function GetFunctionName(ByVal index As Integer) As IGPName
                Return GPFunctionNames.CreateFunctionName(index)
            End Function
        End Class

        Public NotInheritable Class ET_Functions
            ''' <summary>
            ''' Returns DatasetPaths.DatasetName of the whole path, not a slice by position.
            ''' GP_CleanPath and GetPathPart give the same result.
            ''' </summary>
            Public Shared Function SubString(ByVal path As String) As String
                Return DatasetPaths.DatasetName(path)
            End Function
            ''' <summary>
            ''' Returns the geodatabase part of the path from DatasetPaths.GeodatabaseOf.
            ''' GP_ExtractPath, GetFileNameParts, GeodatabasePath, getFCNameByPath and Get_Type make
            ''' the same call.
            ''' </summary>
            Public Shared Function CheckStr(ByVal path As String) As String
                Return DatasetPaths.GeodatabaseOf(path)
            End Function
            ''' <summary>
            ''' Shapefile field list: GP_RetrieveDbaseFields, addFieldToCVOutput,
            ''' BuildIntersectionTextFields, getOutputLine and Get_TextFields also call
            ''' DatasetPaths.ShapefileFields.
            ''' </summary>
            Public Shared Function GetShapefileF(ByVal fields As IFields) As IFields
                Return DatasetPaths.ShapefileFields(fields)
            End Function
            ''' <summary>
            ''' Geodatabase field list from DatasetPaths.GeodatabaseFields. Every other wrapper here
            ''' that takes IFields and is not in the shapefile group above makes this same call.
            ''' </summary>
            Public Shared Function GetPersonal(ByVal fields As IFields) As IFields
                Return DatasetPaths.GeodatabaseFields(fields)
            End Function
        End Class

        Public NotInheritable Class EditingFunctions
            ''' <summary>
            ''' The value comes from LayerMeasures.ExtentArea of the class passed in.
            ''' </summary>
            Public Shared Function ET_AreaOfLayer(ByVal fc As IFeatureClass) As Double
                Return LayerMeasures.ExtentArea(fc)
            End Function
            ''' <summary>
            ''' Passes both references, in their order, to SameSpatialReference.
            ''' CompareSpatialReferenceValues, GP_SpatialRefsAreEqualx, compareSpatialReferences,
            ''' IsMatchingGCS and SpatialReferenceEqual do the same, so every tool gets one answer
            ''' for one pair.
            ''' </summary>
            Public Shared Function ET_CompareSR(ByVal a As ISpatialReference, ByVal b As ISpatialReference) As Boolean
                Return SameSpatialReference(a, b)
            End Function
        End Class
    End Class

    ' LORBEVANSplitByAttributes: its name object, and the field list control's class id (the one
    ' LORBEVANSplitByLocation gives its field parameter).
    Friend Module SplitToolNames
        Public Function getFullNameHelp(ByVal index As Integer) As IGPName
            Return GPFunctionNames.CreateFunctionName(index)
        End Function
    End Module

    ''' <summary>
    ''' A constant, so every use shares one text; changing it changes the class id that
    ''' LORBEVANSplitByLocation's field parameter is given.
    ''' </summary>
    Friend NotInheritable Class ComREghelper
        Public Const INamesControl As String = "{6FA0B1C1-1E7A-11d1-95A0-080009EC732A}"
    End Class

    ' LORBEVANSplitByLocation
    Partial Friend NotInheritable Class ET_String
        ''' <summary>The text in double quotes (a double quote in it doubled).</summary>
        Public Shared Function QuoteString(ByVal text As String) As String
            ' Doubles each double quote, then wraps the result. For example, a"b becomes "a""b",
            ' and empty text becomes two quote characters. Text that is Nothing throws on Replace.
            Return ChrW(34) & text.Replace(ChrW(34), ChrW(34) & ChrW(34)) & ChrW(34)
        End Function
    End Class

    Friend Module SplitByLocationNames
        ''' <summary>
        ''' Returns LayerMeasures.DefaultTolerance of the class, the same value that
        ''' LORBEVAN_Geoprocessing.getDefaultTolerance returns.
        ''' </summary>
        Public Function GetSpatialReferenceToleranceM(ByVal fc As IFeatureClass) As Double
            Return LayerMeasures.DefaultTolerance(fc)
        End Function
    End Module

    Partial Public NotInheritable Class LORBEVAN
        Public Shared Function CompareSpatialReferenceValues(ByVal a As ISpatialReference, ByVal b As ISpatialReference) As Boolean
            Return SameSpatialReference(a, b)
        End Function
    End Class

    ' LORBEVANMerge
    Friend Module MergeToolNames
        Public Function GP_FunctionName(ByVal index As Integer) As IGPName
            Return GPFunctionNames.CreateFunctionName(index)
        End Function
        Public Function GP_CleanPath(ByVal path As String) As String
            Return DatasetPaths.DatasetName(path)
        End Function
        ''' <summary>The name of the class's shape type (the merge takes two classes of one type).</summary>
        Public Function GP_FeatureClassName(ByVal fc As IFeatureClass) As String
            ' The name comes from Enum.ToString on the shape type, so it is the enum member's name
            ' (for example esriGeometryPolygon), not a dataset name. Two classes of one shape type
            ' give equal text. A class that is Nothing throws.
            Return fc.ShapeType.ToString()
        End Function
        Public Function GP_SpatialRefsAreEqualx(ByVal a As ISpatialReference, ByVal b As ISpatialReference) As Boolean
            Return SameSpatialReference(a, b)
        End Function
        Public Function GP_ExtractPath(ByVal path As String) As String
            Return DatasetPaths.GeodatabaseOf(path)
        End Function
        Public Function GP_RetrieveFields(ByVal fields As IFields) As IFields
            Return DatasetPaths.GeodatabaseFields(fields)
        End Function
        Public Function GP_RetrieveDbaseFields(ByVal fields As IFields) As IFields
            Return DatasetPaths.ShapefileFields(fields)
        End Function
    End Module

    ' LORBEVANSelectAndExport
    Friend Module SelectAndExportNames
        Public Function GetPathPart(ByVal path As String) As String
            Return DatasetPaths.DatasetName(path)
        End Function
        Public Function addFieldToGDBOutput(ByVal fields As IFields) As IFields
            Return DatasetPaths.GeodatabaseFields(fields)
        End Function
        Public Function addFieldToCVOutput(ByVal fields As IFields) As IFields
            Return DatasetPaths.ShapefileFields(fields)
        End Function
    End Module

    ' LORBEVANPointIntersection
    Partial Public NotInheritable Class ET
        ''' <summary>
        ''' The inner class is named as the point intersection tool calls it; it only forwards to
        ''' GeodatabaseOf.
        ''' </summary>
        Public NotInheritable Class TorvaRiaWzFileHandling
            Public Shared Function GetFileNameParts(ByVal path As String) As String
                Return DatasetPaths.GeodatabaseOf(path)
            End Function
        End Class
        Public NotInheritable Class TorvaRiaWzTableHandling
            ''' <summary>
            ''' This goes by the code: the "Text" builder returns the shapefile field list, and the
            ''' "Dbf" builder below returns the geodatabase field list.
            ''' </summary>
            Public Shared Function BuildIntersectionTextFields(ByVal fields As IFields) As IFields
                Return DatasetPaths.ShapefileFields(fields)
            End Function
            Public Shared Function BuildIntersectionDbfFields(ByVal fields As IFields) As IFields
                Return DatasetPaths.GeodatabaseFields(fields)
            End Function
        End Class
    End Class

    ' LORBEVANSpatialJoin: its name object and its licence check's key and licensed code (those every
    ' tool passes to ET_Torbi and compares its result with).
    Friend NotInheritable Class LORBEVANFunctionNames
        Public Shared Function Get_FunctionName(ByVal index As Integer) As IGPName
            Return GPFunctionNames.CreateFunctionName(index)
        End Function
    End Class

    ''' <summary>
    ''' The value is exposed as is; nothing here reads or changes it.
    ''' </summary>
    Friend Module SpatialJoinNames
        Public Const SpatialJoinCheck As Integer = 552988
    End Module

    ' LORBEVANSortShapes
    Friend Module SortShapesNames
        ''' <summary>
        ''' Passes the text to RemoveQuotes. Unlike Clean_SQust, it does not use getTextStringParts.
        ''' </summary>
        Public Function StripDoubleQuotes(ByVal text As String) As String
            Return RemoveQuotes(text)
        End Function
        Public Function GeodatabasePath(ByVal path As String) As String
            Return DatasetPaths.GeodatabaseOf(path)
        End Function
        ''' <summary>
        ''' AppendGeoFieldsPTGDB and AppendGeoFieldsFGDB both call GeodatabaseFields, so the two
        ''' return the same field list for the same input.
        ''' </summary>
        Public Function AppendGeoFieldsPTGDB(ByVal fields As IFields) As IFields
            Return DatasetPaths.GeodatabaseFields(fields)
        End Function
        Public Function AppendGeoFieldsFGDB(ByVal fields As IFields) As IFields
            Return DatasetPaths.GeodatabaseFields(fields)
        End Function
    End Module
End Namespace

' LORBEVANSymmetricalDifference
Namespace ET_GeoWizards
    Partial Public NotInheritable Class EnumAD
        ''' <summary>
        ''' The Global.RaldeLia prefix is needed here and in the rest of this namespace, because
        ''' code inside ET_GeoWizards would otherwise look for GPFunctionNames relative to
        ''' ET_GeoWizards.
        ''' </summary>
        Public NotInheritable Class MetaData
            Public Shared Function GPFullName(ByVal index As Integer) As IGPName
                Return Global.RaldeLia.GPFunctionNames.CreateFunctionName(index)
            End Function
        End Class
    End Class

    Partial Public NotInheritable Class LORBEVAN_Mapping
        ''' <summary>
        ''' Hands the text to LayerMeasures.FirstOfMultivalue unchanged.
        ''' </summary>
        Public Shared Function GetFirstOfMultivalue(ByVal text As String) As String
            Return Global.RaldeLia.LayerMeasures.FirstOfMultivalue(text)
        End Function
        Public Shared Function getFCNameByPath(ByVal path As String) As String
            Return Global.RaldeLia.DatasetPaths.GeodatabaseOf(path)
        End Function
        Public Shared Function getOutputTable(ByVal fields As IFields) As IFields
            Return Global.RaldeLia.DatasetPaths.GeodatabaseFields(fields)
        End Function
        ''' <summary>
        ''' getOutputTable gives geodatabase fields and getOutputLine gives shapefile fields.
        ''' </summary>
        Public Shared Function getOutputLine(ByVal fields As IFields) As IFields
            Return Global.RaldeLia.DatasetPaths.ShapefileFields(fields)
        End Function
    End Class

    Partial Public NotInheritable Class LORBEVAN_Geoprocessing
        Public Shared Function getDefaultTolerance(ByVal fc As IFeatureClass) As Double
            Return Global.RaldeLia.LayerMeasures.DefaultTolerance(fc)
        End Function
        Public Shared Function compareSpatialReferences(ByVal a As ISpatialReference, ByVal b As ISpatialReference) As Boolean
            Return Global.RaldeLia.SameSpatialReference(a, b)
        End Function
    End Class
End Namespace

' LORBEVANPointIntersection
Namespace VelriVan
    ''' <summary>
    ''' Exposes the shared name factory under VelriVan, where the point intersection tool looks for
    ''' it.
    ''' </summary>
    Friend NotInheritable Class ETFunctionFactory
        Public Shared Function CreateFunctionName(ByVal index As Integer) As IGPName
            Return Global.RaldeLia.GPFunctionNames.CreateFunctionName(index)
        End Function
    End Class

    Partial Public NotInheritable Class ET
        ''' <summary>The text without its single quotes.</summary>
        Public Shared Function getTextStringParts(ByVal text As String) As String
            ' Removes every single quote, including any inside the text. For example, 'Roads'
            ' becomes Roads, and O'Neil becomes ONeil. Text that is Nothing throws.
            Return text.Replace("'", "")
        End Function
        ''' <summary>
        ''' Compares whole spatial references through SameSpatialReference, not only their
        ''' geographic systems.
        ''' </summary>
        Public NotInheritable Class TorvaRiaWzSpatialRef
            Public Shared Function IsMatchingGCS(ByVal a As ISpatialReference, ByVal b As ISpatialReference) As Boolean
                Return Global.RaldeLia.SameSpatialReference(a, b)
            End Function
        End Class
    End Class
End Namespace

' LORBEVANSpatialJoin
Namespace ET_Functions
    ''' <summary>
    ''' Gathers the spatial join tool's helpers. Each helper forwards to a shared routine, so a
    ''' change made there reaches this tool as well.
    ''' </summary>
    Friend Module SpatialJoinFunctions
        Public Const ETUnslick As Short = 101
        ''' <summary>
        ''' Reaches VelriVan.ET.getTextStringParts, so the single-quote removal is written in one
        ''' place and matches the point intersection tool's removal exactly.
        ''' </summary>
        Public Function Clean_SQust(ByVal text As String) As String
            Return Global.VelriVan.ET.getTextStringParts(text)
        End Function
        Public Function SpatialReferenceEqual(ByVal a As ISpatialReference, ByVal b As ISpatialReference) As Boolean
            Return Global.RaldeLia.SameSpatialReference(a, b)
        End Function
        Public Function Get_Type(ByVal path As String) As String
            Return Global.RaldeLia.DatasetPaths.GeodatabaseOf(path)
        End Function
        Public Function Get_TextFields(ByVal fields As IFields) As IFields
            Return Global.RaldeLia.DatasetPaths.ShapefileFields(fields)
        End Function
        Public Function Get_AllFields(ByVal fields As IFields) As IFields
            Return Global.RaldeLia.DatasetPaths.GeodatabaseFields(fields)
        End Function
    End Module
End Namespace
