' Registers a COM-visible geoprocessing tool that joins one feature layer to another by location
' and writes a new feature class. The framework reads ParameterInfo for six indexed parameters,
' calls Validate while they are edited, and calls Execute to run the join. Validate merges the two
' inputs' fields into the output parameter's schema so later tools see the joined fields. Execute
' unpacks the same indices, handles an existing output, and hands everything to
' VelriVan.Spatial_Join. The indices 0 to 5 are a contract across all three methods, and pParams
' is field state shared by Validate and Execute.
Imports System.Runtime.InteropServices

Namespace RaldeLia
''' <summary>
''' The Guid is the COM class identity used when the tool is registered, so changing it makes the
''' registered tool point at a class that no longer exists.
''' </summary>
<Guid("96a9a0c5-a0eb-47cf-86f2-41004ad008b6"), ComVisible(True)> _
Public Class LORBEVANSpatialJoin
    Implements ESRI.ArcGIS.Geoprocessing.IGPFunction
#Region "Local Variables"
    ''' <summary>
    ''' Holds the most recently unpacked parameter value; Validate and Execute overwrite it at every
    ''' step, so nothing in it carries from one call to the next.
    ''' </summary>
    Private pParam As ESRI.ArcGIS.Geodatabase.IGPValue
    ''' <summary>
    ''' Parameter template; Execute replaces it with the run's values and clears it when it
    ''' finishes.
    ''' </summary>
    Private pParams As ESRI.ArcGIS.esriSystem.IArray
    ''' <summary>
    ''' One utilities instance serves every unpack, decode, existence check, pack and delete in this
    ''' class.
    ''' </summary>
    Private pGPUtil As New ESRI.ArcGIS.Geoprocessing.GPUtilities
    ''' <summary>
    ''' Replaced by a new instance in IsLicensed and again at the start of each Execute; the Execute
    ''' instance performs the join.
    ''' </summary>
    Private VelriVan As etgw_100_92.ETGW_Core
#End Region


