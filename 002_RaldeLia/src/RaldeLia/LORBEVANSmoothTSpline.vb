' Exposes a geoprocessing tool that reads polylines from an input feature layer and writes a
' smoothed copy to a new feature class, handing the smoothing itself to ETGW_Core.SmoothPolylines3
' with a fixed spline mode. ParameterInfo defines five parameters in a set order: the input
' polyline layer, the output feature class, an integer from 2 to 20, an integer from 3 to 10, and
' a two-choice string. Validate uses that array as a template, checks the live values through
' GPUtilities, and gives the output parameter a schema built from the input's fields plus an
' input-id integer field. Execute reads the same five parameters by position, deals with an
' existing output according to the overwrite setting, runs the smoothing, and reports any failure
' through the messages object.
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.Geometry
Imports etgw_100_92

Namespace RaldeLia
Public Class LORBEVANSmoothTSpline
    Implements IGPFunction

#Region "Private Vars"
    ''' <summary>
    ''' Scratch slot for the unpacked value of whichever parameter is being examined; Validate and
    ''' Execute overwrite it for each parameter, so it carries nothing useful between calls.
    ''' </summary>
    Private m_Value As IGPValue
    ''' <summary>
    ''' Holds the template array from ParameterInfo during Validate and the live values during
    ''' Execute; Execute sets it to Nothing in Finally, so the next Validate rebuilds the template.
    ''' </summary>
    Private m_paramvalues As IArray
    Private nsSmall_gputilities As GPUtilities = New GPUtilitiesClass
    ''' <summary>
    ''' Not created at construction; IsLicensed and Execute each assign a new ETGW_Core before using
    ''' it.
    ''' </summary>
    Private nsMain As ETGW_Core
#End Region

