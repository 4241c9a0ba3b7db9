' Defines a geoprocessing tool that takes a point feature layer, a numeric field and a choice of Z
' or M, and passes them to the core object's PointToPointZM call, which returns the created
' feature class. ParameterInfo defines four parameters in a fixed order: input layer, output
' feature class, field, and Z/M type. Validate and Execute both read the parameters by that
' position, so reordering them there breaks both. Validate runs the framework's default checks,
' then builds the output's described schema from a clone of the output value, the chosen Z or M
' flag and a filtered copy of the input's fields. Execute unpacks the four values, handles an
' existing output according to the overwrite setting, and reports failures through the supplied
' messages instead of throwing. The field cs_InputPointFeatures_obj is reused as a scratch value
' by both Validate and Execute.
Imports ESRI.ArcGIS
Imports ESRI.ArcGIS.Geoprocessing

Namespace RaldeLia
''' <summary>
''' Implements IGPFunction, so the geoprocessing framework reads the identity properties here and
''' calls ParameterInfo, Validate and Execute.
''' </summary>
Public Class LORBEVANPointToPointZM
    Implements ESRI.ArcGIS.Geoprocessing.IGPFunction


    ''' <summary>
    ''' Scratch holder for whichever parameter value is being handled; Validate and Execute
    ''' overwrite it at each step, so its content only matters right after it is assigned.
    ''' </summary>
    Private cs_InputPointFeatures_obj As Geodatabase.IGPValue
    ''' <summary>
    ''' Parameter definitions, cached lazily by Validate on its first call so that later validations
    ''' reuse the same array rather than rebuilding it.
    ''' </summary>
    Private cs_pGPParameterArr_obj As esriSystem.IArray
    ''' <summary>
    ''' Shared helper for unpacking, packing, existence checks, deletion and the framework's default
    ''' validation.
    ''' </summary>
    Private cs_GPUtilities1_obj As Geoprocessing.GPUtilities = New Geoprocessing.GPUtilitiesClass
    ''' <summary>
    ''' Core object, created anew in IsLicensed and again in Execute; Execute uses its own fresh
    ''' instance for the PointToPointZM call.
    ''' </summary>
    Private cs_VelriVan_obj As etgw_100_92.ETGW_Core


    Private ReadOnly Property DisplayName() As String Implements Geoprocessing.IGPFunction.DisplayName
        Get
            DisplayName = My.reso.GetString("GPFunction_PTPToolName") 'GPFUNCTION_** (Geoprocessing Name for the GP Class within the Toolbox)
        End Get
    End Property

    Private ReadOnly Property FullName() As ESRI.ArcGIS.esriSystem.IName Implements Geoprocessing.IGPFunction.FullName
        Get
            Return CType(m_metadata.toolboxObjectFullName(24), esriSystem.IName)
        End Get
    End Property

    Private ReadOnly Property HelpContext() As Integer Implements Geoprocessing.IGPFunction.HelpContext
        Get
            Return 2280
        End Get
    End Property

    Private ReadOnly Property HelpFile() As String Implements Geoprocessing.IGPFunction.HelpFile
        Get
            ' The application directory and the resource file name are joined by plain
            ' concatenation, so any path separator must already be part of one of the two strings.
            Return m_globals.m_ET_Application.Info.DirectoryPath & My.reso.GetString("GPFunction_PTPToolHelpFile")
        End Get
    End Property

    Private ReadOnly Property MetadataFile() As String Implements Geoprocessing.IGPFunction.MetadataFile
        Get
            Return My.reso.GetString("GPFunction_PTPToolMetadataFile") 'GPFUNCTION_** (Metadata file for the tool in question)
        End Get
    End Property

    Private ReadOnly Property Name() As String Implements Geoprocessing.IGPFunction.Name
        Get
            Return My.reso.GetString("GPFunction_PTPToolInternalName") 'Internal name of the GP function.  This is what you will use to call it from the CLI or other languages
        End Get
    End Property

    Private ReadOnly Property DialogCLSID() As esriSystem.UID Implements Geoprocessing.IGPFunction.DialogCLSID
        Get
            ' Returning Nothing leaves the tool on the framework's default dialog.
            DialogCLSID = Nothing
        End Get
    End Property

    Private Function GetRenderer(ByVal pParam As Geoprocessing.IGPParameter) As Object Implements Geoprocessing.IGPFunction.GetRenderer
        ' No custom renderer is supplied for any parameter.
        Return Nothing
    End Function

    ''' <summary>
    ''' Each call replaces cs_VelriVan_obj with a new core instance before the check is made.
    ''' </summary>
    Private Function IsLicensed() As Boolean Implements Geoprocessing.IGPFunction.IsLicensed
        'Check out any necessary licenses here. Return the Boolean Value accordingly.

        cs_VelriVan_obj = New etgw_100_92.ETGW_CoreClass
        ' The tool counts as licensed only when ET_Torbi returns exactly 101 for this argument;
        ' any other result disables it.
        If cs_VelriVan_obj.ET_Torbi(552988) <> 101 Then
            Return False
        Else
            Return True
        End If

    End Function

    ''' <summary>
    ''' A fresh array is built on each read. The position of each parameter added here is the index
    ''' that Validate and Execute rely on.
    ''' </summary>
    Private ReadOnly Property ParameterInfo() As esriSystem.IArray Implements Geoprocessing.IGPFunction.ParameterInfo
        Get
            'Create an array of IGPParameter variables.
            Dim paramArr As esriSystem.IArray

            'Define if the parameter will be a direct query update
            Dim UID As New esriSystem.UIDClass

            Try
                UID.Value = My.reso.GetString("GPDirectQueryUpdate")

                'Create the array.
                paramArr = New esriSystem.ArrayClass

                'Create and define the input point feature class parameter.
                'This construct used to set parameter direction, data type, and multi-value.
                Dim pGPParameter As Geoprocessing.IGPParameterEdit = New Geoprocessing.GPParameterClass
                ' Restricting the domain to point geometry limits the input to point layers.
                Dim pFeatureClassDomain As Geoprocessing.IGPFeatureClassDomain = New Geoprocessing.GPFeatureClassDomainClass

                'Set default geometry type as point
                pFeatureClassDomain.AddType(ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPoint)

                'Setup the GP Parameter Layer type (FEATURE LAYER VS FEATURE CLASS)
                pGPParameter.DataType = New Geoprocessing.GPFeatureLayerTypeClass
                pGPParameter.Domain = pFeatureClassDomain
                pGPParameter.Value = New Geoprocessing.GPFeatureLayerClass
                pGPParameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pGPParameter.DisplayName = My.reso.GetString("GPFunction_PTPInputName")
                pGPParameter.Name = My.reso.GetString("GPFunction_PTPInputArgument")
                pGPParameter.Enabled = True
                pGPParameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired

                'Add the first parameter to the parameter array
                paramArr.Add(pGPParameter)

                'Create and define the output.
                pGPParameter = New Geoprocessing.GPParameterClass

                ' The output is a described feature class that does not exist yet; Validate later
                ' fills in its shape type, Z or M flag and fields before the tool runs.
                pGPParameter.DataType = New Geodatabase.DEFeatureClassTypeClass
                pGPParameter.Value = New Geodatabase.DEFeatureClassClass
                pGPParameter.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                pGPParameter.DisplayName = My.reso.GetString("GPFunction_PTPOututName")
                pGPParameter.Enabled = True
                pGPParameter.Name = My.reso.GetString("GPFunction_PTPOututArgument")
                pGPParameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired

                'Add the second parameter to the parameter array
                paramArr.Add(pGPParameter)

                'Create and define the field parameter.
                pGPParameter = New Geoprocessing.GPParameterClass
                ' The field domain limits choices to the four numeric field types added below.
                Dim pFieldDomain As IGPFieldDomain = New Geoprocessing.GPFieldDomainClass

                'Set the allowed field types as numeric
                pFieldDomain.AddType(Geodatabase.esriFieldType.esriFieldTypeSmallInteger)
                pFieldDomain.AddType(Geodatabase.esriFieldType.esriFieldTypeInteger)
                pFieldDomain.AddType(Geodatabase.esriFieldType.esriFieldTypeSingle)
                pFieldDomain.AddType(Geodatabase.esriFieldType.esriFieldTypeDouble)

                'Setup the GP Parameter field type
                pGPParameter.DataType = New Geodatabase.FieldTypeClass
                pGPParameter.Domain = pFieldDomain
                pGPParameter.Value = New Geodatabase.FieldClass
                pGPParameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pGPParameter.DisplayName = My.reso.GetString("GPFunction_PTPZFieldName")
                pGPParameter.Enabled = True
                ' The dependency makes the field list come from the chosen input layer, so this
                ' resource key must match the one used as the input parameter's Name.
                pGPParameter.AddDependency(My.reso.GetString("GPFunction_PTPInputArgument"))
                pGPParameter.Name = My.reso.GetString("GPFunction_PTPZFieldArgument")
                pGPParameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                ' The control class comes from the UID whose value was read from resources at the
                ' start of the Try.
                pGPParameter.ControlCLSID = UID

                'Add the third parameter to the parameter array
                paramArr.Add(pGPParameter)

                'Create and define the Z/M type parameter.
                pGPParameter = New Geoprocessing.GPParameterClass

                pGPParameter.DataType = New Geoprocessing.GPStringTypeClass
                pGPParameter.Value = New Geoprocessing.GPStringClass
                pGPParameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pGPParameter.DisplayName = My.reso.GetString("GPFunction_PTPZTypeName")
                pGPParameter.Enabled = True
                pGPParameter.Name = My.reso.GetString("GPFunction_PTPZTypeArgument")
                pGPParameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired

                ' Coded values restrict the type to the exact strings "Z" and "M", which Validate
                ' and Execute compare against verbatim.
                Dim pCodedValueDomain As Geodatabase.IGPCodedValueDomain = New Geoprocessing.GPCodedValueDomainClass
                pCodedValueDomain.AddStringCode("Z", "Z")
                pCodedValueDomain.AddStringCode("M", "M")

                pGPParameter.Domain = pCodedValueDomain

                'Add the fourth parameter to the parameter array
                paramArr.Add(pGPParameter)

                'Provide output of parameter array.
                ParameterInfo = paramArr

            Catch

                ' Any failure while building the parameters yields Nothing instead of a partly
                ' filled array.
                ParameterInfo = Nothing

            End Try

        End Get
    End Property

    ''' <summary>
    ''' Runs the default checks first, then pairs each definition with its supplied value by index;
    ''' only non-empty values get extra handling, and leaving the loop early still returns the
    ''' messages gathered so far.
    ''' </summary>
    Private Function Validate(ByVal paramvalues As esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As Geoprocessing.IGPEnvironmentManager) As Geodatabase.IGPMessages Implements Geoprocessing.IGPFunction.Validate
        Dim inputfeature_obj As Geodatabase.IFeatureClass = Nothing

        'create messages object to return
        Dim msgs As Geodatabase.IGPMessages = New Geodatabase.GPMessagesClass

        Dim parameter As Geoprocessing.IGPParameter
        Dim parametervalue As Geoprocessing.IGPParameter
        Dim msg As Geodatabase.IGPMessage
        Dim val_str As String = String.Empty


        Try
            ' Only the first call fills the cache; later calls reuse the same definitions.
            If cs_pGPParameterArr_obj Is Nothing Then
                cs_pGPParameterArr_obj = ParameterInfo
            End If

            'Calls default validate
            msgs = cs_GPUtilities1_obj.InternalValidate(cs_pGPParameterArr_obj, paramvalues, updateValues, True, envMgr)

            Dim i As Integer

            'loop through all parameters
            For i = 0 To cs_pGPParameterArr_obj.Count - 1

                ' Definitions and supplied values share positions, so element i of each describes
                ' the same parameter, and paramvalues needs at least as many entries as there are
                ' definitions.
                parameter = cs_pGPParameterArr_obj.Element(i)
                parametervalue = paramvalues.Element(i)
                cs_InputPointFeatures_obj = cs_GPUtilities1_obj.UnpackGPValue(parametervalue)
                msg = msgs.GetMessage(i)

                If Not cs_InputPointFeatures_obj.IsEmpty Then
                    Select Case i

                        Case 0
                            ' A missing input dataset is left to the default validation's
                            ' messages. For an existing one, text containing an apostrophe is
                            ' rewritten through ReplaceChars and set back on the value.
                            If Not cs_GPUtilities1_obj.Exists(cs_InputPointFeatures_obj) Then

                            Else
                                val_str = cs_InputPointFeatures_obj.GetAsText
                                If val_str.Contains("'") Then
                                    val_str = m_ET_General.ReplaceChars(val_str)
                                    Dim temp_msg As Geodatabase.IGPMessage = cs_InputPointFeatures_obj.SetAsText(val_str)
                                End If
                            End If

                        ' For the output parameter, the dataset's short name decides which of the
                        ' input's fields are copied into the output's described schema.
                        Case 1
                            val_str = cs_InputPointFeatures_obj.GetAsText
                            If val_str.Contains("'") Then
                                val_str = m_ET_General.ReplaceChars(val_str)
                            End If
                            ' GetName reduces the possibly adjusted path to a short name; an empty
                            ' result skips schema building entirely.
                            Dim shortname As String = m_ET_General.GetName(val_str)
                            If shortname <> String.Empty Then
                                Dim directquery_obj As Geodatabase.IGPValue
                                Dim GPParam1_obj As Geoprocessing.IGPParameter = paramvalues.Element(0)
                                directquery_obj = cs_GPUtilities1_obj.UnpackGPValue(GPParam1_obj)

                                ' The input value is decoded as a described table; if it cannot be
                                ' decoded, the loop stops and the messages gathered so far are
                                ' returned.
                                Dim directace As Geodatabase.IDETable = cs_GPUtilities1_obj.DecodeDETable(directquery_obj)

                                If directace Is Nothing Then
                                    Exit For
                                Else
                                    Dim SpRef_obj As Geodatabase.IDEFeatureClass = directace
                                    Dim FieldCollection_obj As Geodatabase.IFieldsEdit = CType(directace.Fields, Geodatabase.IFieldsEdit)
                                    Dim fieldClone_obj As esriSystem.IClone = CType(FieldCollection_obj, ESRI.ArcGIS.esriSystem.IClone)
                                    ' Cloning the field collection means the later filtering and
                                    ' assignment to the output never touch the input table's own
                                    ' fields.
                                    Dim fieldCollection2_obj As Geodatabase.IFieldsEdit = CType(fieldClone_obj.Clone, Geodatabase.IFieldsEdit)

                                    Dim TableFields_obj As Geodatabase.IFields = Nothing
                                    ' The short name is compared with two resource strings: a
                                    ' match with the first keeps only numeric fields of the clone,
                                    ' and a match with the second keeps only text fields. Any
                                    ' other name replaces the output's message with an error and
                                    ' ends the loop.
                                    Select Case shortname
                                        Case My.reso.GetString("GPFunction_PTPFieldType1")
                                            TableFields_obj = m_ET_General.GetNumericFields(fieldCollection2_obj)
                                        Case My.reso.GetString("GPFunction_PTPFieldType2")
                                            TableFields_obj = m_ET_General.GetTextFields(fieldCollection2_obj)
                                        Case Else
                                            msgs.ReplaceError(i, 2, parameter.DisplayName & My.reso.GetString("GPFunction_PTPFieldType3"))
                                            Exit For
                                    End Select
                                    ' If the filter returns Nothing, the full cloned collection is
                                    ' kept unchanged.
                                    If TableFields_obj Is Nothing Then
                                    Else
                                        fieldCollection2_obj = CType(TableFields_obj, Geodatabase.IFieldsEdit)
                                    End If

                                    'Create Clone
                                    Dim GPParam4_obj As Geoprocessing.IGPParameter = paramvalues.Element(3)
                                    Dim typeval_obj As Geodatabase.IGPValue = cs_GPUtilities1_obj.UnpackGPValue(GPParam4_obj)
                                    ' The fourth parameter decides Z or M; any other text,
                                    ' including an empty value, leaves both flags as they were on
                                    ' the clone.
                                    Dim typeval_str As String = typeval_obj.GetAsText

                                    ' The output value itself is cloned, so the schema edits are
                                    ' made on a copy that is then packed back into the output
                                    ' parameter.
                                    fieldClone_obj = CType(cs_InputPointFeatures_obj, ESRI.ArcGIS.esriSystem.IClone)
                                    Dim temp_FC_obj As Geodatabase.IGPValue = CType(fieldClone_obj.Clone, Geodatabase.IGPValue)
                                    Dim temp_FC1_obj As Geodatabase.IDEFeatureClass = CType(temp_FC_obj, Geodatabase.IDEFeatureClass)
                                    ' The shape type is set to point whatever the output value
                                    ' held before.
                                    temp_FC1_obj.ShapeType = ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPoint
                                    If typeval_str = "Z" Then
                                        temp_FC1_obj.HasZ = True
                                    ElseIf typeval_str = "M" Then
                                        temp_FC1_obj.HasM = True
                                    End If
                                    Dim SRT_DE_Tbl As Geodatabase.IDETable = temp_FC1_obj
                                    ' The filtered fields replace the clone's field list through
                                    ' its table interface.
                                    SRT_DE_Tbl.Fields = CType(fieldCollection2_obj, Geodatabase.IFields)
                                    temp_FC_obj = SRT_DE_Tbl

                                    'Update value
                                    cs_GPUtilities1_obj.PackGPValue(temp_FC_obj, parametervalue)

                                End If
                            End If


                        Case 2
                        Case 3
                    End Select

                End If
            Next
            Validate = msgs
        Catch ex As Exception
            ' Any exception becomes an error added to the messages already gathered, so the
            ' framework sees a failed validation rather than an exception.
            msgs.AddError(2, My.reso.GetString("TorvaRiaWr_tool_Error") & Err.Description & My.reso.GetString("TorvaRiaWr_Contact1"))
            Validate = msgs
        End Try
    End Function

    ''' <summary>
    ''' Reads the four supplied values by position, decodes the input layer, settles an existing
    ''' output, then calls the core. Every failure path adds an error to message and returns without
    ''' rethrowing.
    ''' </summary>
    Private Sub Execute(ByVal paramvalues As esriSystem.IArray, ByVal trackcancel As esriSystem.ITrackCancel, _
                                            ByVal envMgr As Geoprocessing.IGPEnvironmentManager, ByVal message As Geodatabase.IGPMessages) Implements Geoprocessing.IGPFunction.Execute

        Dim inputfeature_obj As Geodatabase.IFeatureClass = Nothing

        Try
            cs_VelriVan_obj = New etgw_100_92.ETGW_CoreClass
            'Gets the input point feature class as from the first parameter.
            Dim tempval_str As String = String.Empty

            ' This local hides the class field of the same name and holds the supplied values, not
            ' the parameter definitions.
            Dim cs_pGPParameterArr_obj As esriSystem.IArray = paramvalues
            Dim GPParam_obj As Geoprocessing.IGPParameter = cs_pGPParameterArr_obj.Element(0)

            cs_InputPointFeatures_obj = GPParam_obj.Value
            Dim GPVar_obj As Geodatabase.IGPVariable = TryCast(cs_InputPointFeatures_obj, Geodatabase.IGPVariable)
            ' When a parameter holds a variable rather than a direct value, UnpackGPValue resolves
            ' it so that decoding and GetAsText see the actual data; the same step repeats for
            ' each parameter below.
            If Not (GPVar_obj Is Nothing) Then cs_InputPointFeatures_obj = cs_GPUtilities1_obj.UnpackGPValue(cs_InputPointFeatures_obj)
            Dim queryFilter_obj As Geodatabase.IQueryFilter = Nothing
            ' DecodeFeatureLayer fills inputfeature_obj and the query filter through its
            ' by-reference arguments.
            cs_GPUtilities1_obj.DecodeFeatureLayer(cs_InputPointFeatures_obj, inputfeature_obj, queryFilter_obj)

            GPParam_obj = cs_pGPParameterArr_obj.Element(1)
            cs_InputPointFeatures_obj = GPParam_obj.Value
            Dim GPVar_obj1 As Geodatabase.IGPVariable = TryCast(cs_InputPointFeatures_obj, Geodatabase.IGPVariable)
            If Not (GPVar_obj1 Is Nothing) Then cs_InputPointFeatures_obj = cs_GPUtilities1_obj.UnpackGPValue(cs_InputPointFeatures_obj)
            ' The output path as text, used both as the target name for the core call and in
            ' messages.
            Dim outfile As String = cs_InputPointFeatures_obj.GetAsText

            ' The environment manager is read through its settings interface to get the overwrite
            ' flag.
            Dim settings_obj As Geoprocessing.IGeoProcessorSettings = envMgr
            ' An existing output is deleted with a warning when overwriting is allowed; otherwise
            ' an error is added and nothing is created.
            If cs_GPUtilities1_obj.Exists(cs_InputPointFeatures_obj) Then
                Dim boolOverwrite As Boolean = settings_obj.OverwriteOutput

                If boolOverwrite Then
                    message.AddWarning(outfile & My.reso.GetString("GPFunction_CovertWarning1"))
                    cs_GPUtilities1_obj.Delete(cs_InputPointFeatures_obj)
                Else
                    message.AddError(2, outfile & My.reso.GetString("GPFunction_CovertError1"))
                    Exit Sub
                End If
            End If

            GPParam_obj = cs_pGPParameterArr_obj.Element(2)
            cs_InputPointFeatures_obj = GPParam_obj.Value
            Dim GPVar_obj3 As Geodatabase.IGPVariable = TryCast(cs_InputPointFeatures_obj, Geodatabase.IGPVariable)
            If Not (GPVar_obj3 Is Nothing) Then cs_InputPointFeatures_obj = cs_GPUtilities1_obj.UnpackGPValue(cs_InputPointFeatures_obj)
            ' The field parameter's text, the field name passed to the core call.
            tempval_str = cs_InputPointFeatures_obj.GetAsText

            GPParam_obj = cs_pGPParameterArr_obj.Element(3)
            cs_InputPointFeatures_obj = GPParam_obj.Value
            Dim GPVar_obj2 As Geodatabase.IGPVariable = TryCast(cs_InputPointFeatures_obj, Geodatabase.IGPVariable)
            If Not (GPVar_obj2 Is Nothing) Then cs_InputPointFeatures_obj = cs_GPUtilities1_obj.UnpackGPValue(cs_InputPointFeatures_obj)
            ' Either "Z" or "M", as limited by the coded value domain.
            Dim type_val As String = cs_InputPointFeatures_obj.GetAsText

            ' Starts empty and is passed to the core call; whatever text it holds afterwards is
            ' appended to the error if no feature class comes back.
            Dim userInputGage As String = String.Empty

            Dim outFeatureClass_obj As Geodatabase.IFeatureClass = cs_VelriVan_obj.PointToPointZM(inputfeature_obj, outfile, tempval_str, type_val, userInputGage)

            ' A Nothing result means creation failed; any other result needs no further handling
            ' here.
            If outFeatureClass_obj Is Nothing Then
                message.AddError(2, My.reso.GetString("Error_ETGW_Create") & userInputGage)
                Exit Sub
            End If

        Catch ex As Exception
            ' Exceptions are reported as an error carrying Err.Description, which reflects the
            ' exception just caught.
            message.AddError(2, My.reso.GetString("Error_Execute") & Err.Description)
            Exit Sub
        End Try

    End Sub

End Class

End Namespace
