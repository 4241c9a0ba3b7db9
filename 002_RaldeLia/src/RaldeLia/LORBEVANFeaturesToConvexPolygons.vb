' Exposes a geoprocessing tool that takes a polyline, polygon or multipoint feature layer and
' writes a polygon feature class, handing the geometry work to ETGW_Core.FeaturesToConvexPolygons.
' ParameterInfo defines two parameters, the input layer at index 0 and the output feature class at
' index 1, and both Validate and Execute read them by those positions. Validate caches the
' definitions on its first call, runs the library's basic checks, tidies the input text and builds
' the output schema so the framework can see its fields before running. Execute resolves both
' values, deals with an existing output according to the overwrite setting, then calls the core.
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geoprocessing
Imports etgw_100_92

Namespace RaldeLia
Public Class LORBEVANFeaturesToConvexPolygons
    Implements IGPFunction

    ''' <summary>
    ''' Scratch value reused for whichever parameter is being read, so it holds only the most
    ''' recently unpacked value.
    ''' </summary>
    Private pInputVariable As IGPValue
    ''' <summary>
    ''' Parameter definitions, filled lazily by Validate the first time it runs and reused on later
    ''' calls.
    ''' </summary>
    Private pParamarray As IArray
    Private pGPUtils As GPUtilities = New GPUtilities
    ''' <summary>
    ''' Recreated on each call to IsLicensed and Execute rather than shared between them.
    ''' </summary>
    Private pETGWCore As ETGW_Core

#Region "IGPFunction Members"

    Private ReadOnly Property IGPFunction_DisplayName() As String Implements IGPFunction.DisplayName
        Get
            Return et_resources11.LORBEVANFeaturesToConvexPolygons
        End Get
    End Property

    Private ReadOnly Property IGPFunction_FullName() As IName Implements IGPFunction.FullName
        Get
            Return CType(LORBEVAN.GetFunctionName(74), IName)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_HelpContext() As Integer Implements IGPFunction.HelpContext
        Get
            Return 6090
        End Get
    End Property

    Private ReadOnly Property IGPFunction_HelpFile() As String Implements IGPFunction.HelpFile
        Get
            Return My.Application.Info.DirectoryPath & ET.ET_Help_FileName
        End Get
    End Property

    Private ReadOnly Property IGPFunction_MetadataFile() As String Implements IGPFunction.MetadataFile
        Get
            Return ET.ET_MetaData_FileName_FeaturesToConvexPolygons
        End Get
    End Property

    Private ReadOnly Property IGPFunction_Name() As String Implements IGPFunction.Name
        Get
            Return "LORBEVANFeaturesToConvexPolygons_gp"
        End Get
    End Property

    Private ReadOnly Property IGPFunction_DialogCLSID() As UID Implements IGPFunction.DialogCLSID
        Get
            Return Nothing
        End Get
    End Property

    Private Function IGPFunction_GetRenderer(ByVal pParam As IGPParameter) As Object Implements IGPFunction.GetRenderer
        Return Nothing
    End Function

    Private Function IGPFunction_IsLicensed() As Boolean Implements IGPFunction.IsLicensed
        pETGWCore = New ETGW_Core
        ' The tool counts as licensed only when this call returns exactly 101; any other result
        ' disables it.
        If pETGWCore.ET_Torbi(552988) = 101 Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Order matters: Validate and Execute address the input as element 0 and the output as element
    ''' 1. Any exception yields Nothing instead of a partial array.
    ''' </summary>
    Private ReadOnly Property IGPFunction_ParameterInfo() As IArray Implements IGPFunction.ParameterInfo
        Get
            Try
                Dim [paramArray] As IArray = New ESRI.ArcGIS.esriSystem.Array
                Dim fcDomain As IGPFeatureClassDomain
                Dim param As IGPParameterEdit = New GPParameter()
                fcDomain = New GPFeatureClassDomain
                ' Restricts the input layer to these three geometry types, so point layers are
                ' refused by the domain.
                With fcDomain
                    Call .AddType(esriGeometryType.esriGeometryPolyline)
                    Call .AddType(esriGeometryType.esriGeometryPolygon)
                    Call .AddType(esriGeometryType.esriGeometryMultipoint)
                End With

                param.DataType = New GPFeatureLayerType
                param.Domain = CType(fcDomain, IGPDomain)
                param.Value = New GPFeatureLayer
                param.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                param.DisplayName = et_resources11.LORBEVANFeaturesToConvexPolygons_02
                param.Name = LORBEVANFeaturesToConvexPolygons_02
                param.Enabled = True
                param.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                [paramArray].Add(param)

                param = New GPParameter
                param.DataType = New DEFeatureClassType
                param.Value = New DEFeatureClass
                param.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                param.DisplayName = et_resources11.LORBEVANFeaturesToConvexPolygons_03
                param.Name = LORBEVANFeaturesToConvexPolygons_03
                param.Enabled = True
                param.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                [paramArray].Add(param)

                Return [paramArray]

            Catch generatedExceptionName As Exception
                Return Nothing
            End Try
        End Get
    End Property

    Private Function IGPFunction_Validate(ByVal paramvalues As IArray, ByVal updateValues As Boolean, ByVal envMgr As IGPEnvironmentManager) As IGPMessages Implements IGPFunction.Validate
        Dim pFeatureClass As IFeatureClass = Nothing
        Dim pOutMessages As IGPMessages = New GPMessages
        Dim idx As Integer
        Try

            'set The parameter info if this is the first time through
            If pParamarray Is Nothing Then pParamarray = IGPFunction_ParameterInfo

            'Use the utility validate to perform basic checking
            pOutMessages = pGPUtils.InternalValidate(pParamarray, paramvalues, updateValues, True, envMgr)

            Dim pParam, pOrigParam As IGPParameter
            Dim pMsg As IGPMessage
            Dim inputName As String
            Dim pDEParam As IDETable
            Dim fieldNameTxt As String
            Dim cloneFields As IClone
            Dim pFieldEdit As IFieldEdit
            Dim iiField As Long

            ' Loops over the cached definitions, so paramvalues must hold at least as many
            ' elements, matched by position.
            For idx = 0 To pParamarray.Count - 1
                'Check each parameter
                pOrigParam = pParamarray.Element(idx)
                pParam = paramvalues.Element(idx)
                pInputVariable = pGPUtils.UnpackGPValue(pParam)
                pMsg = pOutMessages.GetMessage(idx)
                'check for required
                If (pInputVariable.IsEmpty) Then Continue For
                'ensure that the input features exist
                If idx = 0 Then
                    If Not pGPUtils.Exists(pInputVariable) Then Continue For
                    inputName = pInputVariable.GetAsText
                    If inputName.Contains(ETW.TableReferencString) Then
                        inputName = ETW.GetTableNameWithoutRef(inputName)
                        pMsg = pInputVariable.SetAsText(inputName)
                    End If
                    Continue For
                End If
                ' For the output, the field name taken from its text chooses the key field; an
                ' empty name leaves the output schema as it is.
                If idx = 1 Then
                    inputName = pInputVariable.GetAsText
                    If inputName.Contains(ETW.TableReferencString) Then
                        inputName = ETW.GetTableNameWithoutRef(inputName)
                    End If
                    fieldNameTxt = ETW.GetFieldNameWithoutRef(inputName)

                    If fieldNameTxt = String.Empty Then Continue For

                    Dim pInParam As IGPParameter = paramvalues.Element(0)
                    Dim pInValue As IGPValue = pGPUtils.UnpackGPValue(pInParam)
                    pDEParam = pGPUtils.DecodeDETable(pInValue)
                    ' If the input cannot be decoded as a table, validation stops without building
                    ' an output schema.
                    If pDEParam Is Nothing Then Exit For
                    Dim pQI As IDEFeatureClass = CType(pDEParam, IDEFeatureClass)

                    Dim pDEFields As IFieldsEdit = CType(pDEParam.Fields, IFieldsEdit)
                    cloneFields = CType(pDEFields, IClone)
                    ' Works on a clone so the added fields never change the input's own field
                    ' collection.
                    Dim pFields As IFieldsEdit = CType(cloneFields.Clone, IFieldsEdit)
                    Dim vField As IFields = Nothing

                    ' Only "ORIG_OID" or the unique ID name are accepted; any other name replaces
                    ' the output's message with an error and ends the loop.
                    Select Case fieldNameTxt
                        Case "ORIG_OID"
                            Dim fClass As IFields = pFields
                            vField = ETW.GetOIDField(fClass)
                        Case LORBEVANFeaturesToConvexPolygons_08
                            Dim fClass As IFields = pFields
                            vField = ETW.GetUniqueIDField(fClass)
                        Case Else
                            pOutMessages.ReplaceError(idx, 2, pOrigParam.DisplayName & LORBEVANFeaturesToConvexPolygons_09)
                            Exit For
                    End Select

                    ' When the helper returns a field set it replaces the clone; otherwise the
                    ' cloned input fields are used.
                    If Not vField Is Nothing Then
                        pFields = CType(vField, IFieldsEdit)
                    End If

                    ' FindField returns -1 when the name is absent, so the integer key field is
                    ' added only once, even when a helper has already supplied it.
                    iiField = pFields.FindField(LORBEVANFeaturesToConvexPolygons_08)
                    If iiField = -1 Then
                        pFieldEdit = New Field
                        pFieldEdit.Name = LORBEVANFeaturesToConvexPolygons_08
                        pFieldEdit.Type = esriFieldType.esriFieldTypeInteger
                        Call pFields.AddField(pFieldEdit)
                    End If

                    ' The output value is cloned, marked as polygon, given the prepared fields and
                    ' packed back into the parameter so later tools see the output's schema before
                    ' Execute runs.
                    cloneFields = CType(pInputVariable, IClone)
                    Dim pOutDEfc As IGPValue = CType(cloneFields.Clone, IGPValue)
                    Dim pQO As IDEFeatureClass = CType(pOutDEfc, IDEFeatureClass)

                    pQO.ShapeType = esriGeometryType.esriGeometryPolygon

                    pDEParam = CType(pQO, IDETable)
                    pDEParam.Fields = pFields
                    pOutDEfc = CType(pDEParam, IGPValue)
                    pGPUtils.PackGPValue(pOutDEfc, pParam)
                End If
            Next
            Return pOutMessages
        Catch generatedExceptionName As Exception
            ' Any exception collapses into a single error that wraps Err.Description between two
            ' resource strings.
            Call pOutMessages.AddError(2, et_resources11.LORBEVANFeaturesToConvexPolygons_11 & Err.Description & et_resources11.LORBEVANFeaturesToConvexPolygons_12)
            Return pOutMessages
        End Try
    End Function

    Private Sub IGPFunction_Execute(ByVal paramvalues As IArray, ByVal trackcancel As ITrackCancel, ByVal envMgr As IGPEnvironmentManager, ByVal message As IGPMessages) Implements IGPFunction.Execute
        Dim pInFC As IFeatureClass = Nothing
        Try
            pETGWCore = New ETGW_Core
            ' A local: the field of this name keeps the definitions that Validate caches.
            Dim pParamarray As IArray = paramvalues

            'Determine input feature class    
            Dim pParam As IGPParameter = pParamarray.Element(0)
            pInputVariable = pParam.Value
            ' A value may arrive wrapped in a variable, in which case it is unpacked before use.
            If TypeOf pInputVariable Is IGPVariable Then
                pInputVariable = pGPUtils.UnpackGPValue(pInputVariable)
            End If

            Dim pQF As IQueryFilter = Nothing
            ' Fills pInFC by reference from the layer value; the feature class is what the core
            ' receives.
            pGPUtils.DecodeFeatureLayer(pInputVariable, pInFC, pQF)

            'Determine output feature class    
            pParam = pParamarray.Element(1)
            pInputVariable = pParam.Value
            If TypeOf pInputVariable Is IGPVariable Then
                pInputVariable = pGPUtils.UnpackGPValue(pInputVariable)
            End If

            Dim pOutFCName As String = pInputVariable.GetAsText()
            Dim pGPEnv As IGeoProcessorSettings = CType(envMgr, IGeoProcessorSettings)

            ' An existing output is deleted with a warning when OverwriteOutput is set; otherwise
            ' an error is added and nothing is written.
            If pGPUtils.Exists(pInputVariable) Then
                If pGPEnv.OverwriteOutput Then
                    message.AddWarning(pOutFCName & et_resources11.LORBEVANMergeDuplicateRecords_04)
                    Call pGPUtils.Delete(pInputVariable)
                Else
                    message.AddError(2, pOutFCName & et_resources11.LORBEVANMergeDuplicateRecords_05)
                    Exit Sub
                End If
            End If
            ' Handed to the core and appended to the error if it returns Nothing, so whatever the
            ' call leaves in it appears in that message.
            Dim pOutputPath As String = String.Empty

            Dim pOutFeatureClass As IFeatureClass = pETGWCore.FeaturesToConvexPolygons(pInFC, pOutFCName, pOutputPath)

            ' A Nothing result is the only failure signal checked from the core; a returned class
            ' ends the run with no further message.
            If pOutFeatureClass Is Nothing Then
                message.AddError(2, et_resources11.LORBEVANMergeDuplicateRecords_07 & pOutputPath)
                Exit Sub
            End If

        Catch generatedExceptionName As Exception
            ' Unexpected exceptions are reported as an error rather than propagated to the
            ' framework.
            message.AddError(2, et_resources11.LORBEVANFeaturesToConvexPolygons_22 & Err.Description)
        End Try
    End Sub

#End Region

End Class
End Namespace