#Region "IGPFunction Members"

    Public ReadOnly Property DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            DisplayName = ET_StringTable.Res_LORBEVANFunctions.LORBEVAN_GPSmoothTSpline_Display
        End Get

    End Property


    Public ReadOnly Property FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            ' The fixed value 6 is the only input given to CreateFunctionName, so it alone
            ' determines which name object this property returns.
            Dim add_FullName As Integer = 6
            FullName = CType(LORBEVANFunctionFactory.CreateFunctionName(add_FullName), IName)
        End Get

    End Property

    Public ReadOnly Property HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            ' Fixed topic number looked up inside the file named by HelpFile.
            HelpContext = 2430
        End Get
    End Property

    Public ReadOnly Property HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            ' The resource string is appended to the application directory with no separator
            ' added, so any path separator has to come from the resource value.
            HelpFile = My.Application.Info.DirectoryPath & ET_StringTable.Res_LORBEVANFunctions.ETSurfaceToolsHelpFile
        End Get
    End Property

    Public ReadOnly Property MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            MetadataFile = ET_StringTable.Res_LORBEVANFunctions.LorbeVanSmoothTSplineMetadataFile
        End Get
    End Property

    Public ReadOnly Property Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            Name = ET_StringTable.Res_LORBEVANFunctions.LorbeVanSmoothTSpline
        End Get
    End Property


    Public ReadOnly Property DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            ' No custom dialog class is supplied for this tool.
            DialogCLSID = Nothing
        End Get
    End Property

    Public Function GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
        ' No parameter gets a custom renderer.
        GetRenderer = Nothing
    End Function

    Public Function IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        ' A new ETGW_Core replaces any earlier instance on every call.
        nsMain = New ETGW_Core
        ' The tool counts as licensed only when ET_Torbi returns exactly 101 for this fixed
        ' argument; any other return value gives False.
        If nsMain.ET_Torbi(552988) = 101 Then
            IsLicensed = True
        Else
            IsLicensed = False
        End If
    End Function


    Public ReadOnly Property ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            ' An exception anywhere while the parameters are built makes the property return
            ' Nothing instead of a partial array.
            Try
                ' The order of the Add calls fixes indices 0 to 4, which Validate and Execute read
                ' by position; reordering here means changing both of those methods.
                Dim array_ParameterInfo As IArray = New ArrayClass
                ' First Parameter: Input polyline feature class
                Dim ClassdomainVert As IGPFeatureClassDomain
                Dim parameterVert As IGPParameterEdit = New GPParameterClass
                ClassdomainVert = New GPFeatureClassDomainClass
                ' Only polyline layers pass this domain.
                ClassdomainVert.AddType(esriGeometryType.esriGeometryPolyline)
                parameterVert.DataType = New GPFeatureLayerTypeClass
                parameterVert.Domain = CType(ClassdomainVert, IGPDomain)
                parameterVert.Value = New GPFeatureLayerClass
                parameterVert.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                parameterVert.DisplayName = ET_StringTable.Res_LORBEVANFunctions.ETInputFeatures
                parameterVert.Name = ET_StringTable.Res_LORBEVANFunctions.ETInputFeaturesName
                parameterVert.Enabled = True
                parameterVert.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                array_ParameterInfo.Add(parameterVert)
                ' Second Parameter: Output polyline feature class
                parameterVert = New GPParameterClass
                ' The output starts as an empty data-element feature class; Validate later fills
                ' in its shape type and fields.
                parameterVert.DataType = New DEFeatureClassTypeClass
                parameterVert.Value = New DEFeatureClass
                parameterVert.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                parameterVert.DisplayName = ET_StringTable.Res_LORBEVANFunctions.ETOutputFeatureClass
                parameterVert.Name = ET_StringTable.Res_LORBEVANFunctions.ETOutputFeatureClassName
                parameterVert.Enabled = True
                parameterVert.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                array_ParameterInfo.Add(parameterVert)
                ' Third Parameter: Tension (Beta)
                parameterVert = New GPParameterClass
                parameterVert.DataType = New GPLongTypeClass
                parameterVert.Value = New GPLong
                parameterVert.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                parameterVert.DisplayName = ET_StringTable.Res_LORBEVANFunctions.LorbeVanSmoothTSplineBeta
                parameterVert.Enabled = True
                parameterVert.Name = ET_StringTable.Res_LORBEVANFunctions.LorbeVanSmoothTSplineBetaName
                parameterVert.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                Dim LoopOption As IGPCodedValueDomain
                Dim domainRotationOfCurve As IGPNumericDomain = New GPNumericDomainClass
                domainRotationOfCurve.AllowEmpty = False
                ' AllowEmpty False forbids a blank value, and with the inclusive limits set here
                ' and below, both 2 and 20 are accepted.
                domainRotationOfCurve.LowLimit = 2.0
                domainRotationOfCurve.LowLimitInclusive = True
                domainRotationOfCurve.SetHighLimit(True, 20.0)
                parameterVert.Domain = CType(domainRotationOfCurve, IGPDomain)
                array_ParameterInfo.Add(parameterVert)
                ' Fourth Parameter: number Of Vertices Created Between each Input Point Along The Polylines
                parameterVert = New GPParameterClass
                parameterVert.DataType = New GPLongTypeClass
                parameterVert.Value = New GPLong
                parameterVert.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                parameterVert.DisplayName = ET_StringTable.Res_LORBEVANFunctions.LorbeVanSmoothTSplineNPoints
                parameterVert.Enabled = True
                parameterVert.Name = ET_StringTable.Res_LORBEVANFunctions.LorbeVanSmoothTSplineNPointsName
                parameterVert.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                Dim domainNPointsOfCurve As IGPNumericDomain = New GPNumericDomainClass
                domainNPointsOfCurve.AllowEmpty = False
                ' Both ends are inclusive, so 3 through 10 are valid; Execute converts the value
                ' to Short, which covers this range.
                domainNPointsOfCurve.LowLimit = 3.0
                domainNPointsOfCurve.LowLimitInclusive = True
                domainNPointsOfCurve.SetHighLimit(True, 10.0)
                parameterVert.Domain = CType(domainNPointsOfCurve, IGPDomain)
                array_ParameterInfo.Add(parameterVert)
                ' Fifth Parameter: Loop Option Of The Output Polylines Or Not
                parameterVert = New GPParameterClass
                parameterVert.DataType = New GPStringTypeClass
                parameterVert.Value = New GPString
                parameterVert.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                parameterVert.DisplayName = ET_StringTable.Res_LORBEVANFunctions.LorbeVanSmoothTSplineLoop
                parameterVert.Enabled = True
                parameterVert.Name = ET_StringTable.Res_LORBEVANFunctions.LorbeVanSmoothTSplineLoopName
                parameterVert.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                LoopOption = New GPCodedValueDomainClass
                ' Each code's name and value are the same resource string; Execute only tests for
                ' ET_1, so choosing any other value turns the loop flag off.
                LoopOption.AddStringCode(ET_StringTable.Res_LORBEVANFunctions.ET_1, ET_StringTable.Res_LORBEVANFunctions.ET_1)
                LoopOption.AddStringCode(ET_StringTable.Res_LORBEVANFunctions.ET_2, ET_StringTable.Res_LORBEVANFunctions.ET_2)
                parameterVert.Domain = CType(LoopOption, IGPDomain)
                array_ParameterInfo.Add(parameterVert)
                ParameterInfo = array_ParameterInfo
            Catch
                ParameterInfo = Nothing
            End Try

        End Get

    End Property

    Public Function Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate
        Dim GPMessages As IGPMessages = New GPMessagesClass
        Try
            ' The template is built once and reused across Validate calls until Execute clears the
            ' field.
            If m_paramvalues Is Nothing Then
                m_paramvalues = Me.ParameterInfo
            End If

            ' InternalValidate runs the standard checks against the template and returns one
            ' message per parameter; the loop below reads and replaces those messages by index.
            GPMessages = nsSmall_gputilities.InternalValidate(m_paramvalues, paramvalues, updateValues, True, envMgr)
            ' The loop runs over the template's count and reads paramvalues at the same index, so
            ' both arrays must hold the same number of parameters.
            Dim intCount As Integer = (m_paramvalues.Count - 1)
            For intLoopCounter As Integer = 0 To intCount
                Dim parameter As IGPParameter = CType(m_paramvalues.Element(intLoopCounter), IGPParameter)
                Dim gpParam As IGPParameter = CType(paramvalues.Element(intLoopCounter), IGPParameter)
                Me.m_Value = nsSmall_gputilities.UnpackGPValue(gpParam)
                Dim CurrentMessage As IGPMessage = GPMessages.GetMessage(intLoopCounter)
                ' An empty value skips every further check for that parameter.
                If Me.m_Value.IsEmpty Then
                ElseIf (intLoopCounter = 0) Then
                    ' Only an input that exists has its text cleaned; for a missing one the
                    ' message from InternalValidate stands.
                    If Not nsSmall_gputilities.Exists(m_Value) Then
                    Else
                        Dim strInputFc As String = m_Value.GetAsText
                        ' When the text contains the ET_Quote string, the result of StringReplace
                        ' is written back with SetAsText so later reads of this value see it.
                        If (strInputFc.Contains(ET_StringTable.Res_LORBEVANFunctions.ET_Quote)) Then
                            strInputFc = ET_BaseTools.ET_Base_File.StringReplace(strInputFc)
                            Dim CurrentMessage3 As IGPMessage = m_Value.SetAsText(strInputFc)
                        End If
                    End If
                ElseIf (intLoopCounter = 1) Then
                    Dim strOutputSurface As String = m_Value.GetAsText
                    If (strOutputSurface.Contains(ET_StringTable.Res_LORBEVANFunctions.ET_Quote)) Then
                        strOutputSurface = ET_BaseTools.ET_Base_File.StringReplace(strOutputSurface)
                    End If
                    ' StringPath extracts the workspace part of the output path; if it is empty,
                    ' no schema is derived and the loop moves on.
                    Dim strOutputWorkspace As String = ET_BaseTools.ET_Base_File.StringPath(strOutputSurface)
                    If (strOutputWorkspace <> String.Empty) Then
                        ' The output schema depends on the input, so parameter 0 is read again
                        ' here from the live values.
                        Dim param1 As IGPParameter = CType(paramvalues.Element(0), IGPParameter)
                        Dim gpval1 As IGPValue = Me.nsSmall_gputilities.UnpackGPValue(param1)
                        ' try to decode the input as a Dataset
                        Dim DETable As IDETable = nsSmall_gputilities.DecodeDETable(gpval1)
                        ' only next step if this is not nothing
                        If Not (DETable Is Nothing) Then
                            Dim fc As IDEFeatureClass = CType(DETable, IDEFeatureClass)

                            Dim fields As IFieldsEdit = CType(DETable.Fields, IFieldsEdit)

                            ' The fields are cloned so the edits below never change the input
                            ' dataset's own field collection.
                            Dim clone As IClone = CType(fields, IClone)
                            Dim new_fields As IFieldsEdit = CType(clone.Clone(), IFieldsEdit)

                            Dim outputFields As IFields = Nothing
                            ' Only two workspace values are accepted: ET_None gives a field copy
                            ' without the object-id field, and ET_All copies every field; any
                            ' other value replaces this parameter's message with an error and
                            ' stops the loop.
                            If (strOutputWorkspace = ET_StringTable.Res_LORBEVANFunctions.ET_None) Then
                                outputFields = ET_BaseTools.ET_Base_File.CloneFieldsAndDeleteOID(new_fields)
                            ElseIf (strOutputWorkspace = ET_StringTable.Res_LORBEVANFunctions.ET_All) Then
                                outputFields = ET_BaseTools.ET_Base_File.CloneFields(new_fields)
                            Else
                                GPMessages.ReplaceError(intLoopCounter, 2, parameter.DisplayName & ET_StringTable.Res_LORBEVANFunctions.ET_InvalideParameterMessage)
                                Exit For
                            End If

                            ' If the helper returns Nothing, the plain clone made above is kept.
                            If Not (outputFields Is Nothing) Then
                                new_fields = CType(outputFields, IFieldsEdit)
                            End If
                            ' The integer ETF_IN_ID field is added only when FindField returns -1,
                            ' so an input that already has it does not get a second one.
                            Dim idIn As Long = new_fields.FindField(ET_StringTable.Res_LORBEVANFunctions.ETF_IN_ID)
                            If idIn = -1 Then
                                Dim fld As IFieldEdit = New Field
                                fld.Name_2 = ET_StringTable.Res_LORBEVANFunctions.ETF_IN_ID
                                fld.Type_2 = esriFieldType.esriFieldTypeInteger
                                new_fields.AddField(fld)
                            End If
                            ' The output value is cloned, given polyline shape and the derived
                            ' fields, then packed back into the live parameter, so callers of
                            ' Validate see the output schema before the tool runs.
                            clone = CType(m_Value, IClone)
                            Dim outputGPValue As IGPValue = CType(clone.Clone(), IGPValue)
                            Dim outputFeatureClass As IDEFeatureClass = CType(outputGPValue, IDEFeatureClass)
                            outputFeatureClass.ShapeType = esriGeometryType.esriGeometryPolyline
                            DETable = CType(outputFeatureClass, IDETable)
                            DETable.Fields = new_fields
                            outputGPValue = CType(DETable, IGPValue)
                            nsSmall_gputilities.PackGPValue(outputGPValue, gpParam)
                        Else
                            Exit For
                        End If
                    End If
                ElseIf (intLoopCounter = 2) Then
                ElseIf (intLoopCounter = 3) Then
                ElseIf (intLoopCounter = 4) Then
                End If
            Next
            Return GPMessages
        Catch
            ' Any exception becomes one error, code 2, whose text includes Err.Description; the
            ' messages gathered before the failure are returned with it.
            GPMessages.AddError(2, ET_StringTable.Res_LORBEVANFunctions.ET_ErrorMessage & Err.Description & ET_StringTable.Res_LORBEVANFunctions.ET_Comma)
            Return GPMessages
        End Try

    End Function

    Public Sub Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute
        Dim loop1 As Boolean
        Dim nbrevert, nbpts As Short
        Dim FC As IFeatureClass = Nothing
        Try
            ' Each run gets its own ETGW_Core instance.
            nsMain = New ETGW_Core
            ' From here on m_paramvalues holds live values, not the template; the Finally block
            ' clears it on every exit path.
            m_paramvalues = paramvalues
            Dim outFC As IFeatureClass
            Dim param As IGPParameter = CType(m_paramvalues.Element(0), IGPParameter)
            Me.m_Value = param.Value
            ' A parameter value may be a variable, so it is unpacked first; the same
            ' test-and-unpack step is repeated for each of the five parameters.
            Dim variable As IGPVariable = TryCast(Me.m_Value, IGPVariable)
            If Not variable Is Nothing Then
                Me.m_Value = nsSmall_gputilities.UnpackGPValue(Me.m_Value)
            End If
            Dim queryFilter As IQueryFilter = Nothing
            ' DecodeFeatureLayer fills FC and queryFilter through their ByRef arguments; FC is
            ' what gets passed to the smoothing call.
            nsSmall_gputilities.DecodeFeatureLayer(Me.m_Value, FC, queryFilter)
            param = CType(Me.m_paramvalues.Element(1), IGPParameter)
            Me.m_Value = param.Value
            If TypeOf Me.m_Value Is IGPVariable Then
                Me.m_Value = nsSmall_gputilities.UnpackGPValue(Me.m_Value)
            End If
            Dim strOutputFC As String = m_Value.GetAsText
            Dim gpSettings As IGeoProcessorSettings = CType(envMgr, IGeoProcessorSettings)
            ' If the output already exists and overwrite is on, a warning is logged and the
            ' dataset deleted; with overwrite off, an error is logged and the method returns
            ' before any smoothing.
            If nsSmall_gputilities.Exists(Me.m_Value) Then
                ' Make sure overwrite is enabled.
                If gpSettings.OverwriteOutput = True Then
                    ' Add warning message and delete the existing dataset.
                    message.AddWarning(strOutputFC & ET_StringTable.Res_LORBEVANFunctions.ET_AlreadyExist)
                    nsSmall_gputilities.Delete(Me.m_Value)
                Else
                    ' Add error message.
                    message.AddError(2, strOutputFC & ET_StringTable.Res_LORBEVANFunctions.ET_Exists)
                    Exit Sub
                End If
            End If

            param = CType(Me.m_paramvalues.Element(2), IGPParameter)
            Me.m_Value = param.Value
            variable = TryCast(Me.m_Value, IGPVariable)
            If Not variable Is Nothing Then
                Me.m_Value = nsSmall_gputilities.UnpackGPValue(Me.m_Value)
            End If
            ' CShort parses the text; the 2 to 20 domain fits in Short, and text that cannot be
            ' parsed throws and lands in the Catch block.
            nbrevert = CShort(Me.m_Value.GetAsText)
            param = CType(Me.m_paramvalues.Element(3), IGPParameter)
            Me.m_Value = param.Value
            variable = TryCast(Me.m_Value, IGPVariable)
            If Not variable Is Nothing Then
                Me.m_Value = nsSmall_gputilities.UnpackGPValue(Me.m_Value)
            End If
            ' Same conversion for the 3 to 10 value.
            nbpts = CShort(Me.m_Value.GetAsText)
            param = CType(Me.m_paramvalues.Element(4), IGPParameter)
            Me.m_Value = param.Value
            variable = TryCast(Me.m_Value, IGPVariable)
            If Not variable Is Nothing Then
                Me.m_Value = nsSmall_gputilities.UnpackGPValue(Me.m_Value)
            End If
            Dim Option1 As String = Me.m_Value.GetAsText
            ' The loop flag is True only for an exact match with ET_1.
            If (Option1 = ET_StringTable.Res_LORBEVANFunctions.ET_1) Then
                loop1 = True
            Else
                loop1 = False
            End If
            ' SmoothPolylines3 fills result through its ByRef argument; it is used only when no
            ' feature class comes back.
            Dim result As String = String.Empty
            ' Passes the input class, the output path text, the fixed ET_s_Spline1 mode, both
            ' integers, the loop flag and two zero values; the returned class is checked only for
            ' Nothing.
            outFC = nsMain.SmoothPolylines3(FC, strOutputFC, ET_StringTable.Res_LORBEVANFunctions.ET_s_Spline1, nbrevert, nbpts, loop1, 0.0, 0.0, result)
            ' A Nothing return counts as failure and is reported as error code 2 with the text
            ' from result.
            If (outFC Is Nothing) Then
                message.AddError(2, ET_StringTable.Res_LORBEVANFunctions.LORBEVANSmootherror & result)
                Exit Sub
            End If
        Catch
            ' Any exception is reported as error code 2 with Err.Description; Finally still runs
            ' afterwards.
            message.AddError(2, ET_StringTable.Res_LORBEVANFunctions.LORBEVANFunctionError & Err.Description)
        Finally
            ' Runs on every path, including both Exit Sub cases, so the next Validate rebuilds the
            ' template instead of seeing this run's live values.
            m_paramvalues = Nothing
        End Try
    End Sub
#End Region


End Class
End Namespace
