' Wraps a point-to-polygon conversion as an ArcGIS geoprocessing tool through IGPFunction, with
' five parameters: an input point layer, an output feature class, a name field, an optional flag
' and an optional numeric field. ToolParameters builds the parameter definitions, and Validate
' caches them in the paramArray field on first use, runs the standard internal validation, then
' derives an output schema from the input's fields so the output is described as a polygon class
' with one extra integer field. Execute reads the values back by the same fixed indexes, handles
' an existing output according to the overwrite setting, and passes everything to
' ETGW_Core.PointToPolygon. IsLicensed allows the tool to run only for one specific value returned
' by ETGW_Core.
Imports System.Runtime.InteropServices
Imports System.Windows.Forms

Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.esriSystem
Imports etgw_100_92

Namespace RaldeLia
''' <summary>
''' Parameter indexes 0 to 4 are hard-coded as constants in both Validate and Execute, so reordering
''' the Parameters.Add calls in ToolParameters means changing both sets of constants to match.
''' </summary>
Public Class LORBEVANPointsToPolygons
    Implements IGPFunction


#Region "Class Variables"

    ''' <summary>
    ''' Shared by Validate and Execute as scratch space for the most recently unpacked parameter
    ''' value, so it carries no meaning between calls.
    ''' </summary>
    Private pValue As IGPValue
    ''' <summary>
    ''' Holds the parameter definitions, built on the first Validate. Execute reads the supplied
    ''' parameter values into a local of the same name.
    ''' </summary>
    Private [paramArray] As IArray
    ''' <summary>
    ''' Created once per instance and used for every unpack, pack, exists, delete and decode call in
    ''' this class.
    ''' </summary>
    Dim gpUtils As IGPUtilities = New GPUtilitiesClass
    ''' <summary>
    ''' Replaced with a new ETGW_Core in both IsLicensed and Execute, so no state is carried from
    ''' the licence call into the run.
    ''' </summary>
    Dim etgw As ETGW_Core
#End Region

