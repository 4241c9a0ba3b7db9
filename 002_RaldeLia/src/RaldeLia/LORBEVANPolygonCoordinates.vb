' Defines a geoprocessing tool that takes a polygon feature layer and a set of options and passes
' the layer's feature class, with those options, to etPolygonCoordinate. ParameterInfo builds six
' parameters in a fixed order, and Validate and Execute both read them by position, so that order
' is a contract between the three. Validate runs the standard checks, tidies the input layer path,
' clones the input into the derived output and adds up to two fields to it, so the output schema
' shows before the tool runs. Execute reads the same positions, fills defaults for empty optional
' values and reports any failure through the message list. The field pInputfc is reused as scratch
' by both methods, so it only ever holds the last value read.
Imports ESRI.ArcGIS
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing
Imports cyvovo_100_92


Namespace RaldeLia
''' <summary>
''' Exposes the tool to the geoprocessing framework through IGPFunction; every member of the
''' interface is implemented privately and reached only through that interface.
''' </summary>
Public Class LORBEVANPolygonCoordinates
    Implements IGPFunction

    ''' <summary>
    ''' Scratch holder for whichever parameter value is being read; each step in Validate and
    ''' Execute overwrites it, so its content is meaningful only just after assignment.
    ''' </summary>
    Private pInputfc As IGPValue
    ''' <summary>
    ''' Parameter definitions cached by Validate on its first call, so later validations reuse one
    ''' array rather than rebuilding it.
    ''' </summary>
    Private pGPParameterInfoArray As IArray
    ''' <summary>
    ''' Shared helper for unpacking, packing, existence checks and decoding of layers and tables;
    ''' created once in the constructor and used by both Validate and Execute.
    ''' </summary>
    Private pGPUtilities As GPUtilities
    ''' <summary>
    ''' Replaced with a new instance at the start of each Execute.
    ''' </summary>
    Private pCYVOVOCore As CYVOVO_Core

    ''' <summary>
    ''' The helper must exist before the framework calls Validate or Execute, so it is created here.
    ''' </summary>
    Public Sub New()
        pGPUtilities = New GPUtilities
    End Sub

