' Registers a geoprocessing tool that turns a point feature layer into a polygon feature class
' with Z values, M values or both. ParameterInfo defines eight parameters in a fixed order, and
' Validate and Execute read them by that same index. Validate predicts the output schema from the
' input layer's fields and the Z/M choice. It also reports which optional fields become required
' for that choice. Execute unpacks the parameter values, handles an existing output, checks the
' chosen fields against the input, and hands the work to ETGW_Core.PointToPolygonZM.
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.Geoprocessing
Imports etgw_100_92
Namespace RaldeLia
Public Class LORBEVANPointToPolygonZM
    Implements ESRI.ArcGIS.Geoprocessing.IGPFunction


    ''' <summary>
    ''' Scratch value shared by Validate and Execute; each step assigns it before reading it, so it
    ''' carries nothing between calls.
    ''' </summary>
    Private m_value As IGPValue
    ''' <summary>
    ''' Parameter definitions cached on the first Validate call so ParameterInfo is not rebuilt on
    ''' every validation.
    ''' </summary>
    Private m_parameters As IArray
    ''' <summary>
    ''' One utilities object per tool instance, used for unpacking, packing, decoding, existence
    ''' checks and deletion.
    ''' </summary>
    Private m_gpUtilities As GPUtilities = New GPUtilities
    ''' <summary>
    ''' Recreated by both IsLicensed and Execute, so no core state survives from the license check
    ''' into a run.
    ''' </summary>
    Dim m_core As ETGW_Core

    Private ReadOnly Property DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            Return ETSetting.c14852
        End Get
    End Property

    Private ReadOnly Property FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            Return GPFunctionNames.CreateFunctionName(29)
        End Get
    End Property

    Private ReadOnly Property HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            Return 2300
        End Get
    End Property

    Private ReadOnly Property HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            ' Help file path is the application's install directory joined with a settings
            ' constant, so the help file must sit beside the assembly.
            Return My.Application.Info.DirectoryPath & ETSetting.c46447
        End Get
    End Property

    Private ReadOnly Property MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            Return ETSetting.c70583
        End Get
    End Property

    Private ReadOnly Property Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            Return ETSetting.c2846
        End Get
    End Property

    Private ReadOnly Property DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            ' Returning Nothing leaves the tool on the framework's standard parameter dialog.
            Return Nothing
        End Get
    End Property

    Private Function GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
        Return Nothing
    End Function

    Private Function IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        ' A fresh core object is built on every license query, and this instance is then kept in
        ' m_core.
        m_core = New ETGW_Core
        ' Licensed only when ET_Torbi returns exactly 101 for this argument; any other result,
        ' including an exception-free different code, yields False.
        If m_core.ET_Torbi(552988) = 101 Then
            Return True
        Else
            Return False
        End If
    End Function

    Private ReadOnly Property ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get


            ' The same UID is set as the custom control for all four field parameters (indexes 2,
            ' 4, 5 and 7).
            Dim pClassID As UID = New UIDClass()
            Try
                pClassID.Value = ETSetting.c69631


                ' Eight parameters are added in order: 0 point layer, 1 output feature class, 2
                ' field, 3 three-choice string, 4 and 5 numeric fields, 6 boolean, 7 numeric
                ' field. Validate and Execute address them by these indexes, so reordering here
                ' breaks both.
                Dim pParamArray As IArray = New ArrayClass()
                Dim pParam As ESRI.ArcGIS.Geoprocessing.IGPParameterEdit = New ESRI.ArcGIS.Geoprocessing.GPParameterClass
                ' The domain admits only point geometry, so the input list offers point layers
                ' alone.
                Dim pFeatureClass As ESRI.ArcGIS.Geoprocessing.IGPFeatureClassDomain = New ESRI.ArcGIS.Geoprocessing.GPFeatureClassDomainClass
                pFeatureClass.AddType(ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPoint)
                pParam.DataType = New ESRI.ArcGIS.Geoprocessing.GPFeatureLayerTypeClass
                pParam.Domain = pFeatureClass
                pParam.Value = New ESRI.ArcGIS.Geoprocessing.GPFeatureLayerClass
                pParam.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                pParam.DisplayName = ETSetting.c67215
                pParam.Name = ETSetting.c67242
                pParam.Enabled = True
                pParam.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeRequired
                pParamArray.Add(pParam)


                ' Output is a DE feature class whose schema Validate fills in later (shape, Z/M
                ' flags, fields).
                pParam = New ESRI.ArcGIS.Geoprocessing.GPParameterClass()
                pParam.DataType = New ESRI.ArcGIS.Geodatabase.DEFeatureClassTypeClass
                pParam.Value = New ESRI.ArcGIS.Geodatabase.DEFeatureClass()
                pParam.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionOutput
                pParam.DisplayName = ETSetting.c67611
                pParam.Enabled = True
                pParam.Name = ETSetting.c67652
                pParam.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeRequired
                pParamArray.Add(pParam)

                ' Field parameter 2 also accepts string fields, unlike the other field parameters,
                ' which allow numeric types only.
                pParam = New ESRI.ArcGIS.Geoprocessing.GPParameterClass
                pParam.DataType = New FieldTypeClass
                Dim pFieldDom As ESRI.ArcGIS.Geoprocessing.IGPFieldDomain = New ESRI.ArcGIS.Geoprocessing.GPFieldDomainClass
                pFieldDom.AddType(esriFieldType.esriFieldTypeSmallInteger)
                pFieldDom.AddType(esriFieldType.esriFieldTypeInteger)
                pFieldDom.AddType(esriFieldType.esriFieldTypeSingle)
                pFieldDom.AddType(esriFieldType.esriFieldTypeDouble)
                pFieldDom.AddType(esriFieldType.esriFieldTypeString)
                pParam.Domain = pFieldDom
                pParam.Value = New FieldClass
                pParam.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                pParam.DisplayName = ETSetting.c69708
                pParam.Enabled = True
                ' Depending on parameter 0 by its name makes the field list come from the chosen
                ' input layer; that name must match parameter 0's Name.
                pParam.AddDependency(ETSetting.c67242)
                pParam.Name = ETSetting.c69741
                pParam.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeRequired
                pParam.ControlCLSID = pClassID
                pParamArray.Add(pParam)

                pParam = New ESRI.ArcGIS.Geoprocessing.GPParameterClass()
                pParam.DataType = New ESRI.ArcGIS.Geoprocessing.GPStringTypeClass
                pParam.Value = New ESRI.ArcGIS.Geoprocessing.GPStringClass()
                pParam.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                pParam.DisplayName = ETSetting.c70386
                pParam.Enabled = True
                pParam.Name = ETSetting.c70415
                pParam.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeRequired

                ' The three codes here are the only values Validate and Execute compare against
                ' when deciding Z, M or both.
                Dim DOM2 As ESRI.ArcGIS.Geodatabase.IGPCodedValueDomain = New ESRI.ArcGIS.Geoprocessing.GPCodedValueDomainClass
                DOM2.AddStringCode(ETSetting.c43099, ETSetting.c43099)
                DOM2.AddStringCode(ETSetting.c70444, ETSetting.c70444)
                DOM2.AddStringCode(ETSetting.c70634, ETSetting.c70634)
                pParam.Domain = DOM2
                pParamArray.Add(pParam)

                ' Parameter 4 is optional here, but Validate reports an error when it is empty and
                ' parameter 3 selects a choice that uses it.
                pParam = New ESRI.ArcGIS.Geoprocessing.GPParameterClass
                pParam.DataType = New FieldTypeClass
                pFieldDom = New ESRI.ArcGIS.Geoprocessing.GPFieldDomainClass
                pFieldDom.AddType(esriFieldType.esriFieldTypeSmallInteger)
                pFieldDom.AddType(esriFieldType.esriFieldTypeInteger)
                pFieldDom.AddType(esriFieldType.esriFieldTypeSingle)
                pFieldDom.AddType(esriFieldType.esriFieldTypeDouble)
                pParam.Domain = pFieldDom
                pParam.Value = New FieldClass
                pParam.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                pParam.DisplayName = ETSetting.c70639
                pParam.Enabled = True
                pParam.AddDependency(ETSetting.c67242)
                pParam.Name = ETSetting.c70666
                pParam.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeOptional
                pParam.ControlCLSID = pClassID
                pParamArray.Add(pParam)

                ' Parameter 5 follows the same rule as parameter 4, but for the choices that set
                ' M.
                pParam = New ESRI.ArcGIS.Geoprocessing.GPParameterClass
                pParam.DataType = New FieldTypeClass
                pFieldDom = New ESRI.ArcGIS.Geoprocessing.GPFieldDomainClass
                pFieldDom.AddType(esriFieldType.esriFieldTypeSmallInteger)
                pFieldDom.AddType(esriFieldType.esriFieldTypeInteger)
                pFieldDom.AddType(esriFieldType.esriFieldTypeSingle)
                pFieldDom.AddType(esriFieldType.esriFieldTypeDouble)
                pParam.Domain = pFieldDom
                pParam.Value = New FieldClass
                pParam.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                pParam.DisplayName = ETSetting.c70693
                pParam.Enabled = True
                pParam.AddDependency(ETSetting.c67242)
                pParam.Name = ETSetting.c70720
                pParam.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeOptional
                pParam.ControlCLSID = pClassID
                pParamArray.Add(pParam)

                ' When this boolean is true, Validate requires parameter 7.
                pParam = New ESRI.ArcGIS.Geoprocessing.GPParameterClass()
                pParam.DataType = New ESRI.ArcGIS.Geoprocessing.GPBooleanTypeClass
                pParam.Value = New ESRI.ArcGIS.Geoprocessing.GPBooleanClass()
                pParam.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                pParam.DisplayName = ETSetting.c69772
                pParam.Enabled = True
                pParam.Name = ETSetting.c69803
                pParam.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeOptional
                pParamArray.Add(pParam)

                pParam = New ESRI.ArcGIS.Geoprocessing.GPParameterClass
                pParam.DataType = New FieldTypeClass
                pFieldDom = New ESRI.ArcGIS.Geoprocessing.GPFieldDomainClass
                pFieldDom.AddType(esriFieldType.esriFieldTypeSmallInteger)
                pFieldDom.AddType(esriFieldType.esriFieldTypeInteger)
                pFieldDom.AddType(esriFieldType.esriFieldTypeSingle)
                pFieldDom.AddType(esriFieldType.esriFieldTypeDouble)
                pParam.Domain = pFieldDom
                pParam.Value = New FieldClass
                pParam.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                pParam.DisplayName = ETSetting.c69822
                pParam.Enabled = True
                pParam.AddDependency(ETSetting.c67242)
                pParam.Name = ETSetting.c69845
                pParam.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeOptional
                pParam.ControlCLSID = pClassID
                pParamArray.Add(pParam)

                Return pParamArray

            Catch
                ' Any failure while building yields Nothing; Validate then fails on
                ' m_parameters.Count, and its catch reports that failure as an error message.
                Return Nothing
            End Try

        End Get
    End Property

    Private Function Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate

        Dim pGpMessages As IGPMessages = New GPMessagesClass
        Try
            ' ParameterInfo is read only once per instance; later calls reuse the cached
            ' definitions.
            If m_parameters Is Nothing Then m_parameters = Me.ParameterInfo
            Dim i As Integer
            ' Framework validation runs first and produces one message per parameter; the loop
            ' below then overrides message i for parameter i, so paramvalues must follow the
            ' ParameterInfo order.
            pGpMessages = m_gpUtilities.InternalValidate(m_parameters, paramvalues, updateValues, True, envMgr)
            For i = 0 To m_parameters.Count - 1
                Dim pGpParameter As IGPParameter = CType(m_parameters.Element(i), IGPParameter)
                Dim pParameterValue As IGPParameter = CType(paramvalues.Element(i), IGPParameter)
                m_value = m_gpUtilities.UnpackGPValue(pParameterValue)
                Dim pGPMessage As IGPMessage = pGpMessages.GetMessage(i)


                ' Non-empty values get normalized or drive the output schema; empty values are
                ' checked only for conditional requirements in the Else branch.
                If m_value.IsEmpty = False Then
                    Select Case i
                        Case 0
                            If m_gpUtilities.Exists(m_value) Then
                                Dim strCal As String = m_value.GetAsText
                                ' If the input path text contains the settings marker,
                                ' RemoveQuotes strips it and the cleaned text is written back to
                                ' the value.
                                If strCal.Contains(ETSetting.c41678) Then
                                    strCal = RemoveQuotes(strCal)
                                    Dim pOk = m_value.SetAsText(strCal)
                                End If
                                Exit Select
                            End If
                        Case 1
                            Dim strOut As String = m_value.GetAsText
                            If strOut.Contains(ETSetting.c41678) Then strOut = RemoveQuotes(strOut)
                            ' GeodatabaseOf classifies the output path; an empty result skips
                            ' schema derivation without an error.
                            Dim strDrive As String = DatasetPaths.GeodatabaseOf(strOut)
                            If strDrive = String.Empty Then Exit Select
                            ' The output schema is derived from parameter 0's fields. If that
                            ' table cannot be decoded, Exit For stops checking all remaining
                            ' parameters.
                            Dim pGpInFeatureClass As IGPValue = m_gpUtilities.UnpackGPValue(paramvalues.Element(0))
                            Dim pDETable As IDETable = m_gpUtilities.DecodeDETable(pGpInFeatureClass)
                            If pDETable Is Nothing Then Exit For

                            Dim pFClass As IDEFeatureClass = pDETable
                            Dim pFieldsE As IFieldsEdit = pDETable.Fields
                            ' Cloning the field set means the edits below change only the output
                            ' schema, never the input table's fields.
                            Dim pClone As IClone = pFieldsE
                            Dim pFldEClone As IFieldsEdit = pClone.Clone
                            Dim pNewFields As IFields = Nothing
                            Dim pFields As IFields

                            ' Only the two results of DatasetPaths.GeodatabaseOf checked here are accepted. Anything
                            ' else marks the output with an error and stops the remaining checks.
                            If strDrive = ETSetting.c41110 Then
                                pFields = pFldEClone
                                pNewFields = DatasetPaths.ShapefileFields(pFields)
                            ElseIf strDrive = ETSetting.c41129 Then
                                pFields = pFldEClone
                                pNewFields = DatasetPaths.GeodatabaseFields(pFields)
                            Else
                                pGpMessages.ReplaceError(i, 2, pGpParameter.DisplayName & ETSetting.c68409)
                                Exit For
                            End If

                            ' If the converter returns Nothing, the plain clone of the input
                            ' fields is kept.
                            If Not pNewFields Is Nothing Then pFldEClone = pNewFields
                            Dim fldIndex As Long
                            ' Adds an Integer field with this settings name unless the converted
                            ' field set already has one, so it is never duplicated.
                            fldIndex = pFldEClone.FindField(ETSetting.c69028)
                            If fldIndex = -1 Then
                                Dim pNewFld As IFieldEdit = New FieldClass
                                pNewFld.Name = ETSetting.c69028
                                pNewFld.Type = esriFieldType.esriFieldTypeInteger

                                pFldEClone.AddField(pNewFld)
                            End If

                            ' The Z/M choice comes from parameter 3, not from m_value, which here
                            ' holds the output value.
                            Dim pGPParam2 As IGPParameter = paramvalues.Element(3)

                            Dim pGPValue2 As IGPValue = m_gpUtilities.UnpackGPValue(pGPParam2)
                            Dim strType As String
                            strType = pGPValue2.GetAsText

                            ' The output value is cloned before its shape and flags are changed,
                            ' and the clone is later packed back into the parameter.
                            pClone = m_value
                            Dim pGPout As IGPValue = pClone.Clone

                            Dim pDEout As IDEFeatureClass = CType(pGPout, IDEFeatureClass)
                            pDEout.ShapeType = esriGeometryType.esriGeometryPolygon

                            ' Example: the c70634 choice sets both HasZ and HasM, c43099 sets HasZ
                            ' only, and c70444 sets HasM only. Any other text leaves both flags
                            ' unset on a polygon output.
                            Select Case strType
                                Case ETSetting.c43099
                                    pDEout.HasZ = True
                                Case ETSetting.c70444
                                    pDEout.HasM = True

                                Case ETSetting.c70634
                                    pDEout.HasZ = True
                                    pDEout.HasM = True
                            End Select

                            pDETable = pDEout
                            pDETable.Fields = pFldEClone
                            pGPout = pDETable
                            ' Packing the edited clone into the parameter lets later tools see the
                            ' output's polygon schema before the tool runs.
                            m_gpUtilities.PackGPValue(pGPout, pParameterValue)
                        ' Non-empty field, choice and boolean values need no extra checks beyond
                        ' the framework's.
                        Case 2, 3, 4, 5, 6, 7
                            Exit Select
                    End Select
                Else
                    Select Case i
                        Case 4
                            Dim pGPParam2 As IGPParameter = paramvalues.Element(3)
                            Dim pGPValue2 As IGPValue = m_gpUtilities.UnpackGPValue(pGPParam2)

                            Dim strType As String
                            strType = pGPValue2.GetAsText
                            ' Parameter 4 is required when parameter 3 is c43099 or c70634, the
                            ' two choices that set HasZ; with c70444 an empty parameter 4 passes.
                            If strType = ETSetting.c43099 Or strType = ETSetting.c70634 Then pGpMessages.ReplaceError(i, 2, pGpParameter.DisplayName & ETSetting.c70747)
                        Case 5
                            Dim pGPParam2 As IGPParameter = paramvalues.Element(3)
                            Dim pGPValue2 As IGPValue = m_gpUtilities.UnpackGPValue(pGPParam2)

                            Dim strType As String
                            strType = pGPValue2.GetAsText
                            ' Parameter 5 is required when parameter 3 is c70444 or c70634, the
                            ' two choices that set HasM.
                            If strType = ETSetting.c70444 Or strType = ETSetting.c70634 Then pGpMessages.ReplaceError(i, 2, pGpParameter.DisplayName & ETSetting.c70747)
                        Case 7
                            Dim pGPParam2 As IGPParameter = paramvalues.Element(6)
                            Dim pGPValue2 As IGPValue = m_gpUtilities.UnpackGPValue(pGPParam2)

                            Dim pGPBool As IGPBoolean = pGPValue2
                            Dim blTrue As Boolean = pGPBool.Value
                            ' Parameter 7 is required only when the boolean in parameter 6 is
                            ' true.
                            If blTrue = True Then pGpMessages.ReplaceError(i, 2, pGpParameter.DisplayName & ETSetting.c70747)
                    End Select
                End If
            Next
            Validate = pGpMessages
        Catch
            ' Any exception during validation adds one error that wraps the exception's
            ' description between two settings strings, and keeps the messages gathered so far.
            pGpMessages.AddError(2, ETSetting.c67432 & Err.Description & ETSetting.c67439)
            Validate = pGpMessages
        End Try
    End Function
    Private Sub Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute

        Try
            m_core = New ETGW_Core
            ' This local shadows the cached field, so Execute always reads the runtime values
            ' passed in, never the definitions.
            Dim m_parameters As IArray = paramvalues
            Dim pGpParameter As IGPParameter
            pGpParameter = CType(m_parameters.Element(0), IGPParameter)
            m_value = pGpParameter.Value
            ' Values can arrive as model variables; unpacking yields the underlying value before
            ' it is decoded or read as text.
            If TypeOf (m_value) Is IGPVariable Then
                m_value = m_gpUtilities.UnpackGPValue(m_value)
            End If
            Dim pInputFeatureClass As IFeatureClass = Nothing
            ' The input layer is decoded into its feature class, which is used below both for
            ' field lookups and as the source for PointToPolygonZM.
            m_gpUtilities.DecodeFeatureLayer(m_value, pInputFeatureClass, Nothing)

            pGpParameter = CType(m_parameters.Element(1), IGPParameter)
            m_value = pGpParameter.Value
            If TypeOf (m_value) Is IGPVariable Then
                m_value = m_gpUtilities.UnpackGPValue(m_value)
            End If
            Dim strOutput As String = m_value.GetAsText

            Dim pGPEM As IGeoProcessorSettings = envMgr
            ' An existing output is deleted with a warning when overwriting is enabled; otherwise
            ' the run stops with an error before any work is done.
            If m_gpUtilities.Exists(m_value) Then
                If pGPEM.OverwriteOutput Then
                    message.AddWarning(strOutput & ETSetting.c68571)
                    m_gpUtilities.Delete(m_value)
                Else
                    message.AddError(2, strOutput & ETSetting.c68634)
                    Exit Sub
                End If
            End If

            pGpParameter = CType(m_parameters.Element(2), IGPParameter)
            m_value = pGpParameter.Value
            If TypeOf (m_value) Is IGPVariable Then
                m_value = m_gpUtilities.UnpackGPValue(m_value)
            End If
            Dim strType As String
            ' Text of field parameter 2 is passed to PointToPolygonZM as its type argument.
            strType = m_value.GetAsText

            pGpParameter = CType(m_parameters.Element(3), IGPParameter)
            m_value = pGpParameter.Value
            If TypeOf (m_value) Is IGPVariable Then
                m_value = m_gpUtilities.UnpackGPValue(m_value)
            End If
            Dim strType2 As String
            ' The three-way choice from parameter 3 selects which field names must exist and how
            ' strField is built below.
            strType2 = m_value.GetAsText

            pGpParameter = CType(m_parameters.Element(4), IGPParameter)
            m_value = pGpParameter.Value
            If TypeOf (m_value) Is IGPVariable Then
                m_value = m_gpUtilities.UnpackGPValue(m_value)
            End If
            Dim strZ As String = m_value.GetAsText

            pGpParameter = CType(m_parameters.Element(5), IGPParameter)
            m_value = pGpParameter.Value
            If TypeOf (m_value) Is IGPVariable Then
                m_value = m_gpUtilities.UnpackGPValue(m_value)
            End If
            Dim strM As String = m_value.GetAsText

            ' If parameter 3 matches none of the three codes, strField stays empty and the run
            ' continues without a field check.
            Dim strField As String = String.Empty

            Select Case strType2
                Case ETSetting.c70634
                    Dim i, j As Integer
                    i = pInputFeatureClass.FindField(strZ)
                    j = pInputFeatureClass.FindField(strM)
                    ' For the combined choice both fields must exist in the input class; a missing
                    ' one stops the run with the same error the single-field choices use.
                    If i = -1 Or j = -1 Then
                        message.AddError(2, ETSetting.c70784)
                        Exit Sub
                    Else
                        ' Both field names are joined with a settings separator. Example: fields
                        ' Z1 and M1 become Z1, then the separator, then M1.
                        strField = strZ & ETSetting.c42628 & strM
                    End If

                Case ETSetting.c43099
                    Dim i As Integer
                    i = pInputFeatureClass.FindField(strZ)
                    If i = -1 Then

                        message.AddError(2, ETSetting.c70784)
                        Exit Sub
                    Else
                        strField = strZ
                    End If

                Case ETSetting.c70444
                    Dim i As Integer
                    i = pInputFeatureClass.FindField(strM)
                    If i = -1 Then
                        message.AddError(2, ETSetting.c70784)
                        Exit Sub
                    Else
                        strField = strM
                    End If
            End Select

            pGpParameter = CType(m_parameters.Element(6), IGPParameter)
            m_value = pGpParameter.Value
            If TypeOf (m_value) Is IGPVariable Then
                m_value = m_gpUtilities.UnpackGPValue(m_value)
            End If
            ' The boolean from parameter 6 is read here and passed on; Validate has already
            ' required parameter 7 when it is true.
            Dim pGPB As IGPBoolean = m_value
            Dim blTrue As Boolean = pGPB.Value


            pGpParameter = CType(m_parameters.Element(7), IGPParameter)
            m_value = pGpParameter.Value
            If TypeOf (m_value) Is IGPVariable Then
                m_value = m_gpUtilities.UnpackGPValue(m_value)
            End If
            ' Parameter 7's field name is passed as text; it is empty when the optional parameter
            ' was left blank.
            Dim strDistance As String = m_value.GetAsText


            Dim strError As String = String.Empty
            Dim pPolygon As IFeatureClass
            ' All gathered inputs go to the core in one call; strError is passed in empty and is
            ' appended to the error message if no feature class comes back.
            pPolygon = m_core.PointToPolygonZM(pInputFeatureClass, strOutput, strType, blTrue, strDistance, strField, strType2, strError)

            ' A Nothing result is reported as an error. The function ends there either way,
            ' because nothing follows the call.
            If pPolygon Is Nothing Then
                message.AddError(2, ETSetting.c70833 & strError)
                Exit Sub
            End If


        Catch
            ' Any exception in Execute becomes a single error message carrying the exception
            ' description, so no exception propagates to the framework.
            message.AddError(2, ETSetting.c70924 & Err.Description)
        End Try
    End Sub


End Class
End Namespace
