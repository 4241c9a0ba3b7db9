' Defines a geoprocessing tool that turns an input feature layer into a Z-aware output feature
' class, using a numeric height field chosen from the input. ParameterInfo defines the three
' parameters in a fixed order: input, output and height field. Validate runs as the user edits
' parameters. It builds an output schema preview from a clone of the input's fields, adds Z
' attributes and a HEIGHT field, and marks the preview Z-aware. Execute reads the same three
' values, handles an existing output according to the overwrite setting, and passes the input,
' output path and field name to ETGW_Core.ShapeToShapeZ. m_Parameters ties the two together:
' Validate builds it lazily and Execute clears it when it finishes.
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geoprocessing
Imports RaldeLia.ETModule
Imports ixvitix
Imports etgw_100_92

Namespace RaldeLia
    ''' <summary>
    ''' Implements IGPFunction, so the framework reads its properties, calls Validate repeatedly
    ''' while parameters change, and calls Execute to run.
    ''' </summary>
    Public Class LORBEVANShapeToShapeZ : Implements IGPFunction
        ''' <summary>
        ''' Scratch holder for the parameter value being examined; Validate and Execute overwrite it
        ''' for each parameter they read, so it is only meaningful right after it is set.
        ''' </summary>
        Dim pCFEP As IGPValue

        ''' <summary>
        ''' Validate builds this from ParameterInfo on its first call. Execute replaces it with the
        ''' runtime values and clears it when it finishes.
        ''' </summary>
        Dim m_Parameters As IArray

        ''' <summary>
        ''' Created once in the constructor and used by Validate and Execute to unpack, decode,
        ''' test, pack and delete geoprocessing values.
        ''' </summary>
        Dim m_gpUtilities As GPUtilities

        ''' <summary>
        ''' Replaced by a new instance on each IsLicensed and Execute call; Execute uses its
        ''' ShapeToShapeZ to do the conversion.
        ''' </summary>
        Dim pCore As ETGW_Core

        Public Sub New()
            m_gpUtilities = New GPUtilities
        End Sub

