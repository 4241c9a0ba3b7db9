' Builds a geoprocessing tool that turns an input polyline layer into a polyline output feature
' class by passing its settings to the core StationLines routine. ParameterInfo declares six
' parameters in a fixed order, and Validate and Execute both address them by position, so that
' order binds the three members together. Validate runs the framework's default checks, adds
' per-parameter rules, and packs a derived field schema into the output parameter. Execute reads
' the runtime values, handles an existing output according to the overwrite setting, calls the
' core routine and reports failures as messages. The fields input_ParameterInfo and gpvin are
' scratch state shared by Validate and Execute.
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

Imports ESRI.ArcGIS.Geoprocessing
Imports etgw_100_92


Namespace RaldeLia

''' <summary>
''' Implementing IGPFunction lets the geoprocessing framework call ParameterInfo and Validate while
''' the dialog is being filled in and Execute when the tool runs, with IsLicensed deciding whether
''' the tool is available.
''' </summary>
Public Class LORBEVANStationLines
    Implements ESRI.ArcGIS.Geoprocessing.IGPFunction

    ''' <summary>
    ''' Scratch holder that Validate and Execute reuse for whichever parameter value they are
    ''' reading at the moment; its content means nothing between calls.
    ''' </summary>
    Private gpvin As IGPValue
    ''' <summary>
    ''' Built lazily by Validate; Execute replaces it with the runtime parameter values and
    ''' clears it when it finishes.
    ''' </summary>
    Private input_ParameterInfo As IArray

    ''' <summary>
    ''' Core object supplying the license check and the StationLines routine; IsLicensed and Execute
    ''' each create a fresh instance instead of reusing one.
    ''' </summary>
    Private ETGWCoreObj As ETGW_Core

    ''' <summary>
    ''' Shared helper for unpacking, packing, decoding, testing and deleting geoprocessing values,
    ''' created once per tool instance.
    ''' </summary>
    Private pUtilities As GPUtilities = New GPUtilitiesClass()
#Region "IGPFunction Members"

    Private ReadOnly Property DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            Return ("Station Lines (ET GeoWizards)")
        End Get
    End Property

    Private ReadOnly Property FullName() As IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            Return CType(fGPNameModule.LORBEVANGetFunctionName(97), IName)
        End Get
    End Property

    Private ReadOnly Property HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            Return 6270
        End Get
    End Property

    Private ReadOnly Property HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            ' Builds the help path by appending the file name to the directory reported by the
            ' shared tool-info object.
            Return gGWAToolInfoObj.Info.DirectoryPath + "\ETG_Toolbox_Help.chm"
        End Get
    End Property

    Private ReadOnly Property MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            Return "ET_Station_Lines.XML"
        End Get
    End Property

    Private ReadOnly Property Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            Return "ET_Station_Lines"
        End Get
    End Property

    Private ReadOnly Property DialogCLSID() As UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            Return Nothing
        End Get
    End Property

    Private Function GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
        Return Nothing
    End Function

    ''' <summary>
    ''' The core object is recreated on every call, so the check result is never cached.
    ''' </summary>
    Private Function IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        ETGWCoreObj = New ETGW_Core()
        ' The tool counts as licensed only when the core check returns exactly 101; any other
        ' result reports it as unlicensed.
        If (ETGWCoreObj.ET_Torbi(552988) <> 101) Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Builds a new array of six definitions on every read; positions 0 to 5 are the indices
    ''' Validate and Execute use, so inserting or reordering a parameter means changing both of
    ''' those methods.
    ''' </summary>
    Private ReadOnly Property ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            Try

                Dim array As IArray = New ArrayClass()
                ' 0 - Facility Routes

                Dim param As IGPParameterEdit = New GPParameterClass()
                Dim gpFeatureClassDomain As IGPFeatureClassDomain
                gpFeatureClassDomain = New GPFeatureClassDomainClass()
                ' Restricting the domain to polyline geometry lets the framework's default
                ' validation reject layers of other geometry types before the tool's own checks
                ' run.
                gpFeatureClassDomain.AddType(ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPolyline)
                param.DataType = New GPFeatureLayerTypeClass()
                param.Domain = gpFeatureClassDomain
                param.Value = New GPFeatureLayerClass()
                param.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                param.DisplayName = "Facility Routes"
                param.Name = "input_FC"
                param.Enabled = (True)
                param.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                array.Add(param)

                '1 -Station Lines
                param = New GPParameterClass()
                ' Declared as a feature class element rather than a layer, because Validate later
                ' replaces the entered value with a clone that carries the derived schema.
                param.DataType = New DEFeatureClassTypeClass()
                param.Value = New DEFeatureClassClass()
                param.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                param.DisplayName = "Station Lines"
                param.Enabled = (True)
                param.Name = "out_FC"
                param.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                array.Add(param)


                '2 - Offset Distance 
                param = New GPParameterClass()
                param.DataType = New GPDoubleTypeClass()
                param.Value = New GPDoubleClass()
                param.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                param.DisplayName = "Offset Distance"
                param.Enabled = (True)
                param.Name = "offset_distance"
                param.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                array.Add(param)

                '3 -Perpendicular offset
                param = New GPParameterClass()
                param.DataType = New GPStringTypeClass()
                param.Value = New GPStringClass()
                param.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                param.DisplayName = "Perpendicular Offset"
                param.Enabled = (True)
                param.Name = "perpendicular_offset"
                param.ParameterType = esriGPParameterType.esriGPParameterTypeRequired

          
                ' The coded-value domain limits the side choice to these three strings, and
                ' Execute passes the chosen text to the core routine unchanged.
                Dim cvd0 As IGPCodedValueDomain = New GPCodedValueDomainClass()
                cvd0.AddStringCode("LEFT", "LEFT")
                cvd0.AddStringCode("RIGHT", "RIGHT")
                cvd0.AddStringCode("BOTH", "BOTH")
                param.Domain = cvd0

                array.Add(param)

                '4 - Offset Units
                param = New GPParameterClass()
                param.DataType = New GPStringTypeClass()
                param.Value = New GPStringClass()
                param.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                param.DisplayName = "Offset Units"
                param.Enabled = (True)
                param.Name = "offset_units"
                param.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                cvd0 = New GPCodedValueDomainClass()
                cvd0 = New GPCodedValueDomainClass()
                ' Validate and Execute both keep only the first character of the chosen text, for
                ' example "Kilometers" becomes "K".
                cvd0.AddStringCode("Miles", "Miles")
                cvd0.AddStringCode("Kilometers", "Kilometers")
                cvd0.AddStringCode("Map Units", "Map Units")
                param.Domain = cvd0
                array.Add(param)

                '5 -Angle
                param = New GPParameterClass()
                param.DataType = New GPDoubleTypeClass()
                param.Value = New GPDoubleClass()
                param.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                param.DisplayName = "Angle"
                param.Enabled = (True)
                param.Name = "angle"
                ' The angle is the only optional parameter; Execute substitutes 0 when it is left
                ' empty or is not numeric.
                param.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                array.Add(param)

                Return array

            Catch
                ' A failure while building the definitions yields Nothing rather than a partial
                ' array, and Validate then ends up in its own Catch.
                Return Nothing

            End Try

        End Get
    End Property

    ''' <summary>
    ''' Default validation runs first, then the parameters are walked in index order and
    ''' tool-specific errors replace the default message at the same index, so each message stays
    ''' aligned with its parameter.
    ''' </summary>
    Private Function Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate

        Dim i As Integer
        Dim ipOutFeatureClass As IFeatureClass = Nothing
        Dim gpMessage As IGPMessage

        Dim gpMessages As IGPMessages = New GPMessagesClass()

        Dim pToolParam As IGPParameter                          '--+
        Dim pFuncParam As IGPParameter                          '--|
        Dim sInputLayers As String = String.Empty              '--|
        Dim nIPFieldValue As Long                               '--|
        Dim pIAClone As IClone                                  '--|
        Dim ipDETable As IDETable                               '--|
        Dim ipIFieldEdit As IFieldEdit                          '--|
        Dim ipIFieldsEdit As IFieldsEdit                        '--|
        Dim ipIFieldsEditClone As IFieldsEdit                   '--|
        Dim ipIFields As IFields                                '--|
        Dim ipIDEFeatureClass As IDEFeatureClass                '--|
        Dim ipIDEFeatureClassPassThrow As IDEFeatureClass       '  |
        Dim gpvinPassThrow As IGPValue                          '--+

        Try

            'make sure that there is an input array of geoprocessing parameter 
            If input_ParameterInfo Is Nothing Then
                ' Validate can run before any Execute, and Execute clears this field when it
                ' finishes, so the definitions are rebuilt here whenever the field is empty.
                Me.input_ParameterInfo = Me.ParameterInfo
            End If

            'get the default validate implementation 
            gpMessages = CType(pUtilities, IGPUtilities).InternalValidate(input_ParameterInfo, _
                                                                paramvalues, _
                                                                updateValues, _
                                                                True, _
                                                                envMgr)

            ' InternalValidate returns one message per parameter, which is why GetMessage(i) and
            ' ReplaceError(i, ...) can be indexed by position; the loop also expects paramvalues
            ' to match the definitions in count and order.
            For i = 0 To Me.input_ParameterInfo.Count - 1

                ' Each value is then unpacked, which resolves model variables so the checks below
                ' see the actual layer, path or number.
                pToolParam = CType(Me.input_ParameterInfo.Element(i), IGPParameter)
                pFuncParam = CType(paramvalues.Element(i), IGPParameter)

                'get the value that the user has entered 
                gpvin = pUtilities.UnpackGPValue(pFuncParam)

                gpMessage = gpMessages.GetMessage(i)

                ' Empty values skip the type checks; only the angle at index 5 gets an extra rule,
                ' comparing the one-letter code saved at index 4, which is available only because
                ' index 4 is visited earlier in this same loop.
                If gpvin.IsEmpty() Then
                    If i = 5 Then
                        If sInputLayers = ET_FIELDS_PERPENDICULAR_OFFSET_NONE Then
                            gpMessages.ReplaceError(i, 2, "... : ... empty value is not allowed....")
                        End If
                    End If
                Else

                Select Case i
                    Case 0
                        ' A dataset that does not exist is left to the default message; nothing is
                        ' decoded, so ipOutFeatureClass stays Nothing and the index 4 checks are
                        ' skipped.
                        If pUtilities.Exists(gpvin) = False Then
                            Exit Select
                        End If

                        Dim pInLayer As String
                        pInLayer = CType(gpvin, IGPValue).GetAsText

                        ' When the text contains this marker, the helper's second path is written
                        ' back into the value before decoding, and the feature class decoded from
                        ' it is kept in ipOutFeatureClass for the index 4 checks.
                        If pInLayer.Contains(ET_LAYERSRCTABLE_1) = True Then
                            pInLayer = fGPModule.LORBEVANGetSECONDPATH(pInLayer)
                            Dim gpMessageLat As IGPMessage = CType(gpvin, IGPValue).SetAsText(pInLayer)
                        End If

                        'check the input
                        Call pUtilities.DecodeFeatureLayer(gpvin, ipOutFeatureClass, Nothing)

                    ' Derives the output schema from the input's fields and packs it into the
                    ' output parameter, so the output's field list is known before the tool runs.
                    Case 1
                        Dim pOutPFeatureClass As String
                        pOutPFeatureClass = CType(gpvin, IGPValue).GetAsText

                        If pOutPFeatureClass.Contains(ET_LAYERSRCTABLE_1) = True Then
                            pOutPFeatureClass = fGPModule.LORBEVANGetSECONDPATH(pOutPFeatureClass)
                        End If

                        Dim sOutWS As String
                        ' The first part of the output path picks the field-building helper below;
                        ' an empty result leaves the output parameter as entered.
                        sOutWS = fGPModule.LORBEVANGetFIRSTPATH(pOutPFeatureClass)

                        If sOutWS = String.Empty Then Exit Select

                        'get the parameters 
                        Dim pITParam As IGPValue
                        Dim pIParam As IGPParameter

                        pIParam = CType(paramvalues.Element(0), IGPParameter)

                        pITParam = pUtilities.UnpackGPValue(pIParam)

                        ipDETable = CType(pUtilities.DecodeDETable(pITParam), IDETable)

                        ' Exit For ends the whole loop, so when the input cannot be decoded the
                        ' offset, units and angle checks do not run in this pass.
                        If ipDETable Is Nothing Then Exit For


                        'create ipDEFeatureCass
                        ipIDEFeatureClass = ipDETable

                        ipIFieldsEdit = ipDETable.Fields

                        'clone Fields
                        pIAClone = ipIFieldsEdit
                        ' The fields are cloned so that adding the extra fields never alters the
                        ' input table's own field collection.
                        ipIFieldsEditClone = CType(pIAClone.Clone(), IFieldsEdit)

                        ipIFields = Nothing


                        Select Case sOutWS
                            Case ET_COL_STR_SHAPE
                                ipIFields = fGPModule.LORBEVANPointTopolineCreateFieldsShape(CType(ipIFieldsEditClone, IFields))

                            Case ET_COL_STR_SHAPE_LENGTH
                                ipIFields = fGPModule.LORBEVANPointTopolineCreateFieldsShapeLength(CType(ipIFieldsEditClone, IFields))

                            ' Any other path prefix marks the output parameter as an error and,
                            ' through Exit For, skips validation of the remaining parameters.
                            Case Else
                                gpMessages.ReplaceError(i, 2, _
                                                        pToolParam.DisplayName + "... : ... is incorrect or empty")
                                Exit For
                        End Select

                        ' A field set returned by a helper replaces the clone; otherwise the plain
                        ' clone of the input fields is used.
                        If (ipIFields Is Nothing) = False Then ipIFieldsEditClone = CType(ipIFields, IFieldsEdit)

                        ' Each of the four added fields is created only when no field of that name
                        ' exists yet, so inputs that already carry one keep a single copy; the
                        ' line id is an integer and the other three are doubles.
                        nIPFieldValue = ipIFieldsEditClone.FindField(ET_FIELD_STR_LINE_ID)
                        If nIPFieldValue = -1 Then
                            ipIFieldEdit = New ESRI.ArcGIS.Geodatabase.Field
                            ipIFieldEdit.Name = ET_FIELD_STR_LINE_ID
                            ipIFieldEdit.Type = esriFieldType.esriFieldTypeInteger
                            ipIFieldsEditClone.AddField(CType(ipIFieldEdit, IField))
                        End If

                        nIPFieldValue = ipIFieldsEditClone.FindField(ET_FIELD_STR_OFFSETDISTANCE)
                        If nIPFieldValue = -1 Then
                            ipIFieldEdit = New ESRI.ArcGIS.Geodatabase.Field
                            ipIFieldEdit.Name = ET_FIELD_STR_OFFSETDISTANCE
                            ipIFieldEdit.Type = esriFieldType.esriFieldTypeDouble
                            ipIFieldsEditClone.AddField(CType(ipIFieldEdit, IField))
                        End If

                        nIPFieldValue = ipIFieldsEditClone.FindField(ET_FIELD_STR_ANGLE)
                        If nIPFieldValue = -1 Then
                            ipIFieldEdit = New ESRI.ArcGIS.Geodatabase.Field
                            ipIFieldEdit.Name = ET_FIELD_STR_ANGLE
                            ipIFieldEdit.Type = esriFieldType.esriFieldTypeDouble
                            ipIFieldsEditClone.AddField(CType(ipIFieldEdit, IField))
                        End If

                        nIPFieldValue = ipIFieldsEditClone.FindField(ET_FIELD_STR_SIDE_ID)
                        If nIPFieldValue = -1 Then
                            ipIFieldEdit = New ESRI.ArcGIS.Geodatabase.Field
                            ipIFieldEdit.Name = ET_FIELD_STR_SIDE_ID
                            ipIFieldEdit.Type = esriFieldType.esriFieldTypeDouble
                            ipIFieldsEditClone.AddField(CType(ipIFieldEdit, IField))
                        End If

                        pIAClone = gpvin
                        ' The entered output value is cloned, so the schema is packed on a
                        ' separate object rather than on the value the user supplied.
                        gpvinPassThrow = CType(pIAClone.Clone(), IGPValue)

                        ipIDEFeatureClassPassThrow = CType(gpvinPassThrow, IDEFeatureClass)
                        ipIDEFeatureClassPassThrow.ShapeType = esriGeometryType.esriGeometryPolyline

                        ipDETable = ipIDEFeatureClassPassThrow
                        ipDETable.Fields = CType(ipIFieldsEditClone, IFields)

                        gpvinPassThrow = CType(ipDETable, IGPValue)

                        ' Packing the modified value back into the parameter is what exposes the
                        ' derived polyline schema and its fields to the framework and to
                        ' downstream tools.
                        pUtilities.PackGPValue(gpvinPassThrow, pFuncParam)


                    Case 2
                        ' Check that input Distance doubleTest value is positive
                        Dim doubleTest As Double
                        Dim doubleTestMin As Double = 0

                        ' Assigning the text to a Double converts it implicitly, and non-numeric
                        ' text throws into the final Catch; 0 passes, while -5 gets an error
                        ' because only values below 0 are rejected.
                        doubleTest = gpvin.GetAsText()
                        If doubleTest < doubleTestMin Then

                            gpMessages.ReplaceError(i, 2, _
                                                    pToolParam.DisplayName + "... : ... negative value is not allowed....")

                        End If

                    ' The side choice needs no check beyond the coded-value domain that
                    ' InternalValidate already applies.
                    Case 3

                    Case 4
                        ' Keeps only the first character of the units text, for example "M" from
                        ' "Map Units"; the index 5 empty-value rule reads this same variable.
                        sInputLayers = Microsoft.VisualBasic.Left(gpvin.GetAsText, 1)
                        ' Without a feature class decoded at index 0 there is nothing to test, so
                        ' the layer checks are skipped.
                        If ipOutFeatureClass Is Nothing Then Exit Select


                        ' Depending on the code, the input is tested with ET_PolylineLayerOneLine
                        ' or ET_PolylineLayerSeveralLine, and a False result replaces this index's
                        ' message with ET_ERROR_10140 or ET_ERROR_10150 respectively.
                        Select Case sInputLayers

                            Case ET_FIELDS_DISSOLVE_FIELDS_NONE
                                If fLayerModule.ET_PolylineLayerOneLine(ipOutFeatureClass) = False Then
                                    gpMessages.ReplaceError(i, 2, _
                                    ET_ERROR_10140)
                                End If

                            Case ET_FIELDS_DISSOLVE_FIELDS_SEVERAL
                                'if more than one Line 
                                If fLayerModule.ET_PolylineLayerSeveralLine(ipOutFeatureClass) = False Then
                                    gpMessages.ReplaceError(i, 2, _
                                    ET_ERROR_10150)
                                End If

                        End Select

                    Case 5
                        ' Check that input angle numeric value is positive
                        Dim varTest As Double
                        Dim varTestMin As Double = 0

                        ' Same conversion and lower bound as the offset distance: 0 and positive
                        ' angles pass, and non-numeric text falls to the Catch.
                        varTest = gpvin.GetAsText()
                        If varTest < varTestMin Then

                            gpMessages.ReplaceError(i, 2, _
                                                    pToolParam.DisplayName + "... : ... negative value is not allowed....")

                        End If

                End Select

                End If

            Next i

            Return gpMessages

        Catch
            ' Any exception, including a failed numeric conversion, adds one general error with
            ' the runtime description and returns the messages gathered so far.
            gpMessages.AddError(2, "Error in ET_StationLinesGP Validate method: " + Err.Description + ".")
            Return gpMessages
        End Try

    End Function

    ''' <summary>
    ''' Reads the six runtime values by the same indices as ParameterInfo, resolves an existing
    ''' output against the overwrite setting, and hands everything to the core routine, reporting
    ''' errors through message instead of throwing.
    ''' </summary>
    Private Sub Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute

        Dim ipInputFeatureClass1 As IFeatureClass = Nothing
        Dim ipOutFeatureClass As IFeatureClass
        Dim parameter As IGPParameter
        Dim ipResultFeatureClass As IFeatureClass = Nothing

        Try
            ETGWCoreObj = New ETGW_Core()

            ' The runtime values replace the cached definitions for the duration of the run;
            ' Finally resets the field so the next Validate rebuilds the definitions.
            input_ParameterInfo = paramvalues

            ' get the parameters 
            parameter = CType(input_ParameterInfo.Element(0), IGPParameter)
            gpvin = parameter.Value
            Dim gpVariable As IGPVariable = TryCast(gpvin, IGPVariable)

            ' Each parameter is unpacked only when it is a model variable, so direct values and
            ' model-builder variables end up in the same form.
            If gpVariable IsNot Nothing Then gpvin = pUtilities.UnpackGPValue(gpvin)

            Call pUtilities.DecodeFeatureLayer(gpvin, ipInputFeatureClass1, Nothing)

            parameter = CType(input_ParameterInfo.Element(1), IGPParameter)
            gpvin = parameter.Value
            Dim gpVariableT As IGPVariable = TryCast(gpvin, IGPVariable)

            If gpVariableT IsNot Nothing Then gpvin = pUtilities.UnpackGPValue(gpvin)

            Dim sOutPFeatureClass As String
            sOutPFeatureClass = gpvin.GetAsText

            'check for existence of result feature class
            Dim pGPProcessor As IGeoProcessorSettings = CType(envMgr, IGeoProcessorSettings)
            ' With overwrite enabled, an existing output is deleted after a warning; otherwise the
            ' run stops with an error before any core work starts.
            If pUtilities.Exists(gpvin) = True Then
                If pGPProcessor.OverwriteOutput = True Then
                    message.AddWarning(sOutPFeatureClass + ET_ERROR_10120)
                    pUtilities.Delete(gpvin)
                Else
                    message.AddError(2, sOutPFeatureClass + ET_ERROR_10130)
                    Return
                End If
            End If

            parameter = CType(input_ParameterInfo.Element(2), IGPParameter)
            gpvin = parameter.Value
            Dim gpVariableOffset As IGPVariable = TryCast(gpvin, IGPVariable)

            If gpVariableOffset IsNot Nothing Then gpvin = pUtilities.UnpackGPValue(gpvin)

            Dim dblOffsetDistance As Double
            ' Implicit text-to-Double conversion; non-numeric text throws into the Catch below.
            dblOffsetDistance = gpvin.GetAsText

            parameter = CType(input_ParameterInfo.Element(3), IGPParameter)
            gpvin = parameter.Value
            Dim gpVariablePerpendicularOffset As IGPVariable = TryCast(gpvin, IGPVariable)

            If gpVariablePerpendicularOffset IsNot Nothing Then gpvin = pUtilities.UnpackGPValue(gpvin)

            Dim sPerpendicularOffset As String
            sPerpendicularOffset = CType(gpvin.GetAsText, String)

            parameter = CType(input_ParameterInfo.Element(4), IGPParameter)
            gpvin = parameter.Value
            Dim gpVarOffsetUnits As IGPVariable = TryCast(gpvin, IGPVariable)

            If gpVarOffsetUnits IsNot Nothing Then gpvin = pUtilities.UnpackGPValue(gpvin)

            Dim sOffsetUnits As String
            ' Only the first character of the unit text reaches the core routine, the same
            ' one-letter code that Validate inspects.
            sOffsetUnits = Microsoft.VisualBasic.Left(gpvin.GetAsText, 1)

            parameter = CType(input_ParameterInfo.Element(5), IGPParameter)
            gpvin = parameter.Value
            Dim gpVarAngleST As IGPVariable = TryCast(gpvin, IGPVariable)

            If gpVarAngleST IsNot Nothing Then gpvin = pUtilities.UnpackGPValue(gpvin)

            Dim dblAngle As Double

            ' An empty or non-numeric angle becomes 0, for example a blank optional field or the
            ' text "abc".
            If (gpvin.IsEmpty() = False) Then
                If (IsNumeric(gpvin.GetAsText())) Then
                    dblAngle = gpvin.GetAsText
                Else
                    dblAngle = 0
                End If
            Else
                dblAngle = 0
            End If

            ' Passed to the core routine and appended to the failure message, so whatever text it
            ' holds after the call adds detail to that error.
            Dim sOffsetFieldNameST As String = String.Empty

            ' Create the station lines for the input routes
            ipOutFeatureClass = ETGWCoreObj.StationLines(ipInputFeatureClass1, sOutPFeatureClass, _
                                                             dblOffsetDistance, sPerpendicularOffset, _
                                                             sOffsetUnits, dblAngle, sOffsetFieldNameST)

            ' A Nothing result signals that the core routine failed, and the tool reports it as an
            ' error instead of throwing.
            If ipOutFeatureClass Is Nothing Then
                message.AddError(2, ET_ERROR_10160 + sOffsetFieldNameST)
                Return
            End If

        Catch
            ' Exceptions from reading parameters, deleting the old output or the core call become
            ' a single error message carrying the runtime description.
            message.AddError(2, ET_ERROR_10170 + Err.Description)
        Finally
            input_ParameterInfo = Nothing
        End Try
    End Sub

#End Region

End Class

End Namespace