#Region "IGPFunction_Definitions"
    Private ReadOnly Property DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            Return ET.GPToolNames.SpatialJoin
        End Get
    End Property

    Private ReadOnly Property FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            Return CType(LORBEVANFunctionNames.Get_FunctionName(20), ESRI.ArcGIS.esriSystem.IName)
        End Get
    End Property

    Private ReadOnly Property HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            Return 2450
        End Get
    End Property

    Private ReadOnly Property HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            ' The help path is appended to the assembly's install directory, so the help resource
            ' is found next to the deployed library wherever it is installed.
            Return My.Application.Info.DirectoryPath & ET.GPToolHelp.SpatialJoin
        End Get
    End Property

    Private ReadOnly Property MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            Return ET.GPToolNames.SpatialJoin & ET.MetadataExt
        End Get
    End Property

    Private ReadOnly Property Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            Return ET.GPToolNames.SpatialJoin
        End Get
    End Property

    Private ReadOnly Property DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            ' Nothing here means no custom dialog class is supplied for this tool.
            Return Nothing
        End Get
    End Property

    Private Function IGPFunction_GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
        ' No parameter gets a custom renderer.
        Return Nothing
    End Function

    Private Function IGPFunction_IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        Dim iLen As Short
        ' A fresh core object is made on every licensing check; the tool counts as licensed only
        ' when ET_Torbi returns exactly ET_Functions.ETUnslick for SpatialJoinCheck, and any other
        ' return value gives False.
        VelriVan = New etgw_100_92.ETGW_Core
        iLen = VelriVan.ET_Torbi(SpatialJoinCheck)
        If iLen <> ET_Functions.ETUnslick Then
            Return False
        Else
            Return True
        End If
    End Function

    Private ReadOnly Property ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            Try
                ' A new array is built on every read, and the order of the Add calls fixes the
                ' indices that Validate and Execute read by number.
                Dim pArray As ESRI.ArcGIS.esriSystem.IArray = New ESRI.ArcGIS.esriSystem.Array
                '0 Input Target Features (FeatureLayer)
                Dim pParam As ESRI.ArcGIS.Geoprocessing.IGPParameterEdit = New ESRI.ArcGIS.Geoprocessing.GPParameter
                pParam.DataType = New ESRI.ArcGIS.Geoprocessing.GPFeatureLayerType
                pParam.Value = New ESRI.ArcGIS.Geoprocessing.GPFeatureLayer
                pParam.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                pParam.DisplayName = ET.Messages.Target_Features
                pParam.Name = ET.MfaToolParameters.InTargetFeatures
                pParam.Enabled = True
                pParam.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeRequired
                pArray.Add(pParam)

                '1 Join Features (FeatureLayer)
                pParam = New ESRI.ArcGIS.Geoprocessing.GPParameter
                pParam.DataType = New ESRI.ArcGIS.Geoprocessing.GPFeatureLayerType
                pParam.Value = New ESRI.ArcGIS.Geoprocessing.GPFeatureLayer
                pParam.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                pParam.DisplayName = ET.Messages.Join_Features
                pParam.Enabled = True
                pParam.Name = ET.MfaToolParameters.InJoinFeatures
                pParam.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeRequired
                pArray.Add(pParam)

                '2 Output Feature Class (DEFeatureClass)
                pParam = New ESRI.ArcGIS.Geoprocessing.GPParameter
                ' The output is a data-element feature class, not a layer, so Validate can set its
                ' shape type and fields before anything is written.
                pParam.DataType = New ESRI.ArcGIS.Geodatabase.DEFeatureClassType
                pParam.Value = New ESRI.ArcGIS.Geodatabase.DEFeatureClass
                pParam.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionOutput
                pParam.DisplayName = ET.Messages.Output_Feature_Class
                pParam.Name = ET.MfaToolParameters.Out_Feature_Class
                pParam.Enabled = True
                pParam.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeRequired
                pArray.Add(pParam)

                '3 Join Operation (String)
                pParam = New ESRI.ArcGIS.Geoprocessing.GPParameter
                pParam.DataType = New ESRI.ArcGIS.Geoprocessing.GPStringType
                pParam.Value = New ESRI.ArcGIS.Geoprocessing.GPString
                pParam.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                pParam.DisplayName = ET.Messages.Join_Operation
                pParam.Enabled = True
                pParam.Name = ET.MfaToolParameters.Join_Operation
                pParam.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeRequired
                ' Code and name are the same string for each entry, so the text that Execute reads
                ' with GetAsText is the constant itself.
                Dim myDomain As ESRI.ArcGIS.Geodatabase.IGPCodedValueDomain = New ESRI.ArcGIS.Geoprocessing.GPCodedValueDomain
                myDomain.AddStringCode(ET.ESRI_SpatialJoin_Cont, ET.ESRI_SpatialJoin_Cont)
                myDomain.AddStringCode(ET.ESRI_SpatialJoin_1to1, ET.ESRI_SpatialJoin_1to1)
                myDomain.AddStringCode(ET.ESRI_SpatialJoin_1to_, ET.ESRI_SpatialJoin_1to_)
                pParam.Domain = CType(myDomain, ESRI.ArcGIS.Geodatabase.IGPDomain)
                pArray.Add(pParam)

                '4 Add ET Name and Distance (Boolean)
                pParam = New ESRI.ArcGIS.Geoprocessing.GPParameter
                pParam.DataType = New ESRI.ArcGIS.Geoprocessing.GPBooleanType
                pParam.Value = New ESRI.ArcGIS.Geoprocessing.GPBoolean
                pParam.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                pParam.DisplayName = ET.Messages.Add_ET_Name_Distance
                pParam.Enabled = True
                pParam.Name = ET.MfaToolParameters.ADD_ET_JSD
                ' Optional; Execute casts its value to IGPBoolean and passes the flag straight to
                ' Spatial_Join.
                pParam.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeOptional
                pArray.Add(pParam)

                '5 Join Distance (Double)
                pParam = New ESRI.ArcGIS.Geoprocessing.GPParameter
                pParam.DataType = New ESRI.ArcGIS.Geoprocessing.GPDoubleType
                pParam.Value = New ESRI.ArcGIS.Geoprocessing.GPDouble
                pParam.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                pParam.DisplayName = ET.Messages.Join_Distance
                pParam.Enabled = True
                pParam.Name = ET.MfaToolParameters.SJ_Dist
                ' Optional; Validate rejects values below zero, and Execute turns missing or
                ' non-numeric text into 0.
                pParam.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeOptional
                pArray.Add(pParam)

                Return pArray
            Catch ex As Exception
                ' Any failure while building the list returns Nothing rather than raising to the
                ' framework.
                Return Nothing
            End Try

        End Get
    End Property


    ''' <summary>
    ''' Runs the framework's standard checks first, then walks the parameters by index, adding
    ''' tool-specific errors and rewriting the output parameter's schema from the two inputs.
    ''' </summary>
    Private Function Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate
        Dim pFC As ESRI.ArcGIS.Geodatabase.IFeatureClass = Nothing
        Dim pIn As ESRI.ArcGIS.Geoprocessing.IGPParameter
        Dim pOut As ESRI.ArcGIS.Geoprocessing.IGPParameter
        Dim pGPMsg As ESRI.ArcGIS.Geodatabase.IGPMessage
        Dim sPath As String
        Dim pOutputFC As ESRI.ArcGIS.Geodatabase.IFeatureClass = Nothing
        Dim pQF As ESRI.ArcGIS.Geodatabase.IQueryFilter = Nothing
        Dim pGeoDS As ESRI.ArcGIS.Geodatabase.IGeoDataset
        Dim pSR1 As ESRI.ArcGIS.Geometry.ISpatialReference
        Dim pSR2 As ESRI.ArcGIS.Geometry.ISpatialReference
        Dim pFlds As ESRI.ArcGIS.Geodatabase.IFields
        Dim pOldFlds1 As ESRI.ArcGIS.Geodatabase.IFieldsEdit
        Dim pNewFlds1 As ESRI.ArcGIS.Geodatabase.IFieldsEdit
        Dim pNFO As ESRI.ArcGIS.Geodatabase.IDETable
        Dim pNFO1 As ESRI.ArcGIS.Geodatabase.IDETable
        Dim pFC1 As ESRI.ArcGIS.Geodatabase.IDEFeatureClass
        Dim pFC2 As ESRI.ArcGIS.Geodatabase.IDEFeatureClass
        Dim pClon1 As ESRI.ArcGIS.esriSystem.IClone
        Dim pFields As ESRI.ArcGIS.Geodatabase.IFields
        Dim i As Integer
        Dim j As Integer
        Dim sJoinNa As String
        Dim sJoinTyp As String
        Dim pMsg As ESRI.ArcGIS.Geodatabase.IGPMessages
        Dim pInVal As ESRI.ArcGIS.Geodatabase.IGPValue
        Dim pInVal2 As ESRI.ArcGIS.Geodatabase.IGPValue
        Dim pVal As ESRI.ArcGIS.Geodatabase.IGPValue
        Dim pGPParam As ESRI.ArcGIS.Geoprocessing.IGPParameter
        Dim pGPParam2 As ESRI.ArcGIS.Geoprocessing.IGPParameter
        pMsg = New ESRI.ArcGIS.Geodatabase.GPMessages
        Try
            ' Validate can run before any Execute, and Execute clears pParams when it ends, so the
            ' template is rebuilt from ParameterInfo whenever it is missing.
            If pParams Is Nothing Then pParams = ParameterInfo

            ' InternalValidate returns one message per parameter index; the ReplaceError calls
            ' below overwrite the entry at that index instead of adding new messages.
            pMsg = pGPUtil.InternalValidate(pParams, paramvalues, updateValues, True, envMgr)
            For i = 0 To pParams.Count - 1
                pOut = CType(pParams.Element(i), ESRI.ArcGIS.Geoprocessing.IGPParameter)
                pIn = CType(paramvalues.Element(i), ESRI.ArcGIS.Geoprocessing.IGPParameter)
                ' Unpacking resolves model variables to the value beneath them, so the checks
                ' below see the real layer, path or number.
                pParam = pGPUtil.UnpackGPValue(pIn)
                pGPMsg = pMsg.GetMessage(i)

                ' Empty parameters are skipped, so an unfilled parameter gets no extra error from
                ' this loop.
                If pParam.IsEmpty Then
                    Continue For
                ElseIf i = 0 _
                    Then
                    If Not pGPUtil.Exists(pParam) Then Continue For
                    sPath = pParam.GetAsText
                    ' Single quotes are cleaned with Clean_SQust and written back into the value,
                    ' so the decode below and later steps use the changed path.
                    If sPath.Contains("'") _
                        Then
                        sPath = ET_Functions.Clean_SQust(sPath)
                        pParam.SetAsText(sPath)
                    End If

                    ' This fills pFC, which the index 1 branch needs for the spatial reference
                    ' check; that works only because index 0 is visited before index 1 in this
                    ' same loop.
                    pGPUtil.DecodeFeatureLayer(pParam, pFC, pQF)
                    Continue For
                ElseIf i = 1 Then
                    If Not pGPUtil.Exists(pParam) Then Continue For
                    sPath = pParam.GetAsText
                    If sPath.Contains("'") _
                        Then
                        sPath = ET_Functions.Clean_SQust(sPath)
                        pGPMsg = pParam.SetAsText(sPath)
                    End If
                    ' The join layer's feature class lands in pOutputFC, the variable compared
                    ' against the target's spatial reference below.
                    pGPUtil.DecodeFeatureLayer(pParam, pOutputFC, pQF)

                    ' The spatial references are compared only when the target was decoded; with
                    ' an empty or missing target the join layer passes this check.
                    If Not pFC Is Nothing Then
                        pGeoDS = pFC
                        pSR1 = pGeoDS.SpatialReference
                        pGeoDS = pOutputFC
                        pSR2 = pGeoDS.SpatialReference

                        If Not ET_Functions.SpatialReferenceEqual(pSR1, pSR2) _
                            Then
                            ' Error code 2 replaces the join parameter's message, and Continue For
                            ' skips any later work for this index.
                            pMsg.ReplaceError(i, 2, ET.Messages.SpatialRef)
                            Continue For
                        End If
                    End If

                    Continue For

                ElseIf i = 2 Then
                    ' The output path text is cleaned of quotes locally, not written back, and
                    ' given to Get_Type; an empty result skips the schema rebuild.
                    sJoinNa = pParam.GetAsText
                    If sJoinNa.Contains("'") _
                        Then
                        sJoinNa = ET_Functions.Clean_SQust(sJoinNa)
                    End If
                    sJoinTyp = ET_Functions.Get_Type(sJoinNa)
                    If sJoinTyp = String.Empty Then Continue For
                    ' Target and join values are read again from paramvalues rather than from
                    ' earlier loop variables.
                    pGPParam = CType(paramvalues.Element(0), ESRI.ArcGIS.Geoprocessing.IGPParameter)
                    pInVal = pGPUtil.UnpackGPValue(pGPParam)
                    pGPParam2 = CType(paramvalues.Element(1), ESRI.ArcGIS.Geoprocessing.IGPParameter)
                    pInVal2 = pGPUtil.UnpackGPValue(pGPParam2)
                    ' If the target cannot be read as a data element, Exit For ends the loop, so
                    ' parameters 3 to 5 get no checks from this loop.
                    pNFO = pGPUtil.DecodeDETable(pInVal)
                    If pNFO Is Nothing Then
                        Exit For
                    Else
                        pFC1 = CType(pNFO, ESRI.ArcGIS.Geodatabase.IDEFeatureClass)
                    End If

                    pNFO1 = pGPUtil.DecodeDETable(pInVal2)
                    If pNFO1 Is Nothing Then Continue For
                    pFlds = pNFO1.Fields
                    pOldFlds1 = CType(pNFO.Fields, ESRI.ArcGIS.Geodatabase.IFieldsEdit)

                    ' The target's fields are cloned so adding join fields does not change the
                    ' target's own data element.
                    pClon1 = CType(pOldFlds1, ESRI.ArcGIS.esriSystem.IClone)
                    pNewFlds1 = CType(pClon1.Clone, ESRI.ArcGIS.Geodatabase.IFieldsEdit)
                    Dim pFieldSep As ESRI.ArcGIS.Geodatabase.IFields = Nothing



                    ' Only two join types pick a field subset; for example, a type equal to
                    ' ET.ESRI_SpatialJoin_1to_ reaches the Else branch, so an error goes on
                    ' parameter 2 and pFieldSep stays Nothing, leaving the cloned fields
                    ' unfiltered.
                    If sJoinTyp = ET.ESRI_SpatialJoin_Cont Then
                        pFieldSep = ET_Functions.Get_TextFields(pNewFlds1) 'Get Text Fields
                    ElseIf sJoinTyp = ET.ESRI_SpatialJoin_1to1 Then
                        pFieldSep = ET_Functions.Get_AllFields(pNewFlds1) 'Get All fields
                    Else
                        pMsg.ReplaceError(2, 2, pOut.DisplayName & ET.Messages.JoinError)
                    End If

                    If Not pFieldSep Is Nothing Then
                        pNewFlds1 = CType(pFieldSep, ESRI.ArcGIS.Geodatabase.IFieldsEdit)
                    End If

                    ' The same type decides which of the join layer's fields are considered; for
                    ' any other type pFields is not reassigned here.
                    If sJoinTyp = ET.ESRI_SpatialJoin_Cont Then
                        pFields = ET_Functions.Get_TextFields(pFlds) 'Get Text Fields
                    ElseIf sJoinTyp = ET.ESRI_SpatialJoin_1to1 Then
                        pFields = ET_Functions.Get_AllFields(pFlds)
                    End If


                    If Not pFields Is Nothing Then
                        pFlds = pFields
                    End If

                    Dim oField As ESRI.ArcGIS.Geodatabase.IField
                    ' Geometry and OID fields are skipped because the output already has them from
                    ' the target clone; other join fields are added only when the name is absent,
                    ' so for target NAME, AREA and join NAME, POP the result is NAME, AREA, POP
                    ' with the target's NAME.
                    For j = 0 To (pFlds.FieldCount - 1)
                        oField = pFlds.Field(j)
                        Select Case oField.Type
                            Case ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeGeometry
                            Case ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeOID
                            Case Else
                                Dim iFound As Integer = pNewFlds1.FindField(oField.Name)
                                If iFound = -1 Then    ' Add the field provided it was not found.
                                    ' Each added field is a clone, so the output schema does not
                                    ' share field objects with the join layer's data element.
                                    Dim pNew As ESRI.ArcGIS.esriSystem.IClone = CType(oField, ESRI.ArcGIS.esriSystem.IClone)
                                    pNewFlds1.AddField(CType(pNew.Clone, ESRI.ArcGIS.Geodatabase.IField))
                                End If
                        End Select
                    Next

                    ' The output value is cloned and then given the target's shape type and the
                    ' merged fields, so the edits apply to a copy of the parameter's value.
                    pClon1 = CType(pParam, ESRI.ArcGIS.esriSystem.IClone)
                    pVal = CType(pClon1.Clone, ESRI.ArcGIS.Geodatabase.IGPValue)


                    pFC2 = CType(pVal, ESRI.ArcGIS.Geodatabase.IDEFeatureClass)
                    pFC2.ShapeType = pFC1.ShapeType
                    pNFO = CType(pFC2, ESRI.ArcGIS.Geodatabase.IDETable)

                    pNFO.Fields = pNewFlds1
                    pVal = CType(pNFO, ESRI.ArcGIS.Geodatabase.IGPValue)
                    ' PackGPValue writes the rebuilt feature class into the paramvalues element,
                    ' which is how the new schema reaches the framework.
                    pGPUtil.PackGPValue(pVal, pIn)
                    Continue For
                ElseIf i = 3 Or i = 4 Then

                ElseIf i = 5 Then
                    ' The distance text is compared with zero, so negative distances get error
                    ' code 2 while zero passes.
                    If pParam.GetAsText < 0 Then
                        pMsg.ReplaceError(i, 2, pOut.DisplayName & ET.Messages.NeedgreaterThan0)
                    End If
                End If


            Next
            ' The message array keeps one entry per parameter index, whether or not a check
            ' replaced it.
            Return pMsg


        Catch ex As Exception
            ' Any exception adds one general error, with Err.Description as the reason, instead of
            ' a per-parameter message.
            pMsg.AddError(2, ET.Messages.ValidateFailed & Err.Description & ".")
            Return pMsg
        End Try

    End Function


    ''' <summary>
    ''' Reads the six parameters by index, unwraps model variables, handles an existing output, and
    ''' runs the join through VelriVan; failures are reported through message rather than thrown.
    ''' </summary>
    Private Sub IGPFunction_Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute
        Dim pInFC As ESRI.ArcGIS.Geodatabase.IFeatureClass = Nothing
        Dim pAppendFC As ESRI.ArcGIS.Geodatabase.IFeatureClass = Nothing
        Dim pOutputFC As ESRI.ArcGIS.Geodatabase.IFeatureClass
        Dim pIn As ESRI.ArcGIS.Geoprocessing.IGPParameter
        Dim pQF As ESRI.ArcGIS.Geodatabase.IQueryFilter = Nothing
        Dim sOutputFC As String

        Try
            ' Each run gets its own core object, so no state from IsLicensed or an earlier run is
            ' reused.
            VelriVan = New etgw_100_92.ETGW_CoreClass
            pParams = paramvalues
            pIn = CType(pParams.Element(0), ESRI.ArcGIS.Geoprocessing.IGPParameter)
            pParam = pIn.Value
            'check if Value is a Variable
            If TypeOf pParam Is ESRI.ArcGIS.Geodatabase.IGPVariable Then
                ' A model variable wraps the real value, and unpacking gives the feature layer
                ' beneath so DecodeFeatureLayer can open it.
                pParam = pGPUtil.UnpackGPValue(pParam)
            End If
            ' Fills pInFC with the target feature class; pQF receives the layer's query filter
            ' through a by-reference argument.
            pGPUtil.DecodeFeatureLayer(pParam, pInFC, pQF)

            pIn = CType(pParams.Element(1), ESRI.ArcGIS.Geoprocessing.IGPParameter)
            pParam = pIn.Value
            'check if Value is a Variable
            If TypeOf pParam Is ESRI.ArcGIS.Geodatabase.IGPVariable Then
                pParam = pGPUtil.UnpackGPValue(pParam)
            End If
            ' pQF is reset before the second decode, so the target's filter is not left in place
            ' when the join layer is decoded.
            pQF = Nothing
            pGPUtil.DecodeFeatureLayer(pParam, pAppendFC, pQF)

            pIn = CType(pParams.Element(2), ESRI.ArcGIS.Geoprocessing.IGPParameter)
            pParam = pIn.Value
            'check if Value is a Variable
            If TypeOf pParam Is ESRI.ArcGIS.Geodatabase.IGPVariable Then
                pParam = pGPUtil.UnpackGPValue(pParam)
            End If
            ' The full output path text is used both in messages and as the destination passed to
            ' Spatial_Join.
            sOutputFC = pParam.GetAsText()

            Dim env As ESRI.ArcGIS.Geoprocessing.IGeoProcessorSettings
            env = CType(envMgr, ESRI.ArcGIS.Geoprocessing.IGeoProcessorSettings)



            ' An existing output is deleted with a warning when overwriting is allowed; otherwise
            ' an error is added and the run stops before any join work.
            If pGPUtil.Exists(pParam) Then
                If env.OverwriteOutput = True Then
                    message.AddWarning(sOutputFC & ET.Messages.Overwrite)
                    pGPUtil.Delete(pParam)
                Else
                    message.AddError(2, sOutputFC & ET.Messages.ExistsOutput)
                    Exit Sub
                End If
            End If


            pIn = CType(pParams.Element(3), ESRI.ArcGIS.Geoprocessing.IGPParameter)
            pParam = pIn.Value
            'check if Value is a Variable
            If TypeOf pParam Is ESRI.ArcGIS.Geodatabase.IGPVariable Then
                pParam = pGPUtil.UnpackGPValue(pParam)
            End If
            Dim sJoinOp As String = pParam.GetAsText

            pIn = CType(pParams.Element(4), ESRI.ArcGIS.Geoprocessing.IGPParameter)
            pParam = pIn.Value
            'check if Value is a Variable
            If TypeOf pParam Is ESRI.ArcGIS.Geodatabase.IGPVariable Then
                pParam = pGPUtil.UnpackGPValue(pParam)
            End If
            ' The flag is read through IGPBoolean, so this cast assumes parameter 4 holds a
            ' Boolean value.
            Dim pGPbool As ESRI.ArcGIS.Geoprocessing.IGPBoolean = CType(pParam, ESRI.ArcGIS.Geoprocessing.IGPBoolean)

            Dim stempval As Boolean = pGPbool.Value

            pIn = CType(pParams.Element(5), ESRI.ArcGIS.Geoprocessing.IGPParameter)
            pParam = pIn.Value
            'check if Value is a Variable
            If TypeOf pParam Is ESRI.ArcGIS.Geodatabase.IGPVariable Then
                pParam = pGPUtil.UnpackGPValue(pParam)
            End If
            Dim pDist As Double

            ' Empty or non-numeric text becomes a distance of 0, so an unset optional distance
            ' still reaches Spatial_Join as a number.
            If IsNumeric(pParam.GetAsText) Then
                pDist = CDbl(pParam.GetAsText)
            Else
                pDist = 0
            End If

            Dim sError As String = String.Empty
            ' Spatial_Join returns the created feature class and fills sError by reference; a
            ' Nothing result is reported with sError appended to the message.
            pOutputFC = VelriVan.Spatial_Join(pInFC, pAppendFC, sOutputFC, sJoinOp, stempval, pDist, sError)
            If pOutputFC Is Nothing Then
                message.AddError(2, ET.Messages.Spatial_Join & sError)
                Exit Sub
            End If


        Catch ex As Exception
            ' Exceptions become an error message with Err.Description and are not rethrown to the
            ' framework.
            message.AddError(2, ET.Messages.ExecuteFailed & Err.Description)
        Finally
            ' Finally runs on every exit, including the early Exit Sub paths, so the next Validate
            ' rebuilds its template instead of reading this run's values.
            pParams = Nothing
        End Try
    End Sub

#End Region


End Class
End Namespace
