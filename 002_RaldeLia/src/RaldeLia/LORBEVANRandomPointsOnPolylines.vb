' Builds a geoprocessing tool that takes a polyline feature layer and writes a point feature
' class, handing the point generation to core.RandomPointsOnPolyline. ParameterInfo defines four
' parameters in a fixed order: input layer, output feature class, optional numeric field and
' optional spacing. Validate and Execute both address those parameters by index 0 to 3, so that
' order must not change. Validate also rewrites the output's schema to a point class with four
' extra fields. pArr is shared: Validate fills it lazily from ParameterInfo, and Execute replaces
' it with runtime values and clears it in Finally.
Imports ESRI.ArcGIS.Geodatabase
Imports System.Collections.Generic
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.DataSourcesGDB

Namespace RaldeLia
Public Class LORBEVANRandomPointsOnPolylines
    Implements IGPFunction

    ''' <summary>
    ''' Scratch holder for whichever parameter value Validate or Execute is handling at the moment;
    ''' its content means nothing between calls.
    ''' </summary>
    Private m_pGPValue As IGPValue
    ''' <summary>
    ''' Parameter list that Validate compares against; Nothing means it must be rebuilt from
    ''' ParameterInfo on the next Validate.
    ''' </summary>
    Private pArr As IArray
    Private pUtil As GPUtilities = New GPUtilities
    ''' <summary>
    ''' Assigned a new instance in both IsLicensed and Execute, so each of those calls works with
    ''' its own core object.
    ''' </summary>
    Private core As etgw_100_92.ETGW_Core

