' Exposes a point conversion from etgw_100_92.ETGW_Core as a geoprocessing tool with two
' parameters, an input point feature layer and an output feature class. The host reads
' ParameterInfo to build the parameters and calls Validate as values change. It then calls
' Execute, which decodes the input layer and hands it with the output path to
' m_etgw_100_92.PointZMToPoint. Validate rejects an input that has neither Z nor M values, and it
' gives the output parameter a point schema built from a clone of the input's fields. The pParam
' field is overwritten by both Validate and Execute, so it only holds whatever the latest step
' unpacked.
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing

Namespace RaldeLia
Public Class LORBEVANPointZMToPoint
    Implements ESRI.ArcGIS.Geoprocessing.IGPFunction

    ''' <summary>
    ''' Scratch holder for the unpacked value of the parameter being handled; each use reads it
    ''' right after assigning it.
    ''' </summary>
    Dim pParam As ESRI.ArcGIS.Geodatabase.IGPValue
    ''' <summary>
    ''' Parameter definitions cached by the first Validate call, so later validations reuse one
    ''' array instead of rebuilding it through ParameterInfo.
    ''' </summary>
    Dim pParamArr As IArray
    ''' <summary>
    ''' Created once per instance and shared by Validate and Execute for unpacking, decoding,
    ''' existence checks and deletion.
    ''' </summary>
    Dim pGP As ESRI.ArcGIS.Geoprocessing.GPUtilities

    ''' <summary>
    ''' Replaced with a fresh instance by every IsLicensed and Execute call.
    ''' </summary>
    Dim m_etgw_100_92 As etgw_100_92.ETGW_Core

    Public Sub New()
        pGP = New ESRI.ArcGIS.Geoprocessing.GPUtilities
    End Sub

    Public ReadOnly Property DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            'diplay name for geoprocessing function shown in the toolbox
            Return StringTable.GetString(14388)
        End Get
    End Property

    Public ReadOnly Property FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            'unique name for geoprocessing function
            Dim paramInt As Integer = 27
            ' The function name comes from GPFunctionFactory for the integer 27, so this tool's
            ' identity depends on what that factory returns for that value.
            Return GPFunctionFactory.GetFunctionName(paramInt)
        End Get
    End Property

    Public ReadOnly Property HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            'id into the helpfile pointed to by the HelpFile property which the help for
            'this geoprocessing function can be found
            Return 2330
        End Get
    End Property

    Public ReadOnly Property HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            ' The string table suffix is concatenated directly to the application directory with
            ' no separator added here, so the suffix must supply any separator it needs.
            Return My.Application.Info.DirectoryPath & StringTable.GetString(46447)
        End Get
    End Property

    Public ReadOnly Property MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            'name of the file which stores the metadata XML for this function
            Return StringTable.GetString(71439)
        End Get
    End Property

    Public ReadOnly Property Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            'fully qualified gp function name
            Return StringTable.GetString(2762)
        End Get
    End Property

    Public ReadOnly Property DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            ' No custom dialog class is supplied for this tool.
            Return Nothing
        End Get
    End Property

    Public Function GetRenderer(ByVal param As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
        ' No parameter gets a custom renderer.
        Return Nothing
    End Function


    ''' <summary>
    ''' Returns True only when ET_Torbi, called on a new ETGW_Core with the fixed key 552988,
    ''' returns exactly 101; every other result gives False.
    ''' </summary>
    Public Function IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        m_etgw_100_92 = New etgw_100_92.ETGW_Core
        With m_etgw_100_92
            Dim L_Key As Integer = 552988
            If .ET_Torbi(L_Key) = 101 Then
                Return True
            Else
                Return False
            End If
        End With
    End Function

    ''' <summary>
    ''' Builds a new array on each read. The order matters, because Validate and Execute address the
    ''' input as element 0 and the output as element 1. Any exception while building makes the
    ''' property return Nothing.
    ''' </summary>
    Public ReadOnly Property ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            '0 - input point feature layer, 1 - output feature class
            Try
                Dim paramvarArray As IArray
                paramvarArray = New ESRI.ArcGIS.esriSystem.Array
                Dim gpFCFilter As IGPFeatureClassDomain
                Dim in_fc As IGPParameterEdit = New ESRI.ArcGIS.Geoprocessing.GPParameter
                gpFCFilter = New ESRI.ArcGIS.Geoprocessing.GPFeatureClassDomain
                ' The domain limits the input layer to point geometry feature classes.
                gpFCFilter.AddType(esriGeometryType.esriGeometryPoint)
                in_fc.DataType = New ESRI.ArcGIS.Geoprocessing.GPFeatureLayerType
                in_fc.Domain = gpFCFilter
                in_fc.Value = New ESRI.ArcGIS.Geoprocessing.GPFeatureLayer
                in_fc.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                in_fc.DisplayName = StringTable.GetString(67215)
                in_fc.Name = StringTable.GetString(67242)
                in_fc.Enabled = True
                in_fc.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                paramvarArray.Add(in_fc)
                ' The first parameter is already in the array, so reassigning the variable here
                ' starts a separate second parameter without changing the first.
                in_fc = New ESRI.ArcGIS.Geoprocessing.GPParameter
                ' The output is a DE feature class so that Validate can later clone it and set its
                ' ShapeType and Fields.
                in_fc.DataType = New ESRI.ArcGIS.Geodatabase.DEFeatureClassType
                in_fc.Value = New ESRI.ArcGIS.Geodatabase.DEFeatureClass
                in_fc.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                in_fc.DisplayName = StringTable.GetString(67611)
                in_fc.Enabled = True
                in_fc.Name = StringTable.GetString(67652)
                in_fc.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                paramvarArray.Add(in_fc)
                Return paramvarArray
            Catch ex As Exception
                Return Nothing
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Runs the generic InternalValidate first, then tool-specific checks per parameter index.
    ''' Messages are indexed by parameter position, so ReplaceError(i, ...) overwrites the message
    ''' for that parameter. Any exception is reduced to one appended error.
    ''' </summary>
    Public Function Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate
        Dim i As Integer
        Dim in_fc As IFeatureClass = Nothing
        Dim globalMessage As IGPMessage

        'Create the general messages
        Dim gpMessages As IGPMessages = New ESRI.ArcGIS.Geodatabase.GPMessages

        Dim pOutParam As ESRI.ArcGIS.Geoprocessing.IGPParameter
        Dim pParameter As ESRI.ArcGIS.Geoprocessing.IGPParameter

        Try
            'Set parameter info if not previously set.
            If pParamArr Is Nothing Then
                pParamArr = ParameterInfo
            End If

            'First call the base validation, which will use the IGPParameterEdit interface.
            gpMessages = pGP.InternalValidate(pParamArr, paramvalues, updateValues, True, envMgr)

            'Next perform specific validation checks.
            For i = 0 To pParamArr.Count - 1
                pOutParam = pParamArr.Element(i)
                pParameter = paramvalues.Element(i)
                ' Unpacking turns a variable into its underlying value before it is tested and
                ' decoded.
                pParam = pGP.UnpackGPValue(pParameter)
                globalMessage = gpMessages.GetMessage(i)

                ' Empty values skip the specific checks by jumping to the end of the loop body.
                If pParam.IsEmpty Then
                    GoTo Continue_i
                End If

                Select Case i
                    Case 0
                        If pGP.Exists(pParam) Then
                            Dim StrPath As String
                            StrPath = pParam.GetAsText
                            ' When the path text contains the string table marker, it is shortened
                            ' with GPHelper.GetNameFromPath and written back into the value before
                            ' the layer is decoded.
                            If StrPath.Contains(StringTable.GetString(41678)) Then
                                StrPath = GPHelper.GetNameFromPath(StrPath)
                                Dim hata As IGPMessage = pParam.SetAsText(StrPath)
                            End If
                            Dim paramString As IQueryFilter = Nothing
                            pGP.DecodeFeatureLayer(pParam, in_fc, paramString)
                            ' Fails only when the input has neither Z nor M. For example, an
                            ' XY-only point class gets the error, while a class with Z but no M
                            ' passes. The jump to Hatakodu stops the loop, so the output parameter
                            ' is not processed in that pass.
                            If (Not FeatureClassHelper.HasZ(in_fc) = True) And (Not FeatureClassHelper.HasM(in_fc) = True) Then
                                gpMessages.ReplaceError(i, 2, pOutParam.DisplayName & StringTable.GetString(68971))
                                GoTo Hatakodu
                            End If
                        End If
                    Case 1
                        Dim StrPath As String = pParam.GetAsText
                        If StrPath.Contains(StringTable.GetString(41678)) Then StrPath = GPHelper.GetNameFromPath(StrPath)
                        ' The output path is passed to GPHelper.GetUnits, and an empty result
                        ' skips all schema work for the output.
                        Dim strraster As String = GPHelper.GetUnits(StrPath)
                        If Not strraster = String.Empty Then
                            Dim pVariable As ESRI.ArcGIS.Geoprocessing.IGPParameter
                            Dim m_Value As ESRI.ArcGIS.Geodatabase.IGPValue
                            Dim pIDETable As IDETable
                            Dim pFieldsEdit As IFieldsEdit
                            Dim clone As ESRI.ArcGIS.esriSystem.IClone
                            Dim pFieldsClone As IFieldsEdit
                            Dim pOutFields As IFields
                            Dim pFieldEdit As IFieldEdit
                            Dim pIndex As Long
                            Dim pGPvalue As IGPValue
                            Dim pIDEFeatureClass As ESRI.ArcGIS.Geodatabase.IDEFeatureClass
                            ' The schema is derived from parameter 0, the input, not from the
                            ' output's own value.
                            pVariable = paramvalues.Element(0)
                            m_Value = pGP.UnpackGPValue(pVariable)
                            pIDETable = pGP.DecodeDETable(m_Value)
                            ' If the input cannot be decoded as a DE table, the loop ends and the
                            ' messages gathered so far are returned.
                            If pIDETable Is Nothing Then Exit For
                            pIDEFeatureClass = pIDETable

                            pFieldsEdit = pIDETable.Fields
                            clone = pFieldsEdit
                            ' Working on a clone keeps the added fields out of the input's own
                            ' field collection.
                            pFieldsClone = clone.Clone
                            pOutFields = Nothing
                            ' Only two unit strings are recognized, choosing the meters or
                            ' centimeters field set. Any other non-empty result puts an error on
                            ' the output parameter and ends validation.
                            Select Case strraster
                                Case StringTable.GetString(41110)
                                    pOutFields = GPHelper.FieldsForMeters((pFieldsClone))
                                Case StringTable.GetString(41129)
                                    pOutFields = GPHelper.FieldsForCentimeters((pFieldsClone))
                                Case Else
                                    gpMessages.ReplaceError(i, 2, pOutParam.DisplayName & StringTable.GetString(68409))
                                    GoTo Hatakodu
                            End Select
                            ' A Nothing result from the helper leaves the cloned fields unchanged.
                            If Not pOutFields Is Nothing Then pFieldsClone = pOutFields
                            ' Each of the three fields is added only when no field with that name
                            ' exists yet, so repeated validations do not duplicate them. The first
                            ' added field is an integer and the other two are doubles.
                            pIndex = pFieldsClone.FindField(StringTable.GetString(69028))
                            If (pIndex = -1) Then
                                pFieldEdit = New Field
                                pFieldEdit.Name = StringTable.GetString(69028)
                                pFieldEdit.Type = esriFieldType.esriFieldTypeInteger
                                pFieldsClone.AddField(pFieldEdit)
                            End If
                            pIndex = pFieldsClone.FindField(StringTable.GetString(71486))
                            If (pIndex = -1) Then
                                pFieldEdit = New Field
                                pFieldEdit.Name = StringTable.GetString(71486)
                                pFieldEdit.Type = esriFieldType.esriFieldTypeDouble
                                pFieldsClone.AddField(pFieldEdit)
                            End If
                            pIndex = pFieldsClone.FindField(StringTable.GetString(71495))
                            If (pIndex = -1) Then
                                pFieldEdit = New Field
                                pFieldEdit.Name = StringTable.GetString(71495)
                                pFieldEdit.Type = esriFieldType.esriFieldTypeDouble
                                pFieldsClone.AddField(pFieldEdit)
                            End If
                            ' The output value is cloned before it is changed, forced to point
                            ' shape, given the derived fields, and then packed back into the
                            ' parameter so the host sees the new schema.
                            clone = pParam
                            pGPvalue = clone.Clone()
                            pIDEFeatureClass = pGPvalue
                            pIDEFeatureClass.ShapeType = esriGeometryType.esriGeometryPoint
                            pIDETable = pIDEFeatureClass
                            pIDETable.Fields = pFieldsClone
                            pGPvalue = pIDETable
                            pGP.PackGPValue(pGPvalue, pParameter)
                        End If
                End Select
Continue_i:
            Next i
' Reached both when the loop ends normally and on the early error jumps; both paths return the
' collected messages.
Hatakodu:

            'Return the messages.
            Return gpMessages

        Catch ex As Exception
            ' The exception text from Err.Description is wrapped between two string table pieces.
            gpMessages.AddError(2, StringTable.GetString(67432) & Err.Description & StringTable.GetString(67439))
            Return gpMessages
        End Try
    End Function

    ''' <summary>
    ''' Reads the values passed in rather than the cached definitions; the local pParamArr hides the
    ''' field of the same name inside this method.
    ''' </summary>
    Public Sub Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute
        Dim in_fc As IFeatureClass = Nothing
        Try
            'Is invoked by the host when the geoprocessing function is executed.
            'Three objects are passed into this interface - Array of parameters, TrackCancel object and Messages object.
            'The Messages object is where errors and warnings are added.
            m_etgw_100_92 = New etgw_100_92.ETGW_Core
            Dim pParamArr As IArray = paramvalues
            Dim feature As IFeatureClass

            'Get in_features parameter.
            Dim pParameter As ESRI.ArcGIS.Geoprocessing.IGPParameter = pParamArr.Element(0)
            pParam = pParameter.Value
            ' A value given as a geoprocessing variable is unpacked to the value it holds before
            ' use.
            If TypeOf pParam Is ESRI.ArcGIS.Geodatabase.IGPVariable Then
                pParam = pGP.UnpackGPValue(pParam)
            End If

            Dim strFeaturesSaved As String
            Dim pGPSettings As ESRI.ArcGIS.Geoprocessing.IGeoProcessorSettings
            Dim strHata As String
            Dim paramString As IQueryFilter = Nothing
            pGP.DecodeFeatureLayer(pParam, in_fc, paramString)

            'Get save file parameter.
            pParameter = pParamArr.Element(1)
            pParam = pParameter.Value
            If TypeOf pParam Is ESRI.ArcGIS.Geodatabase.IGPVariable Then
                pParam = pGP.UnpackGPValue(pParam)
            End If
            strFeaturesSaved = pParam.GetAsText

            ' The environment manager is read as IGeoProcessorSettings to get the OverwriteOutput
            ' setting.
            pGPSettings = envMgr

            ' An existing output is deleted with a warning when overwriting is allowed. Otherwise
            ' an error is added and the method returns before any conversion.
            If pGP.Exists(pParam) Then
                If pGPSettings.OverwriteOutput = True Then
                    message.AddWarning(strFeaturesSaved & StringTable.GetString(68571))
                    pGP.Delete(pParam)
                Else
                    message.AddError(2, strFeaturesSaved & StringTable.GetString(68634))
                    Return
                End If
            End If

            strHata = String.Empty

            ' strHata starts empty and is passed to the conversion. If no feature class comes
            ' back, its text is appended to the error shown to the user.
            feature = m_etgw_100_92.PointZMToPoint(in_fc, strFeaturesSaved, strHata)
            If feature Is Nothing Then
                message.AddError(2, StringTable.GetString(71504) & strHata)
                Return
            End If

        Catch ex As Exception
            ' Every exception is reported as one error carrying Err.Description and is not
            ' rethrown, so the host learns of the failure only through the messages.
            message.AddError(2, StringTable.GetString(71593) & Err.Description)
        End Try
    End Sub

End Class
End Namespace
