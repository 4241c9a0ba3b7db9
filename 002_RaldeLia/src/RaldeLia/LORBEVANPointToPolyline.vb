REM  ****************************************************************************************************
REM   Class:          LORBEVANPointToPolyline.vb
REM   Description:        GeoProcessing Tool
REM  ****************************************************************************************************

Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing
Imports etgw_100_92

Namespace RaldeLia
''' <summary>
''' Exposes a geoprocessing tool that takes a point feature layer and produces a polyline feature
''' class by handing the work to ETGW_Core.PointToPolyline. ParameterInfo defines five positional
''' parameters: input point layer, output feature class, a required field, an optional Boolean flag
''' and an optional numeric field. Validate and Execute read those parameters by index 0 to 4, so
''' their order in ParameterInfo must not change. Validate builds a polyline output schema from the
''' input fields plus a PointCount field. Execute unpacks each value, handles an existing output
''' according to the overwrite setting, then calls the core routine and turns a Nothing result into
''' an error.
''' </summary>
Public Class LORBEVANPointToPolyline
    Implements ESRI.ArcGIS.Geoprocessing.IGPFunction



#Region "Class Member Variables"

    ''' <summary>
    ''' Scratch holder for whichever parameter value is being handled. Validate and Execute both
    ''' overwrite it on every step, so it carries nothing between calls.
    ''' </summary>
    Private m_gpValue As IGPValue
    ''' <summary>
    ''' Validate fills this from ParameterInfo once and keeps it; Execute leaves it as it is.
    ''' </summary>
    Private m_paramvalues As IArray
    ''' <summary>
    ''' One GPUtilities instance shared by Validate and Execute for unpacking, packing, existence
    ''' checks, deletes and dataset decoding.
    ''' </summary>
    Private m_pUtils As GPUtilities = New GPUtilitiesClass()
    ''' <summary>
    ''' Set to a new ETGW_Core by both IsLicensed and Execute, so each of those calls replaces any
    ''' earlier instance.
    ''' </summary>
    Private m_cNorlaTroGW As ETGW_Core
#End Region



#Region " IGPFunction Members"
    ''' <summary>
    ''' Returns a fixed string built from character codes, concatenated on every call.
    ''' </summary>
    ReadOnly Property DisplayName() As String Implements IGPFunction.DisplayName
        Get
            Return Chr(80) + Chr(111) + Chr(105) + Chr(110) + Chr(116) + Chr(32) + Chr(116) + Chr(111) + Chr(32) + Chr(80) + Chr(111) + Chr(108) + Chr(121) + Chr(108) + Chr(105) + Chr(110) + Chr(101)
        End Get
    End Property

    ''' <summary>
    ''' Casts the result of GetGPFunctionName(3) to IName; the cast throws if that object does not
    ''' support IName.
    ''' </summary>
    ReadOnly Property FullName() As IName Implements IGPFunction.FullName
        Get
            Return CType(GetGPFunctionName(3), IName)
        End Get
    End Property
    ReadOnly Property HelpContext() As Integer Implements IGPFunction.HelpContext
        Get
            Return 2310
        End Get
    End Property
    ''' <summary>
    ''' Appends a character-built relative path directly to the application directory path; this
    ''' code inserts no separator between the two parts.
    ''' </summary>
    ReadOnly Property HelpFile() As String Implements IGPFunction.HelpFile
        Get
            Return My.Application.Info.DirectoryPath + Chr(68) + Chr(111) + Chr(99) + Chr(115) + Chr(47) + Chr(116) + Chr(111) + Chr(111) + Chr(108) + Chr(95) + Chr(112) + Chr(116) + Chr(95) + Chr(116) + Chr(111) + Chr(95) + Chr(112) + Chr(108) + Chr(47)
        End Get
    End Property

    ReadOnly Property MetadataFile() As String Implements IGPFunction.MetadataFile
        Get
            Return Chr(69) + Chr(84) + Chr(88) + Chr(46) + Chr(69) + Chr(84) + Chr(87) + Chr(105) + Chr(122) + Chr(97) + Chr(114) + Chr(100) + Chr(69) + Chr(83) + Chr(111) + Chr(102) + Chr(116) + Chr(46) + Chr(108) + Chr(111) + Chr(99) + Chr(97) + Chr(108) + Chr(46) + Chr(103) + Chr(112) + Chr(37) + Chr(80) + Chr(111) + Chr(105) + Chr(110) + Chr(116) + Chr(84) + Chr(111) + Chr(80) + Chr(111) + Chr(108) + Chr(121) + Chr(108) + Chr(105) + Chr(110) + Chr(101) + Chr(46) + Chr(120) + Chr(109) + Chr(108)
        End Get
    End Property
    ReadOnly Property Name() As String Implements IGPFunction.Name
        Get
            Return Chr(80) + Chr(111) + Chr(105) + Chr(110) + Chr(116) + Chr(84) + Chr(111) + Chr(80) + Chr(111) + Chr(108) + Chr(121) + Chr(108) + Chr(105) + Chr(110) + Chr(101)
        End Get
    End Property
    ''' <summary>
    ''' Returning Nothing supplies no custom dialog class for the tool.
    ''' </summary>
    ReadOnly Property DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements IGPFunction.DialogCLSID
        Get
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Returns Nothing for every parameter, so no custom renderer is supplied.
    ''' </summary>
    Public Function GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements IGPFunction.GetRenderer
        Return Nothing
    End Function
    ''' <summary>
    ''' Builds a fresh ETGW_Core, stores it in m_cNorlaTroGW, and reports True only when
    ''' ET_Torbi(552988) returns exactly 101; any other value gives False.
    ''' </summary>
    Public Function IsLicensed() As Boolean Implements IGPFunction.IsLicensed
        m_cNorlaTroGW = New ETGW_Core
        If m_cNorlaTroGW.ET_Torbi(552988) = 101 Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Builds a new parameter array on every read, so changes to a returned array do not affect
    ''' later reads. Index order is fixed: 0 input layer, 1 output feature class, 2 field, 3
    ''' Boolean, 4 second field.
    ''' </summary>
    ReadOnly Property ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements IGPFunction.ParameterInfo
        Get
            'Other Parameters
            Dim paraArray As IArray
            Dim outFC As IGPParameterEdit
            Dim outFL As IGPFeatureClassDomain
            'Create CLSID Object
            Dim clsUID As New UID
            ' Any exception while building the parameters makes the property return Nothing
            ' instead of a partial array.
            Try
                Dim fieldDomain As IGPFieldDomain
                ' The same UID object is later assigned as ControlCLSID to both field parameters,
                ' 2 and 4.
                clsUID.Value = Chr(69) + Chr(83) + Chr(82) + Chr(73) + Chr(46) + Chr(71) + Chr(101) + Chr(111) + Chr(100) + Chr(97) + Chr(116) + Chr(97) + Chr(98) + Chr(97) + Chr(115) + Chr(101) + Chr(46) + Chr(70) + Chr(105) + Chr(101) + Chr(108) + Chr(100) + Chr(67) + Chr(104) + Chr(111) + Chr(111) + Chr(115) + Chr(101) + Chr(114) + Chr(46) + Chr(70) + Chr(105) + Chr(101) + Chr(108) + Chr(100) + Chr(83) + Chr(101) + Chr(108) + Chr(101) + Chr(99) + Chr(116) + Chr(105) + Chr(111) + Chr(110)
                'Create parameter array
                paraArray = New ArrayClass()

                'input feature layer
                outFC = New GPParameter
                outFL = New GPFeatureClassDomain
                ' Only point geometry is added to the domain, so the input parameter accepts point
                ' feature layers only.
                outFL.AddType(esriGeometryType.esriGeometryPoint)
                outFC.DataType = New GPFeatureLayerType
                outFC.Domain = outFL
                outFC.Value = New GPFeatureLayer
                outFC.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                outFC.DisplayName = Chr(73) + Chr(110) + Chr(112) + Chr(117) + Chr(116) + Chr(32) + Chr(70) + Chr(101) + Chr(97) + Chr(116) + Chr(117) + Chr(114) + Chr(101) + Chr(115)
                outFC.Name = Chr(105) + Chr(110) + Chr(112) + Chr(117) + Chr(116) + Chr(70) + Chr(101) + Chr(97) + Chr(116) + Chr(117) + Chr(114) + Chr(101) + Chr(115)
                outFC.Enabled = True
                outFC.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                ' Parameter 0 is read by Validate both through the loop and directly from
                ' paramvalues.Element(0) when it builds the output schema, and by Execute through
                ' DecodeFeatureLayer.
                paraArray.Add(outFC)

                'output feature class
                outFC = New GPParameter
                ' Parameter 1 carries no domain here; Validate replaces its schema with a polyline
                ' copy carrying the input fields.
                outFC.DataType = New DEFeatureClassType
                outFC.Value = New DEFeatureClass
                outFC.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                outFC.DisplayName = Chr(79) + Chr(117) + Chr(116) + Chr(112) + Chr(117) + Chr(116) + Chr(32) + Chr(70) + Chr(101) + Chr(97) + Chr(116) + Chr(117) + Chr(114) + Chr(101) + Chr(115)
                outFC.Enabled = True
                outFC.Name = Chr(111) + Chr(117) + Chr(116) + Chr(112) + Chr(117) + Chr(116) + Chr(70) + Chr(101) + Chr(97) + Chr(116) + Chr(117) + Chr(114) + Chr(101) + Chr(115)
                outFC.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                paraArray.Add(outFC)

                'Output field
                outFC = New GPParameter
                ' Parameter 2 lists fields of the input layer, limited to the numeric and string
                ' types added below.
                outFC.DataType = New FieldType
                fieldDomain = New GPFieldDomain
                fieldDomain.AddType(esriFieldType.esriFieldTypeDouble)
                fieldDomain.AddType(esriFieldType.esriFieldTypeInteger)
                fieldDomain.AddType(esriFieldType.esriFieldTypeSingle)
                fieldDomain.AddType(esriFieldType.esriFieldTypeSmallInteger)
                fieldDomain.AddType(esriFieldType.esriFieldTypeString)
                outFC.Domain = fieldDomain
                outFC.Value = New Field
                outFC.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                outFC.DisplayName = Chr(70) + Chr(105) + Chr(101) + Chr(108) + Chr(100)
                outFC.Enabled = True
                ' The dependency name is the same character sequence as parameter 0's Name, so
                ' this field list is drawn from the chosen input layer.
                outFC.AddDependency(Chr(105) + Chr(110) + Chr(112) + Chr(117) + Chr(116) + Chr(70) + Chr(101) + Chr(97) + Chr(116) + Chr(117) + Chr(114) + Chr(101) + Chr(115))
                outFC.Name = Chr(111) + Chr(112) + Chr(116) + Chr(105) + Chr(111) + Chr(110) + Chr(70) + Chr(75) + Chr(70) + Chr(105) + Chr(101) + Chr(108) + Chr(100)
                outFC.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                outFC.ControlCLSID = clsUID
                paraArray.Add(outFC)

                'ADD NEW PARAM  
                outFC = New GPParameter
                ' Parameter 3 is optional; Execute casts its value straight to IGPBoolean, so a
                ' value of another type raises an exception there, which is reported through the
                ' catch block.
                outFC.DataType = New GPBooleanType
                outFC.Value = New GPBoolean
                outFC.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                outFC.DisplayName = Chr(85) + Chr(115) + Chr(101) + Chr(32) + Chr(70) + Chr(73) + Chr(84) + Chr(79)
                outFC.Enabled = True
                outFC.Name = Chr(85) + Chr(115) + Chr(101) + Chr(70) + Chr(73) + Chr(84) + Chr(79)
                outFC.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                paraArray.Add(outFC)

                'next field
                outFC = New GPParameter
                ' Parameter 4 allows the same types as parameter 2 except String, so only numeric
                ' fields can be picked.
                outFC.DataType = New FieldType
                fieldDomain = New GPFieldDomain
                fieldDomain.AddType(esriFieldType.esriFieldTypeDouble)
                fieldDomain.AddType(esriFieldType.esriFieldTypeInteger)
                fieldDomain.AddType(esriFieldType.esriFieldTypeSingle)
                fieldDomain.AddType(esriFieldType.esriFieldTypeSmallInteger)
                outFC.Domain = fieldDomain
                outFC.Value = New Field
                outFC.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                outFC.DisplayName = Chr(78) + Chr(101) + Chr(120) + Chr(116) + Chr(32) + Chr(70) + Chr(105) + Chr(101) + Chr(108) + Chr(100)
                outFC.Enabled = True
                ' Like parameter 2, this field list depends on parameter 0 by its Name.
                outFC.AddDependency(Chr(105) + Chr(110) + Chr(112) + Chr(117) + Chr(116) + Chr(70) + Chr(101) + Chr(97) + Chr(116) + Chr(117) + Chr(114) + Chr(101) + Chr(115))
                outFC.Name = Chr(110) + Chr(101) + Chr(120) + Chr(116) + Chr(70) + Chr(75) + Chr(70) + Chr(105) + Chr(101) + Chr(108) + Chr(100)
                outFC.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                outFC.ControlCLSID = clsUID
                paraArray.Add(outFC)

                Return paraArray
            Catch ex As Exception
                Return Nothing
            End Try

        End Get
    End Property


    ''' <summary>
    ''' Runs the standard InternalValidate, then walks the cached parameter definitions alongside
    ''' the caller's values. Only parameters 0 and 1 get extra handling; parameter 1 receives a
    ''' polyline schema derived from the input fields.
    ''' </summary>
    Public Function Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements IGPFunction.Validate
        Dim i As Integer
        Dim pFC As IFeatureClass = Nothing
        Dim pError As IGPMessage
        Dim pMessages As IGPMessages = New GPMessagesClass()
        Dim pParameter As IGPParameter
        Dim pParameter1 As IGPParameter
        Dim pType As String = String.Empty

        Try
            ' Caches the definitions on first use only. If ParameterInfo returned Nothing, the
            ' Count call below throws and the catch adds an error message.
            If m_paramvalues Is Nothing Then
                m_paramvalues = ParameterInfo()
            End If

            ' The framework's own checks run first, and the messages they return become the
            ' result. The code below only adds to or replaces entries in it.
            pMessages = m_pUtils.InternalValidate(m_paramvalues, paramvalues, updateValues, True, envMgr)

            ' The loop bound comes from the cached definitions, so with five parameters i runs 0
            ' to 4. It assumes paramvalues has at least as many elements.
            For i = 0 To m_paramvalues.Count - 1
                pParameter = m_paramvalues.Element(i)
                pParameter1 = paramvalues.Element(i)
                m_gpValue = m_pUtils.UnpackGPValue(pParameter1)
                pError = pMessages.GetMessage(i)

                ' Empty values are skipped, so an unset output parameter is never given a schema.
                If m_gpValue.IsEmpty Then
                    Continue For
                End If

                If i = 0 Then
                    ' A missing input dataset is left for InternalValidate to report, and no
                    ' further work is done on it here.
                    If Not m_pUtils.Exists(m_gpValue) Then
                        Continue For
                    End If

                    Dim inputFeatureClass As String = m_gpValue.GetAsText()

                    ' When the text contains the character with code 37, the value is rewritten
                    ' through RemoveInlineVariables and SetAsText; the returned message is not
                    ' used, and the loop moves to the next parameter.
                    If inputFeatureClass.Contains(Chr(37)) Then
                        inputFeatureClass = RemoveInlineVariables(inputFeatureClass)
                        Dim setMessage As IGPMessage = m_gpValue.SetAsText(inputFeatureClass)
                        Continue For
                    End If
                End If

                ' Builds the output schema. The workspace type chosen from the output path decides
                ' which field-validation helper runs. A workspace that matches neither expected
                ' type replaces this parameter's message with an error.
                If i = 1 Then
                    Dim outputFeatureClass As String = m_gpValue.GetAsText()

                    If outputFeatureClass.Contains(Chr(37)) Then
                        outputFeatureClass = RemoveInlineVariables(outputFeatureClass)
                    End If

                    ' An empty workspace type skips the schema step for this pass, leaving the
                    ' output value unchanged.
                    Dim workspaceType As String = GetWorkspaceType(outputFeatureClass)

                    If workspaceType = String.Empty Then
                        Continue For
                    End If

                    Dim param = CType(paramvalues.Element(0), IGPParameter)
                    Dim gpvalue = m_pUtils.UnpackGPValue(param)

                    ' Reads the input dataset straight from paramvalues rather than from the loop
                    ' variable. If it cannot be decoded, Exit For ends all remaining checks, not
                    ' just this parameter.
                    Dim dEDataset As IDETable = m_pUtils.DecodeDETable(gpvalue)
                    Dim pFeatureClass As IDEFeatureClass

                    If dEDataset Is Nothing Then
                        Exit For
                    End If

                    pFeatureClass = CType(dEDataset, IDEFeatureClass)

                    Dim pFields As IFieldsEdit = CType(dEDataset.Fields, IFieldsEdit)
                    Dim pClone As IClone = CType(pFields, IClone)
                    ' The input field set is cloned so that validating fields and adding
                    ' PointCount never change the input dataset's own Fields object.
                    Dim pCloneFields As IFieldsEdit = CType(pClone.Clone, IFieldsEdit)
                    Dim FieldsTest As IFields = Nothing

                    ' Both branches pass the clone to a validation helper. If the helper returns
                    ' Nothing, the unvalidated clone is kept by the check below.
                    If workspaceType = Chr(80) + Chr(101) + Chr(114) + Chr(115) + Chr(111) + Chr(110) + Chr(97) + Chr(108) + Chr(71) + Chr(101) + Chr(111) + Chr(100) + Chr(97) + Chr(116) + Chr(97) + Chr(98) + Chr(97) + Chr(115) + Chr(101) Then
                        FieldsTest = ValidatePersonalGdbFields(CType(pCloneFields, IFields))
                    ElseIf workspaceType = Chr(70) + Chr(105) + Chr(108) + Chr(101) + Chr(71) + Chr(101) + Chr(111) + Chr(100) + Chr(97) + Chr(116) + Chr(97) + Chr(98) + Chr(97) + Chr(115) + Chr(101) Then
                        FieldsTest = ValidateFileGdbFields(CType(pCloneFields, IFields))
                    Else
                        ' ReplaceError swaps the message at index i for an error with code 2 built
                        ' from the parameter's display name, then Exit For ends the loop.
                        pMessages.ReplaceError(i, 2, pParameter.DisplayName + Chr(32) + Chr(105) + Chr(115) + Chr(32) + Chr(97) + Chr(32) + Chr(102) + Chr(101) + Chr(97) + Chr(116) + Chr(117) + Chr(114) + Chr(101) + Chr(32) + Chr(99) + Chr(108) + Chr(97) + Chr(115) + Chr(115) + Chr(32) + Chr(105) + Chr(110) + Chr(32) + Chr(97) + Chr(32) + Chr(115) + Chr(104) + Chr(97) + Chr(112) + Chr(101) + Chr(102) + Chr(105) + Chr(108) + Chr(101) + Chr(32) + Chr(119) + Chr(111) + Chr(114) + Chr(107) + Chr(115) + Chr(112) + Chr(97) + Chr(99) + Chr(101) + Chr(32) + Chr(46))
                        Exit For
                    End If

                    If Not FieldsTest Is Nothing Then
                        pCloneFields = CType(FieldsTest, IFieldsEdit)
                    End If

                    ' FindField returns -1 when the name is absent. For example, if the input
                    ' already has PointCount, the index is 0 or greater and no second copy is
                    ' added; otherwise a new Integer field is appended at the end.
                    Dim pIndex As Long = pCloneFields.FindField("PointCount")

                    If pIndex = -1 Then
                        'add the output field to the feature class
                        Dim pField As IFieldEdit = New ESRI.ArcGIS.Geodatabase.Field

                        pField.Name = "PointCount"
                        pField.Type = esriFieldType.esriFieldTypeInteger

                        pCloneFields.AddField(CType(pField, IField))
                    End If

                    ' The output value is cloned before it is edited, so the new shape type and
                    ' fields go onto a copy. That copy is then written back with PackGPValue.
                    pClone = CType(m_gpValue, IClone)
                    Dim pNewFC As IGPValue = CType(pClone.Clone, IGPValue)
                    Dim dEFC As IDEFeatureClass = CType(pNewFC, IDEFeatureClass)
                    ' The output schema is forced to polyline whatever the input shape, because
                    ' the tool outputs lines from point input.
                    dEFC.ShapeType = esriGeometryType.esriGeometryPolyline

                    Dim dETable As IDETable = CType(dEFC, IDETable)
                    dETable.Fields = CType(pCloneFields, IFields)

                    pNewFC = CType(dETable, IGPValue)

                    ' Writes the edited copy back into the caller's parameter, which is how the
                    ' output schema reaches the tool dialog.
                    m_pUtils.PackGPValue(pNewFC, pParameter1)

                    Continue For
                End If

                ' Parameters 2 and 3 need no checks beyond InternalValidate. Parameter 4 falls
                ' through with no branch, which has the same effect.
                If i = 2 Then
                    Continue For
                End If

                If i = 3 Then
                    Continue For
                End If
            Next

            Return pMessages
        Catch ex As Exception
            pMessages.AddError(2, Chr(86) + Chr(97) + Chr(108) + Chr(105) + Chr(100) + Chr(97) + Chr(116) + Chr(105) + Chr(111) + Chr(110) + Chr(32) + Chr(102) + Chr(97) + Chr(105) + Chr(108) + Chr(101) + Chr(100) + Chr(44) + Chr(32) + Err.Description + Chr(46))
            Return pMessages
        End Try

    End Function

    ''' <summary>
    ''' Reads all five parameters in order, unpacking any value that is a variable. It resolves an
    ''' output that already exists before anything is created, then delegates to PointToPolyline and
    ''' reports failure through message.
    ''' </summary>
    Sub Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements IGPFunction.Execute
        Dim inGPBoolean As IGPBoolean
        Dim boolUseFlatFields As Boolean
        Dim inFeatureClass As IFeatureClass = Nothing
        Dim outFeatureClass As IFeatureClass
        Dim pParameter As IGPParameter
        Dim outfield As String = String.Empty

        Try
            m_cNorlaTroGW = New ETGW_Core
            ' This local hides the class field of the same name, so Execute uses only the values
            ' passed in.
            Dim m_paramvalues As IArray = paramvalues

            'get the feature class
            pParameter = m_paramvalues.Element(0)
            m_gpValue = pParameter.Value
            ' A value that is a geoprocessing variable is unpacked to its underlying value. A
            ' direct value is used as it is; the same pattern repeats for each parameter below.
            Dim iVariable As IGPVariable = TryCast(m_gpValue, IGPVariable)
            If iVariable Is Nothing Then
            Else
                m_gpValue = m_pUtils.UnpackGPValue(m_gpValue)

            End If

            Dim pQueryFilter As IQueryFilter = Nothing
            ' Fills inFeatureClass and pQueryFilter from the layer value. Only inFeatureClass is
            ' passed on, so the filter is not applied to the conversion.
            m_pUtils.DecodeFeatureLayer(m_gpValue, inFeatureClass, pQueryFilter)

            pParameter = m_paramvalues.Element(1)
            m_gpValue = pParameter.Value
            Dim iVariable_2 As IGPVariable = TryCast(m_gpValue, IGPVariable)
            If iVariable_2 Is Nothing Then
            Else
                m_gpValue = m_pUtils.UnpackGPValue(m_gpValue)

            End If

            ' The output path is kept as text because PointToPolyline receives a path string
            ' rather than a dataset object.
            Dim strOutFeatureClass As String = m_gpValue.GetAsText()
            Dim gpSettings As IGeoProcessorSettings = CType(envMgr, IGeoProcessorSettings)
            ' An existing output is deleted with a warning when the OverwriteOutput setting is on.
            ' Otherwise error code 2 is added and Execute returns before calling the core routine.
            If m_pUtils.Exists(m_gpValue) Then
                If gpSettings.OverwriteOutput Then
                    message.AddWarning(strOutFeatureClass + Chr(32) + Chr(97) + Chr(108) + Chr(114) + Chr(101) + Chr(97) + Chr(100) + Chr(121) + Chr(32) + Chr(101) + Chr(120) + Chr(105) + Chr(115) + Chr(116) + Chr(115) + Chr(46) + Chr(32) + Chr(87) + Chr(105) + Chr(108) + Chr(108) + Chr(32) + Chr(98) + Chr(101) + Chr(32) + Chr(101) + Chr(120) + Chr(101) + Chr(99) + Chr(117) + Chr(116) + Chr(105) + Chr(110) + Chr(103) + Chr(32) + Chr(116) + Chr(104) + Chr(101) + Chr(32) + Chr(98) + Chr(97) + Chr(115) + Chr(101) + Chr(32) + Chr(84) + Chr(111) + Chr(111) + Chr(108) + Chr(46))
                    m_pUtils.Delete(m_gpValue)
                Else
                    message.AddError(2, strOutFeatureClass + Chr(32) + Chr(97) + Chr(108) + Chr(114) + Chr(101) + Chr(97) + Chr(100) + Chr(121) + Chr(32) + Chr(101) + Chr(120) + Chr(105) + Chr(115) + Chr(116) + Chr(115) + Chr(46) + Chr(32) + Chr(85) + Chr(115) + Chr(101) + Chr(32) + Chr(116) + Chr(104) + Chr(101) + Chr(32) + Chr(79) + Chr(118) + Chr(101) + Chr(114) + Chr(119) + Chr(114) + Chr(105) + Chr(116) + Chr(101) + Chr(32) + Chr(111) + Chr(117) + Chr(116) + Chr(112) + Chr(117) + Chr(116) + Chr(32) + Chr(101) + Chr(110) + Chr(118) + Chr(105) + Chr(114) + Chr(111) + Chr(110) + Chr(109) + Chr(101) + Chr(110) + Chr(116))
                    Exit Sub
                End If
            Else

            End If

            'bom out field
            pParameter = m_paramvalues.Element(2)
            m_gpValue = pParameter.Value
            Dim iVariable_3 As IGPVariable = TryCast(m_gpValue, IGPVariable)
            If iVariable_3 Is Nothing Then
            Else
                m_gpValue = m_pUtils.UnpackGPValue(m_gpValue)

            End If

            ' The selected field is passed on as its name text, taken from GetAsText.
            outfield = m_gpValue.GetAsText()

            'use flat fields flag
            pParameter = m_paramvalues.Element(3)
            m_gpValue = pParameter.Value
            Dim iVariable_4 As IGPVariable = TryCast(m_gpValue, IGPVariable)
            If iVariable_4 Is Nothing Then
            Else
                m_gpValue = m_pUtils.UnpackGPValue(m_gpValue)

            End If

            inGPBoolean = CType(m_gpValue, IGPBoolean)

            boolUseFlatFields = inGPBoolean.Value

            'next field test
            pParameter = m_paramvalues.Element(4)
            m_gpValue = pParameter.Value
            Dim iVariable_5 As IGPVariable = TryCast(m_gpValue, IGPVariable)
            If iVariable_5 Is Nothing Then
            Else
                m_gpValue = m_pUtils.UnpackGPValue(m_gpValue)

            End If

            ' If the optional parameter was left unset, this is whatever text GetAsText returns
            ' for an empty value, and it is passed unchanged to the core routine.
            Dim strNextField As String = m_gpValue.GetAsText()
            Dim strError As String = String.Empty

            ' strError is handed to the core routine and later appended to the failure message.
            ' The returned feature class is used only to test for Nothing.
            outFeatureClass = m_cNorlaTroGW.PointToPolyline(inFeatureClass, strOutFeatureClass, outfield, boolUseFlatFields, strNextField, strError)

            ' A Nothing result becomes error code 2 with strError appended. A non-Nothing result
            ' ends Execute with no further messages.
            If outFeatureClass Is Nothing Then
                message.AddError(2, Chr(82) + Chr(101) + Chr(116) + Chr(117) + Chr(114) + Chr(110) + Chr(32) + Chr(118) + Chr(97) + Chr(108) + Chr(117) + Chr(101) + Chr(32) + Chr(102) + Chr(114) + Chr(111) + Chr(109) + Chr(32) + Chr(112) + Chr(116) + Chr(84) + Chr(111) + Chr(80) + Chr(111) + Chr(108) + Chr(121) + Chr(108) + Chr(105) + Chr(110) + Chr(101) + Chr(32) + Chr(102) + Chr(117) + Chr(110) + Chr(99) + Chr(116) + Chr(105) + Chr(111) + Chr(110) + Chr(32) + Chr(105) + Chr(115) + Chr(32) + Chr(110) + Chr(117) + Chr(108) + Chr(108) + strError)
                Exit Sub
            End If

        Catch ex As Exception
            ' Any exception from the steps above, including failed casts and unpacking, is
            ' reported as error code 2 with Err.Description appended, rather than propagating to
            ' the caller.
            message.AddError(2, Chr(69) + Chr(120) + Chr(101) + Chr(99) + Chr(117) + Chr(116) + Chr(101) + Chr(32) + Chr(102) + Chr(97) + Chr(105) + Chr(108) + Chr(101) + Chr(100) + Chr(32) + Chr(58) + Chr(32) + Err.Description)
        End Try

    End Sub

#End Region

End Class


End Namespace
