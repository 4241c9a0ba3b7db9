' Defines an ArcGIS geoprocessing tool that takes a polyline feature layer, an output feature
' class, a buffer distance, two boolean options and an optional numeric threshold, and passes them
' to ETGW_Core.CleanDangles2, which writes the output. ParameterInfo builds the six parameters in
' a fixed order, and Validate and Execute read them only by index 0 to 5, so that order must not
' change. Validate checks values as the user edits them. It also fills parameter 5 from a value
' read from the input feature class, and gives the output parameter a polyline schema built from
' the input fields. Execute unpacks every value, handles an existing output, and reports any
' failure as a tool message.
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.esriSystem
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.Carto

Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.Catalog

Imports System.IO

Namespace RaldeLia
''' <summary>
''' Implements IGPFunction, so the geoprocessing framework creates the tool, asks for its
''' parameters, calls Validate on each edit and calls Execute once on run.
''' </summary>
Public Class LORBEVANCleanDangle
    Implements ESRI.ArcGIS.Geoprocessing.IGPFunction


    ''' <summary>
    ''' Scratch holder for whichever parameter value is being handled. Validate and Execute both
    ''' overwrite it for every index, not only index 0, so it carries no meaning between calls.
    ''' </summary>
    Private pParameter0Value As IGPValue
    ''' <summary>
    ''' Caches the ParameterInfo array the first time Validate runs, so the parameter definitions
    ''' are built once per instance.
    ''' </summary>
    Private pParameterArray As IArray
    ''' <summary>
    ''' One GPUtilities instance handles all unpacking, packing, existence checks and internal
    ''' validation for this tool.
    ''' </summary>
    Private pGPUtilities As GPUtilities = New GPUtilities

    ''' <summary>
    ''' Recreated by both IsLicensed and Execute, so neither depends on the other having run first.
    ''' </summary>
    Private m_ETGWCore As etgw_100_92.ETGW_Core


    ' ArcGIS Geoprocessor tool display name that appears in the ArcToolbox.
    ReadOnly Property DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            Return ChrW(69) & ChrW(84) & ChrW(32) & ChrW(67) & ChrW(108) & ChrW(101) & ChrW(97) & ChrW(110) & ChrW(32) & ChrW(68) & ChrW(97) & ChrW(109) & ChrW(103) & ChrW(108) & ChrW(101)
        End Get
    End Property

    ' Tool fullname (category + toolname) that will be displayed when Results is set to show Fullname. 
    ReadOnly Property FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            Return CType(GPToolNames.GetToolName(9), ESRI.ArcGIS.esriSystem.IName)
        End Get
    End Property

    ' Whether the tool is licensed to execute.
    Function IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        m_ETGWCore = New etgw_100_92.ETGW_Core
        ' Only a return value of exactly 101 counts as licensed. Any other result, or an exception
        ' from the call, leaves the tool unlicensed.
        If m_ETGWCore.ET_Torbi(552988) = 101 Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Builds the parameter list in order: 0 input polyline layer, 1 output feature class, 2
    ''' required double, 3 and 4 optional booleans, 5 optional double. Validate and Execute depend
    ''' on these positions.
    ''' </summary>
    ReadOnly Property ParameterInfo() As IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get

            ' If building any parameter throws, the property returns Nothing rather than a partial
            ' array.
            Try
                Dim pArray As IArray
                pArray = New ESRI.ArcGIS.esriSystem.Array()
                Dim parameterIn As IGPParameterEdit
                Dim pFeatureClassDomain As IGPFeatureClassDomain

                Dim fspEdit As IGPFeatureLayerType


                ' Create the input featureset parameter
                parameterIn = New GPParameter


                ' Create a domain for the parameter and give it a geometry type
                pFeatureClassDomain = New GPFeatureClassDomain
                ' Restricts the input domain to polyline feature classes, so layers of other
                ' geometry fail internal validation.
                pFeatureClassDomain.AddType(esriGeometryType.esriGeometryPolyline)
                fspEdit = New GPFeatureLayerType

                parameterIn.DataType = fspEdit
                parameterIn.Domain = pFeatureClassDomain

                ' Specify the type for the parameter -- we use a GPValue for this
                parameterIn.Value = New GPFeatureLayer
                ' Specify that the parameter direction is input
                parameterIn.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                parameterIn.DisplayName = ChrW(73) & ChrW(110) & ChrW(112) & ChrW(117) & ChrW(116) & ChrW(32) & ChrW(70) & ChrW(101) & ChrW(97) & ChrW(116) & ChrW(117) & ChrW(114) & ChrW(101) & ChrW(32) & ChrW(67) & ChrW(108) & ChrW(97) & ChrW(115) & ChrW(115)
                parameterIn.Name = ChrW(105) & ChrW(110) & ChrW(70) & ChrW(101) & ChrW(97) & ChrW(116) & ChrW(117) & ChrW(114) & ChrW(101) & ChrW(67) & ChrW(108) & ChrW(97) & ChrW(115) & ChrW(115)
                parameterIn.Enabled = True
                parameterIn.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pArray.Add(parameterIn)


                ' A new GPParameter is created for each entry, because the array keeps a reference
                ' to every object added to it.
                parameterIn = New GPParameter

                Dim outWorkspace As IGPFeatureClassType
                ' Specify the type for the parameter -- we use a GPValue for this
                outWorkspace = New DEFeatureClassType

                parameterIn.DataType = outWorkspace
                parameterIn.Value = New DEFeatureClass
                ' Specify that the parameter direction is output
                parameterIn.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                parameterIn.DisplayName = ChrW(79) & ChrW(117) & ChrW(116) & ChrW(112) & ChrW(117) & ChrW(116) & ChrW(32) & ChrW(70) & ChrW(101) & ChrW(97) & ChrW(116) & ChrW(117) & ChrW(114) & ChrW(101) & ChrW(32) & ChrW(67) & ChrW(108) & ChrW(97) & ChrW(115) & ChrW(115)
                parameterIn.Name = ChrW(79) & ChrW(117) & ChrW(116) & ChrW(112) & ChrW(117) & ChrW(116) & ChrW(70) & ChrW(101) & ChrW(97) & ChrW(116) & ChrW(117) & ChrW(114) & ChrW(101) & ChrW(67) & ChrW(108) & ChrW(97) & ChrW(115) & ChrW(115)
                parameterIn.Enabled = True
                parameterIn.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pArray.Add(parameterIn)

                ' Index 2 is the buffer distance that Execute passes to CleanDangles2 as the
                ' search distance. Validate rejects negative values but allows zero.
                parameterIn = New GPParameter

                Dim parameterInDouble As IGPDoubleType
                parameterInDouble = New GPDoubleType
                parameterIn.DataType = parameterInDouble
                parameterIn.Value = New GPDouble
                parameterIn.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                parameterIn.DisplayName = ChrW(66) & ChrW(117) & ChrW(102) & ChrW(102) & ChrW(101) & ChrW(114) & ChrW(32) & ChrW(100) & ChrW(105) & ChrW(115) & ChrW(116) & ChrW(97) & ChrW(110) & ChrW(99) & ChrW(101)
                parameterIn.Enabled = True
                parameterIn.Name = ChrW(66) & ChrW(117) & ChrW(102) & ChrW(102) & ChrW(101) & ChrW(114) & ChrW(100) & ChrW(105) & ChrW(115) & ChrW(116) & ChrW(97) & ChrW(110) & ChrW(99) & ChrW(101)
                parameterIn.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pArray.Add(parameterIn)


                ' Indexes 3 and 4 are booleans that Execute reads through IGPBoolean.Value and
                ' passes straight to CleanDangles2 without further checks.
                parameterIn = New GPParameter
                Dim parameterInBoolean As IGPBooleanType
                parameterInBoolean = New GPBooleanType
                parameterIn.DataType = parameterInBoolean
                parameterIn.Value = New GPBoolean
                parameterIn.Direction = esriGPParameterDirection.esriGPParameterDirectionInput

                parameterIn.DisplayName = "Exclude Connceted Piped Dangles"
                parameterIn.Enabled = True

                parameterIn.Name = "EXCLUDE_CONNECTED_PIPE_DANGLES"
                ' Optional parameter, so an unchecked box is a valid value.
                parameterIn.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                pArray.Add(parameterIn)


                parameterIn = New GPParameter
                parameterInBoolean = New GPBooleanType
                parameterIn.DataType = parameterInBoolean
                parameterIn.Value = New GPBoolean
                parameterIn.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                parameterIn.DisplayName = ChrW(70) & ChrW(105) & ChrW(108) & ChrW(116) & ChrW(101) & ChrW(114) & ChrW(32) & ChrW(84) & ChrW(111) & ChrW(120) & ChrW(105) & ChrW(99) & ChrW(32) & ChrW(68) & ChrW(97) & ChrW(110) & ChrW(103) & ChrW(108) & ChrW(101) & ChrW(115)
                parameterIn.Enabled = True
                parameterIn.Name = ChrW(70) & ChrW(73) & ChrW(76) & ChrW(84) & ChrW(69) & ChrW(82) & ChrW(95) & ChrW(84) & ChrW(79) & ChrW(88) & ChrW(73) & ChrW(67) & ChrW(95) & ChrW(68) & ChrW(65) & ChrW(78) & ChrW(71) & ChrW(76) & ChrW(69) & ChrW(83)
                parameterIn.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                pArray.Add(parameterIn)


                ' Index 5 is optional. If it is left empty, Execute falls back to the value read
                ' from the input feature class, and Validate pre-fills it with that value until
                ' the user edits it.
                parameterIn = New GPParameter
                Dim parameterInDoubleOptional As IGPDoubleType
                parameterInDoubleOptional = New GPDoubleType
                parameterIn.DataType = parameterInDoubleOptional
                parameterIn.Value = New GPDouble
                parameterIn.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                parameterIn.DisplayName = ChrW(80) & ChrW(105) & ChrW(112) & ChrW(101) & ChrW(32) & ChrW(68) & ChrW(105) & ChrW(97) & ChrW(109) & ChrW(101) & ChrW(116) & ChrW(101) & ChrW(114) & ChrW(32) & ChrW(84) & ChrW(104) & ChrW(114) & ChrW(101) & ChrW(115) & ChrW(104) & ChrW(111) & ChrW(108) & ChrW(100)
                parameterIn.Enabled = True
                parameterIn.Name = ChrW(80) & ChrW(73) & ChrW(80) & ChrW(69) & ChrW(68) & ChrW(73) & ChrW(65) & ChrW(77) & ChrW(69) & ChrW(84) & ChrW(69) & ChrW(82)
                parameterIn.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                pArray.Add(parameterIn)

                Return pArray
            Catch
                Return Nothing
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Runs the framework's internal validation first, then adds checks for each index on top of
    ''' its messages. Any exception becomes a single error that wraps Err.Description.
    ''' </summary>
    Function Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate
        ' Create the returned messsages object
        Dim pMessages As IGPMessages
        pMessages = New GPMessages()

        Dim pDataType As IGPDataType
        Dim pDomain As IGPDomain
        Dim pParamFeatureLayer As ESRI.ArcGIS.Geodatabase.IFeatureClass = Nothing
        Dim pFtrClass As ESRI.ArcGIS.Geodatabase.IFeatureClass = Nothing

        Dim pg As Double

        Try

            ' Validate can run before anything has read ParameterInfo, so the definitions are
            ' built on demand here.
            If (pParameterArray Is Nothing) Then pParameterArray = ParameterInfo

            ' Don't forget to Internally validate the parameters first!!!
            pMessages = pGPUtilities.InternalValidate(pParameterArray, paramvalues, updateValues, True, envMgr)


            ' Relies on InternalValidate returning one message per parameter, in the same order as
            ' pParameterArray, so GetMessage(i) and ReplaceError(i, ...) address the right
            ' parameter.
            For i As Integer = 0 To pParameterArray.Count - 1
                Dim pParam As IGPParameter = pParameterArray.Element(i)

                pDataType = pParam.DataType
                pDomain = pParam.Domain

                Dim paramvalue As IGPParameter = paramvalues.Element(i)
                pParameter0Value = pGPUtilities.UnpackGPValue(paramvalue)
                Dim msg As IGPMessage
                msg = pMessages.GetMessage(i)

                ' Empty values skip all custom checks, so an unset optional parameter produces no
                ' extra message.
                If Not pParameter0Value.IsEmpty Then
                    Select Case i
                        Case 0

                            ' Only an input that actually exists is decoded. Otherwise pg stays 0,
                            ' and that disables the tolerance-ratio warnings for index 5 later in
                            ' this pass.
                            If pGPUtilities.Exists(pParameter0Value) Then
                                Dim pVal As String = pParameter0Value.GetAsText
                                ' ChrW(34) is a double quote. Quoted input text is passed through
                                ' TextBoxRemove and written back before the layer is decoded.
                                If pVal.Contains(ChrW(34)) Then
                                    pVal = TextBoxRemove(pVal)
                                    msg = pParameter0Value.SetAsText(pVal)

                                End If

                                Dim pQueryFilter As IQueryFilter = Nothing
                                ' DecodeFeatureLayer fills pFtrClass with the layer's feature
                                ' class and returns any layer query filter. The filter is not used
                                ' here.
                                pGPUtilities.DecodeFeatureLayer(pParameter0Value, pFtrClass, pQueryFilter)
                                ' pg is read from the input feature class. Case 5 uses it both as
                                ' the default for parameter 5 and as the base for its range
                                ' checks.
                                pg = ET.DescribeFC.AttributeTable.DataTable.FC_GetGeodatabaseSRWKID(pFtrClass)

                                Dim pParamvalue2 As IGPParameter = paramvalues.Element(5)
                                ' Overwrites parameter 5 only while the user has not changed it,
                                ' so a typed value is never replaced. InternalValidate then runs
                                ' again so the messages reflect the new value.
                                If (pParamvalue2.Altered = False) Then
                                    Dim pOutputCoord As IGPValue
                                    pOutputCoord = pGPUtilities.UnpackGPValue(pParamvalue2)
                                    ' pg is formatted with a format string from ResourceText
                                    ' before being stored as the parameter's text.
                                    msg = pOutputCoord.SetAsText(pg.ToString(ResourceText.GetText(79784)))
                                    pGPUtilities.PackGPValue(pOutputCoord, pParamvalue2)
                                    pMessages = pGPUtilities.InternalValidate(pParameterArray, paramvalues, updateValues, True, envMgr)
                                End If

                            End If

                        Case 1

                            Dim pVal As String = pParameter0Value.GetAsText
                            If pVal.Contains(ChrW(34)) Then
                                pVal = TextBoxRemove(pVal)

                            End If

                            ' FGDB_GetFilePath returns a string for the output path. An empty
                            ' result skips schema set-up, and anything else is matched against two
                            ' fixed workspace kinds below.
                            Dim sOutputWorkSpaceName As String = FGDB_GetFilePath(pVal)
                            If sOutputWorkSpaceName <> String.Empty Then

                                'WORKSPACE VALIDATEED 
                                Dim pParamvaluearray As IGPParameter = paramvalues.Element(0)
                                Dim pClipFeatureCalss As IGPValue = pGPUtilities.UnpackGPValue(pParamvaluearray)

                                ' The output schema is derived from the input at index 0. If that
                                ' input cannot be decoded as a table, the loop ends and later
                                ' indexes are not checked in this pass.
                                Dim pFtrClassTable As ESRI.ArcGIS.Geodatabase.IDETable = pGPUtilities.DecodeDETable(pClipFeatureCalss)
                                If (pFtrClassTable Is Nothing) Then
                                    Exit For
                                End If
                                Dim pFtrClass1 As IDEFeatureClass = CType(pFtrClassTable, IDEFeatureClass)
                                Dim pfieldseditTable As IFieldsEdit = CType(pFtrClassTable.Fields, IFieldsEdit)
                                Dim FieldclassesdupClone As IClone
                                Dim FieldsclassdupEdit As IFieldsEdit
                                ' The input field set is cloned, so the schema builders below edit
                                ' a copy and never change the input's own fields.
                                FieldclassesdupClone = CType(pfieldseditTable, IClone)
                                FieldsclassdupEdit = CType(FieldclassesdupClone.Clone, IFieldsEdit)

                                Dim parrayOutFields As IFields = Nothing

                                ' Each of the two recognised workspace kinds has its own builder
                                ' that adapts the cloned fields for that output type. Any other
                                ' string reports an error on this parameter and ends the loop.
                                Select Case sOutputWorkSpaceName
                                    Case ChrW(34) & ChrW(70) & ChrW(105) & ChrW(108) & ChrW(101) & ChrW(32) & ChrW(71) & ChrW(101) & ChrW(111) & ChrW(100) & ChrW(97) & ChrW(116) & ChrW(97) & ChrW(98) & ChrW(97) & ChrW(115) & ChrW(101) & ChrW(34)
                                        parrayOutFields = FGDB_Define_Clean_GDB_Output(FieldsclassdupEdit)

                                    Case ChrW(34) & ChrW(80) & ChrW(101) & ChrW(114) & ChrW(115) & ChrW(111) & ChrW(110) & ChrW(97) & ChrW(108) & ChrW(32) & ChrW(71) & ChrW(101) & ChrW(111) & ChrW(100) & ChrW(97) & ChrW(116) & ChrW(97) & ChrW(98) & ChrW(97) & ChrW(115) & ChrW(101) & ChrW(34)

                                        parrayOutFields = PGDB_Define_Clean_GDB_Ouput(FieldsclassdupEdit)
                                    Case Else
                                        pMessages.ReplaceError(i, 2, pParam.DisplayName + ResourceText.GetText(68409))
                                        Exit For
                                End Select

                                ' If the builder returns Nothing, the unmodified clone of the
                                ' input fields is used as the output schema.
                                If Not parrayOutFields Is Nothing Then
                                    FieldsclassdupEdit = CType(parrayOutFields, IFieldsEdit)
                                End If

                                ' Works on a clone of the output value, so the edits below reach
                                ' the parameter only through the PackGPValue call.
                                Dim AddDatasetClone As IClone
                                AddDatasetClone = pParameter0Value
                                Dim pOutputWorkspace As IGPValue = CType(AddDatasetClone.Clone, IGPValue)
                                ' Initialize the output using the input layer
                                ' (hack) to extract the required shapetype for the output dataset.
                                Dim pOutputFeatureClass_new As IDEFeatureClass = CType(pOutputWorkspace, IDEFeatureClass)

                                ' The shape type is fixed to polyline whatever the output value
                                ' held before, matching the input domain.
                                pOutputFeatureClass_new.ShapeType = esriGeometryType.esriGeometryPolyline


                                pFtrClassTable = CType(pOutputFeatureClass_new, IDETable)

                                ' Use the output cursor to define the output featureclass schema
                                pFtrClassTable.Fields = FieldsclassdupEdit

                                ' Packing the edited value back into the parameter lets tools that
                                ' follow in a model see the output's fields and shape type before
                                ' Execute runs.
                                pOutputWorkspace = CType(pFtrClassTable, IGPValue)
                                pGPUtilities.PackGPValue(pOutputWorkspace, paramvalue)
                            End If


                        Case 2
                            'VALIDATE BUFFER DISTANCE PARAMETER 
                            Dim pDistance_string As Double = pParameter0Value.GetAsText

                            ' The value text is converted to Double by assignment. Non-numeric
                            ' text throws, and the Catch turns that into a general error. Zero
                            ' passes this check.
                            If pDistance_string < 0 Then
                                pMessages.ReplaceError(i, 2, pParam.DisplayName + ResourceText.GetText(72892))
                                Exit Select
                            End If

                        ' Indexes 3 and 4 need no checks beyond internal validation.
                        Case 3
                            'EXCLUDE CONNETED PIPE DANGLES - A BOOLEAN VARIABLE 

                        Case 4
                            'FILTERING TOXIC DANGLES  - A BOOLEAN VARIABLE 


                        Case 5
                            'IF PARAMETER VALUE IS ENTERED . NOT IN GEOGRAPHIC COORDINATES 
                            If pParameter0Value.GetAsText < 0 Then
                                pMessages.ReplaceError(i, 2, pParam.DisplayName + ResourceText.GetText(72892))
                                Exit Select
                            End If

                            ' These checks run in order, and the first match ends the case. With
                            ' pg = 0.001, a value of 500 exceeds pg*100000 = 100 and gets the
                            ' first warning. A value of 5 passes that test but exceeds pg*1000 = 1
                            ' and gets the last warning. A value of 0.000001 is below pg/100 =
                            ' 0.00001 and gets the middle warning. A value of 0.5 raises nothing.
                            If pParameter0Value.GetAsText = 0 Then
                                pMessages.ReplaceWarning(i, ResourceText.GetText(79964))
                                Exit Select
                            End If

                            'VALIDATE TOLERANCE WITH RESPECT TO THE SPACIAL REFERENCES SYSTEM
                            If pParameter0Value.GetAsText > (pg * 100000) And pg <> 0 Then
                                pMessages.ReplaceWarning(i, ResourceText.GetText(80091))
                                Exit Select
                            End If

                            If pParameter0Value.GetAsText < (pg / 100) And pg <> 0 Then
                                pMessages.ReplaceWarning(i, ResourceText.GetText(80253))
                                Exit Select
                            End If

                            If pParameter0Value.GetAsText > (pg * 1000) And pg <> 0 Then
                                pMessages.ReplaceWarning(i, ResourceText.GetText(80411))
                                Exit Select
                            End If


                    End Select
                End If

            Next


            Validate = pMessages
        Catch
            ' A single error for the whole tool, not tied to any index, so one exception hides
            ' which parameter was being checked.
            pMessages.AddError(2, ResourceText.GetText(67432) & Err.Description & ResourceText.GetText(67439))
            Validate = pMessages
        End Try

    End Function

    ' Execute the function given the array of parameters.
    Sub Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute
        Dim pGPParam As IGPParameter
        Dim psOutputDatasetName As String
        Dim p_FeaturesClass As IFeatureClass = Nothing

        Dim pSearch_Distance As Double
        Dim pGPBoolean As IGPBoolean
        Dim bExcludePipe As Boolean

        Dim bFilterToxicDangles As Boolean

        Try
            ' Execute creates its own core object, so it does not rely on IsLicensed having run on
            ' this instance.
            m_ETGWCore = New etgw_100_92.ETGW_Core

            Dim pParameterArray As IArray = paramvalues
            ' Each value may arrive as an IGPVariable, for example when it is bound to a model
            ' variable. It is unpacked before use, and the same pattern repeats for every index.
            pGPParam = pParameterArray.Element(0)
            pParameter0Value = pGPParam.Value

            If TypeOf (pParameter0Value) Is IGPVariable Then
                pParameter0Value = pGPUtilities.UnpackGPValue(pParameter0Value)
            End If
            Dim pQueryFilter As IQueryFilter = Nothing
            pGPUtilities.DecodeFeatureLayer(pParameter0Value, p_FeaturesClass, pQueryFilter)

            pGPParam = pParameterArray.Element(1)
            pParameter0Value = pGPParam.Value
            If TypeOf (pParameter0Value) Is IGPVariable Then
                pParameter0Value = pGPUtilities.UnpackGPValue(pParameter0Value)
            End If
            ' The output path text is kept, because CleanDangles2 receives the output as a name
            ' rather than as an object.
            psOutputDatasetName = pParameter0Value.GetAsText

            Dim pGPEnvironment As IGeoProcessorSettings
            pGPEnvironment = envMgr

            ' If the output exists and overwrite is enabled, it is deleted with a warning. If
            ' overwrite is off, the tool stops with an error before doing any processing.
            If (pGPUtilities.Exists(pParameter0Value)) Then
                If (pGPEnvironment.OverwriteOutput = True) Then
                    message.AddWarning(psOutputDatasetName + ResourceText.GetText(68571))
                    pGPUtilities.Delete(pParameter0Value)
                Else
                    message.AddError(2, psOutputDatasetName + ResourceText.GetText(68634))
                    Exit Sub
                End If
            End If


            ' Index 2 is read as text and converted to Double when stored in pSearch_Distance.
            pGPParam = pParameterArray.Element(2)
            pParameter0Value = pGPParam.Value
            If TypeOf (pParameter0Value) Is IGPVariable Then
                pParameter0Value = pGPUtilities.UnpackGPValue(pParameter0Value)
            End If
            'DISTANCE BETWEEN FEATURE VERTICES.
            pSearch_Distance = pParameter0Value.GetAsText

            'EXCLUDE PIPE 
            pGPParam = pParameterArray.Element(3)
            pParameter0Value = pGPParam.Value
            If TypeOf (pParameter0Value) Is IGPVariable Then
                pParameter0Value = pGPUtilities.UnpackGPValue(pParameter0Value)
            End If
            ' The unpacked value is cast to IGPBoolean. An unset optional box gives False.
            pGPBoolean = pParameter0Value
            bExcludePipe = pGPBoolean.Value

            ' FILTER PIPE DANGLES 
            pGPParam = pParameterArray.Element(4)
            pParameter0Value = pGPParam.Value
            If TypeOf (pParameter0Value) Is IGPVariable Then
                pParameter0Value = pGPUtilities.UnpackGPValue(pParameter0Value)
            End If
            pGPBoolean = pParameter0Value
            bFilterToxicDangles = pGPBoolean.Value

            pGPParam = pParameterArray.Element(5)
            pParameter0Value = pGPParam.Value
            If TypeOf (pParameter0Value) Is IGPVariable Then
                pParameter0Value = pGPUtilities.UnpackGPValue(pParameter0Value)
            End If
            Dim pDistance As Double

            ' An empty index 5 uses the same value from the input feature class that Validate
            ' shows as the default, so the run behaves as if the user had accepted that default.
            If (pParameter0Value.IsEmpty()) Then
                pDistance = ET.DescribeFC.AttributeTable.DataTable.FC_GetGeodatabaseSRWKID(p_FeaturesClass)
            ElseIf IsNumeric(CDbl(pParameter0Value.GetAsText)) Then
                pDistance = pParameter0Value.GetAsText
            Else

                pDistance = ET.DescribeFC.AttributeTable.DataTable.FC_GetGeodatabaseSRWKID(p_FeaturesClass)
            End If

            Dim psZ As String = String.Empty


            ' The threshold (pDistance) comes before the buffer distance (pSearch_Distance) in
            ' this argument list. psZ starts empty and is appended to the error text, so any text
            ' it holds after the call is reported.
            Dim pInputFeatureClass As IFeatureClass = m_ETGWCore.CleanDangles2(p_FeaturesClass, psOutputDatasetName, pDistance, pSearch_Distance, bExcludePipe, bFilterToxicDangles, psZ)
            ' A Nothing result is the only failure signal checked here. Success writes no message
            ' of its own.
            If pInputFeatureClass Is Nothing Then
                message.AddError(2, ResourceText.GetText(99859) & psZ)
                Exit Sub
            End If


        Catch
            ' Any exception during Execute, including a failed cast or conversion of a parameter,
            ' ends up as this one error with Err.Description appended.
            message.AddError(2, ResourceText.GetText(99950) + Err.Description)
        End Try

    End Sub

    ReadOnly Property MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        ' Name of the file containing the tool metadata. 
        Get
            Return ChrW(77) & ChrW(101) & ChrW(116) & ChrW(97) & ChrW(100) & ChrW(97) & ChrW(116) & ChrW(97)
        End Get
    End Property

    ReadOnly Property Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        ' Name of tool.
        Get
            Return ChrW(105) & ChrW(110) & ChrW(70) & ChrW(101) & ChrW(97) & ChrW(116) & ChrW(117) & ChrW(114) & ChrW(101) & ChrW(67) & ChrW(108) & ChrW(97) & ChrW(115) & ChrW(115)
        End Get
    End Property

    ReadOnly Property HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        ' Tool's help ID in the help file
        Get
            ' The help topic ID given to the framework for this tool.
            Return 2120
        End Get
    End Property

    ReadOnly Property HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        ' Name of the tool's help file.
        Get
            ' The help file path is built from the directory of the running assembly, so it
            ' follows wherever the tool is installed.
            Return My.Application.Info.DirectoryPath + ChrW(46447)
        End Get
    End Property

    ''' <summary>
    ''' Returning Nothing supplies no custom dialog class for the tool.
    ''' </summary>
    ReadOnly Property DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            ' Returns the dialog CLSID
            Return Nothing
        End Get
    End Property

    Function GetRenderer(ByVal pParam As IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
        ' Provide a custom renderer for some or all of the results of the geoprocessing tool.
        Return Nothing
    End Function
End Class
End Namespace
