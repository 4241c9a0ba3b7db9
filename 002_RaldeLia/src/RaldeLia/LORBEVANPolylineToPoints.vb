' Wraps a polyline-to-point conversion as an ArcGIS geoprocessing tool by implementing
' IGPFunction. ParameterInfo defines six positional parameters: a source polyline layer, an output
' feature class, a point-type choice and three optional flags. Validate and Execute both read
' these by index, so the order in ParameterInfo must stay in step with both methods. Validate
' builds the output schema ahead of time by cloning the source fields, adapting them to the output
' format, adding extra fields, and packing a point-typed feature class description into the output
' parameter. Execute unpacks the same values, handles an existing output according to the
' overwrite setting, and hands the work to pNorlaTro.PolylineToPoint2.
Namespace RaldeLia
Public Class LORBEVANPolylineToPoints : Implements ESRI.ArcGIS.Geoprocessing.IGPFunction
    ''' <summary>
    ''' Scratch slot for the value being read at the moment. Validate and Execute both overwrite it
    ''' for each parameter, so its content only means something inside the method that just set it.
    ''' </summary>
    Dim pValue As ESRI.ArcGIS.Geodatabase.IGPValue
    ''' <summary>
    ''' Parameter definitions cached by the first Validate call from ParameterInfo. Later
    ''' validations reuse this array, so InternalValidate and the per-index loop always compare
    ''' against the same definitions.
    ''' </summary>
    Dim pEnumGPParameter As ESRI.ArcGIS.esriSystem.IArray
    ''' <summary>
    ''' Shared helper for unpacking and packing values, existence checks, deletion and decoding
    ''' layers or table descriptions.
    ''' </summary>
    Dim pGPUtilities As ESRI.ArcGIS.Geoprocessing.GPUtilities = New ESRI.ArcGIS.Geoprocessing.GPUtilities
    ''' <summary>
    ''' Replaced by a new instance in IsLicensed and again in Execute, so no state carries over
    ''' between the licence check and a run.
    ''' </summary>
    Private pNorlaTro As etgw_100_92.ETGW_Core
    ''' <summary>
    ''' Point-type text last seen by Validate, which writes it in both the output branch and the
    ''' point-type branch. Execute does not read it and takes the point type from its own parameters
    ''' instead.
    ''' </summary>
    Dim mPointType As String = String.Empty

    Private ReadOnly Property DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            Return ResourceText.GetText(10921)
        End Get
    End Property

    Private ReadOnly Property FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            ' The function name comes from the factory entry with index 15, so this tool and that
            ' factory entry must keep matching.
            Dim pName As ESRI.ArcGIS.esriSystem.IName = GPFunctionFactory.GetFunctionName(15)
            Return pName
        End Get
    End Property

    Private ReadOnly Property HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            ' Fixed topic id inside the help file that HelpFile returns.
            Return 2370
        End Get
    End Property

    Private ReadOnly Property HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            ' The application folder and the resource string are joined with no separator added
            ' here, so the resource text has to supply one.
            Return My.Application.Info.DirectoryPath & ResourceText.GetText(46447)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            Return ResourceText.GetText(72382)
        End Get
    End Property

    Private ReadOnly Property Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            Return ResourceText.GetText(2288)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            ' Returning Nothing leaves the geoprocessing framework to show its default tool
            ' dialog.
            Return Nothing
        End Get
    End Property

    Private Function IGPFunction_GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
        ' No custom renderer is supplied for any parameter.
        Return Nothing
    End Function

    Private Function IGPFunction_IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        pNorlaTro = New etgw_100_92.ETGW_Core
        With pNorlaTro
            ' Exit Function leaves the Boolean return at its default False. The tool therefore
            ' reports itself licensed only when ET_Torbi on the fresh instance returns exactly
            ' 101, and any other result disables it.
            If .ET_Torbi(&H8701C) <> 101 Then
                Exit Function
            End If
        End With
        Return True
    End Function

    Private ReadOnly Property IGPFunction_ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            Dim pUID As New ESRI.ArcGIS.esriSystem.UID
            Try

                ' A new array is built on every read. The position each parameter lands at is the
                ' index Validate and Execute use, so add or reorder parameters only together with
                ' those methods.
                Dim pGPParameters As ESRI.ArcGIS.esriSystem.IArray = New ESRI.ArcGIS.esriSystem.ArrayClass
                Dim pGPParameter As ESRI.ArcGIS.Geoprocessing.IGPParameterEdit = New ESRI.ArcGIS.Geoprocessing.GPParameterClass

                'Source
                Dim pGPFeatureClassDomain As ESRI.ArcGIS.Geoprocessing.IGPFeatureClassDomain = New ESRI.ArcGIS.Geoprocessing.GPFeatureClassDomainClass
                ' This domain limits the input to polyline layers, so layers of other geometry
                ' types fail InternalValidate.
                pGPFeatureClassDomain.AddType(ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPolyline)
                pGPParameter.DataType = New ESRI.ArcGIS.Geoprocessing.GPFeatureLayerType
                pGPParameter.Domain = pGPFeatureClassDomain
                pGPParameter.Value = New ESRI.ArcGIS.Geoprocessing.GPFeatureLayer
                pGPParameter.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                pGPParameter.DisplayName = ResourceText.GetText(67215)
                pGPParameter.Name = ResourceText.GetText(67242)
                pGPParameter.Enabled = True
                pGPParameter.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeRequired
                pGPParameters.Add(pGPParameter)

                'Target
                pGPParameter = New ESRI.ArcGIS.Geoprocessing.GPParameterClass
                ' The output is a feature class description whose shape type and fields are filled
                ' in later by Validate.
                pGPParameter.DataType = New ESRI.ArcGIS.Geodatabase.DEFeatureClassType
                pGPParameter.Value = New ESRI.ArcGIS.Geodatabase.DEFeatureClass
                pGPParameter.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionOutput
                pGPParameter.DisplayName = ResourceText.GetText(67611)
                pGPParameter.Enabled = True
                pGPParameter.Name = ResourceText.GetText(67652)
                pGPParameter.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeRequired
                pGPParameters.Add(pGPParameter)

                'PointType
                pGPParameter = New ESRI.ArcGIS.Geoprocessing.GPParameterClass
                pGPParameter.DataType = New ESRI.ArcGIS.Geoprocessing.GPStringType
                pGPParameter.Value = New ESRI.ArcGIS.Geoprocessing.GPString
                pGPParameter.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                pGPParameter.DisplayName = ResourceText.GetText(70386)
                pGPParameter.Enabled = True
                pGPParameter.Name = ResourceText.GetText(70415)
                pGPParameter.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeRequired
                ' The coded value domain restricts the point type to three strings, each used as
                ' both code and display text. Validate checks the first and third of them to
                ' decide on an extra double field, so their order matters.
                Dim pCodedValueDomain As ESRI.ArcGIS.Geodatabase.IGPCodedValueDomain = New ESRI.ArcGIS.Geoprocessing.GPCodedValueDomainClass
                pCodedValueDomain.AddStringCode(ResourceText.GetText(71693), ResourceText.GetText(71693))
                pCodedValueDomain.AddStringCode(ResourceText.GetText(72433), ResourceText.GetText(72433))
                pCodedValueDomain.AddStringCode(ResourceText.GetText(72446), ResourceText.GetText(72446))
                pGPParameter.Domain = pCodedValueDomain
                pGPParameters.Add(pGPParameter)

                'RemoveDoppelte
                pGPParameter = New ESRI.ArcGIS.Geoprocessing.GPParameterClass
                pGPParameter.DataType = New ESRI.ArcGIS.Geoprocessing.GPBooleanType
                pGPParameter.Value = New ESRI.ArcGIS.Geoprocessing.GPBoolean
                pGPParameter.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                pGPParameter.DisplayName = ResourceText.GetText(71723)
                pGPParameter.Enabled = True
                pGPParameter.Name = ResourceText.GetText(71758)
                ' The three flags are optional, but Execute still casts each value to IGPBoolean
                ' and reads it.
                pGPParameter.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeOptional
                pGPParameters.Add(pGPParameter)

                'AtForkPoints
                pGPParameter = New ESRI.ArcGIS.Geoprocessing.GPParameterClass
                pGPParameter.DataType = New ESRI.ArcGIS.Geoprocessing.GPBooleanType
                pGPParameter.Value = New ESRI.ArcGIS.Geoprocessing.GPBoolean
                pGPParameter.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                pGPParameter.DisplayName = ResourceText.GetText(72455)
                pGPParameter.Enabled = True
                pGPParameter.Name = ResourceText.GetText(72500)
                pGPParameter.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeOptional
                pGPParameters.Add(pGPParameter)

                'AtVerticies
                pGPParameter = New ESRI.ArcGIS.Geoprocessing.GPParameterClass
                pGPParameter.DataType = New ESRI.ArcGIS.Geoprocessing.GPBooleanType
                pGPParameter.Value = New ESRI.ArcGIS.Geoprocessing.GPBoolean
                pGPParameter.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                pGPParameter.DisplayName = ResourceText.GetText(72523)
                pGPParameter.Enabled = True
                pGPParameter.Name = ResourceText.GetText(72574)
                pGPParameter.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeOptional
                pGPParameters.Add(pGPParameter)
                Return pGPParameters

            Catch
                ' Any failure while building the definitions yields Nothing instead of a partial
                ' array.
                Return Nothing
            End Try
        End Get
    End Property

    Private Function IGPFunction_Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate
        Dim pTable As ESRI.ArcGIS.Geodatabase.IFeatureClass = Nothing
        Dim pOutStringPath As String

        Dim pMessage As ESRI.ArcGIS.Geodatabase.IGPMessage
        Dim pMessages As ESRI.ArcGIS.Geodatabase.IGPMessages = New ESRI.ArcGIS.Geodatabase.GPMessagesClass
        Try
            ' The cache is filled on the first validation; every later call reuses that same
            ' array.
            If pEnumGPParameter Is Nothing Then pEnumGPParameter = IGPFunction_ParameterInfo
            ' InternalValidate runs the framework's standard checks and returns messages indexed
            ' by parameter. The loop below fetches each message by index and may replace it.
            pMessages = pGPUtilities.InternalValidate(pEnumGPParameter, paramvalues, updateValues, True, envMgr)

            Dim pGPParameter As ESRI.ArcGIS.Geoprocessing.IGPParameter
            Dim pParamvar As ESRI.ArcGIS.Geoprocessing.IGPParameter
            Dim pPathGPValue As ESRI.ArcGIS.Geodatabase.IGPValue
            ' Walks the definitions by position. With six parameters i runs from 0 to 5, but only
            ' indices 0 to 3 have branches, so indices 4 and 5 get only the InternalValidate
            ' checks.
            For i As Integer = 0 To pEnumGPParameter.Count - 1
                pGPParameter = CType(pEnumGPParameter.Element(i), ESRI.ArcGIS.Geoprocessing.IGPParameter)
                pParamvar = CType(paramvalues.Element(i), ESRI.ArcGIS.Geoprocessing.IGPParameter)
                pValue = pGPUtilities.UnpackGPValue(pParamvar)
                pMessage = pMessages.GetMessage(i)

                ' Unset parameters are skipped entirely, including the output, whose schema is
                ' built only once it has a path.
                If pValue.IsEmpty Then GoTo CONTINE_STOP
                Select Case i
                    Case 0 ' Source
                        If Not (pGPUtilities.Exists(pValue)) Then GoTo CONTINE_STOP
                        Dim pString As String = pValue.GetAsText
                        ' For an existing source whose path text contains the resource marker, the
                        ' normalized path is written back into the same value so later steps see
                        ' the normalized form.
                        If pString.Contains(ResourceText.GetText(41678)) Then
                            pString = GPHelper.NormalizePath(pString)
                            Dim pResultPath = pValue.SetAsText(pString)
                        End If
                    Case 1 ' Target
                        Dim pInStringPath As String = pValue.GetAsText
                        If pInStringPath.Contains(ResourceText.GetText(41678)) Then
                            pInStringPath = GPHelper.NormalizePath(pInStringPath)
                        End If
                        ' The output type is derived from the target path text. An empty result
                        ' means the type could not be determined, and schema building is skipped
                        ' in this pass.
                        pOutStringPath = GPHelper.GetOutputDataType(pInStringPath)
                        If pOutStringPath = String.Empty Then GoTo CONTINE_STOP
                        Dim pParameterSource As ESRI.ArcGIS.Geoprocessing.IGPParameter
                        ' The source schema comes from parameter 0. When it can't be decoded into
                        ' a table description, Exit For ends the whole loop, so the point type and
                        ' flags are not examined in this pass.
                        pParameterSource = paramvalues.Element(0)
                        pPathGPValue = pGPUtilities.UnpackGPValue(pParameterSource)
                        Dim pSourceDEFeatureClass As ESRI.ArcGIS.Geodatabase.IDETable
                        pSourceDEFeatureClass = pGPUtilities.DecodeDETable(pPathGPValue)
                        If pSourceDEFeatureClass Is Nothing Then
                            Exit For
                        Else
                            Dim pSourceDEFeatureLayerClass As ESRI.ArcGIS.Geodatabase.IDEFeatureClass
                            pSourceDEFeatureLayerClass = pSourceDEFeatureClass
                            Dim pSourceField As ESRI.ArcGIS.Geodatabase.IFieldsEdit = pSourceDEFeatureClass.Fields
                            ' The fields are cloned so the additions below change only the output
                            ' schema and never the source description's field set.
                            Dim pSourceFieldClone As ESRI.ArcGIS.esriSystem.IClone
                            pSourceFieldClone = pSourceField
                            Dim pSourceFields As ESRI.ArcGIS.Geodatabase.IFieldsEdit = pSourceFieldClone.Clone
                            Dim pResultFields As ESRI.ArcGIS.Geodatabase.IFields = Nothing
                            ' Two output type strings are accepted, and each is routed to its own
                            ' GPHelper field conversion. Any other type replaces the target's
                            ' message with an error of code 2 and stops the loop.
                            Select Case pOutStringPath
                                Case ResourceText.GetText(41110)
                                    pResultFields = GPHelper.ConvertFieldsForShapefile((pSourceFields))
                                Case Else
                                    If pOutStringPath = ResourceText.GetText(41129) Then
                                        pResultFields = GPHelper.ConvertFieldsForGeodatabase((pSourceFields))
                                    Else
                                        pMessages.ReplaceError(i, 2, pGPParameter.DisplayName & ResourceText.GetText(68409))
                                        Exit For
                                    End If
                            End Select
                            ' If the conversion returns Nothing, the unconverted clone is kept.
                            If pResultFields IsNot Nothing Then pSourceFields = pResultFields
                            ' FindField returns -1 for a missing name, so each block below adds
                            ' its field only when absent. Validating again against a schema that
                            ' already has these fields therefore adds no duplicates.
                            Dim pID As Long = pSourceFields.FindField(ResourceText.GetText(6473))
                            If pID = -1 Then
                                Dim pNewField As ESRI.ArcGIS.Geodatabase.IFieldEdit = New ESRI.ArcGIS.Geodatabase.Field
                                pNewField.Name = ResourceText.GetText(6473)
                                pNewField.Type = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeDouble
                                pSourceFields.AddField(pNewField)
                            End If
                            pID = pSourceFields.FindField(ResourceText.GetText(6482))
                            If pID = -1 Then
                                Dim pNewField As ESRI.ArcGIS.Geodatabase.IFieldEdit = New ESRI.ArcGIS.Geodatabase.Field
                                pNewField.Name = ResourceText.GetText(6482)
                                pNewField.Type = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeDouble
                                pSourceFields.AddField(pNewField)
                            End If
                            pID = pSourceFields.FindField(ResourceText.GetText(69028))
                            If pID = -1 Then
                                Dim pNewField As ESRI.ArcGIS.Geodatabase.IFieldEdit = New ESRI.ArcGIS.Geodatabase.Field
                                pNewField.Name = ResourceText.GetText(69028)
                                pNewField.Type = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeInteger
                                pSourceFields.AddField(pNewField)
                            End If
                            ' The point type is read directly from parameter 2 because the loop
                            ' reaches index 2 only after this branch, so mPointType would still
                            ' hold the previous pass's value. With the first or third coded value
                            ' selected, an extra double field is added; with the second, it is
                            ' not.
                            mPointType = pGPUtilities.UnpackGPValue(paramvalues.Element(2)).GetAsText
                            If mPointType = ResourceText.GetText(71693) Or mPointType = ResourceText.GetText(72446) Then
                                pID = pSourceFields.FindField(ResourceText.GetText(71793))
                                If pID = -1 Then
                                    Dim pNewField As ESRI.ArcGIS.Geodatabase.IFieldEdit = New ESRI.ArcGIS.Geodatabase.Field
                                    pNewField.Name = ResourceText.GetText(71793)
                                    pNewField.Type = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeDouble
                                    pSourceFields.AddField(pNewField)
                                End If
                            End If
                            ' This integer field is added whatever the point type.
                            pID = pSourceFields.FindField(ResourceText.GetText(71810))
                            If pID = -1 Then
                                Dim pNewField As ESRI.ArcGIS.Geodatabase.IFieldEdit = New ESRI.ArcGIS.Geodatabase.Field
                                pNewField.Name = ResourceText.GetText(71810)
                                pNewField.Type = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeInteger
                                pSourceFields.AddField(pNewField)
                            End If
                            ' set fields
                            Dim pObjectClone As ESRI.ArcGIS.esriSystem.IClone = pValue
                            ' The target value is cloned, given point geometry and the prepared
                            ' fields, then packed back into its parameter. This lets the framework
                            ' see the output schema before Execute runs.
                            Dim pGPOut As ESRI.ArcGIS.Geodatabase.IGPValue = pObjectClone.Clone
                            Dim pOutDEFeatureClass As ESRI.ArcGIS.Geodatabase.IDEFeatureClass = pGPOut
                            pOutDEFeatureClass.ShapeType = ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPoint
                            Dim pOutDETable As ESRI.ArcGIS.Geodatabase.IDETable = pOutDEFeatureClass
                            pOutDETable.Fields = pSourceFields
                            pGPOut = pOutDETable
                            pGPUtilities.PackGPValue(pGPOut, pParamvar)
                        End If
                    Case 2 ' PointType
                        mPointType = pValue.GetAsText
                    ' The remove-duplicates flag needs no check beyond InternalValidate.
                    Case 3 ' RemoveDoppelte

                End Select
