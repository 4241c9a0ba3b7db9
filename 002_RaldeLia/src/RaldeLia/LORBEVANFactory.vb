Option Strict Off
Option Explicit On

Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geoprocessing
Imports System.Runtime.InteropServices

Namespace RaldeLia
''' <summary>
''' COM-visible factory through which the geoprocessing host lists this plug-in's tools and creates
''' them by name. The Guid is the class identity that is written at registration and that CLSID
''' reports, so changing it means registering the assembly again.
''' </summary>
<Guid("88CFD6D9-325D-4fc9-8FBD-4887B006EB92")> _
<ComVisible(True)> _
Public Class LORBEVANFactory
    Implements IGPFunctionFactory

    ''' <summary>
    ''' Runs when the assembly is registered for COM. It adds this class to the geoprocessing
    ''' function factory component category, which is how the host finds the factory.
    ''' </summary>
    <ComRegisterFunction()> _
    Private Shared Sub Reg(ByVal regKey As String)
        ' regKey is the registry key of this class, passed in by the registration step.
        GPFunctionFactories.Register(regKey)
    End Sub

    ''' <summary>
    ''' Runs when the assembly is unregistered. It removes the category entry added by Reg, so the
    ''' host no longer finds this factory.
    ''' </summary>
    <ComUnregisterFunction()> _
    Private Shared Sub Unreg(ByVal regKey As String)
        ' Unreg mirrors Reg call for call. Both pass the same regKey straight to
        ' GPFunctionFactories, so if the helper call in Reg changes, this line must change with
        ' it. Otherwise unregistering would leave behind the category entry that registration
        ' wrote.
        GPFunctionFactories.Unregister(regKey)
    End Sub

#Region "IGPFunctionFactory Implementations"

    ''' <summary>
    ''' Returns the same constant on every call, and the host reads it as this factory's alias.
    ''' </summary>
    Private ReadOnly Property [Alias]() As String Implements IGPFunctionFactory.[Alias]
        Get
            ' Assigning to the property's own name inside Get sets the return value, which VB
            ' allows in place of Return; it is not a recursive read of the property. Because the
            ' member is Private, the host can reach it only through an IGPFunctionFactory
            ' reference.
            [Alias] = "LORBEVANFactory"
        End Get
    End Property

    ''' <summary>
    ''' Built from the class's own Guid attribute, so the reported CLSID always matches the one used
    ''' at registration.
    ''' </summary>
    Private ReadOnly Property CLSID() As UID Implements IGPFunctionFactory.CLSID
        Get
            ' A new UID is made on each read, so no caller shares an object with another.
            Dim pClsID As IUID = New UID
            ' Format "B" gives the braced, hyphenated form that UID.Value takes. For this class
            ' that is "{88cfd6d9-325d-4fc9-8fbd-4887b006eb92}", since Guid.ToString writes
            ' lowercase hex.
            pClsID.Value = Me.GetType.GUID.ToString("B")
            ' pClsID is declared as IUID while the property returns UID. The assignment compiles
            ' as an implicit narrowing conversion because Option Strict is Off. It succeeds at run
            ' time because the object was created as New UID.
            CLSID = pClsID
        End Get
    End Property

    ''' <summary>
    ''' This constant is separate from Alias, and the two values differ.
    ''' </summary>
    Private ReadOnly Property Name() As String Implements IGPFunctionFactory.Name
        Get
            ' Neither GetFunction nor GetFunctionName reads this value. Changing the literal
            ' therefore changes only what the host gets back from the Name member, not how tools
            ' are listed, looked up or created.
            Name = "VelriVanGPFactory"
        End Get
    End Property

    ''' <summary>
    ''' Creates a fresh tool object on every call, so two callers never share an instance. Each key
    ''' here must be spelled exactly as in GetFunctionName. A name that is listed there but missing
    ''' here is offered by the host but cannot be created.
    ''' </summary>
    Private Function GetFunction(ByVal Name As String) As IGPFunction Implements IGPFunctionFactory.GetFunction
        ' Names with no case below leave this result as Nothing, and no exception is raised for
        ' them.
        GetFunction = Nothing
        ' Matching is on the whole string as passed in. There is no prefix or partial match.
        Select Case Name
            ' VB's Select Case runs only the first Case whose value matches and never falls
            ' through, and every key below is distinct. The order of the cases therefore decides
            ' how many comparisons run before a match, but never which tool is built.
            Case "ETCleanPolygon"
                GetFunction = New LORBEVANCleanPolygon
            ' Each branch calls the class's constructor with no arguments. A tool class without an
            ' accessible parameterless constructor would fail here at compile time, not when the
            ' host first asks for that key.
            Case "ETCleanPolyline"
                GetFunction = New LORBEVANCleanPolyline
            ' For example, "ETCalculate" builds a LORBEVANCalculate here, GetFunctionName sends
            ' the same key to index 2, and index 2 is the third entry that GetFunctionNames adds.
            ' So listing, lookup and creation agree for this tool.
            Case "ETCalculate"
                GetFunction = New LORBEVANCalculate
            Case "ETPointToPolyline"
                GetFunction = New LORBEVANPointToPolyline
            Case "ETSmoothBezier"
                GetFunction = New LORBEVANSmoothBezier
            Case "ETSmoothBSpline"
                GetFunction = New LORBEVANSmoothBSpline
            Case "ETSmoothTSpline"
                GetFunction = New LORBEVANSmoothTSpline
            Case "ETExportNodes"
                GetFunction = New LORBEVANExportNodes
            ' ETBuildPolygons and the later ETPolylineToPolygon are independent keys with their
            ' own classes, and GetFunctionName pairs them with indices 8 and 70.
            Case "ETBuildPolygons"
                GetFunction = New LORBEVANBuildPolygons
            Case "ETCleanDangle"
                GetFunction = New LORBEVANCleanDangle
            Case "ETCleanPseudo"
                GetFunction = New LORBEVANCleanPseudo
            Case "ETGeneralize"
                GetFunction = New LORBEVANGeneralize
            Case "ETDensify"
                GetFunction = New LORBEVANDensify
            ' Traced end to end: the host sees index 13 in the listing from GetFunctionNames,
            ' GetFunctionName maps "ETErase" back to index 13, and this case builds a
            ' LORBEVANErase when the host asks for that key.
            Case "ETErase"
                GetFunction = New LORBEVANErase
            Case "ETPolygonToPolyline"
                GetFunction = New LORBEVANPolygonToPolyline
            ' ETPolylineToPoints and ETPolygonToPoints differ by one word and pair with indices 15
            ' and 16. If those two indices were swapped in GetFunctionName, each key would be
            ' handed the other's name object, while this method would still build the class named
            ' for the key.
            Case "ETPolylineToPoints"
                GetFunction = New LORBEVANPolylineToPoints
            Case "ETPolygonToPoints"
                GetFunction = New LORBEVANPolygonToPoints
            Case "ETPointsToPolygons"
                GetFunction = New LORBEVANPointsToPolygons
            ' ETBuildTIN and ETBuildThiessen begin the same way, yet each resolves only to its own
            ' class. GetFunctionName gives them indices 18 and 19, and ETAnalyzeTIN sits far away
            ' at 67, because numbers follow case order rather than any grouping by name.
            Case "ETBuildTIN"
                GetFunction = New LORBEVANBuildTIN
            Case "ETBuildThiessen"
                GetFunction = New LORBEVANBuildThiessen
            Case "ETSpatialJoin"
                GetFunction = New LORBEVANSpatialJoin
            Case "ETSplitByLocation"
                GetFunction = New LORBEVANSplitByLocation
            Case "ETSplitByAttributes"
                GetFunction = New LORBEVANSplitByAttributes
            Case "ETCogoInverse"
                GetFunction = New LORBEVANCogoInverse
            ' The six ZM keys from here through ETPointToPolygonZM take consecutive indices 24 to
            ' 29 in GetFunctionName. Several differ from a non-ZM key only by the added ZM, as
            ' ETPointToPolyline at index 3 does from ETPointToPolylineZM at 28.
            Case "ETPointToPointZM"
                GetFunction = New LORBEVANPointToPointZM
            Case "ETPolylineZMToPoints"
                GetFunction = New LORBEVANPolylineZMToPoints
            Case "ETPolygonZMToPoints"
                GetFunction = New LORBEVANPolygonZMToPoints
            Case "ETPointZMToPoint"
                GetFunction = New LORBEVANPointZMToPoint
            Case "ETPointToPolylineZM"
                GetFunction = New LORBEVANPointToPolylineZM
            Case "ETPointToPolygonZM"
                GetFunction = New LORBEVANPointToPolygonZM
            Case "ETRenameField"
                GetFunction = New LORBEVANRenameField
            Case "ETAttributeIndex"
                GetFunction = New LORBEVANAttributeIndex
            Case "ETSpatialIndex"
                GetFunction = New LORBEVANSpatialIndex
            Case "ETSelectAndExport"
                GetFunction = New LORBEVANSelectAndExport
            Case "ETPointDistance"
                GetFunction = New LORBEVANPointDistance
            Case "ETPointAngleAndPosition"
                GetFunction = New LORBEVANPointAngleAndPosition
            Case "ETMeasurePoints"
                GetFunction = New LORBEVANMeasurePoints
            Case "ETCalculateArea"
                GetFunction = New LORBEVANCalculateArea
            Case "ETCalculateLength"
                GetFunction = New LORBEVANCalculateLength
            ' ETMerge, ETMergeMulti and ETAdvancedMerge are three separate keys with their own
            ' classes, so passing "ETMerge" never yields either of the other two variants.
            Case "ETMerge"
                GetFunction = New LORBEVANMerge
            Case "ETTransferAttributes"
                GetFunction = New LORBEVANTransferAttributes
            ' ETSpiderDiagram and the later ETSpiderLink are distinct tools with indices 41 and
            ' 102. Removing one case leaves the other key working.
            Case "ETSpiderDiagram"
                GetFunction = New LORBEVANSpiderDiagram
            Case "ETPointCoordinates"
                GetFunction = New LORBEVANPointCoordinates
            Case "ETPolygonCoordinates"
                GetFunction = New LORBEVANPolygonCoordinates
            Case "ETPolylineCoordinates"
                GetFunction = New LORBEVANPolylineCoordinates
            ' The key is singular while the class name is plural. The host only ever sees the key,
            ' so it must stay the same as the "ETSplitPolyline" case in GetFunctionName.
            Case "ETSplitPolyline"
                GetFunction = New LORBEVANSplitPolylines
            ' ETCleanGaps here and ETCleanContourGaps further down build different classes, and
            ' GetFunctionName pairs them with indices 46 and 96.
            Case "ETCleanGaps"
                GetFunction = New LORBEVANCleanGaps
            Case "ETEliminate"
                GetFunction = New LORBEVANEliminate
            Case "ETExportToShapefile"
                GetFunction = New LORBEVANExportToShapefile
            Case "ETSortShapes"
                GetFunction = New LORBEVANSortShapes
            Case "ETOrderFields"
                GetFunction = New LORBEVANOrderFields
            ' ETBatchErase, at index 51, builds a different class from ETErase, at index 13. The
            ' two keys share only their ending, so neither acts as a fallback for the other.
            Case "ETBatchErase"
                GetFunction = New LORBEVANBatchErase
            Case "ETBatchClip"
                GetFunction = New LORBEVANBatchClip
            Case "ETMergeMulti"
                GetFunction = New LORBEVANMergeMulti
            Case "ETAdvancedMerge"
                GetFunction = New LORBEVANAdvancedMerge
            Case "ETPointIntersection"
                GetFunction = New LORBEVANPointIntersection
            Case "ETRenode"
                GetFunction = New LORBEVANRenode
            Case "ETStationPoints"
                GetFunction = New LORBEVANStationPoints
            Case "ETSnapPoints"
                GetFunction = New LORBEVANSnapPoints
            Case "ETSnapPolylines"
                GetFunction = New LORBEVANSnapPolylines
            ' ETBatchDropZM here and ETDropZM further down are distinct keys with their own
            ' classes, at indices 60 and 100 in GetFunctionName.
            Case "ETBatchDropZM"
                GetFunction = New LORBEVANBatchDropZM
            Case "ETGetZChars"
                GetFunction = New LORBEVANGetZChars
            ' The four grid keys do not follow one pattern. For points, Origin comes before
            ' Extents (indices 62 and 63), and for vectors, Extents comes before Origin (64 and
            ' 65). Each key keeps its own number in both of the other lists, so the names must not
            ' be paired by pattern.
            Case "ETPointGridOrigin"
                GetFunction = New LORBEVANPointGridOrigin
            Case "ETPointGridExtents"
                GetFunction = New LORBEVANPointGridExtents
            Case "ETVectorGridExtents"
                GetFunction = New LORBEVANVectorGridExtents
            Case "ETVectorGridOrigin"
                GetFunction = New LORBEVANVectorGridOrigin
            Case "ETRemoveDuplicates"
                GetFunction = New LORBEVANRemoveDuplicates
            Case "ETAnalyzeTIN"
                GetFunction = New LORBEVANAnalyzeTIN
            Case "ETInterpolateContours"
                GetFunction = New LORBEVANInterpolateContours
            Case "ETConvexHull"
                GetFunction = New LORBEVANConvexHull
            Case "ETPolylineToPolygon"
                GetFunction = New LORBEVANPolylineToPolygon
            Case "ETSymmetricalDifference"
                GetFunction = New LORBEVANSymmetricalDifference
            Case "ETThinPoints"
                GetFunction = New LORBEVANThinPoints
            Case "ETFeaturesToEnvelopes"
                GetFunction = New LORBEVANFeaturesToEnvelopes
            Case "ETFeaturesToConvexPolygons"
                GetFunction = New LORBEVANFeaturesToConvexPolygons
            Case "ETFeaturesToCircles"
                GetFunction = New LORBEVANFeaturesToCircles
            Case "ETFeaturesToRectangles"
                GetFunction = New LORBEVANFeaturesToRectangles
            Case "ETGeneralizePolygons"
                GetFunction = New LORBEVANGeneralizePolygons
            ' ETSmoothPolygonsBS, at index 78, is a separate tool from ETSmoothBSpline, at index
            ' 5, even though both names contain BS.
            Case "ETSmoothPolygonsBS"
                GetFunction = New LORBEVANSmoothPolygonsBS
            Case "ETAggregatePolygons"
                GetFunction = New LORBEVANAggregatePolygons
            Case "ETPartitionPolygons"
                GetFunction = New LORBEVANPartitionPolygons
            Case "ETCreateCenterlines"
                GetFunction = New LORBEVANCreateCenterlines
            Case "ETConnectPoints"
                GetFunction = New LORBEVANConnectPoints
            Case "ETUngenerate"
                GetFunction = New LORBEVANUngenerate
            ' The import key below does not mirror the export key's spelling, so each must be
            ' matched exactly as written. Index 84 goes with this export key and 85 with the
            ' import key.
            Case "ETExportToGoogleEarth"
                GetFunction = New LORBEVANExportToGoogleEarth
            Case "ETImportFromGoogle"
                GetFunction = New LORBEVANImportFromGoogle
            Case "ETShapeToShapeZ"
                GetFunction = New LORBEVANShapeToShapeZ
            ' ETPointToMultipoint pairs with index 87 and is a separate key from ETPointToPolyline
            ' at 3 and ETPointToPointZM at 24.
            Case "ETPointToMultipoint"
                GetFunction = New LORBEVANPointToMultipoint
            Case "ETDispersePoints"
                GetFunction = New LORBEVANDispersePoints
            Case "ETPolygonCharacteristics"
                GetFunction = New LORBEVANPolygonCharacteristics
            Case "ETPerpendicularsToPolylines"
                GetFunction = New LORBEVANPerpendicularsToPolylines
            Case "ETEsriTINToPolygonZ"
                GetFunction = New LORBEVANEsriTINToPolygonZ
            Case "ETRandomPointsOnPolylines"
                GetFunction = New LORBEVANRandomPointsOnPolylines
            Case "ETRandomPointsInPolygons"
                GetFunction = New LORBEVANRandomPointsInPolygons
            ' This key is plural, while the earlier ETSplitPolyline key is singular. They are
            ' separate tools at indices 94 and 45, and only the exact spelling decides which class
            ' is built.
            Case "ETSplitPolylinesBasic"
                GetFunction = New LORBEVANSplitPolylinesBasic
            Case "ETPolygonToPolylineAdvanced"
                GetFunction = New LORBEVANPolygonToPolylineAdvanced
            Case "ETCleanContourGaps"
                GetFunction = New LORBEVANCleanContourGaps
            Case "ETStationLines"
                GetFunction = New LORBEVANStationLines
            Case "ETLinesFromPointDirDist"
                GetFunction = New LORBEVANLinesFromPointDirDist
            Case "ETPointsAlongPolylines"
                GetFunction = New LORBEVANPointsAlongPolylines
            ' ETDropZM maps to index 100, the first index above 99. Every key from here to the end
            ' pairs with an index from 100 to 107.
            Case "ETDropZM"
                GetFunction = New LORBEVANDropZM
            Case "ETPointsToPieSegments"
                GetFunction = New LORBEVANPointsToPieSegments
            Case "ETSpiderLink"
                GetFunction = New LORBEVANSpiderLink
            ' ETPointsToRectangles, at index 103, and ETFeaturesToRectangles, at index 76, are
            ' independent keys with their own classes.
            Case "ETPointsToRectangles"
                GetFunction = New LORBEVANPointsToRectangles
            Case "ETFillPolygonHoles"
                GetFunction = New LORBEVANFillPolygonHoles
            Case "ETExplodeMultiPart"
                GetFunction = New LORBEVANExplodeMultiPart
            ' ETPolygonAdjacency is the last key with the ET prefix and maps to index 106, one
            ' below ReleaseLicense.
            Case "ETPolygonAdjacency"
                GetFunction = New LORBEVANPolygonAdjacency
            ' This key has no ET prefix. It has to be passed exactly as written, here and in
            ' GetFunctionName.
            Case "ReleaseLicense"
                ' ReleaseLicense is built in the same way as the tools above. It pairs with index
                ' 107, the final entry in both GetFunctionName and GetFunctionNames.
                GetFunction = New LORBEVANReleaseLicense
            ' Repeats the Nothing already set at the top, for names that match no case.
            Case Else
                ' VB compares a Nothing string as equal to an empty string, and no key here is
                ' empty. So a Name of Nothing or "" reaches this branch, as does "ETErase " with a
                ' trailing space.
                GetFunction = Nothing
        End Select

    End Function

    ''' <summary>
    ''' Always returns Nothing, so this factory adds no environment settings of its own.
    ''' </summary>
    Private Function GetFunctionEnvironments() As IEnumGPEnvironment Implements IGPFunctionFactory.GetFunctionEnvironments
        ' Returning Nothing gives the caller no enumerator object at all, not an empty one, so a
        ' caller has to test for Nothing before iterating.
        GetFunctionEnvironments = Nothing
    End Function

    ''' <summary>
    ''' Maps a tool name to its name object through a fixed index into
    ''' GPFunctionNames.CreateFunctionName. The cases run in the same order as GetFunction and
    ''' GetFunctionNames, from index 0 to 107. A tool's index here must equal its position in
    ''' GetFunctionNames, or the name object handed out will belong to a different tool.
    ''' </summary>
    Private Function GetFunctionName(ByVal Name As String) As IGPName Implements IGPFunctionFactory.GetFunctionName
        ' This is the result for names with no case below, because Case Else does nothing.
        GetFunctionName = Nothing
        ' The keys are the same strings as in GetFunction, and each key's index is that tool's
        ' position in GetFunctionNames. For example, "ETSmoothBezier" returns index 4, which is
        ' the fifth entry added there.
        Select Case Name
            ' A Name of Nothing or "" matches none of these cases, because VB treats Nothing as
            ' equal to an empty string, so the method returns Nothing for it.
            Case "ETCleanPolygon"
                ' Return leaves at once, so only the name object for the matched key is built.
                Return CType(GPFunctionNames.CreateFunctionName(0), IGPName)
            Case "ETCleanPolyline"
                ' CType converts the returned object to IGPName and raises InvalidCastException if
                ' the object does not support that interface. Under Option Strict Off the
                ' conversion would also happen implicitly, so CType here only makes it visible.
                Return CType(GPFunctionNames.CreateFunctionName(1), IGPName)
            Case "ETCalculate"
                Return CType(GPFunctionNames.CreateFunctionName(2), IGPName)
            Case "ETPointToPolyline"
                Return CType(GPFunctionNames.CreateFunctionName(3), IGPName)
            Case "ETSmoothBezier"
                Return CType(GPFunctionNames.CreateFunctionName(4), IGPName)
            Case "ETSmoothBSpline"
                Return CType(GPFunctionNames.CreateFunctionName(5), IGPName)
            Case "ETSmoothTSpline"
                ' Indices rise by one for each case in the order the cases appear, so index 6 here
                ' is the seventh entry added by GetFunctionNames. The same counting holds down to
                ' ReleaseLicense.
                Return CType(GPFunctionNames.CreateFunctionName(6), IGPName)
            Case "ETExportNodes"
                Return CType(GPFunctionNames.CreateFunctionName(7), IGPName)
            Case "ETBuildPolygons"
                Return CType(GPFunctionNames.CreateFunctionName(8), IGPName)
            Case "ETCleanDangle"
                Return CType(GPFunctionNames.CreateFunctionName(9), IGPName)
            Case "ETCleanPseudo"
                Return CType(GPFunctionNames.CreateFunctionName(10), IGPName)
            Case "ETGeneralize"
                Return CType(GPFunctionNames.CreateFunctionName(11), IGPName)
            Case "ETDensify"
                Return CType(GPFunctionNames.CreateFunctionName(12), IGPName)
            Case "ETErase"
                Return CType(GPFunctionNames.CreateFunctionName(13), IGPName)
            Case "ETPolygonToPolyline"
                Return CType(GPFunctionNames.CreateFunctionName(14), IGPName)
            Case "ETPolylineToPoints"
                Return CType(GPFunctionNames.CreateFunctionName(15), IGPName)
            Case "ETPolygonToPoints"
                Return CType(GPFunctionNames.CreateFunctionName(16), IGPName)
            Case "ETPointsToPolygons"
                Return CType(GPFunctionNames.CreateFunctionName(17), IGPName)
            Case "ETBuildTIN"
                Return CType(GPFunctionNames.CreateFunctionName(18), IGPName)
            Case "ETBuildThiessen"
                Return CType(GPFunctionNames.CreateFunctionName(19), IGPName)
            Case "ETSpatialJoin"
                Return CType(GPFunctionNames.CreateFunctionName(20), IGPName)
            Case "ETSplitByLocation"
                Return CType(GPFunctionNames.CreateFunctionName(21), IGPName)
            Case "ETSplitByAttributes"
                Return CType(GPFunctionNames.CreateFunctionName(22), IGPName)
            Case "ETCogoInverse"
                Return CType(GPFunctionNames.CreateFunctionName(23), IGPName)
            Case "ETPointToPointZM"
                ' Index 24 opens the run of six ZM entries, 24 through 29. These follow the same
                ' one-step rise as every other case.
                Return CType(GPFunctionNames.CreateFunctionName(24), IGPName)
            Case "ETPolylineZMToPoints"
                Return CType(GPFunctionNames.CreateFunctionName(25), IGPName)
            Case "ETPolygonZMToPoints"
                Return CType(GPFunctionNames.CreateFunctionName(26), IGPName)
            Case "ETPointZMToPoint"
                Return CType(GPFunctionNames.CreateFunctionName(27), IGPName)
            Case "ETPointToPolylineZM"
                Return CType(GPFunctionNames.CreateFunctionName(28), IGPName)
            Case "ETPointToPolygonZM"
                Return CType(GPFunctionNames.CreateFunctionName(29), IGPName)
            Case "ETRenameField"
                Return CType(GPFunctionNames.CreateFunctionName(30), IGPName)
            Case "ETAttributeIndex"
                Return CType(GPFunctionNames.CreateFunctionName(31), IGPName)
            Case "ETSpatialIndex"
                Return CType(GPFunctionNames.CreateFunctionName(32), IGPName)
            Case "ETSelectAndExport"
                Return CType(GPFunctionNames.CreateFunctionName(33), IGPName)
            Case "ETPointDistance"
                Return CType(GPFunctionNames.CreateFunctionName(34), IGPName)
            Case "ETPointAngleAndPosition"
                Return CType(GPFunctionNames.CreateFunctionName(35), IGPName)
            Case "ETMeasurePoints"
                Return CType(GPFunctionNames.CreateFunctionName(36), IGPName)
            Case "ETCalculateArea"
                Return CType(GPFunctionNames.CreateFunctionName(37), IGPName)
            Case "ETCalculateLength"
                Return CType(GPFunctionNames.CreateFunctionName(38), IGPName)
            Case "ETMerge"
                ' ETMerge returns 39, while ETMergeMulti and ETAdvancedMerge return 53 and 54.
                ' Each string is its own case, so a shared start never makes two keys share a name
                ' object.
                Return CType(GPFunctionNames.CreateFunctionName(39), IGPName)
            Case "ETTransferAttributes"
                Return CType(GPFunctionNames.CreateFunctionName(40), IGPName)
            Case "ETSpiderDiagram"
                Return CType(GPFunctionNames.CreateFunctionName(41), IGPName)
            Case "ETPointCoordinates"
                Return CType(GPFunctionNames.CreateFunctionName(42), IGPName)
            Case "ETPolygonCoordinates"
                Return CType(GPFunctionNames.CreateFunctionName(43), IGPName)
            Case "ETPolylineCoordinates"
                Return CType(GPFunctionNames.CreateFunctionName(44), IGPName)
            Case "ETSplitPolyline"
                ' Index 45 belongs to the singular ETSplitPolyline key. The plural
                ' ETSplitPolylinesBasic key further down is a separate tool at index 94.
                Return CType(GPFunctionNames.CreateFunctionName(45), IGPName)
            Case "ETCleanGaps"
                Return CType(GPFunctionNames.CreateFunctionName(46), IGPName)
            Case "ETEliminate"
                Return CType(GPFunctionNames.CreateFunctionName(47), IGPName)
            Case "ETExportToShapefile"
                Return CType(GPFunctionNames.CreateFunctionName(48), IGPName)
            Case "ETSortShapes"
                Return CType(GPFunctionNames.CreateFunctionName(49), IGPName)
            Case "ETOrderFields"
                Return CType(GPFunctionNames.CreateFunctionName(50), IGPName)
            Case "ETBatchErase"
                Return CType(GPFunctionNames.CreateFunctionName(51), IGPName)
            Case "ETBatchClip"
                Return CType(GPFunctionNames.CreateFunctionName(52), IGPName)
            Case "ETMergeMulti"
                Return CType(GPFunctionNames.CreateFunctionName(53), IGPName)
            Case "ETAdvancedMerge"
                Return CType(GPFunctionNames.CreateFunctionName(54), IGPName)
            Case "ETPointIntersection"
                Return CType(GPFunctionNames.CreateFunctionName(55), IGPName)
            Case "ETRenode"
                Return CType(GPFunctionNames.CreateFunctionName(56), IGPName)
            Case "ETStationPoints"
                Return CType(GPFunctionNames.CreateFunctionName(57), IGPName)
            Case "ETSnapPoints"
                Return CType(GPFunctionNames.CreateFunctionName(58), IGPName)
            Case "ETSnapPolylines"
                Return CType(GPFunctionNames.CreateFunctionName(59), IGPName)
            Case "ETBatchDropZM"
                ' ETBatchDropZM returns 60 and ETDropZM returns 100. If both cases held the same
                ' number, both keys would be given the name object for that one index.
                Return CType(GPFunctionNames.CreateFunctionName(60), IGPName)
            Case "ETGetZChars"
                Return CType(GPFunctionNames.CreateFunctionName(61), IGPName)
            Case "ETPointGridOrigin"
                Return CType(GPFunctionNames.CreateFunctionName(62), IGPName)
            Case "ETPointGridExtents"
                Return CType(GPFunctionNames.CreateFunctionName(63), IGPName)
            Case "ETVectorGridExtents"
                Return CType(GPFunctionNames.CreateFunctionName(64), IGPName)
            Case "ETVectorGridOrigin"
                Return CType(GPFunctionNames.CreateFunctionName(65), IGPName)
            Case "ETRemoveDuplicates"
                Return CType(GPFunctionNames.CreateFunctionName(66), IGPName)
            Case "ETAnalyzeTIN"
                Return CType(GPFunctionNames.CreateFunctionName(67), IGPName)
            Case "ETInterpolateContours"
                Return CType(GPFunctionNames.CreateFunctionName(68), IGPName)
            Case "ETConvexHull"
                Return CType(GPFunctionNames.CreateFunctionName(69), IGPName)
            Case "ETPolylineToPolygon"
                Return CType(GPFunctionNames.CreateFunctionName(70), IGPName)
            Case "ETSymmetricalDifference"
                Return CType(GPFunctionNames.CreateFunctionName(71), IGPName)
            Case "ETThinPoints"
                Return CType(GPFunctionNames.CreateFunctionName(72), IGPName)
            Case "ETFeaturesToEnvelopes"
                Return CType(GPFunctionNames.CreateFunctionName(73), IGPName)
            Case "ETFeaturesToConvexPolygons"
                Return CType(GPFunctionNames.CreateFunctionName(74), IGPName)
            Case "ETFeaturesToCircles"
                Return CType(GPFunctionNames.CreateFunctionName(75), IGPName)
            Case "ETFeaturesToRectangles"
                Return CType(GPFunctionNames.CreateFunctionName(76), IGPName)
            Case "ETGeneralizePolygons"
                Return CType(GPFunctionNames.CreateFunctionName(77), IGPName)
            Case "ETSmoothPolygonsBS"
                Return CType(GPFunctionNames.CreateFunctionName(78), IGPName)
            Case "ETAggregatePolygons"
                Return CType(GPFunctionNames.CreateFunctionName(79), IGPName)
            Case "ETPartitionPolygons"
                Return CType(GPFunctionNames.CreateFunctionName(80), IGPName)
            Case "ETCreateCenterlines"
                Return CType(GPFunctionNames.CreateFunctionName(81), IGPName)
            Case "ETConnectPoints"
                Return CType(GPFunctionNames.CreateFunctionName(82), IGPName)
            Case "ETUngenerate"
                Return CType(GPFunctionNames.CreateFunctionName(83), IGPName)
            Case "ETExportToGoogleEarth"
                Return CType(GPFunctionNames.CreateFunctionName(84), IGPName)
            Case "ETImportFromGoogle"
                Return CType(GPFunctionNames.CreateFunctionName(85), IGPName)
            Case "ETShapeToShapeZ"
                Return CType(GPFunctionNames.CreateFunctionName(86), IGPName)
            Case "ETPointToMultipoint"
                Return CType(GPFunctionNames.CreateFunctionName(87), IGPName)
            Case "ETDispersePoints"
                Return CType(GPFunctionNames.CreateFunctionName(88), IGPName)
            Case "ETPolygonCharacteristics"
                Return CType(GPFunctionNames.CreateFunctionName(89), IGPName)
            Case "ETPerpendicularsToPolylines"
                Return CType(GPFunctionNames.CreateFunctionName(90), IGPName)
            Case "ETEsriTINToPolygonZ"
                Return CType(GPFunctionNames.CreateFunctionName(91), IGPName)
            Case "ETRandomPointsOnPolylines"
                Return CType(GPFunctionNames.CreateFunctionName(92), IGPName)
            Case "ETRandomPointsInPolygons"
                Return CType(GPFunctionNames.CreateFunctionName(93), IGPName)
            Case "ETSplitPolylinesBasic"
                Return CType(GPFunctionNames.CreateFunctionName(94), IGPName)
            Case "ETPolygonToPolylineAdvanced"
                Return CType(GPFunctionNames.CreateFunctionName(95), IGPName)
            Case "ETCleanContourGaps"
                Return CType(GPFunctionNames.CreateFunctionName(96), IGPName)
            Case "ETStationLines"
                Return CType(GPFunctionNames.CreateFunctionName(97), IGPName)
            Case "ETLinesFromPointDirDist"
                Return CType(GPFunctionNames.CreateFunctionName(98), IGPName)
            Case "ETPointsAlongPolylines"
                Return CType(GPFunctionNames.CreateFunctionName(99), IGPName)
            Case "ETDropZM"
                Return CType(GPFunctionNames.CreateFunctionName(100), IGPName)
            Case "ETPointsToPieSegments"
                Return CType(GPFunctionNames.CreateFunctionName(101), IGPName)
            Case "ETSpiderLink"
                Return CType(GPFunctionNames.CreateFunctionName(102), IGPName)
            Case "ETPointsToRectangles"
                Return CType(GPFunctionNames.CreateFunctionName(103), IGPName)
            Case "ETFillPolygonHoles"
                Return CType(GPFunctionNames.CreateFunctionName(104), IGPName)
            Case "ETExplodeMultiPart"
                Return CType(GPFunctionNames.CreateFunctionName(105), IGPName)
            Case "ETPolygonAdjacency"
                ' Index 106 is the last ET key, and ReleaseLicense after it takes 107, so the next
                ' free index is 108.
                Return CType(GPFunctionNames.CreateFunctionName(106), IGPName)
            Case "ReleaseLicense"
                ' This is the highest index. Together with index 0 it makes 108 tools, the same
                ' count as the keys in GetFunction and the entries in GetFunctionNames.
                Return CType(GPFunctionNames.CreateFunctionName(107), IGPName)

            ' Unknown names end up here, and the Nothing set at the start is returned.
            Case Else

        End Select

    End Function

    ''' <summary>
    ''' Lists every tool the host may offer, with one name object for each index from 0 to 107 and
    ''' no gaps. Adding a tool takes three matching edits: a new index here, a case in
    ''' GetFunctionName with the same index, and a case in GetFunction with the same key.
    ''' </summary>
    Private Function GetFunctionNames() As IEnumGPName Implements IGPFunctionFactory.GetFunctionNames
        ' The list is filled through IArray to use Add, then returned as IEnumGPName.
        ' EnumGPNameClass supports both interfaces.
        Dim pNames As IArray = New EnumGPNameClass
        ' Entries are added in index order, so the host lists the tools in that order.
        pNames.Add(GPFunctionNames.CreateFunctionName(0))
        ' Each Add appends to the end of the list. As long as these calls stay in ascending order
        ' with none skipped, the entry for index n is the (n+1)th in the list, so index 1 here
        ' becomes the second entry.
        pNames.Add(GPFunctionNames.CreateFunctionName(1))
        pNames.Add(GPFunctionNames.CreateFunctionName(2))
        pNames.Add(GPFunctionNames.CreateFunctionName(3))
        pNames.Add(GPFunctionNames.CreateFunctionName(4))
        pNames.Add(GPFunctionNames.CreateFunctionName(5))
        pNames.Add(GPFunctionNames.CreateFunctionName(6))
        pNames.Add(GPFunctionNames.CreateFunctionName(7))
        pNames.Add(GPFunctionNames.CreateFunctionName(8))
        pNames.Add(GPFunctionNames.CreateFunctionName(9))
        pNames.Add(GPFunctionNames.CreateFunctionName(10))
        pNames.Add(GPFunctionNames.CreateFunctionName(11))
        pNames.Add(GPFunctionNames.CreateFunctionName(12))
        pNames.Add(GPFunctionNames.CreateFunctionName(13))
        ' GetFunctionName maps ETPolygonToPolyline to 14 and ETPolygonToPolylineAdvanced to 95, so
        ' both tools are listed, one here and one much later.
        pNames.Add(GPFunctionNames.CreateFunctionName(14))
        pNames.Add(GPFunctionNames.CreateFunctionName(15))
        pNames.Add(GPFunctionNames.CreateFunctionName(16))
        pNames.Add(GPFunctionNames.CreateFunctionName(17))
        pNames.Add(GPFunctionNames.CreateFunctionName(18))
        pNames.Add(GPFunctionNames.CreateFunctionName(19))
        pNames.Add(GPFunctionNames.CreateFunctionName(20))
        pNames.Add(GPFunctionNames.CreateFunctionName(21))
        pNames.Add(GPFunctionNames.CreateFunctionName(22))
        pNames.Add(GPFunctionNames.CreateFunctionName(23))
        ' Indices 24 through 29 are the ZM tools in GetFunctionName's order. The listing has no
        ' grouping of its own, so they appear together only because their numbers are consecutive.
        pNames.Add(GPFunctionNames.CreateFunctionName(24))
        pNames.Add(GPFunctionNames.CreateFunctionName(25))
        pNames.Add(GPFunctionNames.CreateFunctionName(26))
        pNames.Add(GPFunctionNames.CreateFunctionName(27))
        pNames.Add(GPFunctionNames.CreateFunctionName(28))
        pNames.Add(GPFunctionNames.CreateFunctionName(29))
        pNames.Add(GPFunctionNames.CreateFunctionName(30))
        pNames.Add(GPFunctionNames.CreateFunctionName(31))
        pNames.Add(GPFunctionNames.CreateFunctionName(32))
        pNames.Add(GPFunctionNames.CreateFunctionName(33))
        pNames.Add(GPFunctionNames.CreateFunctionName(34))
        pNames.Add(GPFunctionNames.CreateFunctionName(35))
        pNames.Add(GPFunctionNames.CreateFunctionName(36))
        pNames.Add(GPFunctionNames.CreateFunctionName(37))
        pNames.Add(GPFunctionNames.CreateFunctionName(38))
        pNames.Add(GPFunctionNames.CreateFunctionName(39))
        pNames.Add(GPFunctionNames.CreateFunctionName(40))
        pNames.Add(GPFunctionNames.CreateFunctionName(41))
        pNames.Add(GPFunctionNames.CreateFunctionName(42))
        pNames.Add(GPFunctionNames.CreateFunctionName(43))
        pNames.Add(GPFunctionNames.CreateFunctionName(44))
        ' Index 45 is the entry GetFunctionName returns for the key ETSplitPolyline, and
        ' GetFunction builds that tool as LORBEVANSplitPolylines.
        pNames.Add(GPFunctionNames.CreateFunctionName(45))
        pNames.Add(GPFunctionNames.CreateFunctionName(46))
        pNames.Add(GPFunctionNames.CreateFunctionName(47))
        pNames.Add(GPFunctionNames.CreateFunctionName(48))
        pNames.Add(GPFunctionNames.CreateFunctionName(49))
        pNames.Add(GPFunctionNames.CreateFunctionName(50))
        pNames.Add(GPFunctionNames.CreateFunctionName(51))
        pNames.Add(GPFunctionNames.CreateFunctionName(52))
        pNames.Add(GPFunctionNames.CreateFunctionName(53))
        pNames.Add(GPFunctionNames.CreateFunctionName(54))
        pNames.Add(GPFunctionNames.CreateFunctionName(55))
        pNames.Add(GPFunctionNames.CreateFunctionName(56))
        pNames.Add(GPFunctionNames.CreateFunctionName(57))
        pNames.Add(GPFunctionNames.CreateFunctionName(58))
        pNames.Add(GPFunctionNames.CreateFunctionName(59))
        ' Index 60 pairs with ETBatchDropZM. If this call were removed while the later ones
        ' stayed, every entry after it would move up one position, though each would still carry
        ' its own index.
        pNames.Add(GPFunctionNames.CreateFunctionName(60))
        pNames.Add(GPFunctionNames.CreateFunctionName(61))
        ' Indices 62 to 65 are the four grid tools in their mixed Origin and Extents order, which
        ' matches the cases in GetFunctionName.
        pNames.Add(GPFunctionNames.CreateFunctionName(62))
        pNames.Add(GPFunctionNames.CreateFunctionName(63))
        pNames.Add(GPFunctionNames.CreateFunctionName(64))
        pNames.Add(GPFunctionNames.CreateFunctionName(65))
        pNames.Add(GPFunctionNames.CreateFunctionName(66))
        pNames.Add(GPFunctionNames.CreateFunctionName(67))
        pNames.Add(GPFunctionNames.CreateFunctionName(68))
        pNames.Add(GPFunctionNames.CreateFunctionName(69))
        pNames.Add(GPFunctionNames.CreateFunctionName(70))
        pNames.Add(GPFunctionNames.CreateFunctionName(71))
        pNames.Add(GPFunctionNames.CreateFunctionName(72))
        pNames.Add(GPFunctionNames.CreateFunctionName(73))
        pNames.Add(GPFunctionNames.CreateFunctionName(74))
        pNames.Add(GPFunctionNames.CreateFunctionName(75))
        pNames.Add(GPFunctionNames.CreateFunctionName(76))
        pNames.Add(GPFunctionNames.CreateFunctionName(77))
        pNames.Add(GPFunctionNames.CreateFunctionName(78))
        pNames.Add(GPFunctionNames.CreateFunctionName(79))
        pNames.Add(GPFunctionNames.CreateFunctionName(80))
        pNames.Add(GPFunctionNames.CreateFunctionName(81))
        pNames.Add(GPFunctionNames.CreateFunctionName(82))
        pNames.Add(GPFunctionNames.CreateFunctionName(83))
        pNames.Add(GPFunctionNames.CreateFunctionName(84))
        pNames.Add(GPFunctionNames.CreateFunctionName(85))
        pNames.Add(GPFunctionNames.CreateFunctionName(86))
        pNames.Add(GPFunctionNames.CreateFunctionName(87))
        pNames.Add(GPFunctionNames.CreateFunctionName(88))
        pNames.Add(GPFunctionNames.CreateFunctionName(89))
        pNames.Add(GPFunctionNames.CreateFunctionName(90))
        pNames.Add(GPFunctionNames.CreateFunctionName(91))
        pNames.Add(GPFunctionNames.CreateFunctionName(92))
        pNames.Add(GPFunctionNames.CreateFunctionName(93))
        ' Index 94 lists the ETSplitPolylinesBasic tool, which is separate from the
        ' ETSplitPolyline entry at 45.
        pNames.Add(GPFunctionNames.CreateFunctionName(94))
        pNames.Add(GPFunctionNames.CreateFunctionName(95))
        pNames.Add(GPFunctionNames.CreateFunctionName(96))
        pNames.Add(GPFunctionNames.CreateFunctionName(97))
        pNames.Add(GPFunctionNames.CreateFunctionName(98))
        pNames.Add(GPFunctionNames.CreateFunctionName(99))
        ' Indices 100 through 106 list the last seven ET tools, beginning with ETDropZM, and
        ' ReleaseLicense at 107 follows them.
        pNames.Add(GPFunctionNames.CreateFunctionName(100))
        pNames.Add(GPFunctionNames.CreateFunctionName(101))
        pNames.Add(GPFunctionNames.CreateFunctionName(102))
        pNames.Add(GPFunctionNames.CreateFunctionName(103))
        pNames.Add(GPFunctionNames.CreateFunctionName(104))
        pNames.Add(GPFunctionNames.CreateFunctionName(105))
        ' Index 106 belongs to ETPolygonAdjacency, the last key with the ET prefix. Each index is
        ' written out by hand here and in GetFunctionName, so any renumbering must be made in both
        ' places. Appending after the highest index keeps every existing pair unchanged.
        pNames.Add(GPFunctionNames.CreateFunctionName(106))
        ' The last index must stay in step with the last case in GetFunctionName. Stopping short
        ' would hide ReleaseLicense from the listing.
        pNames.Add(GPFunctionNames.CreateFunctionName(107))
        ' The conversion from IArray to IEnumGPName is implicit. It compiles only because this
        ' file sets Option Strict Off. Under Option Strict On it would need an explicit CType.
        GetFunctionNames = pNames
    End Function

#End Region

End Class
End Namespace