#Region " IGPFunction implementation "
    'Catalog name
    Private ReadOnly Property IGPFunction_DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            IGPFunction_DisplayName = ET_Language.english_language_array(1722)
        End Get
    End Property
    'Name and alias
    Private ReadOnly Property IGPFunction_Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            IGPFunction_Name = ET_Language.english_language_array(15)
        End Get
    End Property
    'Full name and category
    Private ReadOnly Property IGPFunction_FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            Dim pFName As IFunctionName
            ' The function name object comes from the wizard helper for entry 92, which ties this
            ' tool to its place in the toolbox.
            pFName = LORBEVAN_Wizard.ETGPFName(92)
            IGPFunction_FullName = CType(pFName, ESRI.ArcGIS.esriSystem.IName)
        End Get
    End Property
    Private ReadOnly Property IGPFunction_HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            IGPFunction_HelpContext = 6160
        End Get
    End Property
    Private ReadOnly Property IGPFunction_HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            IGPFunction_HelpFile = My.Application.Info.DirectoryPath + ""
        End Get
    End Property
    Private ReadOnly Property IGPFunction_MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            IGPFunction_MetadataFile = ""
        End Get
    End Property
    Private ReadOnly Property IGPFunction_DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            Return Nothing
        End Get
    End Property
    ''' <summary>
    ''' The tool reports itself as licensed only when ET_Torbi returns exactly 101; any other return
    ''' value disables it.
    ''' </summary>
    Private Function IGPFunction_IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        core = New etgw_100_92.ETGW_Core
        If core.ET_Torbi(552988) = 101 Then
            Return True
        End If
        Return False
    End Function
    'Parameter definition
    Private ReadOnly Property IGPFunction_ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            ' This UID becomes the ControlCLSID of the field parameter, so that parameter is shown
            ' with the control it names.
            Dim pUID As New UID
            ' If building any parameter throws, the property returns Nothing; Validate then fails
            ' on pArr.Count, reports the generic error, and tries again on its next call because
            ' pArr is still Nothing.
            Try
                pUID.Value = ET_Language.english_language_array(17)
                ' get the parameter list
                Dim pParamArray As IArray = New ESRI.ArcGIS.esriSystem.Array
                Dim pParam As IGPParameterEdit
                Dim pDomain As IGPFeatureClassDomain

                'Input layer
                pParam = New GPParameter
                ' The domain limits the input to polyline layers, so the core call never receives
                ' points or polygons from this tool.
                pDomain = New GPFeatureClassDomain
                pDomain.AddType(esriGeometryType.esriGeometryPolyline)
                pParam.DataType = New GPFeatureLayerType
                pParam.Domain = pDomain
                pParam.Value = New GPFeatureLayer
                pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                '--------------------------------------------------------------------------------
                pParam.DisplayName = ET_Language.english_language_array(7735)
                ' This internal name is reused by AddDependency on the field parameter, so the two
                ' strings must stay the same entry.
                pParam.Name = ET_Language.english_language_array(174)
                pParam.Enabled = True
                pParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pParamArray.Add(pParam)

                'Output feature class
                pParam = New GPParameter
                ' The output starts as a plain DEFeatureClass; Validate later clones it and sets
                ' its shape type and fields.
                pParam.DataType = New DEFeatureClassType
                pParam.Value = New DEFeatureClass
                pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                '--------------------------------------------------------------------------------
                pParam.DisplayName = ET_Language.english_language_array(5423)
                pParam.Enabled = True
                pParam.Name = ET_Language.english_language_array(5464)
                pParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pParamArray.Add(pParam)


                'Output Field
                pParam = New GPParameter
                pParam.DataType = New FieldType
                ' The four allowed types are the first four esriFieldType values, which is why
                ' Validate can reject any field whose type is greater than Double.
                Dim pFDomain As IGPFieldDomain = New GPFieldDomain
                pFDomain.AddType(esriFieldType.esriFieldTypeSmallInteger)
                pFDomain.AddType(esriFieldType.esriFieldTypeInteger)
                pFDomain.AddType(esriFieldType.esriFieldTypeSingle)
                pFDomain.AddType(esriFieldType.esriFieldTypeDouble)
                pParam.Domain = pFDomain
                pParam.Value = New Field
                pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                '--------------------------------------------------------------------------------
                pParam.DisplayName = ET_Language.english_language_array(7736)
                pParam.Enabled = True
                ' Ties the field choices to the input layer, so the dropdown lists only that
                ' layer's numeric fields.
                pParam.AddDependency(ET_Language.english_language_array(174))
                pParam.Name = ET_Language.english_language_array(176)
                ' Field and spacing are both optional, but Execute needs at least one of them to
                ' be set.
                pParam.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                pParam.ControlCLSID = pUID
                pParamArray.Add(pParam)


                'Spacing
                pParam = New GPParameter
                pParam.DataType = New GPDoubleType
                pParam.Value = New GPDouble
                pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                '--------------------------------------------------------------------------------
                pParam.DisplayName = ET_Language.english_language_array(7737)
                pParam.Enabled = True
                pParam.Name = ET_Language.english_language_array(215)
                ' The spacing is declared as a double here, but Execute converts it to Integer.
                pParam.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                pParamArray.Add(pParam)


                IGPFunction_ParameterInfo = pParamArray
            Catch
                IGPFunction_ParameterInfo = Nothing
            End Try
        End Get
    End Property

    '  checks on information consistency and add appropriate error message if needed
    Private Function IGPFunction_Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate
        Dim p_GpParam As IGPParameter
        Dim p_param As IGPParameter
        Dim pGPmessage As IGPMessage
        Dim LabelText As String
        Dim TempFileName As String
        Dim Err_FieldName As String
        Dim pDeFC As IDEFeatureClass
        Dim pClPDE As IClone
        Dim pCLGPV As IClone
        Dim pNewDeTable As IDETable
        Dim pGPV As IGPValue
        Dim pInFields As IFieldsEdit
        Dim pDEfields As IFieldsEdit
        Dim pNewFields As IFields
        Dim pFieldEdit As IFieldEdit
        Dim FieldIndex As Long
        Dim FieldNo As Integer
        Dim tempInTable As IDETable
        Dim pParamValIn As IGPParameter
        Dim pGPValIn As IGPValue
        Dim p_field As IField

        ' Replaced by the result of InternalValidate; this first instance is used only if an
        ' exception comes before that call.
        Dim pMessages As IGPMessages = New GPMessages

        Try
            ' Get the parameter list
            If (pArr Is Nothing) Then
                pArr = IGPFunction_ParameterInfo
            End If

            ' Validate the user's input - default first pass
            pMessages = pUtil.InternalValidate(pArr, paramvalues, updateValues, True, envMgr)

            ' in this function, you can do custom validation of the parameters
            ' each parameters' properties can be updated here (e.g. valid selection lists)
            Dim i As Integer
            ' Walks the parameter definitions by index and assumes paramvalues lists the runtime
            ' values in the same order.
            For i = 0 To pArr.Count - 1
                p_GpParam = pArr.Element(i)  'gp parameter from param info
                p_param = paramvalues.Element(i)  'gp parameter sent as input


                m_pGPValue = pUtil.UnpackGPValue(p_param)
                pGPmessage = pMessages.GetMessage(i)
                ' Empty values skip every custom check, so an unset optional field or spacing
                ' never raises an error here.
                If (m_pGPValue.IsEmpty = False) Then
                    Select Case i

                        Case 0 'Input layer
                            If pUtil.Exists(m_pGPValue) Then
                                LabelText = m_pGPValue.GetAsText()
                                ' When the layer text contains the language-table marker, the ID
                                ' part is stripped and the cleaned text is written back into the
                                ' value.
                                If LabelText.Contains(ET_Language.english_language_array(6855)) Then
                                    LabelText = ETHelper.RemoveLayerIDNumber(LabelText)
                                    m_pGPValue.SetAsText(LabelText)
                                End If
                            End If

                        Case 1 'Output feature class
                            TempFileName = m_pGPValue.GetAsText()
                            If TempFileName.Contains(ET_Language.english_language_array(6855)) Then
                                TempFileName = ETHelper.RemoveLayerIDNumber(TempFileName)
                            End If
                            Dim basicpath As String = ETHelper.GetBasePath(TempFileName)
                            ' Without a base path nothing can be decided about the output format,
                            ' so the GoTo jumps to the end of the loop body and moves on to
                            ' parameter 2.
                            If basicpath = String.Empty Then GoTo HandleOutput

                            Dim pParamValDSpace As IGPParameter = paramvalues.Element(0)
                            Dim pGPValDSpace As IGPValue = pUtil.UnpackGPValue(pParamValDSpace)
                            Dim pTable As IDETable
                            ' The output schema is derived from the input layer; if that cannot be
                            ' decoded, Exit For also skips the checks on the field and spacing.
                            pTable = pUtil.DecodeDETable(pGPValDSpace)
                            If pTable Is Nothing Then Exit For
                            pDeFC = pTable

                            pInFields = pTable.Fields
                            pClPDE = pInFields
                            ' The fields are cloned so that adding the extra fields below leaves
                            ' the input's own schema unchanged.
                            pDEfields = pClPDE.Clone
                            pNewFields = Nothing
                            ' The base path chooses between two field-preparation helpers; any
                            ' other path gets an error on the output and ends the custom checks.
                            If basicpath = ET_Language.english_language_array(376) Then
                                pNewFields = ETHelper.GetNoPropFields((pDEfields))
                            ElseIf basicpath = ET_Language.english_language_array(399) Then
                                pNewFields = ETHelper.GetDefaultPropFields((pDEfields))
                            Else
                                pMessages.ReplaceError(i, 2, p_GpParam.DisplayName + ET_Language.english_language_array(7695))
                                Exit For
                            End If

                            'Check and add extra fields
                            If Not pNewFields Is Nothing Then
                                pDEfields = pNewFields
                            End If

                            ' Each extra field is added only when it is absent, so repeated
                            ' validation passes never add duplicates: one integer field, then
                            ' three doubles.
                            FieldIndex = pDEfields.FindField(ET_Language.english_language_array(2183))
                            If FieldIndex = -1 Then
                                pFieldEdit = New Field
                                pFieldEdit.Name = ET_Language.english_language_array(2183)
                                pFieldEdit.Type = esriFieldType.esriFieldTypeInteger
                                pDEfields.AddField(pFieldEdit)
                            End If
                            FieldIndex = pDEfields.FindField(ET_Language.english_language_array(4187))
                            If FieldIndex = -1 Then
                                pFieldEdit = New Field
                                pFieldEdit.Name = ET_Language.english_language_array(4187)
                                pFieldEdit.Type = esriFieldType.esriFieldTypeDouble
                                pDEfields.AddField(pFieldEdit)
                            End If
                            FieldIndex = pDEfields.FindField(ET_Language.english_language_array(4193))
                            If FieldIndex = -1 Then
                                pFieldEdit = New Field
                                pFieldEdit.Name = ET_Language.english_language_array(4193)
                                pFieldEdit.Type = esriFieldType.esriFieldTypeDouble
                                pDEfields.AddField(pFieldEdit)
                            End If
                            FieldIndex = pDEfields.FindField(ET_Language.english_language_array(7844))
                            If FieldIndex = -1 Then
                                pFieldEdit = New Field
                                pFieldEdit.Name = ET_Language.english_language_array(7844)
                                pFieldEdit.Type = esriFieldType.esriFieldTypeDouble
                                pDEfields.AddField(pFieldEdit)
                            End If

                            pCLGPV = m_pGPValue
                            ' Works on a clone of the output value, then packs the edited copy
                            ' back into the runtime parameter so later steps see a point class
                            ' with the new fields.
                            pGPV = pCLGPV.Clone
                            pDeFC = pGPV
                            pDeFC.ShapeType = esriGeometryType.esriGeometryPoint

                            pNewDeTable = pDeFC
                            pNewDeTable.Fields = pDEfields
                            pGPV = pNewDeTable
                            pUtil.PackGPValue(pGPV, p_param)

                        Case 2 'Output Field
                            ' field type should be double or integer etc.
                            Err_FieldName = m_pGPValue.GetAsText()
                            pParamValIn = paramvalues.Element(0)
                            pGPValIn = pUtil.UnpackGPValue(pParamValIn)
                            ' With no existing input layer the field cannot be checked, so
                            ' validation moves on to the spacing parameter.
                            If Not pUtil.Exists(pGPValIn) Then GoTo HandleOutput
                            tempInTable = pUtil.DecodeDETable(pGPValIn)
                            If tempInTable Is Nothing Then Exit For
                            ' A name not found in the input table, or a type beyond Double (a text
                            ' field, for example), marks the field parameter as an error.
                            FieldNo = tempInTable.Fields.FindField(Err_FieldName)
                            If FieldNo = -1 Then
                                pMessages.ReplaceError(i, 2, p_GpParam.Name + "")
                            Else
                                p_field = tempInTable.Fields.Field(FieldNo)
                                If p_field.Type > esriFieldType.esriFieldTypeDouble Then
                                    pMessages.ReplaceError(i, 2, p_GpParam.Name + "")
                                End If
                            End If

                        Case 3 'Spacing
                            Dim test As Double
                            ' Text that cannot be converted throws, and the outer Catch then
                            ' returns the generic error with the remaining checks skipped; zero
                            ' passes here and is handled by Execute.
                            test = CType(m_pGPValue.GetAsText(), Double)
                            If test < 0 Then
                                pMessages.ReplaceError(i, 2, p_GpParam.DisplayName + ET_Language.english_language_array(7523))
                            End If

                    End Select

                End If