' GoTo target for skipped parameters; the loop continues with the next index.
CONTINE_STOP:
            Next i
            Return pMessages
        Catch
            ' Any exception becomes an error wrapping Err.Description, and the messages gathered
            ' so far are still returned.
            pMessages.AddError(2, ResourceText.GetText(67432) & Err.Description & ResourceText.GetText(67439))
            Return pMessages
        End Try
    End Function

    Private Sub IGPFunction_Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute
        Dim pBooleanTypeInput As ESRI.ArcGIS.Geoprocessing.IGPBoolean
        Dim pInputFeature As ESRI.ArcGIS.Geodatabase.IFeatureClass = Nothing
        Dim pOutputFeature As ESRI.ArcGIS.Geodatabase.IFeatureClass
        Dim pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter
        Dim pPointType As String = String.Empty
        Dim pRemoveDoppelte As Boolean
        Dim pAtForks As Boolean
        Dim pAtBendpoints As Boolean
        Dim pOutputpath As String
        Try
            ' A new pNorlaTro instance is created for each run, separate from the one IsLicensed
            ' created.
            pNorlaTro = New etgw_100_92.ETGW_CoreClass
            Dim pEnumGPParameter As ESRI.ArcGIS.esriSystem.IArray = paramvalues
            ' Source
            pParam = pEnumGPParameter.Element(0)
            pValue = pParam.Value
            ' A value may arrive wrapped in a model variable, and unpacking it gives the
            ' underlying value. The same pattern repeats for every parameter below.
            If TypeOf pValue Is ESRI.ArcGIS.Geodatabase.IGPVariable Then
                pValue = pGPUtilities.UnpackGPValue(pValue)
            End If
            Dim pQueryFilter As ESRI.ArcGIS.Geodatabase.IQueryFilter = Nothing
            ' DecodeFeatureLayer fills in both the feature class and a query filter from the layer
            ' value; only the feature class is handed on.
            pGPUtilities.DecodeFeatureLayer(pValue, pInputFeature, pQueryFilter)

            ' Target
            pParam = pEnumGPParameter.Element(1)
            pValue = pParam.Value
            If TypeOf pValue Is ESRI.ArcGIS.Geodatabase.IGPVariable Then
                pValue = pGPUtilities.UnpackGPValue(pValue)
            End If
            ' The path text is captured before any deletion, so it still names the target handed
            ' to PolylineToPoint2.
            Dim pPathstring As String = pValue.GetAsText
            Dim pGPEnvironmentManager = CType(envMgr, ESRI.ArcGIS.Geoprocessing.IGeoProcessorSettings)
            ' An existing output is deleted with a warning only when overwrite is enabled.
            ' Otherwise the run stops with an error before any conversion work.
            If pGPUtilities.Exists(pValue) Then
                If pGPEnvironmentManager.OverwriteOutput = True Then
                    message.AddWarning(pPathstring & ResourceText.GetText(68571))
                    pGPUtilities.Delete(pValue)
                Else
                    message.AddError(2, pPathstring & ResourceText.GetText(68634))
                    Exit Sub
                End If
            End If

            ' PointType
            pParam = pEnumGPParameter.Element(2)
            pValue = pParam.Value
            If TypeOf pValue Is ESRI.ArcGIS.Geodatabase.IGPVariable Then
                pValue = pGPUtilities.UnpackGPValue(pValue)
            End If
            ' The point type is passed on as the coded-value text itself.
            pPointType = pValue.GetAsText

            'RemoveDoppelte
            pParam = pEnumGPParameter.Element(3)
            pValue = pParam.Value
            If TypeOf pValue Is ESRI.ArcGIS.Geodatabase.IGPVariable Then
                pValue = pGPUtilities.UnpackGPValue(pValue)
            End If
            ' Each flag needs the unpacked value to support IGPBoolean; a failed cast falls
            ' through to the Catch below.
            pBooleanTypeInput = pValue
            pRemoveDoppelte = pBooleanTypeInput.Value

            ' At Forks
            pParam = pEnumGPParameter.Element(4)
            pValue = pParam.Value
            If TypeOf pValue Is ESRI.ArcGIS.Geodatabase.IGPVariable Then
                pValue = pGPUtilities.UnpackGPValue(pValue)
            End If
            pBooleanTypeInput = pValue
            pAtForks = pBooleanTypeInput.Value

            ' At bendpoints
            pParam = pEnumGPParameter.Element(5)
            pValue = pParam.Value
            If TypeOf pValue Is ESRI.ArcGIS.Geodatabase.IGPVariable Then
                pValue = pGPUtilities.UnpackGPValue(pValue)
            End If
            pBooleanTypeInput = pValue
            pAtBendpoints = pBooleanTypeInput.Value
            ' pOutputpath starts empty and is passed along with the other inputs. On failure, its
            ' text after the call is appended to the error, so an empty string leaves only the
            ' resource message.
            pOutputpath = String.Empty

            pOutputFeature = pNorlaTro.PolylineToPoint2(pInputFeature, pPathstring, pPointType, pRemoveDoppelte, pAtForks, pAtBendpoints, pOutputpath)
            ' A Nothing result is the only failure signal from PolylineToPoint2. Any other result
            ' ends the run with no further message.
            If pOutputFeature Is Nothing Then
                message.AddError(2, ResourceText.GetText(72603) & pOutputpath)
                Exit Sub
            End If
        Catch
            ' Any exception while reading parameters, deleting the output or converting becomes a
            ' single error carrying Err.Description.
            message.AddError(2, ResourceText.GetText(72694) & Err.Description)
        End Try
    End Sub

End Class 'LORBEVANPolylineToPoints
End Namespace