#Region "IGPFunction Members"

        Public ReadOnly Property DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
            Get
                Return ET.ET_GW_ShapeToShapeZ_Name
            End Get
        End Property

        Public ReadOnly Property FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
            Get
                Return CType(GetGPFunctionName(86), IName)
            End Get
        End Property

        Public ReadOnly Property HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
            Get
                Return 6150
            End Get
        End Property

        Public ReadOnly Property HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
            Get
                ' The help path is the extension's install directory followed by the help file
                ' name, so that name must be relative to the directory.
                Return ET.Extension.Info.DirectoryPath & ET.ET_GW_GPHelp
            End Get
        End Property

        Public ReadOnly Property MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
            Get
                Return ET.ET_GW_ShapeToShapeZ_Metadata
            End Get
        End Property

        Public ReadOnly Property Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
            Get
                Return ET.ET_GW_ShapeToShapeZ_Name
            End Get
        End Property

        Public ReadOnly Property DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
            Get
                Return Nothing
            End Get
        End Property

        Public Function GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
            Return Nothing
        End Function

        Public Function IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed

            pCore = New ETGW_Core

            ' The tool reports itself licensed only when ET_Torbi returns 101 for this fixed
            ' argument; any other result disables it.
            If pCore.ET_Torbi(552988) <> 101 Then
                Return False
            End If
            Return True
        End Function

        Public ReadOnly Property ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
            Get

                Dim pParameterArray As IArray
                Dim pInParam As IGPParameterEdit
                Dim pDataTypeFC As IGPDataType
                Dim pFieldDomain As IGPFieldDomain

                Dim pUID As UID
                pUID = New UID

                ' Any exception while building the parameters makes the property return Nothing
                ' rather than a partial array.
                Try
                    ' First parameter - Input features
                    pUID.Value = "{6CA416B1-E160-11D2-9F4E-00C04F6BC78E}"
                    pParameterArray = New Array
                    pInParam = New GPParameter
                    pDataTypeFC = New GPFeatureLayerType
                    pInParam.DataType = pDataTypeFC
                    pInParam.Value = New GPFeatureLayer
                    pInParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    pInParam.DisplayName = ET.ET_GW_Parameter_InputFeature
                    pInParam.Name = ET.ET_GW_Parameter_InputFeature_Name
                    pInParam.Enabled = True
                    pInParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired

                    pParameterArray.Add(pInParam)

                    ' Second parameter - Output features
                    pInParam = New GPParameter
                    ' The output is a DEFeatureClass so that Validate can set its shape type, Z
                    ' flag and fields as a schema preview.
                    pDataTypeFC = New DEFeatureClassType
                    pInParam.DataType = pDataTypeFC
                    pInParam.Value = New DEFeatureClass
                    pInParam.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                    pInParam.DisplayName = ET.ET_GW_Parameter_OutputFeature
                    pInParam.Enabled = True
                    pInParam.Name = ET.ET_GW_Parameter_OutputFeature_Name
                    pInParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired

                    pParameterArray.Add(pInParam)

                    ' Third parameter - Height field
                    pInParam = New GPParameter
                    pDataTypeFC = New FieldType
                    pInParam.DataType = pDataTypeFC

                    ' Only short integer, integer, single and double fields are offered, so a text
                    ' field cannot be picked as the height source.
                    pFieldDomain = New GPFieldDomain
                    pFieldDomain.AddType(esriFieldType.esriFieldTypeSmallInteger)
                    pFieldDomain.AddType(esriFieldType.esriFieldTypeInteger)
                    pFieldDomain.AddType(esriFieldType.esriFieldTypeSingle)
                    pFieldDomain.AddType(esriFieldType.esriFieldTypeDouble)
                    pInParam.Domain = pFieldDomain

                    pInParam.Value = New Field
                    pInParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    pInParam.DisplayName = ET.ET_GW_Parameter_ExtHeightField
                    pInParam.Enabled = True
                    ' The dependency makes the field list come from the chosen input, and it must
                    ' match the Name given to the first parameter.
                    pInParam.AddDependency(ET.ET_GW_Parameter_InputFeature_Name)
                    pInParam.Name = ET.LORBEVAN_Parameter_ExtHeightField_Name
                    pInParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                    ' The class ID assigned to pUID at the start of the Try block is used only
                    ' here, as this parameter's control.
                    pInParam.ControlCLSID = pUID

                    pParameterArray.Add(pInParam)

                    ' Order matters: Validate and Execute read the input at index 0, the output at
                    ' 1 and the height field at 2.
                    ParameterInfo = pParameterArray

                Catch ex As Exception
                    ParameterInfo = Nothing
                End Try

            End Get

        End Property


        Public Function Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate

            'Set the return value to new instance of message object
            Dim msgNum As Integer

            Dim pMessage As ESRI.ArcGIS.Geodatabase.IGPMessage
            Dim pMessages As IGPMessages = New GPMessages
            Dim pInputParam As IGPParameter
            Dim m_pValue As IGPParameter


            Dim sV1 As String = String.Empty
            Try
                ' Built only when absent; Execute sets it to Nothing on exit, so the next Validate
                ' rebuilds it from ParameterInfo.
                If m_Parameters Is Nothing Then
                    m_Parameters = ParameterInfo
                End If

                ' The standard checks run first and yield one message per parameter, which the
                ' loop below may replace.
                pMessages = m_gpUtilities.InternalValidate(m_Parameters, paramvalues, updateValues, True, envMgr)
                Dim pTempGPValue As IGPValue
                Dim pDet As IDETable
                ' For each parameter to validate
                For msgNum = 0 To m_Parameters.Count - 1
                    pInputParam = m_Parameters.Element(msgNum)
                    m_pValue = paramvalues.Element(msgNum)
                    pCFEP = m_gpUtilities.UnpackGPValue(m_pValue)

                    pMessage = pMessages.GetMessage(msgNum)
                    ' Empty values are skipped, so no schema preview is built until an output name
                    ' has been entered.
                    If pCFEP.IsEmpty = False Then
                        Select Case msgNum
                            Case 0
                                ' A missing input is left to the standard messages; GoTo GoExit
                                ' moves on to the next parameter.
                                If m_gpUtilities.Exists(pCFEP) = False Then
                                    GoTo GoExit
                                End If
                                sV1 = pCFEP.GetAsText
                                ' A path containing a backslash is reduced by GetMicroName and
                                ' written back into the input value; the message returned by
                                ' SetAsText is not used.
                                If sV1.Contains("\") = True Then
                                    sV1 = ET_Base.GetMicroName(sV1)
                                    Dim ret As ESRI.ArcGIS.Geodatabase.IGPMessage = pCFEP.SetAsText(sV1)
                                End If
                            Case 1
                                sV1 = pCFEP.GetAsText
                                If sV1.Contains("\") Then
                                    sV1 = ET_Base.GetMicroName(sV1)
                                End If
                                ' GetMacroName decides which Z attribute helper applies; an empty
                                ' result skips the preview for this parameter.
                                Dim sV2 As String = GetMacroName(sV1)
                                If sV2 = String.Empty Then
                                    GoTo GoExit
                                End If

                                Dim pTempGPParam1 As IGPParameter = paramvalues.Element(0)
                                pTempGPValue = m_gpUtilities.UnpackGPValue(pTempGPParam1)
                                pDet = m_gpUtilities.DecodeDETable(pTempGPValue)


                                ' If the input can't be decoded as a table, the loop stops
                                ' entirely, so the height field is not examined either.
                                If pDet Is Nothing Then
                                    ' Is not an input geodatabase feature class
                                    Exit For
                                End If
                                Dim pDEFeatureClass As IDEFeatureClass = CType(pDet, IDEFeatureClass)

                                Dim pFieldEditable As IFieldEdit
                                Dim pFieldsEdit As IFieldsEdit = CType(pDet.Fields, IFieldsEdit)

                                ' The fields are cloned so that adding Z attributes and HEIGHT
                                ' changes only the preview, not the input's schema.
                                Dim pCl As IClone = CType(pFieldsEdit, IClone)
                                Dim pFieldsEdit1 As IFieldsEdit = pCl.Clone
                                Dim IEditFields As IFields = Nothing

                                ' For example, a macro name equal to ET_GW_MacroNameATH calls
                                ' ET_AddZAttribute. Any name other than the two supported ones
                                ' replaces the output's message with a severity 2 error and ends
                                ' validation.
                                If sV2 = ET.ET_GW_MacroNameATH Then
                                    IEditFields = pFieldsEdit1.ET_AddZAttribute()
                                ElseIf sV2 = ET.ET_GW_MacroNameMoreField Then
                                    IEditFields = pFieldsEdit1.ET_MZ_AddZAttribute()
                                Else
                                    pMessages.ReplaceError(msgNum, 2, pInputParam.DisplayName & ET.ET_GW_OptionNotSupported)
                                    Exit For
                                End If
                                ' If the helper returns Nothing, the clone is kept without its
                                ' additions.
                                If Not IEditFields Is Nothing Then
                                    pFieldsEdit1 = CType(IEditFields, IFieldsEdit)
                                End If

                                ' HEIGHT is added as an integer field only when absent, so an
                                ' existing field of that name keeps its own type.
                                Dim colID As Long = pFieldsEdit1.FindField("HEIGHT")

                                If colID = -1 Then
                                    pFieldEditable = New FieldClass
                                    pFieldEditable.Name = "HEIGHT"
                                    pFieldEditable.Type = esriFieldType.esriFieldTypeInteger
                                    pFieldsEdit1.AddField(pFieldEditable)
                                End If

                                ' The output value is cloned, then given the input's shape type
                                ' and HasZ True, so the preview has the input's geometry type with
                                ' Z values.
                                pCl = pCFEP
                                Dim pNewTempGPValue As IGPValue = CType(pCl.Clone, IGPValue)

                                Dim pTempFeature As IDEFeatureClass = CType(pNewTempGPValue, IDEFeatureClass)
                                pTempFeature.ShapeType = pDEFeatureClass.ShapeType
                                pTempFeature.HasZ = True

                                pDet = CType(pTempFeature, IDETable)
                                pDet.Fields = pFieldsEdit1


                                pNewTempGPValue = pDet
                                ' Packing writes the preview back into paramvalues element 1,
                                ' where the framework shows it as the output's schema.
                                m_gpUtilities.PackGPValue(pNewTempGPValue, m_pValue)
                                GoTo GoExit
                            Case 2

                        End Select
                    End If
' Target of the GoTo statements; it falls through to Next, so each GoTo skips only the rest of the
' current parameter.
GoExit:
                Next

                Validate = pMessages
            Catch
                ' Any exception adds one error that includes Err.Description, and the messages
                ' gathered so far are still returned.
                pMessages.AddError(2, ET.ET_GW_ComponentSettedProperly & Err.Description & ET.ET_GW_PleaseCheckThis)
                Validate = pMessages
            End Try

        End Function

        Public Sub Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute

            Dim pFCInput As IFeatureClass = Nothing
            Try
                ' Get the current object and create an array of elements to enumerate

                pCore = New ETGW_Core
                ' Execute works on the runtime values instead of the ParameterInfo definitions;
                ' the Finally block clears this again.
                m_Parameters = paramvalues

                ' Extract the values 
                ' Prepare parameters

                Dim inputFC As IGPParameter = m_Parameters.Element(0)
                pCFEP = inputFC.Value
                ' A value given as a model variable is unpacked to its underlying value; the same
                ' step repeats for each parameter.
                If TypeOf pCFEP Is IGPVariable Then
                    pCFEP = m_gpUtilities.UnpackGPValue(pCFEP)
                End If
                ' DecodeFeatureLayer fills pFCInput with the feature class behind the input layer.
                m_gpUtilities.DecodeFeatureLayer(pCFEP, pFCInput, Nothing)


                inputFC = m_Parameters.Element(1)
                pCFEP = inputFC.Value
                If TypeOf pCFEP Is IGPVariable Then
                    pCFEP = m_gpUtilities.UnpackGPValue(pCFEP)
                End If
                Dim psOutFeat As String = pCFEP.GetAsText()
                Dim pGPSetting As IGeoProcessorSettings = envMgr
                ' An existing output is deleted with a warning only when the environment allows
                ' overwriting; otherwise an error is added and nothing is written.
                If m_gpUtilities.Exists(pCFEP) Then
                    If pGPSetting.OverwriteOutput = True Then
                        message.AddWarning(psOutFeat & ET.ET_GW_FileOverWritten)
                        m_gpUtilities.Delete(pCFEP)
                    Else
                        message.AddError(2, psOutFeat & ET.ET_GW_IsNotOverWritten)
                        Exit Sub
                    End If
                End If

                inputFC = m_Parameters.Element(2)
                pCFEP = inputFC.Value
                If TypeOf pCFEP Is IGPVariable Then
                    pCFEP = m_gpUtilities.UnpackGPValue(pCFEP)
                End If

                ' The height field is passed to the core by its text value, not as a field object.
                Dim pExtHeight As String = pCFEP.GetAsText()
                Dim sErrMessage As String = String.Empty

                Dim PiOutDataset As IFeatureClass = Nothing

                PiOutDataset = pCore.ShapeToShapeZ(pFCInput, psOutFeat, pExtHeight, sErrMessage)
                ' A Nothing result counts as failure, and whatever text sErrMessage holds is
                ' appended to the error.
                If Nothing Is PiOutDataset Then
                    message.AddError(2, ET.ET_GW_ImposibleToWrite & sErrMessage)
                    Exit Sub
                End If

            Catch
                ' Any exception becomes one severity 2 error carrying Err.Description.
                message.AddError(2, ET.ET_GW_AHasOccured & Err.Description)
            Finally
                ' This runs on every exit path, including the early Exit Sub returns, so the next
                ' Validate call rebuilds the definitions.
                m_Parameters = Nothing
            End Try
        End Sub


#End Region

    End Class
End Namespace
