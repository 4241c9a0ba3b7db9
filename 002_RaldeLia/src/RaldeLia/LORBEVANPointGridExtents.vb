' Builds a point-grid feature class through a geoprocessing tool. It reads a clipping envelope, X
' and Y spacings, an optional spatial reference and a geometry text, then passes the work to
' objETBB.PointGridExtents. ParameterInfo declares seven parameters by position, and Validate and
' Execute read them back by the same indexes 0 to 6, so all three must change together. Validate
' gives the output a point schema, copies a chosen clip layer's extent into the envelope parameter
' while that parameter is unaltered, and flags negative spacings. Execute unpacks each value,
' fills in defaults for empty optional ones, deals with an existing output, and reports an error
' when no feature class comes back.
Imports ESRI.ArcGIS
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.DataSourcesFile

Namespace RaldeLia
''' <summary>
''' The geoprocessing framework reaches this class only through IGPFunction, so every member below
''' is private and is bound to its interface member by Implements.
''' </summary>
Public Class LORBEVANPointGridExtents: Implements IGPFunction
#Region "Parameteri"
    ''' <summary>
    ''' Class-level slot for the unpacked value that Validate's loop is checking; it outlives each
    ''' call and is overwritten on every iteration, so nothing should rely on its contents between
    ''' calls.
    ''' </summary>
    Dim paramValue As IGPValue
    ''' <summary>
    ''' Parameter definitions that Validate fills lazily from ParameterInfo when still Nothing;
    ''' Execute works only from the paramvalues array it is handed.
    ''' </summary>
    Dim ProcParams As esriSystem.IArray
    Dim gpUtlts As New GPUtilities
#End Region

#Region "IGPFunction Interface"

#Region "Parameteri"

    ''' <summary>
    ''' A fresh instance is created both in IsLicensed and in Execute, so Execute does not depend on
    ''' IsLicensed having run first.
    ''' </summary>
    Private objETBB As etgw_100_92.ETGW_Core
    ''' <summary>
    ''' Last clip layer value that Validate acted on, compared by reference so the envelope is
    ''' refilled only when a different value object arrives.
    ''' </summary>
    Private lastClipValue As IGPValue = Nothing

#End Region
    Private ReadOnly Property IGPFunction_DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            Return ResourceText.GetText(24381)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            Dim FunctionName As esriSystem.IName
            FunctionName = CType(CreateFunctionName(63), esriSystem.IName)
            Return FunctionName
        End Get
    End Property

    Private ReadOnly Property IGPFunction_HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            Return 5040
        End Get
    End Property

    Private ReadOnly Property IGPFunction_HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            ' The install directory and the resource text are joined with no separator added here,
            ' so any path separator has to come from one of the two strings.
            Return Installer.Info.DirectoryPath & ResourceText.GetText(46447)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            Return ResourceText.GetText(94297)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            Return ResourceText.GetText(4096)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_DialogCLSID() As esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            IGPFunction_DialogCLSID = Nothing
        End Get
    End Property

    Private Function IGPFunction_GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
        IGPFunction_GetRenderer = Nothing
    End Function

    Private Function IGPFunction_IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        objETBB = New etgw_100_92.ETGW_Core
        ' The tool counts as licensed only when ET_Torbi(552988) returns exactly 101; any other
        ' result makes this return False. The instance created here stays in objETBB.
        If objETBB.ET_Torbi(552988) <> 101 Then Return False Else Return True
    End Function

#End Region

    Private ReadOnly Property IGPFunction_ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            ' Any exception while building the definitions makes the property return Nothing
            ' rather than a partly filled array.
            Try
                ' The order of the Add calls fixes each parameter's index, which Validate's Select
                ' Case and Execute's Element calls depend on.
                Dim [paramArray] As IArray = New esriSystem.Array

                '0. Output Extent Feature
                Dim OutExtensFeature As IGPParameterEdit = New GPParameter
                ' Index 0, the output; Validate later replaces its value with a clone that carries
                ' a point shape type and fields.
                With OutExtensFeature
                    .DataType = New DEFeatureClassType
                    .Value = New DEFeatureClass
                    .Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                    .DisplayName = ResourceText.GetText(67611)
                    .Enabled = True
                    .Name = ResourceText.GetText(67652)
                    .ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                End With
                [paramArray].Add(OutExtensFeature)

                '1. Output Projection
                Dim OutputProjection As IGPParameterEdit = New GPParameter
                ' Index 1, optional; when left empty, Execute uses an UnknownCoordinateSystem.
                With OutputProjection
                    .DataType = New GPSpatialReferenceType
                    .Value = New GPSpatialReference
                    .Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    .DisplayName = ResourceText.GetText(82394)
                    .Enabled = True
                    .Name = ResourceText.GetText(91983)
                    .ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                End With
                [paramArray].Add(OutputProjection)

                '2. Output geometry
                Dim OutputGeometry As IGPParameterEdit = New GPParameter
                With OutputGeometry
                    .DataType = New GPStringType
                    .Value = New GPString
                    .Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    .DisplayName = ResourceText.GetText(92026)
                    .Enabled = True
                    .Name = ResourceText.GetText(92045)
                    .ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                End With
                '-- Output type
                Dim OutputGeometryDomain As IGPCodedValueDomain = New GPCodedValueDomain
                ' Each code uses the same text for name and value, so the value Execute reads back
                ' is the displayed text itself.
                OutputGeometryDomain.AddStringCode(ResourceText.GetText(59049), ResourceText.GetText(59049))
                OutputGeometryDomain.AddStringCode(ResourceText.GetText(44027), ResourceText.GetText(44027))
                OutputGeometryDomain.AddStringCode(ResourceText.GetText(44256), ResourceText.GetText(44256))
                OutputGeometry.Domain = OutputGeometryDomain
                [paramArray].Add(OutputGeometry)

                '3. Clip feature
                Dim ClipFeature As IGPParameterEdit = New GPParameter
                ' Index 3, optional; only Validate uses it, to seed the envelope, and Execute
                ' never reads this index.
                With ClipFeature
                    .DataType = New GPFeatureLayerType
                    .Value = New GPFeatureLayer
                    .Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    .DisplayName = ResourceText.GetText(92064)
                    .Enabled = True
                    .Name = ResourceText.GetText(92097)
                    .ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                End With
                [paramArray].Add(ClipFeature)

                '4. Clipping envelope
                Dim ClipEnvelope As IGPParameterEdit = New GPParameter
                ' Index 4, required; this envelope, not the clip layer, is what Execute passes on
                ' as the extent.
                With ClipEnvelope
                    .DataType = New GPEnvelopeType
                    .Value = New GPEnvelope
                    .Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    .DisplayName = ResourceText.GetText(92130)
                    .Enabled = True
                    .Name = ResourceText.GetText(92130)
                    .ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                End With
                [paramArray].Add(ClipEnvelope)
                '5. Grid spacing X
                Dim GridSpacingX As IGPParameterEdit = New GPParameter
                ' Index 5, required; Validate's Case Else flags a negative value.
                With GridSpacingX
                    .DataType = New GPDoubleType
                    .Value = New GPDouble
                    .Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    .DisplayName = ResourceText.GetText(94348)
                    .Enabled = True
                    .Name = ResourceText.GetText(94373)
                    .ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                End With
                [paramArray].Add(GridSpacingX)

                '6. Grid spacing Y
                Dim GridSpacingY As IGPParameterEdit = New GPParameter
                ' Index 6, optional; Execute copies the X spacing when this is empty.
                With GridSpacingY
                    .DataType = New GPDoubleType
                    .Value = New GPDouble
                    .Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    .DisplayName = ResourceText.GetText(94398)
                    .Enabled = True
                    .Name = ResourceText.GetText(94419)
                    .ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                End With
                [paramArray].Add(GridSpacingY)

                Return [paramArray]
            Catch
                Return Nothing
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Runs the framework's own checks first, then walks every parameter by index to apply extra
    ''' rules. Any exception turns into a single error appended to the messages gathered so far.
    ''' </summary>
    Private Function IGPFunction_Validate(ByVal paramvalues As esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate
        Dim intCounter As Integer
        Dim pMsgs As IGPMessages
        Dim pMsgFeatureClass As IGPMessage
        Dim pGPParam As IGPParameter, pResultParam As IGPParameter
        Dim strValue As String
        Dim lngIndex As Long
        Dim pClone As IClone, pOutputTable As IDETable
        Dim pFields As IFieldsEdit, pField As IFieldEdit
        Dim pOutputFC As IDEFeatureClass
        Dim pOutExtensParam As IGPParameter
        Dim pFeatureClass As IFeatureClass
        Dim pGeoDataset As IGeoDataset
        Dim pGPEnvelope As IGPEnvelope
        Dim pGPResultValue As IGPValue

        'Initialize the output Geoprocessor messages
        pMsgs = New GPMessages

        Try
            ' Make sure the internal ParameterInfo is initialized (sometimes it won't be if a BAT file is executed).
            ' It is possible that the parameter information has not yet been initialized, so we need to do it NOW.
            If ProcParams Is Nothing Then ProcParams = IGPFunction_ParameterInfo

            ' We can internally validate once we have a parameter info.
            pMsgs = gpUtlts.InternalValidate(ProcParams, paramvalues, updateValues, True, envMgr)

            'handle the special case objects that have multiple choices of data types.
            For intCounter = 0 To ProcParams.Count - 1
                ' ProcParams and paramvalues are indexed in step, so element i of each describes
                ' the same parameter.
                pGPParam = ProcParams.Element(intCounter)
                pResultParam = paramvalues.Element(intCounter)
                'get the corresponding parameter value.
                paramValue = gpUtlts.UnpackGPValue(pResultParam)
                'get the corresponding message.
                pMsgFeatureClass = pMsgs.GetMessage(intCounter)
                ' Empty values skip all extra handling, so an empty spacing is never range-checked
                ' and an unset clip layer leaves the envelope untouched.
                If paramValue.IsEmpty() = True Then Continue For

                Select Case intCounter
                    Case 0  '<-- output feature class
                        'check if there is a path.
                        strValue = paramValue.GetAsText()
                        ' A value containing ResourceText.GetText(41678) is taken as a layer reference and turned
                        ' into a dataset path before its name is checked.
                        If strValue.Contains(ResourceText.GetText(41678)) Then
                            'get the path
                            strValue = ETBaglanti.ET_GetPathFromTOC(strValue)
                        End If
                        'skip the output if it has no name
                        If ETBaglanti.ET_GetLastWord(strValue) = "" Then Continue For
                        'create the fields for the output feature class
                        pFields = New Fields

                        'add the geometry field
                        lngIndex = pFields.FindField(ResourceText.GetText(92235))
                        ' A newly created Fields collection holds no fields yet, so this lookup
                        ' finds nothing and the field is added; the check only stops a name from
                        ' being added twice.
                        If lngIndex = -1 Then
                            pField = New Field
                            pField.Name = ResourceText.GetText(92235)
                            pField.Type = esriFieldType.esriFieldTypeGeometry
                            pFields.AddField(pField)
                        End If
                        'add the integer field
                        lngIndex = pFields.FindField(ResourceText.GetText(69028))
                        If lngIndex = -1 Then
                            pField = New Field
                            pField.Name = ResourceText.GetText(69028)
                            pField.Type = esriFieldType.esriFieldTypeInteger
                            pFields.AddField(pField)
                        End If
                        'add the double field
                        lngIndex = pFields.FindField(ResourceText.GetText(92246))
                        If lngIndex = -1 Then
                            pField = New Field
                            pField.Name = ResourceText.GetText(92246)
                            pField.Type = esriFieldType.esriFieldTypeDouble
                            pFields.AddField(pField)
                        End If

                        'clone the output data
                        pClone = paramValue
                        ' Create a clone, set the fields.

                        Dim pNewName As IGPValue
                        ' Works on a clone rather than on paramValue itself; the clone is given
                        ' the point shape type and the three fields and then packed back into
                        ' pResultParam, so the output parameter carries that schema during
                        ' validation.
                        pNewName = pClone.Clone
                        ' Set the properties needed to create the output.
                        pOutputFC = pNewName
                        ' Point is always set as the shape type here, whatever geometry text is
                        ' chosen in parameter 2.
                        pOutputFC.ShapeType = esriGeometryType.esriGeometryPoint
                        pOutputTable = pOutputFC
                        pOutputTable.Fields = pFields
                        pNewName = pOutputTable

                        ' Pass the updated data type back to the parameter.
                        gpUtlts.PackGPValue(pNewName, pResultParam)

                    Case 1 'output projection
                        'do nothing
                    Case 2 'output geometry
                        'do nothing
                    Case 3   '<-- clip feature: its extent fills in the clipping envelope.
                        ' Only a clip layer that exists can supply an extent; a missing one is
                        ' left for InternalValidate's messages.
                        If gpUtlts.Exists(paramValue) = True Then
                            'If the value has changed since the last instance, then update the clipping envelope.

                            If Not (lastClipValue Is paramValue) Then
                                ' The value is remembered before the Altered check, so a layer
                                ' picked while the envelope has been user-edited does not refill
                                ' it on later passes unless a different value object arrives.
                                lastClipValue = paramValue
                                'get the clipping envelope parameter
                                pOutExtensParam = paramvalues.Element(4)
                                'only fill in the envelope if the user has not altered it.
                                If pOutExtensParam.Altered = False Then
                                    'cast the clipping feature layer as a feature class
                                    pFeatureClass = Nothing
                                    ' DecodeFeatureLayer fills pFeatureClass through its argument;
                                    ' pFeatureClass is reset to Nothing just before the call so
                                    ' that no object left from an earlier pass is reused.
                                    Call gpUtlts.DecodeFeatureLayer(paramValue, pFeatureClass, Nothing)
                                    'cast the featureclass as a geodatset
                                    pGeoDataset = pFeatureClass
                                    'get the extents
                                    pGPEnvelope = New GPEnvelope
                                    ' Takes the extent of the whole feature class behind the layer
                                    ' and wraps it in a new GPEnvelope before packing it into
                                    ' index 4.
                                    pGPEnvelope.Extent = pGeoDataset.Extent
                                    'cast the gpenvelope as a gp value
                                    pGPResultValue = pGPEnvelope
                                    'pass the value
                                    gpUtlts.PackGPValue(pGPResultValue, pOutExtensParam)
                                    ' Validation runs again so the messages reflect the newly
                                    ' packed envelope; this replaces pMsgs, so errors set on later
                                    ' iterations, such as for the spacings, go into the new
                                    ' message set.
                                    pMsgs = gpUtlts.InternalValidate(ProcParams, paramvalues, updateValues, True, envMgr)
                                End If
                            End If
                        End If
                    Case 4 'clipping envelope
                        'do nothing
                    Case Else 'grid spacing
                        ' Case Else covers indexes 5 and 6. A value such as -2.5 produces an
                        ' error, while 0 passes this check. Text that cannot be converted to
                        ' Double throws, and the Catch below then adds a general error.
                        If CType(paramValue.GetAsText, Double) < 0.0# Then
                            pMsgs.ReplaceError(intCounter, 2, (pGPParam.DisplayName & ResourceText.GetText(72892)))
                        End If
                End Select

            Next intCounter
            Return pMsgs

        Catch exc As Exception
            ' Err.Description holds the text of the caught exception and is placed between two
            ' resource strings, and the messages gathered up to that point are still returned.
            pMsgs.AddError(2, ResourceText.GetText(67432) + Err.Description + ResourceText.GetText(67439))
            Return pMsgs
        End Try
    End Function


    ''' <summary>
    ''' Reads the parameters by their fixed indexes, unwrapping any IGPVariable into its value, and
    ''' applies defaults to the empty optional ones. It then makes one call to PointGridExtents and
    ''' reports through message; errors are added but never thrown.
    ''' </summary>
    Private Sub IGPFunction_Execute(ByVal paramvalues As esriSystem.IArray, ByVal trackcancel As esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute

        '------------------------------------------------------------------------------
        'API Parameters (Input & Output)
        '------------------------------------------------------------------------------
        Dim pGPValOutGridFC As IGPValue
        Dim pGPValOutSR As IGPValue
        Dim pOutputSR As ISpatialReference = Nothing
        Dim pGPValOutputGeometry As IGPValue
        Dim pOutputGeometry As System.String

        Dim pGPValClipFeature As IGPValue
        Dim pClipEnv As IEnvelope = Nothing

        Dim pGPValCellSizeX As IGPValue
        Dim pCellSizeX As System.Double

        Dim pGPValCellSizeY As IGPValue
        Dim pCellSizeY As System.Double

        Dim pOutGridFC As IFeatureClass

        Dim pMsg As System.String
        '------------------------------------------------------------------------------
        Try
            ' A new instance for each run, independent of the one IsLicensed created.
            objETBB = New etgw_100_92.ETGW_Core

            '------------------------------------------------------------------------------
            ' Output Feature Class
            '------------------------------------------------------------------------------
            Dim pParam1 As IGPParameter
            pParam1 = paramvalues.Element(0)
            pGPValOutGridFC = pParam1.Value
            ' A value that arrives as an IGPVariable is unpacked to the real value before its text
            ' or type is used; each parameter below repeats this step.
            If TypeOf (pGPValOutGridFC) Is IGPVariable Then
                pGPValOutGridFC = gpUtlts.UnpackGPValue(pGPValOutGridFC)
            End If
            Dim strOutputGridFC As String
            strOutputGridFC = pGPValOutGridFC.GetAsText()

            Dim pEnv As IGeoProcessorSettings
            pEnv = CType(envMgr, IGeoProcessorSettings)
            'overwrite features.
            If gpUtlts.Exists(pGPValOutGridFC) = True Then
                If pEnv.OverwriteOutput = True Then
                    'need to delete the layer.
                    'instance member for messages.
                    message.AddWarning(strOutputGridFC + ResourceText.GetText(68571))
                    gpUtlts.Delete(pGPValOutGridFC)
                Else
                    message.AddError(2, strOutputGridFC + ResourceText.GetText(68634))
                    ' Returning here leaves the existing output in place and never calls
                    ' PointGridExtents.
                    Return
                End If
            End If
            '------------------------------------------------------------------------------

            '------------------------------------------------------------------------------
            ' Output spatial reference
            '------------------------------------------------------------------------------
            Dim pParamOutSR As IGPParameter
            pParamOutSR = paramvalues.Element(1)
            pGPValOutSR = pParamOutSR.Value
            If TypeOf (pGPValOutSR) Is IGPVariable Then
                pGPValOutSR = gpUtlts.UnpackGPValue(pGPValOutSR)
            End If
            If pGPValOutSR.IsEmpty = True Then
                ' An empty spatial reference parameter becomes an UnknownCoordinateSystem, so
                ' PointGridExtents always receives a non-Nothing reference.
                pOutputSR = New UnknownCoordinateSystem
            Else
                Dim pGPSpatialRef As IGPSpatialReference
                pGPSpatialRef = pGPValOutSR
                pOutputSR = pGPSpatialRef.SpatialReference
            End If
            '------------------------------------------------------------------------------

            '------------------------------------------------------------------------------
            ' Output geometry =  pOutputGeometry
            '------------------------------------------------------------------------------
            Dim pParamOutputGeometry As IGPParameter
            pParamOutputGeometry = paramvalues.Element(2)
            pGPValOutputGeometry = pParamOutputGeometry.Value
            If TypeOf (pGPValOutputGeometry) Is IGPVariable Then
                pGPValOutputGeometry = gpUtlts.UnpackGPValue(pGPValOutputGeometry)
            End If
            pOutputGeometry = pGPValOutputGeometry.GetAsText()
            ' Any text outside the three coded values falls back to ResourceText.GetText(44027), the second code in
            ' the domain, not the first.
            If Not (pOutputGeometry = ResourceText.GetText(44027) Or pOutputGeometry = ResourceText.GetText(59049) Or pOutputGeometry = ResourceText.GetText(44256)) Then
                pOutputGeometry = ResourceText.GetText(44027)
            End If
            '------------------------------------------------------------------------------

            '------------------------------------------------------------------------------
            ' Clip envelope =  pClipEnv
            '------------------------------------------------------------------------------
            Dim pParamClipE As IGPParameter
            ' The extent comes from index 4, the envelope; the clip layer at index 3 only matters
            ' through Validate having copied its extent here.
            pParamClipE = paramvalues.Element(4)
            pGPValClipFeature = pParamClipE.Value
            If TypeOf (pGPValClipFeature) Is IGPVariable Then
                pGPValClipFeature = gpUtlts.UnpackGPValue(pGPValClipFeature)
            End If
            If pGPValClipFeature.IsEmpty = False Then
                Dim pGPEnvelope As IGPEnvelope
                pGPEnvelope = pGPValClipFeature
                ' When the envelope is empty, pClipEnv stays Nothing and is passed on as Nothing.
                pClipEnv = pGPEnvelope.Extent
            End If
            '------------------------------------------------------------------------------

            '------------------------------------------------------------------------------
            ' Cell size X = pCellSizeX
            '------------------------------------------------------------------------------
            Dim pParamCellSizeX As IGPParameter
            pParamCellSizeX = paramvalues.Element(5)
            pGPValCellSizeX = pParamCellSizeX.Value
            If TypeOf (pGPValCellSizeX) Is IGPVariable Then
                pGPValCellSizeX = gpUtlts.UnpackGPValue(pGPValCellSizeX)
            End If
            ' The text is converted implicitly to Double, and text that does not parse throws into
            ' the Catch below.
            pCellSizeX = pGPValCellSizeX.GetAsText()

            Dim pParamCellSizeY As IGPParameter
            pParamCellSizeY = paramvalues.Element(6)
            pGPValCellSizeY = pParamCellSizeY.Value
            If TypeOf (pGPValCellSizeY) Is IGPVariable Then
                pGPValCellSizeY = gpUtlts.UnpackGPValue(pGPValCellSizeY)
            End If
            If pGPValCellSizeY.IsEmpty = False Then
                pCellSizeY = pGPValCellSizeY.GetAsText()
            Else
                ' An empty Y spacing copies X, so an X of 100 with no Y gives a 100 by 100
                ' spacing.
                pCellSizeY = pCellSizeX
            End If
            '------------------------------------------------------------------------------

            'main function
            pMsg = String.Empty
            ' pMsg starts empty, and its contents after the call are appended to the error raised
            ' when no feature class comes back.
            pOutGridFC = objETBB.PointGridExtents(strOutputGridFC, pClipEnv, pOutputSR, pOutputGeometry, pCellSizeX, pCellSizeY, pMsg)

            ' A Nothing result is the only failure signal checked here; a returned feature class
            ' needs no further handling in this method.
            If pOutGridFC Is Nothing Then
                message.AddError(2, ResourceText.GetText(94440) + pMsg)
                Return
            End If

        Catch exc As Exception
            ' Exceptions from any step, such as failed casts or conversions, end up here as one
            ' error carrying Err.Description.
            message.AddError(2, ResourceText.GetText(94531) + Err.Description)
        End Try
    End Sub

End Class
End Namespace
