' The tools' name objects by index, in the factory's numbering (LORBEVANFactory.GetFunctionName):
' one concept that the tools reach as GPFunctionNames.CreateFunctionName, GetFunctionName, GetGPFullName,
' Processing_Torbi
' and GPToolNames.GetToolName.
' A name holds the key by which the factory's GetFunction creates the tool.
Imports ESRI.ArcGIS.Geoprocessing

Namespace RaldeLia
    ''' <summary>
    ''' This is the index-to-key table behind every name accessor in the namespace, and a key's
    ''' position is its index. The tools' FullName properties pass fixed positions (ETBatchClip 52,
    ''' ETBatchDropZM 60), so inserting or removing a key shifts every later index and points those
    ''' callers at another tool.
    ''' </summary>
    Friend Module GPFunctionNames
        ''' <summary>
        ''' The table holds 108 keys, indexes 0 to 107. Each key must equal the Name property of its
        ''' tool; for example, index 52 holds "ETBatchClip", which LORBEVANBatchClip.Name also
        ''' returns.
        ''' </summary>
        Private ReadOnly Keys As String() = {
            "ETCleanPolygon", "ETCleanPolyline", "ETCalculate", "ETPointToPolyline", "ETSmoothBezier",
            "ETSmoothBSpline", "ETSmoothTSpline", "ETExportNodes", "ETBuildPolygons", "ETCleanDangle",
            "ETCleanPseudo", "ETGeneralize", "ETDensify", "ETErase", "ETPolygonToPolyline",
            "ETPolylineToPoints", "ETPolygonToPoints", "ETPointsToPolygons", "ETBuildTIN", "ETBuildThiessen",
            "ETSpatialJoin", "ETSplitByLocation", "ETSplitByAttributes", "ETCogoInverse", "ETPointToPointZM",
            "ETPolylineZMToPoints", "ETPolygonZMToPoints", "ETPointZMToPoint", "ETPointToPolylineZM",
            "ETPointToPolygonZM", "ETRenameField", "ETAttributeIndex", "ETSpatialIndex", "ETSelectAndExport",
            "ETPointDistance", "ETPointAngleAndPosition", "ETMeasurePoints", "ETCalculateArea",
            "ETCalculateLength", "ETMerge", "ETTransferAttributes", "ETSpiderDiagram", "ETPointCoordinates",
            "ETPolygonCoordinates", "ETPolylineCoordinates", "ETSplitPolyline", "ETCleanGaps", "ETEliminate",
            "ETExportToShapefile", "ETSortShapes", "ETOrderFields", "ETBatchErase", "ETBatchClip",
            "ETMergeMulti", "ETAdvancedMerge", "ETPointIntersection", "ETRenode", "ETStationPoints",
            "ETSnapPoints", "ETSnapPolylines", "ETBatchDropZM", "ETGetZChars", "ETPointGridOrigin",
            "ETPointGridExtents", "ETVectorGridExtents", "ETVectorGridOrigin", "ETRemoveDuplicates",
            "ETAnalyzeTIN", "ETInterpolateContours", "ETConvexHull", "ETPolylineToPolygon",
            "ETSymmetricalDifference", "ETThinPoints", "ETFeaturesToEnvelopes", "ETFeaturesToConvexPolygons",
            "ETFeaturesToCircles", "ETFeaturesToRectangles", "ETGeneralizePolygons", "ETSmoothPolygonsBS",
            "ETAggregatePolygons", "ETPartitionPolygons", "ETCreateCenterlines", "ETConnectPoints",
            "ETUngenerate", "ETExportToGoogleEarth", "ETImportFromGoogle", "ETShapeToShapeZ",
            "ETPointToMultipoint", "ETDispersePoints", "ETPolygonCharacteristics",
            "ETPerpendicularsToPolylines", "ETEsriTINToPolygonZ", "ETRandomPointsOnPolylines",
            "ETRandomPointsInPolygons", "ETSplitPolylinesBasic", "ETPolygonToPolylineAdvanced",
            "ETCleanContourGaps", "ETStationLines", "ETLinesFromPointDirDist", "ETPointsAlongPolylines",
            "ETDropZM", "ETPointsToPieSegments", "ETSpiderLink", "ETPointsToRectangles", "ETFillPolygonHoles",
            "ETExplodeMultiPart", "ETPolygonAdjacency", "ReleaseLicense"}

        Public Function CreateFunctionName(ByVal index As Integer) As IGPName
            ' A new GPFunctionName is built on every call with only Name set. An index below 0 or
            ' above 107 raises IndexOutOfRangeException from the array, and nothing here catches
            ' it.
            Return New GPFunctionName With {.Name = Keys(index)}
        End Function

        ' The same name object as the tools also reach it (GetFunctionName, GetGPFunctionName).
        Public Function GetFunctionName(ByVal index As Integer) As IGPName
            ' This and the three members below are plain pass-throughs: the same key, and a new
            ' object on each call.
            Return CreateFunctionName(index)
        End Function

        Public Function GetGPFunctionName(ByVal index As Integer) As IGPName
            Return CreateFunctionName(index)
        End Function

        Public Function GetGPFullName(ByVal index As Integer) As IGPName
            Return CreateFunctionName(index)
        End Function

        Public Function Processing_Torbi(ByVal index As Integer) As IGPName
            Return CreateFunctionName(index)
        End Function
    End Module

    Friend Module GPToolNames
        ''' <summary>
        ''' A separate module lets callers write GPToolNames.GetToolName; the unqualified call
        ''' inside binds to the GPFunctionNames module.
        ''' </summary>
        Public Function GetToolName(ByVal index As Integer) As IGPName
            Return CreateFunctionName(index)
        End Function
    End Module
End Namespace