#Region "Desktop Property Implementations"

    ''' <summary>
    ''' The display text comes from ModTextParser by numeric id, as do the other names and messages
    ''' in this class.
    ''' </summary>
    Private ReadOnly Property ToolDisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName

        Get
            ' Name that will appear in the tree within ArcMap’s Toolbox. Its recommended to make this name the same or very similar to the toolname. 
            ToolDisplayName = ModTextParser._ConvertedText(11445)
        End Get
    End Property

    Private ReadOnly Property ToolFullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            ' The function name is produced by ModGPFunctionFactory from this id, so the number
            ' has to stay in line with that factory.
            Dim resID As Integer = 17
            ToolFullName = ModGPFunctionFactory._CreateFunctionName(resID)
        End Get
    End Property

    Private ReadOnly Property ToolContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            ToolContext = 2290 'Help Context ID from the Help File
        End Get
    End Property

    Private ReadOnly Property ToolHelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            ' The help file path is built by appending converted text to the folder the
            ' application runs from.
            ToolHelpFile = My.Application.Info.DirectoryPath & ModTextParser._ConvertedText(46447)
        End Get
    End Property

    Private ReadOnly Property ToolMetaData() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            'Must supply XML metadata file to get documentationin tool dialog
            ToolMetaData = ModTextParser._ConvertedText(69580)
        End Get
    End Property

    Private ReadOnly Property ToolName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            ' Name that you use to call the tool from a script
            ToolName = ModTextParser._ConvertedText(2372)
        End Get
    End Property


    ''' <summary>
    ''' Returning Nothing lets ArcGIS fall back to its standard tool dialog.
    ''' </summary>
    Private ReadOnly Property DialogClsID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            ' This is the custom UI that will show up in ArcCatalog or ArcMap
            DialogClsID = Nothing
        End Get
    End Property

    Private Function GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
        ' Returns the symbol used to display the parameter in ArcGIS
        ' Best practice is to return nothing to use the default symbol
        GetRenderer = Nothing
    End Function

    Private Function IGPFunction_IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        Dim intExpiration As Integer
        'Verification of the license
        etgw = New ETGW_Core
        ' Only an exact return of 101 enables the tool; every other value disables it.
        intExpiration = etgw.ET_Torbi(552988)
        If intExpiration = 101 Then
            Return True ' Tool can be executed
        Else
            Return False ' Tool can not be executed
        End If

    End Function

    Private ReadOnly Property ToolParameters() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            Dim Temp As IArray
            Dim Parameters As IArray
            Dim FeatureClassDomain As IGPFeatureClassDomain
            Dim Parameter As IGPParameterEdit
            Dim FieldControl As IUID
            Dim NameDomain As IGPFieldDomain

            ' One UID object serves as the control for both field parameters, at indexes 2 and 4.
            FieldControl = New UID
            Try
                FieldControl.Value = ModTextParser._ConvertedText(69631)
                Parameters = New ArrayClass
                Parameter = New GPParameter
                FeatureClassDomain = New GPFeatureClassDomain
                ' Restricting the domain to point geometry limits the input to point layers.
                FeatureClassDomain.AddType(esriGeometryType.esriGeometryPoint)
                Parameter.DataType = New GPFeatureLayerType
                Parameter.Domain = FeatureClassDomain
                Parameter.Value = New GPFeatureLayer
                Parameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                Parameter.DisplayName = ModTextParser._ConvertedText(67215)
                Parameter.Name = ModTextParser._ConvertedText(67242)
                Parameter.Enabled = True
                Parameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                ' Index 0, the input layer. Its Name (text 67242) is also the dependency key used
                ' by both field parameters.
                Parameters.Add(Parameter)

                Parameter = New GPParameter
                ' Index 1, the output. Validate later rewrites its value with a polygon schema
                ' derived from the input.
                Parameter.DataType = New DEFeatureClassType
                Parameter.Value = New DEFeatureClass
                Parameter.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                Parameter.DisplayName = ModTextParser._ConvertedText(67611)
                Parameter.Enabled = True
                Parameter.Name = ModTextParser._ConvertedText(67652)
                Parameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                Parameters.Add(Parameter)

                Parameter = New GPParameter
                Parameter.DataType = New FieldType
                NameDomain = New GPFieldDomain
                ' Index 2 accepts numeric and string fields, and its list of fields is filled from
                ' the input layer through the dependency below.
                NameDomain.AddType(esriFieldType.esriFieldTypeDouble)
                NameDomain.AddType(esriFieldType.esriFieldTypeInteger)
                NameDomain.AddType(esriFieldType.esriFieldTypeSingle)
                NameDomain.AddType(esriFieldType.esriFieldTypeSmallInteger)
                NameDomain.AddType(esriFieldType.esriFieldTypeString)
                Parameter.Domain = NameDomain
                Parameter.Value = New Field
                Parameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                Parameter.DisplayName = ModTextParser._ConvertedText(69708) 'Name field
                Parameter.Enabled = True
                ' The dependency text is the same text used as the input parameter's Name, so the
                ' field list follows whichever layer is chosen at index 0.
                Parameter.AddDependency(ModTextParser._ConvertedText(67242)) 'Input feature class
                Parameter.Name = ModTextParser._ConvertedText(69741)
                Parameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                Parameter.ControlCLSID = FieldControl
                Parameters.Add(Parameter)

                Parameter = New GPParameter
                ' Index 3, an optional boolean. Execute reads it through IGPBoolean.
                Parameter.DataType = New GPBooleanType
                Parameter.Value = New GPBoolean
                Parameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                Parameter.DisplayName = ModTextParser._ConvertedText(69772)
                Parameter.Enabled = True
                Parameter.Name = ModTextParser._ConvertedText(69803)
                Parameter.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                Parameters.Add(Parameter)

                Parameter = New GPParameter
                Parameter.DataType = New FieldType
                NameDomain = New GPFieldDomain
                ' Index 4 accepts numeric types only; unlike index 2, string fields are excluded.
                NameDomain.AddType(esriFieldType.esriFieldTypeDouble)
                NameDomain.AddType(esriFieldType.esriFieldTypeInteger)
                NameDomain.AddType(esriFieldType.esriFieldTypeSingle)
                NameDomain.AddType(esriFieldType.esriFieldTypeSmallInteger)
                Parameter.Domain = NameDomain
                Parameter.Value = New Field
                Parameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                Parameter.DisplayName = ModTextParser._ConvertedText(69822)
                Parameter.Enabled = True
                Parameter.AddDependency(ModTextParser._ConvertedText(67242)) 'Input feature class
                Parameter.Name = ModTextParser._ConvertedText(69845)
                Parameter.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                Parameter.ControlCLSID = FieldControl
                Parameters.Add(Parameter)

                Temp = Parameters
                Return Temp
            Catch
                ' On any failure the property returns Nothing. Validate then leaves paramArray as
                ' Nothing and builds it again on its next call.
                ToolParameters = Nothing
            End Try
        End Get
    End Property

    Private Function Validate(ByVal paramvalues As IArray, ByVal updateValues As Boolean, ByVal envMgr As IGPEnvironmentManager) As IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate
        Dim intCounter As Integer
        Dim pInputFC As IFeatureClass = Nothing
        Dim pMessage As IGPMessage
        Dim inputs As IGPMessages
        Dim Parameter As IGPParameter
        Dim ParameterValue As IGPParameter
        Dim pInputParameter As IGPParameter
        Dim pInputValue As IGPValue
        Dim pDEFeatureClass As IDEFeatureClass
        Dim pFieldsEdit As IFieldsEdit
        Dim pDEData As IDETable
        Dim strOutput As String
        Dim strOtherOptions As String

        inputs = New GPMessages

        Try
            ' Definitions are built only once per instance and then reused on later validations.
            If [paramArray] Is Nothing Then
                [paramArray] = ToolParameters
            End If
            ' First call the standard validate to update the input parameters
            inputs = gpUtils.InternalValidate([paramArray], paramvalues, updateValues, True, envMgr)

            ' These constants must match the order of the Parameters.Add calls in ToolParameters.
            Const cntInputLayer As Integer = 0
            Const cntOutput As Integer = 1
            Const cntNameField As Integer = 2
            Const cntAlreadyPolygon As Integer = 3
            Const cntOtherOptions As Integer = 4

            ' Definitions, supplied values and the messages from InternalValidate all share the
            ' same index, so element i of each refers to one parameter.
            For intCounter = 0 To [paramArray].Count - 1
                Parameter = [paramArray].Element(intCounter)
                ParameterValue = paramvalues.Element(intCounter)
                pValue = gpUtils.UnpackGPValue(ParameterValue)
                pMessage = inputs.GetMessage(intCounter)
                ' Empty parameters are skipped, so the output schema is derived only after the
                ' user has entered an output value.
                If pValue.IsEmpty Then Continue For
                Select Case intCounter
                    Case cntInputLayer
                        If gpUtils.Exists(pValue) = True Then
                            strOutput = pValue.GetAsText
                            ' When the text contains the marker string, the path is rewritten by
                            ' _AddDoubleSlashToPath before being set back on the value.
                            If strOutput.Contains(ModTextParser._ConvertedText(41678)) Then
                                strOutput = _AddDoubleSlashToPath(strOutput)
                                pValue.SetAsText(strOutput)
                            End If
                        End If

                    Case cntOutput
                        strOutput = pValue.GetAsText
                        If strOutput.Contains(ModTextParser._ConvertedText(41678)) Then
                            strOutput = _AddDoubleSlashToPath(strOutput)
                        End If
                        ' The first word of the output path chooses how the copied fields are
                        ' reset below; an empty result leaves the output value unchanged.
                        strOtherOptions = _RetrieveFirstWordOfPathWithoutSlashes(strOutput)
                        If strOtherOptions = String.Empty Then Continue For

                        ' The output schema depends on the input layer, so index 0 is read again
                        ' here. If it cannot be decoded as a table, the loop ends and no schema is
                        ' written.
                        pInputParameter = paramvalues.Element(cntInputLayer)
                        pInputValue = gpUtils.UnpackGPValue(pInputParameter)
                        pDEData = gpUtils.DecodeDETable(pInputValue)
                        If (pDEData Is Nothing) Then
                            Exit For
                        End If

                        pDEFeatureClass = pDEData
                        pFieldsEdit = pDEData.Fields
                        Dim pCloneFields As IClone
                        ' The input's fields are cloned before being changed, so the input layer's
                        ' own schema is never altered.
                        pCloneFields = pFieldsEdit
                        Dim pNewFieldsEdit As IFieldsEdit
                        pNewFieldsEdit = pCloneFields.Clone

                        Dim pDefaultsettings As IFields
                        pDefaultsettings = Nothing
                        ' One of two matched texts sends the clone to _ResetFieldsToDefault and
                        ' the other to _ResetFieldsToNone; any other first word puts an error on
                        ' the output parameter and stops the loop.
                        Select Case strOtherOptions
                            Case ModTextParser._ConvertedText(41110)
                                pDefaultsettings = _ResetFieldsToDefault(pNewFieldsEdit)
                            Case ModTextParser._ConvertedText(41129)
                                pDefaultsettings = _ResetFieldsToNone(pNewFieldsEdit)
                            Case Else
                                inputs.ReplaceError(intCounter, 2, Parameter.DisplayName & ModTextParser._ConvertedText(68409))
                                Exit For
                        End Select

                        ' A Nothing result from the reset helper keeps the unmodified clone.
                        If Not pDefaultsettings Is Nothing Then pNewFieldsEdit = pDefaultsettings

                        ' The integer field named by text 69028 is added only when it is missing,
                        ' so running validation again does not add it twice.
                        Dim IndexSamePointsDx As Long = pNewFieldsEdit.FindField(ModTextParser._ConvertedText(69028))
                        If IndexSamePointsDx = -1 Then
                            Dim myLevelIDField As IFieldEdit
                            myLevelIDField = New Field
                            myLevelIDField.Name = ModTextParser._ConvertedText(69028)
                            myLevelIDField.Type = esriFieldType.esriFieldTypeInteger
                            pNewFieldsEdit.AddField(myLevelIDField)
                        End If

                        ' The output's own value is cloned, not the input's, so its path and
                        ' workspace are kept while its shape type and fields are replaced.
                        pCloneFields = pValue
                        Dim pOutput As IGPValue
                        pOutput = pCloneFields.Clone
                        pDEFeatureClass = pOutput
                        pDEFeatureClass.ShapeType = esriGeometryType.esriGeometryPolygon
                        pDEData = pDEFeatureClass
                        pDEData.Fields = pNewFieldsEdit
                        pOutput = pDEData
                        ' Packing into ParameterValue writes the derived schema back into the
                        ' supplied values array, where ArcGIS reads it.
                        gpUtils.PackGPValue(pOutput, ParameterValue)


                    ' Indexes 2, 3 and 4 get no checks beyond InternalValidate.
                    Case cntNameField
                    Case cntAlreadyPolygon
                    Case cntOtherOptions

                    Case Else

                End Select

            Next intCounter

            Return inputs

        Catch
            ' Any exception is turned into a single error message wrapped in two converted texts,
            ' and the messages gathered so far are still returned.
            inputs.AddError(2, ModTextParser._ConvertedText(67432) & Err.Description & ModTextParser._ConvertedText(67439))
            Validate = inputs
        End Try
    End Function

    Private Sub Execute(ByVal paramvalues As IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As IGPEnvironmentManager, ByVal message As IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute
        Dim pInputLayer As IFeatureClass = Nothing
        Dim pQueryFilter As IQueryFilter = Nothing
        Dim pOutputFeatureClass As IFeatureClass
        Dim Parameter As IGPParameter
        Dim strOutput As String = String.Empty
        Dim strNameField As String
        Dim gpBool As IGPBoolean
        Dim bolAlreadyPolygon As Boolean
        Dim strOther As String
        Dim strMessage As String
        Dim pSettings As IGeoProcessorSettings

        Try
            etgw = New ETGW_Core
            ' During Execute the local parameter array holds the actual values, not the definitions.
            Dim [paramArray] As IArray = paramvalues


            Const cntInputLayer As Integer = 0
            Const cntOutput As Integer = 1
            Const cntNameField As Integer = 2
            Const cntAlreadyPolygon As Integer = 3
            Const cntOtherOptions As Integer = 4

            ' Each value is unpacked only when it is an IGPVariable, as happens in models, so
            ' plain values and model variables are both accepted.
            Parameter = [paramArray].Element(cntInputLayer)
            pValue = Parameter.Value
            If TypeOf pValue Is IGPVariable Then pValue = gpUtils.UnpackGPValue(pValue)
            ' Decoding fills pInputLayer and pQueryFilter; only the feature class is passed on to
            ' PointToPolygon.
            gpUtils.DecodeFeatureLayer(pValue, pInputLayer, pQueryFilter)
            Parameter = [paramArray].Element(cntOutput)
            pValue = Parameter.Value
            If Not TypeOf pValue Is IGPVariable Then
            Else
                pValue = gpUtils.UnpackGPValue(pValue)
            End If
            strOutput = pValue.GetAsText
            ' The environment manager is cast to IGeoProcessorSettings to read the overwrite
            ' setting.
            pSettings = envMgr

            ' When the output already exists, it is deleted with a warning if overwrite is on;
            ' otherwise an error is added and the run ends before any conversion.
            If gpUtils.Exists(pValue) = True Then
                If pSettings.OverwriteOutput = True Then
                    message.AddWarning(strOutput & ModTextParser._ConvertedText(68571))
                    gpUtils.Delete(pValue)
                Else
                    message.AddError(2, strOutput & ModTextParser._ConvertedText(68634))
                    Exit Sub
                End If
            End If

            Parameter = [paramArray].Element(cntNameField)
            pValue = Parameter.Value
            If Not TypeOf pValue Is IGPVariable Then
            Else
                pValue = gpUtils.UnpackGPValue(pValue)
            End If
            ' The field value is passed as plain text, and the same is done for index 4 below.
            strNameField = pValue.GetAsText
            Parameter = [paramArray].Element(cntAlreadyPolygon)
            pValue = Parameter.Value
            If Not TypeOf pValue Is IGPVariable Then
            Else
                pValue = gpUtils.UnpackGPValue(pValue)
            End If
            ' The optional flag is read through IGPBoolean, so index 3 must always carry a boolean
            ' value.
            gpBool = pValue
            bolAlreadyPolygon = gpBool.Value
            Parameter = [paramArray].Element(cntOtherOptions)
            pValue = Parameter.Value
            If Not TypeOf pValue Is IGPVariable Then
            Else
                pValue = gpUtils.UnpackGPValue(pValue)
            End If
            strOther = pValue.GetAsText

            ' strMessage starts empty and is added to the error text if the conversion returns
            ' nothing.
            strMessage = String.Empty

            ' All of the conversion work happens inside ETGW_Core.PointToPolygon; this method only
            ' gathers its arguments.
            pOutputFeatureClass = etgw.PointToPolygon(pInputLayer, strOutput, strNameField, bolAlreadyPolygon, strOther, strMessage)
            ' A Nothing result is the only failure signal checked here, and it is reported with
            ' strMessage appended.
            If pOutputFeatureClass Is Nothing Then
                message.AddError(2, ModTextParser._ConvertedText(69868) & strMessage)
                Exit Sub
            End If

        Catch
            ' Any exception while reading parameters or converting becomes one error holding
            ' Err.Description.
            message.AddError(2, ModTextParser._ConvertedText(69955) & Err.Description)
        End Try

    End Sub

#End Region

#Region "Command Line Tool Implementations"

#End Region

End Class
End Namespace