' Target of the GoTo statements above; reaching it simply continues with the next parameter.
HandleOutput:
            Next i
            ' update output params procedure
            IGPFunction_Validate = pMessages

        Catch ex As Exception
            'handle unexpected error here
            pMessages.AddError(2, ET_Language.english_language_array(6156) + Err.Description + ET_Language.english_language_array(49))
            ' Returns the messages gathered before the exception together with the added error, so
            ' the tool still gets a result.
            IGPFunction_Validate = pMessages
        End Try

    End Function

    'The main execution function
    Private Sub IGPFunction_Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute
        ' Stays empty when no field is chosen, and Execute treats empty as "no field".
        Dim CalcString As String = String.Empty
        Dim DoubleStr As String
        Dim LongVar As Integer
        Dim pParam As IGPParameter
        Dim pInputFClass As IFeatureClass = Nothing
        Dim pNewFClass As IFeatureClass
        Dim filename As String

        ' error handling
        Try
            ' get the input values now
            core = New etgw_100_92.ETGW_Core
            ' From here on, pArr holds the runtime values instead of the parameter info. Execute
            ' clears it when it finishes, so a later Validate builds the parameter info again.
            pArr = paramvalues
            pParam = paramvalues.Element(0)
            m_pGPValue = pParam.Value
            ' Values can arrive wrapped in a model variable, so each parameter is unpacked to the
            ' real value before use.
            If (TypeOf m_pGPValue Is IGPVariable) Then
                m_pGPValue = pUtil.UnpackGPValue(m_pGPValue)
            End If
            Dim pQFilter As IQueryFilter = Nothing
            ' Decodes the layer into its feature class, which is what the core call receives.
            pUtil.DecodeFeatureLayer(m_pGPValue, pInputFClass, pQFilter)
            pParam = paramvalues.Element(1)
            m_pGPValue = pParam.Value
            If (TypeOf m_pGPValue Is IGPVariable) Then
                m_pGPValue = pUtil.UnpackGPValue(m_pGPValue)
            End If
            ' The output's text path is what the core call uses to create the new class.
            filename = m_pGPValue.GetAsText()

            ' envMgr is read as geoprocessor settings only to learn whether existing outputs may
            ' be overwritten.
            Dim pCurrentGeo As IGeoProcessorSettings = envMgr
            If pUtil.Exists(m_pGPValue) Then

                ' An existing output is deleted with a warning when overwriting is allowed;
                ' otherwise the run stops with an error and creates nothing.
                If pCurrentGeo.OverwriteOutput = True Then
                    message.AddWarning(filename + ET_Language.english_language_array(7895))
                    pUtil.Delete(m_pGPValue)
                Else
                    message.AddError(2, filename + ET_Language.english_language_array(7976))
                    Exit Sub
                End If
            End If

            pParam = paramvalues.Element(2)
            m_pGPValue = pParam.Value
            If (TypeOf m_pGPValue Is IGPVariable) Then
                m_pGPValue = pUtil.UnpackGPValue(m_pGPValue)
            End If
            If m_pGPValue.IsEmpty = False Then
                Dim nameStr As String = Trim(m_pGPValue.GetAsText())
                CalcString = nameStr
            End If

            pParam = paramvalues.Element(3)
            m_pGPValue = pParam.Value
            If (TypeOf m_pGPValue Is IGPVariable) Then
                m_pGPValue = pUtil.UnpackGPValue(m_pGPValue)
            End If
            If Not m_pGPValue.IsEmpty Then
                ' The spacing is converted to Integer, so fractions are rounded: 3.7 becomes 4,
                ' and 0.4 becomes 0, which then counts as no spacing.
                LongVar = CType(m_pGPValue.GetAsText(), Integer)
            End If

            ' With neither a field nor a non-zero spacing the core has nothing to space the points
            ' by, so the run stops with an error.
            If CalcString = "" And LongVar = 0 Then
                message.AddError(2, ET_Language.english_language_array(7582))
                Exit Sub
            End If

            DoubleStr = String.Empty

            ' DoubleStr is handed to the core call along with the input class, output path, field
            ' name and spacing.
            pNewFClass = core.RandomPointsOnPolyline(pInputFClass, filename, CalcString, LongVar, DoubleStr)

            ' A Nothing result means the core created no class; DoubleStr is appended to that
            ' error text.
            If pNewFClass Is Nothing Then
                message.AddError(2, ET_Language.english_language_array(7583) + DoubleStr)
                Exit Sub
            End If

        Catch ex As Exception
            message.AddError(2, ET_Language.english_language_array(7586) + Err.Description)
        Finally
            ' Runs on every exit, including the Exit Sub paths, so the next Validate always
            ' rebuilds the parameter definitions.
            pArr = Nothing
        End Try


    End Sub
    
    Private Function IGPFunction_GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
        Return Nothing
    End Function

#End Region

End Class
End Namespace
