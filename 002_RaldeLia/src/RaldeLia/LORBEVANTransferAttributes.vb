' An ArcGIS geoprocessing function builds a new polygon feature class from two polygon layers. The
' output keeps the first layer's fields and adds fields picked from the second layer, each with a
' merge mode. ParameterInfo defines four parameters in a fixed order: source polygons, target
' polygons, output class, and a field/mode table. Validate and Execute address these only by index
' 0 to 3. Validate runs while the user edits: it strips quotes, compares spatial references,
' tidies the field table and packs a predicted output schema into parameter 2. Execute decodes the
' same values, handles an existing output and hands the transfer to
' _etgwCS.TransferPolygonAttributes. _inputs and _parameterInfo are state shared between these
' calls.
Imports ESRI.ArcGIS.esriSystem

Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing

Namespace RaldeLia
Public Class LORBEVANTransferAttributes
    Implements IGPFunction
    ''' <summary>
    ''' Scratch holder for the parameter value currently being unpacked. Validate and Execute
    ''' overwrite it for every index, so it carries nothing between calls. In Validate's case 3 it
    ''' is still the field/mode value table unpacked for index 3.
    ''' </summary>
    Private _inputs As IGPValue
    ''' <summary>
    ''' Filled on the first Validate call. Execute replaces it with the runtime values and clears
    ''' it when it finishes.
    ''' </summary>
    Private _parameterInfo As IArray
    ''' <summary>
    ''' Created once in the constructor and used for all unpacking, decoding, existence checks,
    ''' deletion and packing of parameter values.
    ''' </summary>
    Private _gpUtilities As GPUtilities
    ''' <summary>
    ''' Assigned in IsLicensed and again at the start of Execute, so Execute does not depend on
    ''' IsLicensed having run first.
    ''' </summary>
    Private _etgwCS As etgw_100_92.ETGW_Core
    Public Sub New()
        _gpUtilities = New GPUtilities()
    End Sub

    Public ReadOnly Property DisplayName() As String Implements IGPFunction.DisplayName
        Get
            Return "Transfer Attributes"
        End Get
    End Property
    Public ReadOnly Property FullName() As IName Implements IGPFunction.FullName
        Get
            ' The factory helper looks up the function name with a fixed index.
            Return CType(GPFunctionFactoryHelper.GetFunctionName(40), IName)
        End Get
    End Property
    Public ReadOnly Property HelpContext() As Integer Implements IGPFunction.HelpContext
        Get
            Return 3030
        End Get
    End Property
    Public ReadOnly Property HelpFile() As String Implements IGPFunction.HelpFile
        Get
            ' Built relative to the running application's folder, so the page resolves only where
            ' that relative folder layout exists.
            Return My.Application.Info.DirectoryPath + "\..\DeveloperKit10.0\Help\gp\LORBEVANTransferAttributes.htm"
        End Get
    End Property
    Public ReadOnly Property MetadataFile() As String Implements IGPFunction.MetadataFile
        Get
            Return "ETGPLM.xml"
        End Get
    End Property
    Public ReadOnly Property Name() As String Implements IGPFunction.Name
        Get
            Return "LORBEVANTransferAttributes"
        End Get
    End Property
    Public ReadOnly Property DialogCLSID() As UID Implements IGPFunction.DialogCLSID
        Get
            Return Nothing
        End Get
    End Property
    Public Function GetRenderer(ByVal pParam As IGPParameter) As Object Implements IGPFunction.GetRenderer
        Return Nothing
    End Function
    Public Function IsLicensed() As Boolean Implements IGPFunction.IsLicensed
        _etgwCS = New etgw_100_92.ETGW_CoreClass
        ' Licensing is true only when ET_Torbi returns exactly 101 for the fixed argument; any
        ' other result reports the tool as unlicensed.
        If _etgwCS.ET_Torbi(552988) = 101 Then
            Return True
        End If
        Return False
    End Function
    Public ReadOnly Property ParameterInfo() As IArray Implements IGPFunction.ParameterInfo
        Get
            ' Builds a fresh array on every read. The order of Add calls fixes the indices 0 to 3
            ' that Validate's Select Case and Execute's Element calls rely on. Any exception
            ' yields Nothing, which Validate then hands straight to InternalValidate.
            Try
                Dim paramVarID As IArray
                Dim parameterArray As IArray
                Dim parameter As IGPParameterEdit
                Dim featureUID As New UIDClass
                featureUID.Value = "esriGeoDatabase.Feature"
                'create the parameters for your function
                parameterArray = New ArrayClass()
                'Feature Class Input
                parameter = New GPParameter
                Dim featureClassDomain As IGPFeatureClassDomain
                featureClassDomain = New GPFeatureClassDomain
                ' Limits the source layer picker to polygon layers. The target layer below gets
                ' the same restriction.
                featureClassDomain.AddType(esriGeometryType.esriGeometryPolygon)
                parameter.DataType = New GPFeatureLayerType
                parameter.Domain = featureClassDomain
                parameter.Value = New GPFeatureLayer
                parameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                parameter.DisplayName = "Quelle Polygone"
                parameter.Enabled = True
                parameter.Name = "Input_Polygons"
                parameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                parameterArray.Add(parameter)
                'intersect Feature Class
                parameter = New GPParameter
                Dim polyClassDomain As IGPFeatureClassDomain
                polyClassDomain = New GPFeatureClassDomain
                polyClassDomain.AddType(esriGeometryType.esriGeometryPolygon)
                parameter.DataType = New GPFeatureLayerType
                parameter.Domain = polyClassDomain
                parameter.Value = New GPFeatureLayer
                parameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                parameter.DisplayName = "Zielpolygone"
                parameter.Enabled = True
                parameter.Name = "Intersection_Polygons"
                parameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                parameterArray.Add(parameter)
                'Output feature class
                parameter = New GPParameter
                ' Declared as a data-element feature class with no fields. Validate's case 3 fills
                ' in its shape type and schema.
                parameter.DataType = New DEFeatureClassType
                parameter.Value = New DEFeatureClass
                parameter.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                parameter.DisplayName = "Ausgabefeatureklasse"
                parameter.Enabled = True
                parameter.Name = "Output_Feature_Class"
                parameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                parameterArray.Add(parameter)
                ' Merge Mode
                parameter = New GPParameter

                Dim merge_mode_domain As IGPCodedValueDomain
                Dim returnValueTableDomain As IGPCompositeDomain

                Dim DomainID As New UID
                DomainID.Value = "esriEditing.ControlPoint"

                ' Add Coded Values to domain
                merge_mode_domain = New GPCodedValueDomain
                ' These are the allowed merge modes. Validate writes "None" back into rows whose
                ' mode is empty or whose field is not numeric.
                With merge_mode_domain
                    .AddStringCode("First", "First")
                    .AddStringCode("Random", "Random")
                    .AddStringCode("None", "None")
                End With

                ' Filters the field column to numeric and string field types. It is combined with
                ' the merge mode codes into the composite domain assigned to this parameter
                ' further down.
                Dim domain_field_types As IGPFieldDomain
                domain_field_types = New GPFieldDomain
                With domain_field_types
                    .AddType(esriFieldType.esriFieldTypeDouble)
                    .AddType(esriFieldType.esriFieldTypeInteger)
                    .AddType(esriFieldType.esriFieldTypeSingle)
                    .AddType(esriFieldType.esriFieldTypeString)
                    .AddType(esriFieldType.esriFieldTypeSmallInteger)
                    .AddType(esriFieldType.esriFieldTypeString)
                End With

                returnValueTableDomain = New GPCompositeDomain
                With returnValueTableDomain
                    .AddDomain(domain_field_types)
                    .AddDomain(merge_mode_domain)
                End With

                'Need to create a ValueTableDomain to store the different columns and datatypes
                Dim vtt_1 As IGPValueTableType
                Dim fieldDataType As IGPDataType
                Dim StringTypeField As IGPDataType
                ' Two columns: column 0 is the field and column 1 is the merge mode as text.
                ' Validate and Execute both read rows with GetValue(row, 0) and GetValue(row, 1)
                ' in this order.
                vtt_1 = New GPValueTableType
                With vtt_1
                    fieldDataType = New FieldType
                    .AddDataType(fieldDataType, "Nur Feld", 10, DomainID)
                    StringTypeField = New GPStringType
                    .AddDataType(StringTypeField, "Typ Liste abfragen", 10, DomainID)
                End With
                parameter.DataType = vtt_1

                Dim vtlt As IGPValueTable
                ' The value table declares the same two data types in the same order as vtt_1, so
                ' its rows line up with the columns shown in the dialog.
                vtlt = New GPValueTable
                With vtlt
                    .AddDataType(fieldDataType)
                    .AddDataType(StringTypeField)
                End With

                'Set the value of the value table as the one defined above
                parameter.Value = vtlt
                parameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                parameter.DisplayName = "Felder und Zusammenführungsmodus"
                parameter.Enabled = True
                ' The field column lists the fields of the target polygons. This is why Validate
                ' looks the chosen names up in the target layer's fields.
                parameter.AddDependency("Intersection_Polygons")
                parameter.Name = "Attribut_Field_Value_Pair"
                parameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                parameter.ControlCLSID = featureUID
                'Set the domain of the value table
                parameter.Domain = returnValueTableDomain
                parameterArray.Add(parameter)
                paramVarID = parameterArray
                Return paramVarID
            Catch
                Return Nothing
            End Try
        End Get
    End Property
    Public Function Validate(ByVal paramvalues As IArray, ByVal updateValues As Boolean, ByVal envMgr As IGPEnvironmentManager) As IGPMessages Implements IGPFunction.Validate
        Dim inFeatureClass As IFeatureClass = Nothing
        Dim intersectFC As IFeatureClass = Nothing
        Dim fc_dataset_input As IGeoDataset
        Dim fc_dataset_intersect As IGeoDataset
        Dim sr_input As ISpatialReference
        Dim sr_intersect As ISpatialReference
        Dim outputFeatureClass As String = Nothing
        Dim pFieldsEdit As IFieldsEdit
        Dim pFields As IFields
        Dim Clone As IClone
        Dim outputFieldClassName As String

        ' QUICK CHECK OF PARAMETER
        Dim parameters As IGPMessages
        parameters = New GPMessages

        Try
            ' Built on first use. Execute sets it to Nothing when it finishes, so the next
            ' Validate rebuilds the definitions.
            If Me._parameterInfo Is Nothing Then
                ' call to get values
                Me._parameterInfo = Me.ParameterInfo
            End If
            ' check for empty or missing required values
            parameters = _gpUtilities.InternalValidate(Me._parameterInfo, paramvalues, updateValues, True, envMgr)

            ' SPATIAL REFERENCE CHECKS
            'Second check that input and intersection feature classes are in same coordinate system
            ' If not return an error into the GP Message
            Dim parameter As IGPParameter
            Dim pval As IGPParameter

            ' InternalValidate returns one message per parameter, and the loop addresses them with
            ' i through GetMessage, ReplaceError and ReplaceMessage. paramvalues must hold at
            ' least as many elements as there are definitions.
            For i = 0 To Me._parameterInfo.Count - 1

                parameter = Me._parameterInfo.Element(i)
                ' paramvalues holds the user's current values and _parameterInfo holds the
                ' definitions, both at the same index.
                pval = paramvalues.Element(i)

                ' Unpack Values
                _inputs = _gpUtilities.UnpackGPValue(pval)
                Dim paramMessages As IGPMessage
                paramMessages = parameters.GetMessage(i)

                'Continuing cell by cell
                If Not _inputs.IsEmpty() Then

                    ' Cases run in index order within one pass. Case 1 can therefore compare
                    ' against inFeatureClass decoded in case 0, and case 3 rereads parameters 0 to
                    ' 2 from paramvalues. An empty value skips its case, so an empty source layer
                    ' leaves inFeatureClass Nothing and the spatial check does not run.
                    Select Case i

                        Case 0

                            If _gpUtilities.Exists(_inputs) Then

                                Dim strPath As String = _inputs.GetAsText
                                ' A path containing a double-quote character is unqualified and
                                ' written back into the value before decoding, so
                                ' DecodeFeatureLayer sees the stripped path.
                                If strPath.Contains(ChrW(34)) Then
                                    strPath = GPFieldHelper.Unqualify(strPath)
                                    Dim status As IGPMessage = _inputs.SetAsText(strPath)
                                End If

                                ' Fills inFeatureClass by reference for use in case 1 of this same
                                ' pass.
                                _gpUtilities.DecodeFeatureLayer(_inputs, inFeatureClass, Nothing)

                            End If

                        Case 1
                            'We test everytime that the datasets exists

                            If _gpUtilities.Exists(_inputs) Then

                                Dim strPath As String = _inputs.GetAsText
                                If strPath.Contains(ChrW(34)) Then
                                    strPath = GPFieldHelper.Unqualify(strPath)
                                    _inputs.SetAsText(strPath)
                                End If

                                _gpUtilities.DecodeFeatureLayer(_inputs, intersectFC, Nothing)

                                'check if the coordinate system of each dataset is the same 
                                If Not inFeatureClass Is Nothing Then
                                    fc_dataset_input = inFeatureClass
                                    sr_input = fc_dataset_input.SpatialReference

                                    fc_dataset_intersect = intersectFC
                                    sr_intersect = fc_dataset_intersect.SpatialReference

                                    ' Runs only after the source class was decoded in case 0. A
                                    ' mismatch puts an error of code 2 on the target layer's
                                    ' message (index 1), not on the source layer.
                                    If Not SpatialReferences.ExtentOfSpatialReferencesEqual(sr_input, sr_intersect) Then
                                        parameters.ReplaceError(i, 2, GetString("spatialReferanceCheck"))
                                    End If
                                End If
                            End If
                        Case 2
                            ' Case 2 only derives the class name from the output path. Case 3
                            ' derives it again from paramvalues, so this value is replaced there
                            ' whenever the table is not empty.
                            outputFeatureClass = _inputs.GetAsText
                            If outputFeatureClass.Contains(ChrW(34)) Then
                                outputFeatureClass = GPFieldHelper.Unqualify(outputFeatureClass)
                            End If
                            outputFieldClassName = GPFieldHelper.GetFeatureClassNameFromPath(outputFeatureClass)

                        Case 3
                            Dim inputFeature As IGPParameter
                            Dim intersectFeature As IGPParameter
                            Dim outputFeature As IGPParameter
                            Dim DETableGPValue As IGPValue
                            Dim intersectGPValue As IGPValue
                            Dim outputGPValue As IGPValue
                            Dim DETable As IDETable
                            Dim DEPolygonClass As IDEFeatureClass
                            Dim outputFeatureClassName As String
                            inputFeature = paramvalues.Element(0)
                            intersectFeature = paramvalues.Element(1)
                            outputFeature = paramvalues.Element(2)

                            ' DETableGPValue comes from parameter 0, the source polygons.
                            ' intersectGPValue comes from parameter 1, the target polygons.
                            DETableGPValue = _gpUtilities.UnpackGPValue(inputFeature)
                            intersectGPValue = _gpUtilities.UnpackGPValue(intersectFeature)
                            outputGPValue = _gpUtilities.UnpackGPValue(outputFeature)
                            outputFeatureClassName = outputGPValue.GetAsText
                            If outputFeatureClassName.Contains(ChrW(34)) Then
                                outputFeatureClassName = GPFieldHelper.Unqualify(outputFeatureClassName)
                            End If
                            outputFieldClassName = GPFieldHelper.GetFeatureClassNameFromPath(outputFeatureClassName)

                            ' If the source table cannot be decoded, the loop ends. No schema is
                            ' packed and the messages gathered so far are returned.
                            DETable = _gpUtilities.DecodeDETable(DETableGPValue)
                            If DETable Is Nothing Then
                                Exit For
                            End If
                            Dim intersectTable2 As IDETable
                            intersectTable2 = _gpUtilities.DecodeDETable(intersectGPValue)

                            pFieldsEdit = DETable.Fields
                            pFields = intersectTable2.Fields

                            ' The source fields are cloned, so fields added to the output schema
                            ' below do not change the source table's own field set.
                            Clone = CType(pFieldsEdit, IClone)
                            pFieldsEdit = Clone.Clone

                            ' Get the GPValue table
                            Dim gpValueTable As IGPValueTable
                            gpValueTable = CType(_inputs, IGPValueTable)
                            Dim col1 As Integer
                            Dim ite As Integer

                            Dim concatenatedDataTypes As String
                            concatenatedDataTypes = String.Empty
                            Dim fieldDataTypePairs As New Dictionary(Of String, String)

                            ite = 0
                            ' A While loop is used because rows are removed while iterating. After
                            ' RemoveRecord, the ite -= 1 and the ite += 1 at the bottom revisit
                            ' the same index, which now holds the next row. Example: rows A, B, A.
                            ' At ite 2 the name A is already recorded, so row 2 is removed and ite
                            ' goes to 1, then 2. RecordCount is now 2, so the loop ends.
                            Do While ite < gpValueTable.RecordCount
                                Dim valueFieldName As IGPValue
                                valueFieldName = gpValueTable.GetValue(ite, 0)

                                If Not valueFieldName.IsEmpty() Then

                                    Dim pFieldName As String
                                    pFieldName = valueFieldName.GetAsText

                                    ' Names are looked up in the target polygons' fields. A row
                                    ' naming a field that is not there is removed in the Else
                                    ' branch.
                                    col1 = pFields.FindField(pFieldName)

                                    If col1 <> -1 Then

                                        Dim newValue As IGPValue
                                        newValue = gpValueTable.GetValue(ite, 1)

                                        Dim field As IField
                                        field = pFields.Field(col1)

                                        Dim valueTable As IGPString
                                        valueTable = New GPString

                                        ' An empty mode becomes "None" in the table and this
                                        ' parameter's message is cleared. Execute skips rows whose
                                        ' mode is empty, so filling in "None" keeps such a row in
                                        ' the run.
                                        If newValue.IsEmpty Then
                                            valueTable.Value = "None"

                                            gpValueTable.SetValue(ite, 1, valueTable)
                                            parameters.ReplaceMessage(i, "")
                                        Else

                                            concatenatedDataTypes = newValue.GetAsText

                                            ' esriFieldType numbers SmallInteger, Integer, Single
                                            ' and Double as 0 to 3. Any higher value, such as
                                            ' String (4), is non-numeric, and its mode is forced
                                            ' to "None". For example, a String field set to
                                            ' "First" becomes "None" and its message is cleared.
                                            If field.Type > 3 Then
                                                If concatenatedDataTypes <> "None" Then
                                                    concatenatedDataTypes = "None"
                                                    valueTable.Value = "None"

                                                    gpValueTable.SetValue(ite, 1, valueTable)
                                                    parameters.ReplaceMessage(i, "")
                                                End If
                                            End If

                                        End If

                                        ' The first row for a field name wins. Later rows naming
                                        ' the same field are removed and revisited by the index
                                        ' step-back.
                                        If fieldDataTypePairs.ContainsKey(pFieldName) Then
                                            gpValueTable.RemoveRecord(ite)
                                            ite -= 1
                                        Else
                                            fieldDataTypePairs.Add(pFieldName, concatenatedDataTypes)
                                        End If

                                    Else
                                        gpValueTable.RemoveRecord(ite)
                                        ite -= 1
                                    End If
                                End If
                                ite += 1
                            Loop

                            Dim outPFields As IFields = Nothing
                            ' The name part of the output path selects how the output schema is
                            ' derived. "nooverride" uses SetOutPutFields and "ignorelength" uses
                            ' SetOutPutFieldsNoLength. Any other name puts an error on this
                            ' parameter and ends the pass without packing a schema.
                            Select Case outputFieldClassName
                                Case "nooverride"

                                    outPFields = GPFieldHelper.SetOutPutFields(CType(pFieldsEdit, IFields))
                                    Exit Select

                                Case "ignorelength"

                                    outPFields = GPFieldHelper.SetOutPutFieldsNoLength(CType(pFieldsEdit, IFields))

                                Case Else
                                    parameters.ReplaceError(i, 2, parameter.DisplayName + GetString("overrideValueError"))
                                    Exit For
                            End Select

                            If Not outPFields Is Nothing Then

                                pFieldsEdit = outPFields

                            End If

                            Dim aliasToName As New Dictionary(Of String, String)
                            Dim pFields2 As IFields

                            ' FindCoOwnerFields may return a replacement field set and fills
                            ' aliasToName. The loop below indexes aliasToName with every field
                            ' name, so a name missing there throws, and the Catch reports it as a
                            ' validation failure.
                            pFields2 = GPFieldHelper.FindCoOwnerFields(pFields, aliasToName)

                            If Not pFields2 Is Nothing Then
                                pFields = pFields2
                            End If

                            ' Adds each target field that was selected in the table to the output
                            ' schema. Geometry and OID fields are skipped, as is any name already
                            ' present from the source fields, so the source's definition wins on a
                            ' name clash.
                            For arc_index = 0 To pFields.FieldCount - 1

                                Dim fieldEdit As IField
                                fieldEdit = pFields.Field(arc_index)
                                If Not fieldDataTypePairs.ContainsKey(aliasToName(fieldEdit.Name)) Then
                                    Continue For
                                End If
                                If fieldEdit.Type = esriFieldType.esriFieldTypeGeometry OrElse fieldEdit.Type = esriFieldType.esriFieldTypeOID Then
                                    Continue For
                                End If

                                If pFieldsEdit.FindField(fieldEdit.Name) = -1 Then

                                    Clone = CType(fieldEdit, IClone)
                                    pFieldsEdit.AddField(CType(Clone.Clone, IField))
                                End If
                            Next

                            ' The output value is cloned before its shape type and fields are set.
                            ' It is then packed back into parameter 2, so the dialog and following
                            ' tools see the predicted polygon schema before the tool runs.
                            Clone = CType(outputGPValue, IClone)
                            outputGPValue = CType(Clone.Clone, IGPValue)
                            DEPolygonClass = CType(outputGPValue, IDEFeatureClass)
                            DEPolygonClass.ShapeType = esriGeometryType.esriGeometryPolygon
                            DETable = DEPolygonClass
                            DETable.Fields = pFieldsEdit
                            outputGPValue = DETable
                            _gpUtilities.PackGPValue(outputGPValue, outputFeature)

                    End Select
                End If
            Next i

            Return parameters

        Catch

            ' Any exception becomes one error of code 2, with Err.Description placed between two
            ' resource strings. The messages gathered before the failure are still returned.
            parameters.AddError(2, String.Concat(GetString("validationFailure"), Err.Description, GetString("functionFailed")))
            Return parameters

        End Try
    End Function

    Public Sub Execute(ByVal paramvalues As IArray, ByVal trackcancel As ITrackCancel, ByVal envMgr As IGPEnvironmentManager, ByVal message As IGPMessages) Implements IGPFunction.Execute
        Dim inFeatureClass As IFeatureClass = Nothing
        Dim intersectFC As IFeatureClass = Nothing

        Dim InputAppendFields As Object

        Dim outFeature As String

        Try

            _etgwCS = New etgw_100_92.ETGW_CoreClass

            ' Get the value of the input feature class
            _parameterInfo = paramvalues
            ' get the value of the input feature class
            Dim pararGPParameter As IGPParameter
            ' From here on, _parameterInfo holds the runtime values, not definitions. Each of the
            ' four values is unpacked first when it arrives as a variable, so the same decoding
            ' works for direct and variable input.
            pararGPParameter = _parameterInfo.Element(0)
            _inputs = pararGPParameter.Value
            If TypeOf _inputs Is IGPVariable Then
                _inputs = _gpUtilities.UnpackGPValue(_inputs)
            End If
            _gpUtilities.DecodeFeatureLayer(_inputs, inFeatureClass, Nothing)

            ' get the value of the intersect feature class
            pararGPParameter = _parameterInfo.Element(1)
            _inputs = pararGPParameter.Value

            If TypeOf _inputs Is IGPVariable Then
                _inputs = _gpUtilities.UnpackGPValue(_inputs)
            End If

            _gpUtilities.DecodeFeatureLayer(_inputs, intersectFC, Nothing)

            ' for argument checking we use IGPValue to deal with variants and data elements uniformly
            pararGPParameter = _parameterInfo.Element(2)
            _inputs = pararGPParameter.Value
            If TypeOf _inputs Is IGPVariable Then
                _inputs = _gpUtilities.UnpackGPValue(_inputs)
            End If

            outFeature = _inputs.GetAsText

            ' envMgr is read through IGeoProcessorSettings only to learn the overwrite setting.
            Dim gps As IGeoProcessorSettings = envMgr

            ' An existing output is deleted with a warning when overwriting is allowed. Otherwise
            ' an error is added and the run stops; the Finally block still clears _parameterInfo.
            If _gpUtilities.Exists(_inputs) Then
                If gps.OverwriteOutput Then
                    message.AddWarning(outFeature & GetString("deletingFeatureclass"))
                    _gpUtilities.Delete(_inputs)
                Else
                    message.AddError(2, outFeature & GetString("ExistAlreadly"))
                    Exit Sub
                End If
            End If

            pararGPParameter = _parameterInfo.Element(3)
            _inputs = pararGPParameter.Value
            If TypeOf _inputs Is IGPVariable Then
                _inputs = _gpUtilities.UnpackGPValue(_inputs)
            End If

            ' A late-bound object collects field/mode pairs. Rows with an empty field or an empty
            ' mode are not added.
            InputAppendFields = CreateObject("System.Data.DataSet")

            Dim gpValueTable As IGPValueTable
            gpValueTable = _inputs
            ' Loop through the Value Table
            Dim ite As Integer

            For ite = 0 To gpValueTable.RecordCount - 1

                Dim pValueName As IGPValue
                pValueName = gpValueTable.GetValue(ite, 0)
                If pValueName.IsEmpty = False Then

                    Dim pFieldName As String

                    pFieldName = pValueName.GetAsText

                    Dim pValue As IGPValue
                    pValue = gpValueTable.GetValue(ite, 1)
                    If Not pValue.IsEmpty Then
                        Dim pValueString As String
                        pValueString = pValue.GetAsText
                        ' A field name is appended only when the Contains call reports it absent,
                        ' so repeated names after the first are skipped.
                        If Not InputAppendFields.Contains(pFieldName) Then
                            InputAppendFields.Append(pFieldName, pValueString)
                        End If
                    End If
                End If
            Next ite

            Dim rrWrongBestilling As String
            rrWrongBestilling = String.Empty

            Dim rcCreated As IFeatureClass
            ' The transfer itself is delegated. It receives the decoded source and target classes,
            ' the output path text, the collected pairs and the string rrWrongBestilling.
            rcCreated = _etgwCS.TransferPolygonAttributes(inFeatureClass, intersectFC, outFeature, InputAppendFields, rrWrongBestilling)

            ' A Nothing result counts as failure, and the text in rrWrongBestilling is appended to
            ' the error.
            If rcCreated Is Nothing Then
                message.AddError(2, GetString("FuncFailed") + rrWrongBestilling)
                Exit Sub
            End If

        Catch
            ' Any exception from decoding, deletion or the transfer becomes one error of code 2
            ' carrying Err.Description.
            message.AddError(2, GetString("anError") + Err.Description)

        Finally
            ' Cleared in every case, including the early Exit Sub paths. The next Validate then
            ' rebuilds definitions through ParameterInfo instead of reading runtime values as
            ' definitions.
            _parameterInfo = Nothing
        End Try

    End Sub

End Class
End Namespace