#Region "IGPFunction Methods"
    Private ReadOnly Property IGPFunction_DisplayName() As String Implements IGPFunction.DisplayName
        Get
            Return RaldeLia.rstr(18776)
        End Get
    End Property
    ''' <summary>
    ''' The name object comes from GetFunctionName with the fixed argument 43, cast to IName.
    ''' </summary>
    Private ReadOnly Property IGPFunction_FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            Return CType(GetFunctionName(43), IName)
        End Get
    End Property
    Private ReadOnly Property IGPFunction_HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            Return 3060
        End Get
    End Property
    ''' <summary>
    ''' Built by appending a resource string to the extension's install directory, so the help path
    ''' follows wherever the extension is installed.
    ''' </summary>
    Private ReadOnly Property IGPFunction_HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            Return gCYVOVOExtension.Info.DirectoryPath & RaldeLia.rstr(46447)
        End Get
    End Property
    Private ReadOnly Property IGPFunction_MetadataFile() As String Implements IGPFunction.MetadataFile
        Get
            Return RaldeLia.rstr(78043)
        End Get
    End Property
    Private ReadOnly Property IGPFunction_Name() As String Implements IGPFunction.Name
        Get
            Return RaldeLia.rstr(3390)
        End Get
    End Property
    ''' <summary>
    ''' Returning Nothing leaves the framework to show its standard parameter dialog.
    ''' </summary>
    Private ReadOnly Property IGPFunction_DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements IGPFunction.DialogCLSID
        Get
            Return Nothing
        End Get
    End Property
    Private Function IGPFunction_GetRenderer(ByVal pParam As IGPParameter) As Object Implements IGPFunction.GetRenderer
        Return Nothing
    End Function
    ''' <summary>
    ''' Reports the tool as licensed unconditionally; no license check is made here.
    ''' </summary>
    Private Function IGPFunction_IsLicensed() As Boolean Implements IGPFunction.IsLicensed
        Return True
    End Function
    ''' <summary>
    ''' Returns Nothing if building any parameter throws, so callers get either all six definitions
    ''' or none.
    ''' </summary>
    Private ReadOnly Property IGPFunction_ParameterInfo() As IArray Implements IGPFunction.ParameterInfo
        Get
            Try
                Dim pParams As IArray = New ESRI.ArcGIS.esriSystem.Array
                Dim pWSF As IGPFeatureClassDomain
                Dim pParameter7 As IGPParameterEdit = New Geoprocessing.GPParameter
                pWSF = New GPFeatureClassDomain
                ' Restricts the input layer to polygon geometry.
                With pWSF
                    .AddType(esriGeometryType.esriGeometryPolygon)
                End With

                With pParameter7
                    .DataType = New Geoprocessing.GPFeatureLayerType
                    .Domain = pWSF
                    .Value = New Geoprocessing.GPFeatureLayer
                    .Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    .DisplayName = RaldeLia.rstr(67215)
                    .Name = RaldeLia.rstr(67242)
                    .Enabled = True
                    .ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                End With
                pParams.Add(pParameter7)

                ' Parameter 1 is required and limited to two resource strings or an empty entry;
                ' its text becomes the prefix of the output field names in Validate.
                Dim pParameter0 As IGPParameterEdit = New Geoprocessing.GPParameter
                With pParameter0
                    .DataType = New Geoprocessing.GPStringType
                    .Value = New Geoprocessing.GPString
                    .Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    .DisplayName = RaldeLia.rstr(78098)
                    .Enabled = True
                    .Name = RaldeLia.rstr(78131)
                    .ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                    ' The dependency name must equal the name given to parameter 0, or the
                    ' framework cannot link this choice to the input layer.
                    .AddDependency(RaldeLia.rstr(67242))
                    Dim pCodeD As IGPCodedValueDomain = New GPCodedValueDomain
                    pCodeD.AddStringCode(RaldeLia.rstr(7500), RaldeLia.rstr(7500))
                    pCodeD.AddStringCode(RaldeLia.rstr(7489), RaldeLia.rstr(7489))
                    pCodeD.AddStringCode(String.Empty, String.Empty)
                    .Domain = pCodeD
                End With
                pParams.Add(pParameter0)

                ' Parameter 2 is optional and picks which pair of fields Validate adds and which
                ' value Execute passes on as vGr.
                Dim pParameter1 As IGPParameterEdit = New Geoprocessing.GPParameter
                With pParameter1
                    .DataType = New Geoprocessing.GPStringType
                    .Value = New Geoprocessing.GPString
                    .Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    .DisplayName = RaldeLia.rstr(74928)
                    .Enabled = True
                    .Name = RaldeLia.rstr(74953)
                    .ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                    .AddDependency(RaldeLia.rstr(67242))
                    Dim pCodeD As IGPCodedValueDomain = New GPCodedValueDomain
                    pCodeD.AddStringCode(RaldeLia.rstr(6353), RaldeLia.rstr(6353))
                    pCodeD.AddStringCode(RaldeLia.rstr(6491), RaldeLia.rstr(6491))
                    pCodeD.AddStringCode(RaldeLia.rstr(77598), RaldeLia.rstr(77598))
                    pCodeD.AddStringCode(String.Empty, String.Empty)
                    .Domain = pCodeD
                End With
                pParams.Add(pParameter1)

                ' Parameter 3 is optional; Execute turns its text into an integer, using 2 when it
                ' is empty.
                Dim pParameter2 As IGPParameterEdit = New Geoprocessing.GPParameter
                With pParameter2
                    .DataType = New Geoprocessing.GPDoubleType
                    .Value = New Geoprocessing.GPDouble
                    .Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    .DisplayName = RaldeLia.rstr(77645)
                    .Enabled = True
                    .Name = RaldeLia.rstr(77744)
                    .ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                    Dim ptdomain As IGPNumericDomain = New GPNumericDomain
                    With ptdomain
                        .AllowEmpty = False
                        .LowLimit = 0
                        .LowLimitInclusive = True
                        ' Together with LowLimit 0 and LowLimitInclusive, this bounds the value to
                        ' 0 through 8, both ends allowed.
                        .SetHighLimit(True, 8)
                    End With
                    .Domain = ptdomain
                End With
                pParams.Add(pParameter2)

                ' Parameter 4 is optional and is read in Execute as a GPBoolean.
                Dim pParameter8 As IGPParameterEdit = New Geoprocessing.GPParameter
                With pParameter8
                    .DataType = New Geoprocessing.GPBooleanType
                    .Value = New Geoprocessing.GPBoolean
                    .Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    .DisplayName = RaldeLia.rstr(77763)
                    .Enabled = True
                    .Name = RaldeLia.rstr(77876)
                    .ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                End With
                pParams.Add(pParameter8)

                ' Parameter 5 is derived: the user never sets it, and Validate fills it with the
                ' cloned and extended input schema.
                Dim pParameter5 As IGPParameterEdit = New Geoprocessing.GPParameter
                With pParameter5
                    .DataType = New Geoprocessing.GPFeatureLayerType
                    .Value = New Geoprocessing.GPFeatureLayer
                    .Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                    .DisplayName = RaldeLia.rstr(67611)
                    .Enabled = True
                    .Name = RaldeLia.rstr(67652)
                    .ParameterType = esriGPParameterType.esriGPParameterTypeDerived
                End With
                pParams.Add(pParameter5)

                Return pParams
            Catch
                Return Nothing
            End Try
        End Get
    End Property
    ''' <summary>
    ''' Runs the framework's standard checks, then walks the parameters in order; the step at index
    ''' 2 depends on state set at indexes 0 and 1, so the loop must stay sequential.
    ''' </summary>
    Private Function IGPFunction_Validate(ByVal paramvalues As IArray, ByVal updateValues As Boolean, ByVal envMgr As IGPEnvironmentManager) As IGPMessages Implements IGPFunction.Validate
        Dim pMessages As IGPMessages = New GPMessages
        Dim pInputValue As IGPValue = Nothing
        Dim pParam As IGPParameter
        Dim pGPParam As IGPParameter
        Dim idx As Integer
        Dim pInputfd As String = String.Empty
        Dim pOutputfc As IClone = Nothing
        Dim pOutputValue As IGPValue = Nothing

        Try
            ' Builds the definitions lazily on first use; if ParameterInfo failed and returned
            ' Nothing, the Count call below throws and the Catch reports it.
            If pGPParameterInfoArray Is Nothing Then
                pGPParameterInfoArray = IGPFunction_ParameterInfo
            End If
            ' InternalValidate returns one message per parameter, which is why the loop can fetch
            ' pMessages by the same index.
            pMessages = pGPUtilities.InternalValidate(pGPParameterInfoArray, paramvalues, updateValues, True, envMgr)
            For idx = 0 To pGPParameterInfoArray.Count - 1
                pParam = pGPParameterInfoArray.Element(idx)
                pGPParam = paramvalues.Element(idx)

                ' Unpacks each value so that model variables are handled the same way as directly
                ' entered values.
                pInputfc = pGPUtilities.UnpackGPValue(pGPParam)
                Dim pmessage As IGPMessage = pMessages.GetMessage(idx)
                If idx = 0 Then
                    If Not pInputfc.IsEmpty Then
                        If pGPUtilities.Exists(pInputfc) Then
                            If pGPUtilities.Exists(pInputfc) Then
                                Dim pStrValue As String = pInputfc.GetAsText
                                ' A layer path holding the resource string 41678 is rewritten by
                                ' CleanLayerPath and written back into the parameter value.
                                If pStrValue.Contains(RaldeLia.rstr(41678)) Then
                                    pStrValue = CleanLayerPath(pStrValue)
                                    Dim pSetMessage As IGPMessage = pInputfc.SetAsText(pStrValue)
                                End If
                                pInputValue = pInputfc
                            End If
                        End If
                        ' The clone is taken whenever the input is not empty, even when the
                        ' existence check fails, so the derived output always starts from the
                        ' input's schema.
                        pOutputfc = CType(pInputfc, IClone)
                        pOutputValue = CType(pOutputfc.Clone, ESRI.ArcGIS.Geodatabase.IGPValue)
                    End If
                ElseIf idx = 1 Then
                    ' An empty parameter 1 leaves pInputfd empty, which makes the index 2 step
                    ' below add no fields.
                    If pInputfc.IsEmpty Then Continue For

                    pInputfd = pInputfc.GetAsText

                ElseIf idx = 2 Then
                    ' Fields are added only when both a cloned output exists from index 0 and a
                    ' prefix was read at index 1.
                    If (Not pOutputValue Is Nothing) And (pInputfd <> String.Empty) Then
                        ' Field edits are made on the cloned table, never on the input value
                        ' itself.
                        Dim pDetable As IDETable = pGPUtilities.DecodeDETable(pOutputValue)
                        Dim fieldtype As String = pInputfc.GetAsText
                        Dim pFieldsEdit As IFieldsEdit = CType(pDetable.Fields, IFieldsEdit)
                        Dim fieldIndex As Integer
                        ' An empty parameter 2 is treated like resource string 6353, matching the
                        ' default that Execute applies to the same parameter.
                        If fieldtype = rstr(6353) Or fieldtype = String.Empty Then
                            fieldIndex = pFieldsEdit.FindField(pInputfd & rstr(7025))
                            ' FindField returns -1 only when the name is absent, so validating
                            ' repeatedly never adds the same field twice.
                            If fieldIndex = -1 Then
                                Dim aField As IFieldEdit = New Field
                                aField.Name = pInputfd & rstr(7025)
                                aField.Type = esriFieldType.esriFieldTypeDouble
                                pFieldsEdit.AddField(aField)
                            End If

                            fieldIndex = pFieldsEdit.FindField(pInputfd & rstr(7030))
                            Select Case fieldIndex
                                Case -1
                                    Dim aField As IFieldEdit = New Field
                                    aField.Name = pInputfd & rstr(7030)
                                    aField.Type = esriFieldType.esriFieldTypeDouble
                                    pFieldsEdit.AddField(aField)
                            End Select
                        Else
                            ' A value matching neither case adds no fields.
                            Select Case fieldtype
                                Case rstr(6491)
                                    fieldIndex = pFieldsEdit.FindField(pInputfd & rstr(7035))
                                    Select Case fieldIndex
                                        Case -1
                                            Dim aField As IFieldEdit = New Field
                                            aField.Name = pInputfd & rstr(7035)
                                            aField.Type = esriFieldType.esriFieldTypeDouble
                                            pFieldsEdit.AddField(aField)
                                    End Select

                                    fieldIndex = pFieldsEdit.FindField(pInputfd & rstr(7044))
                                    Select Case fieldIndex
                                        Case -1
                                            Dim aField As IFieldEdit = New Field
                                            aField.Name = pInputfd & rstr(7044)
                                            aField.Type = esriFieldType.esriFieldTypeDouble
                                            pFieldsEdit.AddField(aField)
                                    End Select
                                ' Uses the same name suffixes as the case above but creates string
                                ' fields instead of double fields. For example, with parameter 1
                                ' set to rstr(7489), the output gains the string fields
                                ' rstr(7489)&rstr(7035) and rstr(7489)&rstr(7044).
                                Case rstr(77598)
                                    fieldIndex = pFieldsEdit.FindField(pInputfd & rstr(7035))
                                    Select Case fieldIndex
                                        Case -1
                                            Dim aField As IFieldEdit = New Field
                                            aField.Name = pInputfd & rstr(7035)
                                            aField.Type = esriFieldType.esriFieldTypeString
                                            pFieldsEdit.AddField(aField)
                                    End Select

                                    fieldIndex = pFieldsEdit.FindField(pInputfd & rstr(7044))
                                    Select Case fieldIndex
                                        Case -1
                                            Dim aField As IFieldEdit = New Field
                                            aField.Name = pInputfd & rstr(7044)
                                            aField.Type = esriFieldType.esriFieldTypeString
                                            pFieldsEdit.AddField(aField)
                                    End Select
                            End Select

                        End If
                        ' Index 5 is the derived output defined last in ParameterInfo; reordering
                        ' the parameters would break this lookup.
                        Dim pField As IGPParameter = paramvalues.Element(5)
                        pDetable.Fields = pFieldsEdit
                        ' Packing the edited table into the derived parameter makes the added
                        ' fields visible to the dialog and to models before execution.
                        pGPUtilities.PackGPValue(pOutputValue, pField)
                    End If
                End If
            Next idx

            Return pMessages

        Catch
            ' Any exception during validation is turned into error code 2, with Err.Description
            ' placed between two resource strings, and the messages gathered so far are still
            ' returned.
            pMessages.AddError(2, RaldeLia.rstr(67432) & Err.Description & RaldeLia.rstr(67439))
            Return pMessages
        End Try
    End Function

    ''kick off executions
    Private Sub IGPFunction_Execute(ByVal paramvalues As IArray, ByVal trackcancel As ITrackCancel, ByVal envMgr As IGPEnvironmentManager, ByVal message As IGPMessages) Implements IGPFunction.Execute
        ' Inputs are read strictly by position from paramvalues: 0 layer, 1 prefix choice, 2 field
        ' kind, 3 decimals, 4 flag.
        Dim vMbCon As Boolean
        Dim bSuccess As Boolean
        Dim bser As IGPBoolean
        Dim vCStems As Boolean
        Dim vCDecimal As Integer
        Dim featureClass As IFeatureClass = Nothing
        Try
            pCYVOVOCore = New CYVOVO_Core
            ' This local shadows the cached field, so Execute reads the values passed in for this
            ' run rather than the definitions.
            Dim pGPParameterInfoArray As IArray = paramvalues

            Dim pParam As IGPParameter = pGPParameterInfoArray.Element(0)
            pInputfc = pParam.Value

            ''Unpack the input value if it is a variable
            If TypeOf pInputfc Is IGPVariable Then

                pInputfc = pGPUtilities.UnpackGPValue(pInputfc)
            End If

            ''assign the value to featureclass
            Dim pQueryFilter As IQueryFilter = Nothing
            ' Resolves the layer to its feature class. The query filter slot is filled in place
            ' and not consulted afterwards.
            pGPUtilities.DecodeFeatureLayer(pInputfc, featureClass, pQueryFilter)

            pParam = pGPParameterInfoArray.Element(1)
            pInputfc = pParam.Value
            If TypeOf pInputfc Is IGPVariable Then
                pInputfc = pGPUtilities.UnpackGPValue(pInputfc)
            End If

            ' Maps parameter 1 to a flag: empty text or rstr(7500) gives False, and any other
            ' entry, such as rstr(7489), gives True.
            Select Case Len(pInputfc.GetAsText)
                Case 0
                    vCStems = False
                Case Else
                    If pInputfc.GetAsText = rstr(7500) Then
                        vCStems = False
                    Else : vCStems = True
                    End If
            End Select

            pParam = paramvalues.Element(2)
            pInputfc = pParam.Value

            If TypeOf pInputfc Is IGPVariable Then
                pInputfc = pGPUtilities.UnpackGPValue(pInputfc)
            End If

            ' An empty field kind falls back to rstr(6353), the same default Validate assumes when
            ' it adds fields.
            Dim vGr As String = pInputfc.GetAsText
            If Len(vGr) = 0 Then
                vGr = rstr(6353)
            End If

            pParam = paramvalues.Element(3)
            pInputfc = pParam.Value

            If TypeOf pInputfc Is IGPVariable Then
                pInputfc = pGPUtilities.UnpackGPValue(pInputfc)
            End If

            Select Case Len(pInputfc.GetAsText)
                Case 0
                    vCDecimal = 2
                Case Else
                    ' CInt rounds fractional text to the nearest integer, with halves going to the
                    ' even number: "2.5" becomes 2 and "3.5" becomes 4.
                    vCDecimal = CInt(pInputfc.GetAsText)
            End Select

            pParam = paramvalues.Element(4)
            pInputfc = pParam.Value

            If TypeOf pInputfc Is IGPVariable Then
                pInputfc = pGPUtilities.UnpackGPValue(pInputfc)
            End If
            ' Assigning to an IGPBoolean throws if the value is of another type, and the Catch
            ' below then reports it.
            bser = pInputfc
            vMbCon = bser.Value

            Dim mapunits As String = String.Empty
            ' mapunits starts empty; whatever it holds after the call is appended to the failure
            ' message.
            bSuccess = etPolygonCoordinate(featureClass, vCStems, vGr, vMbCon, vCDecimal, mapunits)
            If bSuccess = False Then
                ' A False result is reported as error code 2 and the method stops without raising
                ' an exception.
                message.AddError(2, RaldeLia.rstr(78164) & mapunits)
                Exit Sub
            End If
        Catch
            ' Any exception while reading parameters or running the work is reported as error code
            ' 2 with Err.Description appended.
            message.AddError(2, RaldeLia.rstr(78257) & Err.Description)
        End Try
    End Sub

#End Region


End Class
End Namespace
