' Implements a geoprocessing tool through IGPFunction that copies the features of an input layer
' into an output feature class. ParameterInfo defines two parameters in a fixed order: the input
' layer at index 0 and the output feature class at index 1. Validate and Execute both read values
' by those indices. Validate first runs the standard GPUtilities checks, then builds a proposed
' output schema from the input's fields and packs it into the output parameter. Execute unpacks
' both values, settles any existing output against the overwrite setting, and hands the export to
' the ETGW_Core instance. The field m_pInval is reused as scratch by both methods.
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geoprocessing

Namespace RaldeLia
Public Class LORBEVANExportToShapefile
    Implements IGPFunction
    ''' <summary>
    ''' Holds the unpacked value of whichever parameter is being handled at the moment; every loop
    ''' pass in Validate and every step in Execute overwrites it.
    ''' </summary>
    Private m_pInval As IGPValue
    ''' <summary>
    ''' Parameter definitions, filled from ParameterInfo on the first Validate call; its Count
    ''' bounds the validation loop.
    ''' </summary>
    Private pGPParameters As IArray
    Private pGPUtils As New ESRI.ArcGIS.Geoprocessing.GPUtilities
    ''' <summary>
    ''' Replaced by a new instance in both IsLicensed and Execute, so no state carries over between
    ''' them.
    ''' </summary>
    Private pETCore As etgw_100_92.ETGW_Core


    Private ReadOnly Property DisplayNameInternal() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            Return "Export to Shapefile"
        End Get
    End Property

    Private ReadOnly Property FullNameInternal() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            Return GPToolUtils.GetGPFunctionName(48)
        End Get
    End Property

    Private ReadOnly Property HelpContextInternal() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            Return 3010
        End Get
    End Property

    Private ReadOnly Property HelpFileInternal() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            ' The constant is joined straight onto the application directory with no separator
            ' added, so it must supply its own leading separator.
            Return My.Application.Info.DirectoryPath & ETGWToolMetadata.lib_toolhelp_chm
        End Get
    End Property

    Private ReadOnly Property MetadataFileInternal() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            Return ETGWToolMetadata.tool_scexporttoshp
        End Get
    End Property

    Private ReadOnly Property NameInternal() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            Return ETGWToolName.GPExportToShapefile
        End Get
    End Property

    Private ReadOnly Property DialogCLSIDInternal() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            ' Returning Nothing means no custom dialog class is supplied.
            Return Nothing
        End Get
    End Property

    Private Function GetRendererInternal(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
        ' No custom renderer is supplied for any parameter.
        Return Nothing
    End Function

    Private Function IsLicensedInternal() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        pETCore = New etgw_100_92.ETGW_Core
        ' The tool counts as licensed only when ET_Torbi returns exactly 101 for this argument;
        ' any other result makes it unlicensed.
        If pETCore.ET_Torbi(552988) = 101 Then Return True
        Return False
    End Function

    Private ReadOnly Property ParameterInfoInternal() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            Try
                ' Items are added in order, so the input lands at index 0 and the output at index
                ' 1.
                Dim pParameters As IArray = New ESRI.ArcGIS.esriSystem.Array

                'Input Feature Layer Parameter 
                Dim pInParam As IGPParameterEdit = New ESRI.ArcGIS.Geoprocessing.GPParameter

                pInParam.DataType = New ESRI.ArcGIS.Geoprocessing.GPFeatureLayerType
                pInParam.Value = New ESRI.ArcGIS.Geoprocessing.GPFeatureLayer
                pInParam.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                pInParam.DisplayName = "Input Feature Class"
                pInParam.Name = "in_features"
                pInParam.Enabled = True
                pInParam.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeRequired
                pParameters.Add(pInParam)

                'out_features Parameter /shapefile path and name
                pInParam = New ESRI.ArcGIS.Geoprocessing.GPParameter
                ' The output is a data-element feature class, so Validate can set its shape type
                ' and fields before the tool runs.
                pInParam.DataType = New ESRI.ArcGIS.Geodatabase.DEFeatureClassType
                pInParam.Value = New ESRI.ArcGIS.Geodatabase.DEFeatureClass
                pInParam.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionOutput
                pInParam.DisplayName = "Output Feature Class"
                pInParam.Enabled = True
                pInParam.Name = "out_feature_class"
                pInParam.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeRequired

                pParameters.Add(pInParam)

                Return pParameters
            Catch
                Return Nothing
            End Try
        End Get
    End Property

    Private Function ValidateInternal(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate
        Dim pGPMessages As IGPMessages = New ESRI.ArcGIS.Geodatabase.GPMessages
        Dim i As Global.System.Int32
        Dim pParamInfo As IGPParameter
        Dim pParamVal As IGPParameter

        Dim strOutName As String = String.Empty
        Dim pMsg As IGPMessage
        Try
            If pGPParameters Is Nothing Then pGPParameters = ParameterInfoInternal
            ' InternalValidate does the standard checks first; the loop then reads message i for
            ' parameter i and can replace it.
            pGPMessages = pGPUtils.InternalValidate(pGPParameters, paramvalues, updateValues, True, envMgr)

            For i = 0 To pGPParameters.Count - 1

                pParamInfo = pGPParameters.Element(i)
                pParamVal = paramvalues.Element(i)
                ' Unpacking resolves a variable to its underlying value before it is inspected.
                m_pInval = pGPUtils.UnpackGPValue(pParamVal)

                pMsg = pGPMessages.GetMessage(i)

                ' Empty values are skipped, so an unset parameter keeps only the messages
                ' InternalValidate produced.
                If Not m_pInval.IsEmpty Then
                    If i = 0 Then
                        ' The input text is rewritten only when the input exists; the separator is
                        ' stripped and the cleaned text is set back on the unpacked value.
                        If pGPUtils.Exists(m_pInval) Then
                            Dim strInPath As String = m_pInval.GetAsText

                            If strInPath.Contains(ETGWStringConstants.separator) Then
                                strInPath = ET_Functions.ET_FileFunctions.RemoveSeparator(strInPath)
                                m_pInval.SetAsText(strInPath)
                            End If
                        End If
                    ElseIf i = 1 Then
                        Dim strOutPath As String = m_pInval.GetAsText

                        ' For the output, the stripped path is kept local and serves only to
                        ' derive the directory name.
                        If strOutPath.Contains(ETGWStringConstants.separator) Then strOutPath = ET_Functions.ET_FileFunctions.RemoveSeparator(strOutPath)

                        Dim wsname As String = ET_Functions.ET_FileFunctions.GetFilePathDir(strOutPath)

                        ' An empty directory name leaves the output schema untouched.
                        If Not wsname = String.Empty Then
                            Dim pParamTemp As IGPParameter = paramvalues.Element(0)
                            Dim pInTemp As IGPValue = pGPUtils.UnpackGPValue(pParamTemp)
                            Dim pTable As IDETable = pGPUtils.DecodeDETable(pInTemp)

                            ' If the input cannot be decoded as a table, Exit For ends the loop;
                            ' the output is the last index, so only its schema update is skipped.
                            If pTable Is Nothing Then Exit For

                            Dim pDEFc As IDEFeatureClass = CType(pTable, IDEFeatureClass)
                            Dim pInFields As IFieldsEdit = CType(pTable.Fields, IFieldsEdit)
                            Dim pCloneParam As IClone = CType(pInFields, IClone)
                            ' The input's fields are cloned, so the fields added below never
                            ' change the input's own schema.
                            Dim pNewFields As IFieldsEdit = CType(pCloneParam.Clone, IFieldsEdit)

                            Dim pFields As IFields = Nothing
                            ' The directory text is matched against two constants. If it equals
                            ' esriFields, the fields go through GetValidFields; if it equals
                            ' esriGDBFields, they go through GetValidGdbFields. Any other text
                            ' puts an error on the output's message and stops the loop.
                            Select Case wsname
                                Case ESRIObjects.esriFields
                                    pFields = ET_Functions.ET_FileFunctions.GetValidFields(CType(pNewFields, IFields))
                                Case ESRIObjects.esriGDBFields
                                    pFields = ET_Functions.ET_FileFunctions.GetValidGdbFields(CType(pNewFields, IFields))
                                Case Else
                                    pGPMessages.ReplaceError(i, 2, pParamInfo.DisplayName & " is not a valid Field parameter")
                                    Exit For
                            End Select

                            ' If the helper returns Nothing, the cloned fields are kept as they
                            ' are.
                            If Not pFields Is Nothing Then pNewFields = CType(pFields, IFieldsEdit)

                            ' Check if fields exist
                            '
                            Dim nIndex As Long

                            ' 
                            ' The inoder field
                            '
                            nIndex = pNewFields.FindField(NorlaTros.Constants.ET_InOrderField)
                            ' FindField returns -1 when a field is absent, so each extra field is
                            ' added at most once, even when Validate runs repeatedly. The in-order
                            ' field is an integer; the line-length field below is a string.
                            If nIndex = -1 Then
                                Dim pNewField As IFieldEdit = New ESRI.ArcGIS.Geodatabase.Field
                                pNewField.Name = NorlaTros.Constants.ET_InOrderField
                                pNewField.Type = esriFieldType.esriFieldTypeInteger
                                pNewFields.AddField(pNewField)
                            End If

                            nIndex = pNewFields.FindField(NorlaTros.Constants.ET_LineLength)
                            If nIndex = -1 Then
                                Dim pNewField As IFieldEdit = New ESRI.ArcGIS.Geodatabase.Field
                                pNewField.Name = NorlaTros.Constants.ET_LineLength
                                pNewField.Type = esriFieldType.esriFieldTypeString
                                pNewFields.AddField(pNewField)
                            End If

                            ' Works on a clone of the output value. The input's shape type is
                            ' copied onto it, the adjusted fields replace its own, and the result
                            ' is packed back into the output parameter so it carries the derived
                            ' schema.
                            pCloneParam = CType(m_pInval, IClone)
                            Dim pInvaldE As IGPValue = CType(pCloneParam.Clone, IGPValue)

                            ' This cast relies on the output value being a DEFeatureClass, as
                            ' ParameterInfo declares.
                            Dim pDEFeatureClass As IDEFeatureClass = CType(pInvaldE, IDEFeatureClass)
                            pDEFeatureClass.ShapeType = pDEFc.ShapeType
                            pTable = CType(pDEFeatureClass, IDETable)
                            pTable.Fields = pNewFields
                            pInvaldE = CType(pTable, IGPValue)

                            'out_features Parameter
                            pGPUtils.PackGPValue(pInvaldE, pParamVal)
                        End If
                    End If
                End If
            Next
            Return pGPMessages
        Catch
            ' Any exception adds one error with Err.Description and returns the messages gathered
            ' so far.
            pGPMessages.AddError(2, "Error in Validate function: " & Err.Description & ".")
            Return pGPMessages
        End Try
    End Function

    Private Sub ExecuteInternal(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute

        Dim pFCo As IFeatureClass = Nothing
        Try
            pETCore = New etgw_100_92.ETGW_Core

            ' This local shadows the field of the same name; here it holds the runtime values, not
            ' the definitions.
            Dim pGPParameters As IArray = paramvalues
            Dim pParamVal As IGPParameter = pGPParameters.Element(0)
            m_pInval = pParamVal.Value
            ' Only a variable is unpacked; a plain value is used as it is.
            Dim pInParam As IGPVariable = TryCast(m_pInval, IGPVariable)

            If Not pInParam Is Nothing Then
                m_pInval = pGPUtils.UnpackGPValue(m_pInval)
            End If

            ' pFCo receives the input's feature class by reference; the third result is discarded.
            pGPUtils.DecodeFeatureLayer(m_pInval, pFCo, Nothing)

            pParamVal = pGPParameters.Element(1)
            m_pInval = pParamVal.Value

            pInParam = TryCast(m_pInval, IGPVariable)
            If Not pInParam Is Nothing Then
                m_pInval = pGPUtils.UnpackGPValue(m_pInval)
            End If
            Dim strOutPath As String = m_pInval.GetAsText
            ' The environment manager is read as IGeoProcessorSettings to reach its
            ' OverwriteOutput flag.
            Dim pTrack As IGeoProcessorSettings = CType(envMgr, IGeoProcessorSettings)

            ' If the output already exists and overwriting is on, a warning is added and the
            ' output is deleted before export. If overwriting is off, an error is added and
            ' nothing is exported.
            If pGPUtils.Exists(m_pInval) Then
                If pTrack.OverwriteOutput Then
                    message.AddWarning(strOutPath & " already exist, will be overwritten")
                    pGPUtils.Delete(m_pInval)
                Else
                    message.AddError(2, strOutPath & " already exist")
                    Return
                End If
            End If

            ' This name is passed to the export and appears only in the failure message.
            Dim strOutName As String = String.Empty

            Dim pFRet As IFeatureClass = pETCore.ExportToShapefile(pFCo, strOutPath, strOutName)

            ' A Nothing result from the export is reported as an error.
            If pFRet Is Nothing Then
                message.AddError(2, "Unable to export features from " & strOutName)
                Return
            End If

        Catch
            ' Exceptions are reported as a single error message and are not rethrown.
            message.AddError(2, "Error in Execute function: " & Err.Description)
        End Try
    End Sub

End Class
End Namespace
