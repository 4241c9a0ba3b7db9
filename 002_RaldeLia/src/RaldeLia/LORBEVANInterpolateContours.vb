' Implements a geoprocessing tool that turns a polygon feature layer into a polyline output
' feature class, using a contour interval and a Z minimum. ParameterInfo declares four parameters
' in a fixed order: input layer, output feature class, interval and Z minimum. Validate and
' Execute read them by those same positions. Validate checks the input class and builds the output
' schema as polylines plus two extra fields. Execute unpacks the values, applies the overwrite
' setting and hands the work to ETGW_Core.InterpolateContours. m_Value is reused as scratch by
' both methods, and ET is rebuilt on each Execute and IsLicensed call.
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.esriSystem
Imports etgw_100_92

Namespace RaldeLia
Public Class LORBEVANInterpolateContours
    Implements IGPFunction

    'Private Members
    Private m_Value As IGPValue
    ''' <summary>
    ''' Parameter template, filled from ParameterInfo on the first Validate and kept afterwards; its
    ''' element order must match the index constants in Validate and the Element(n) reads in
    ''' Execute.
    ''' </summary>
    Private m_paramvalues As IArray
    Private pGPUtil As GPUtilities = New GPUtilitiesClass
    Private ET As etgw_100_92.ETGW_Core

    'Tool display on GP toolbox
    Private ReadOnly Property GPFUNCTION_DisplayName() As String Implements IGPFunction.DisplayName
        Get
            Return Enc_String(25917)
        End Get
    End Property

    'Tool validation
    Private Function GPFUNCTION_Validate(ByVal paramvalues As IArray, ByVal updateValues As Boolean, ByVal envMgr As IGPEnvironmentManager) As IGPMessages Implements IGPFunction.Validate
        ' These indices mirror the order in which ParameterInfo adds the parameters; reordering
        ' one side without the other would validate the wrong values.
        Const Feat As Integer = 0
        Const OutputFeatureClass1 As Integer = 1
        Const ContourInterval As Integer = 2
        Const ZMinimum As Integer = 3

        Dim gpFeatureClass As IFeatureClass = Nothing
        Dim msgs As IGPMessages = New GPMessagesClass


        Try

            ' Lazy initialisation; if ParameterInfo returned Nothing, the Count call in the loop
            ' throws and the Catch reports it.
            If IsNothing(m_paramvalues) Then
                m_paramvalues = GPFUNCTION_ParameterInfo ' This sets the default values
            End If

            ' The loop below relies on the result holding one message per parameter position,
            ' since ReplaceError(i, ...) targets the message for parameter i.
            msgs = pGPUtil.InternalValidate(m_paramvalues, paramvalues, updateValues, True, envMgr) 'Internal validation

            For i As Integer = 0 To m_paramvalues.Count - 1
                Dim gpPrm As IGPParameter = m_paramvalues.Element(i)
                Dim gpVal As IGPParameter = paramvalues.Element(i)

                'Unpacking Values
                m_Value = pGPUtil.UnpackGPValue(gpVal)
                Dim ParamError As IGPMessage = msgs.GetMessage(i)

                ' Unfilled parameters are skipped, so a partly completed dialog raises no errors
                ' from this loop.
                If m_Value.IsEmpty Then Continue For

                If i = Feat Then

                    ' A nonexistent input gets no class check and no further processing for this
                    ' index.
                    If Not (pGPUtil.Exists(m_Value)) Then Continue For

                    Dim inputLayer As String = m_Value.GetAsText

                    ' When the text contains this marker, the name is rewritten through
                    ' OleDBTableName and written back into m_Value, so DecodeFeatureLayer sees the
                    ' rewritten name.
                    If inputLayer.Contains(Enc_String(41678)) Then
                        inputLayer = OleDBTableName(inputLayer)
                        m_Value.SetAsText(inputLayer)
                    End If

                    pGPUtil.DecodeFeatureLayer(m_Value, gpFeatureClass, Nothing)

                    ' A failed class check replaces this parameter's message with an error and
                    ' jumps to FinExch, so no later parameter, including the output schema, is
                    ' processed.
                    If Not String_Generales.Fast_CheckClassFC(gpFeatureClass) Then
                        msgs.ReplaceError(i, 2, gpPrm.DisplayName & Enc_String(105711))
                        GoTo FinExch
                    End If

                ElseIf i = OutputFeatureClass1 Then

                    Dim Outtable As String = m_Value.GetAsText

                    If Outtable.Contains(Enc_String(41678)) Then Outtable = OleDBTableName(Outtable)

                    ' An empty result means no schema is built for the output and validation
                    ' continues with the next index.
                    Dim strdummy As String = FreeCurvesName(Outtable)
                    If strdummy = "" Then Continue For

                    ' The schema is derived from the input, so parameter 0 is unpacked again from
                    ' the current values rather than from the template.
                    Dim vInputField As IGPParameter = paramvalues.Element(0)
                    Dim vInputValue As IGPValue = pGPUtil.UnpackGPValue(vInputField)

                    Dim InputTable As IDETable = pGPUtil.DecodeDETable(vInputValue)
                    ' If the input cannot be decoded as a data element table, validation stops
                    ' here and the output keeps whatever schema it already had.
                    If InputTable Is Nothing Then GoTo FinExch

                    Dim CurvescrsDef As IDEFeatureClass = InputTable

                    Dim InputfieldB As IFieldsEdit = InputTable.Fields
                    Dim InputDuplicatefields As IClone
                    InputDuplicatefields = InputfieldB
                    Dim FieldsDuplicate As IFieldsEdit
                    ' The input's fields are cloned so the additions below change only the copy
                    ' and leave the input's field set unchanged.
                    FieldsDuplicate = InputDuplicatefields.Clone

                    Dim InputFValue As IFields = Nothing

                    ' The FreeCurvesName result chooses which field-set extension to apply; any
                    ' other non-empty result is reported as an error on the output parameter.
                    If strdummy = Enc_String(41110) Then
                        InputFValue = FieldsDuplicate.Add_User_ArcSDE_ESRI
                    ElseIf strdummy = Enc_String(41129) Then
                        InputFValue = FieldsDuplicate.Add_User_ArcSDE_ESRI_2009
                    Else
                        msgs.ReplaceError(i, 2, gpPrm.DisplayName & Enc_String(68409))
                        GoTo FinExch
                    End If

                    ' If the extension returns Nothing, the plain clone is used instead.
                    If Not (InputFValue Is Nothing) Then
                        FieldsDuplicate = InputFValue
                    End If

                    Dim Ifield As Long

                    ' FindField returns -1 when the field is absent, so the integer field is added
                    ' only once even if Validate runs repeatedly.
                    Ifield = FieldsDuplicate.FindField(Enc_String(69028))
                    If Ifield = -1 Then
                        Dim newFieldEdit As IFieldEdit
                        newFieldEdit = New Field
                        newFieldEdit.Name = Enc_String(69028)
                        newFieldEdit.Type = esriFieldType.esriFieldTypeInteger
                        FieldsDuplicate.AddField(newFieldEdit)
                    End If

                    ' Same guard as above, this time for the double field.
                    Ifield = FieldsDuplicate.FindField(Enc_String(107334))
                    If Ifield = -1 Then
                        Dim newFieldEdit As IFieldEdit
                        newFieldEdit = New Field
                        newFieldEdit.Name = Enc_String(107334)
                        newFieldEdit.Type = esriFieldType.esriFieldTypeDouble
                        FieldsDuplicate.AddField(newFieldEdit)
                    End If

                    ' The output value is cloned and reshaped, then packed back into gpVal below,
                    ' so the tool's current values carry the polyline schema with the added
                    ' fields.
                    Dim Duplicate As IClone = m_Value

                    Dim newObject1 As IGPValue
                    newObject1 = Duplicate.Clone

                    Dim OutTrackLines As IDEFeatureClass = newObject1
                    ' The input domain allows only polygons, but the output is declared as
                    ' polylines.
                    OutTrackLines.ShapeType = esriGeometryType.esriGeometryPolyline
                    Dim DeTableNewSpecial As IDETable
                    DeTableNewSpecial = OutTrackLines
                    DeTableNewSpecial.Fields = FieldsDuplicate
                    newObject1 = DeTableNewSpecial


                    pGPUtil.PackGPValue(newObject1, gpVal)

                ElseIf i = ContourInterval Then
                ElseIf i = ZMinimum Then
                End If

            Next

' Reached both after the loop and through the GoTo jumps, so every path returns the same message
' set.
FinExch:
            GPFUNCTION_Validate = msgs

        Catch
            ' Any exception collapses into a single error that wraps Err.Description.
            msgs.AddError(2, Enc_String(67432) & Err.Description & Enc_String(67439))
            GPFUNCTION_Validate = msgs
        End Try




    End Function
   
    'Tool execution
    Private Sub GPFUNCTION_Execute(ByVal paramvalues As IArray, _
    ByVal trackcancel As ITrackCancel, _
    ByVal envMgr As IGPEnvironmentManager, _
    ByVal message As IGPMessages) Implements IGPFunction.Execute

        Dim InputTable As IFeatureClass = Nothing
        Dim CInterval As Double
        Dim ZMinimum As Double
        Dim OutputFeatureClass As IFeatureClass

        Dim inputParam As IGPParameter

        Try

            ' A new engine object is created on every run; the license check creates its own
            ' separately.
            ET = New ETGW_Core

            ' *** Input layer 0 ***
#Region "Get Input Layer to IFeatureClass"
            inputParam = paramvalues.Element(0)
            m_Value = inputParam.Value
            ' Values supplied as variables are unpacked to their underlying value before decoding;
            ' the same pattern repeats for each parameter below.
            Dim pVariable = TryCast(m_Value, IGPVariable)
            If Not (pVariable Is Nothing) Then
                m_Value = pGPUtil.UnpackGPValue(m_Value)
            End If
            pGPUtil.DecodeFeatureLayer(m_Value, InputTable, Nothing)
#End Region

            ' *** Output Feature Class ***
#Region "Get Output Name"

            inputParam = paramvalues.Element(1)
            m_Value = inputParam.Value
            If TypeOf m_Value Is IGPVariable Then
                m_Value = pGPUtil.UnpackGPValue(m_Value)
            End If
            Dim OutputTableName As String = m_Value.GetAsText

            Dim envvar As IGeoProcessorSettings

            envvar = envMgr

            ' An existing output is deleted with a warning only when OverwriteOutput is set;
            ' otherwise the tool stops with an error before any computation runs.
            If pGPUtil.Exists(m_Value) Then
                If (envvar.OverwriteOutput) Then
                    message.AddWarning(OutputTableName & Enc_String(68571))
                    pGPUtil.Delete(m_Value)
                Else
                    message.AddError(2, OutputTableName & Enc_String(68634))
                    Exit Sub
                End If
            End If

#End Region

            ' *** Interval ***
#Region "Get Contour Interval"
            inputParam = paramvalues.Element(2)
            m_Value = inputParam.Value


            Dim pV1 = TryCast(m_Value, IGPVariable)
            If Not (pV1 Is Nothing) Then
                m_Value = pGPUtil.UnpackGPValue(m_Value)
            End If
            ' The text is converted with the current culture, so "10" becomes 10.0; text that does
            ' not parse throws and ends in the Catch below.
            CInterval = CType(m_Value.GetAsText, Double)
#End Region

            ' *** Z Minimum *** 
#Region "Get Z Minimum"
            inputParam = paramvalues.Element(3)
            m_Value = inputParam.Value
            If TypeOf m_Value Is IGPVariable Then
                m_Value = pGPUtil.UnpackGPValue(m_Value)
            End If
            ZMinimum = CType(m_Value.GetAsText, Double)
#End Region

            Dim ErrorCalculate As String = String.Empty
            ' ZMinimum is passed before CInterval, the reverse of the parameter order.
            ' ErrorCalculate supplies the detail text appended to the message below.
            OutputFeatureClass = ET.InterpolateContours(InputTable, OutputTableName, ZMinimum, CInterval, ErrorCalculate)

            ' A Nothing result is the only failure signal from the engine, and it is reported
            ' together with ErrorCalculate.
            If OutputFeatureClass Is Nothing Then
                message.AddError(2, Enc_String(107353) & ErrorCalculate)
                Exit Sub
            End If


        Catch
            message.AddError(2, Enc_String(107448) & Err.Description)
        End Try

    End Sub

    ''' <summary>
    ''' A fresh parameter array is built on every call; Validate caches the first copy in
    ''' m_paramvalues.
    ''' </summary>
    Private ReadOnly Property GPFUNCTION_ParameterInfo() As IArray Implements IGPFunction.ParameterInfo
        Get
            Try
                Dim pparameters As IArray = New ESRI.ArcGIS.esriSystem.Array()
                Dim input_Layer As IGPParameterEdit = New GPParameter
                Dim pGeoFilter As IGPFeatureClassDomain = New GPFeatureClassDomain

                ' The domain admits only polygon layers as input.
                pGeoFilter.AddType(esriGeometryType.esriGeometryPolygon)

                input_Layer.DataType = New GPFeatureLayerType
                CType(input_Layer, IGPParameterEdit).Domain = CType(pGeoFilter, IGPDomain)
                input_Layer.Value = New GPFeatureLayer
                input_Layer.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                input_Layer.DisplayName = Enc_String(67215)
                input_Layer.Name = Enc_String(67242)
                input_Layer.Enabled = True
                input_Layer.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pparameters.Add(input_Layer)

                input_Layer = New GPParameter
                ' The output starts as an empty data element feature class; Validate fills in its
                ' shape type and fields.
                input_Layer.DataType = New DEFeatureClassType
                input_Layer.Value = New DEFeatureClass
                input_Layer.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                input_Layer.DisplayName = Enc_String(67611)
                input_Layer.Enabled = True
                input_Layer.Name = Enc_String(67652)
                input_Layer.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pparameters.Add(input_Layer)

                input_Layer = New GPParameter
                ' The interval carries no domain, so this declaration accepts any double,
                ' including zero or negative values.
                input_Layer.DataType = New GPDoubleType
                input_Layer.Value = New GPDouble
                input_Layer.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                input_Layer.DisplayName = Enc_String(107218)
                input_Layer.Enabled = True
                input_Layer.Name = Enc_String(107243)
                input_Layer.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pparameters.Add(input_Layer)

                input_Layer = New GPParameter
                ' Z minimum is declared like the interval: a required double with no range limit.
                input_Layer.DataType = New GPDoubleType
                input_Layer.Value = New GPDouble
                input_Layer.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                input_Layer.DisplayName = Enc_String(107268)
                input_Layer.Enabled = True
                input_Layer.Name = Enc_String(107301)
                input_Layer.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pparameters.Add(input_Layer)

                GPFUNCTION_ParameterInfo = pparameters

            Catch
                ' A failure while building yields Nothing rather than a partial array.
                GPFUNCTION_ParameterInfo = Nothing
            End Try
        End Get
    End Property


    '	Indicate if tool is licensed.
    Private Function GPFUNCTION_IsLicensed() As Boolean Implements IGPFunction.IsLicensed

        Dim TheTor As Integer
        Dim Leer As Short

        ' The tool counts as licensed only when ET_Torbi returns exactly 101 for this fixed
        ' argument; any other value disables it.
        ET = New ETGW_Core
        TheTor = 552988
        Leer = ET.ET_Torbi(TheTor)

        If Leer = 101 Then
            GPFUNCTION_IsLicensed = True
        Else
            GPFUNCTION_IsLicensed = False
        End If

    End Function

    'Use this function to supply your own custom dialog to the tool to edit any of the parameter of the tooll
    Private ReadOnly Property GPFUNCTION_DialogCLSID() As UID Implements IGPFunction.DialogCLSID
        Get
            ' Returning Nothing leaves parameter editing to the standard tool dialog.
            Return Nothing
        End Get
    End Property

    'Use this function to supply your own custom renderer that is used to change parameter values during execution or post execute
    Private Function GPFUNCTION_GetRenderer(ByVal pParam As IGPParameter) As Object Implements IGPFunction.GetRenderer
        ' No custom renderer is supplied for any parameter.
        GPFUNCTION_GetRenderer = Nothing
    End Function

    Private ReadOnly Property GPFUNCTION_FullName() As IName Implements IGPFunction.FullName
        Get
            ' The tool name object comes from the shared CreateToolName helper, called with this
            ' tool's index.
            Return CType(CreateToolName(68), IName)
        End Get
    End Property

    Private ReadOnly Property GPFUNCTION_MetadataFile() As String Implements IGPFunction.MetadataFile
        Get
            'Provide the full path of xml file to be used as metadata for this tool ( if not using the default name)
            GPFUNCTION_MetadataFile = Enc_String(107161)
        End Get
    End Property

    Private ReadOnly Property GPFUNCTION_Name() As String Implements IGPFunction.Name
        Get
            ' Name is the tool's internal identifier, separate from the display name.
            Return (Enc_String(4301))
        End Get
    End Property


    Private ReadOnly Property GPFUNCTION_HelpContext() As Integer Implements IGPFunction.HelpContext
        Get
            ' A fixed topic number used with the help file below.
            GPFUNCTION_HelpContext = 5030
        End Get
    End Property

    Private ReadOnly Property GPFUNCTION_HelpFile() As String Implements IGPFunction.HelpFile
        Get
            ' The help file path is built from the add-in's install directory, so it follows the
            ' add-in wherever it is installed.
            GPFUNCTION_HelpFile = gMyAddins.Info.DirectoryPath & Enc_String(46447)
        End Get
    End Property
End Class
End Namespace
