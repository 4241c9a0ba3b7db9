' Exposes a geoprocessing tool that takes a line or polygon feature layer and an output feature
' class path, and passes them with unit, counting-system, index and Boolean options to the
' CogoInverse routine of an ETGW_Core instance. ParameterInfo defines eight parameters in a fixed
' order, and both Validate and Execute read them back by position, so that order must stay in step
' across all three. Validate predicts the output schema by cloning the input's fields, adding
' seven result fields and packing that description into the output parameter. Execute unpacks each
' value, handles an existing output, makes the call and reports a null result as an error.
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.esriSystem
Imports Microsoft.VisualBasic
Imports VelriVan.EtGwTrans
Imports VelriVan.XmlUtils


Namespace RaldeLia
''' <summary>
''' Geoprocessing function class; the framework reads its properties for naming and help, calls
''' ParameterInfo and Validate while the tool is edited, and calls Execute to run it.
''' </summary>
Public Class LORBEVANCogoInverse
    Implements ESRI.ArcGIS.Geoprocessing.IGPFunction
    ''' <summary>
    ''' Scratch value reused for each parameter in turn by Validate and Execute; it only holds the
    ''' most recently unpacked parameter.
    ''' </summary>
    Dim pGPVar As IGPValue
    ''' <summary>
    ''' Parameter definitions cached on the first Validate call so later validations reuse one
    ''' array; Execute declares its own local of the same name and does not touch this field.
    ''' </summary>
    Dim pParameters As IArray
    ''' <summary>
    ''' Shared utility object used, through casts to IGPUtilities, to unpack, pack, decode, test
    ''' existence of and delete geoprocessing values.
    ''' </summary>
    Dim pGPUtilities As GPUtilities = New GPUtilities
    ''' <summary>
    ''' Helper created anew in IsLicensed and in Execute before any of its members are used.
    ''' </summary>
    Dim pfuncs As etgw_100_92.ETGW_Core

#Region "IGPFunction Members"
    Public ReadOnly Property DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            Return "Text to vector"
        End Get
    End Property

    ''' <summary>
    ''' The function name comes from GPFunctionFactory by a fixed index.
    ''' </summary>
    Public ReadOnly Property FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            Return CType(GPFunctionFactory.GetFunctionName(23), ESRI.ArcGIS.esriSystem.IName)
        End Get
    End Property

    Public ReadOnly Property HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            Return 2160
        End Get
    End Property

    Public ReadOnly Property HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            ' Resolves the compiled help file next to the running assembly, so the file must be
            ' deployed in the same directory.
            Return My.Application.Info.DirectoryPath + "\VelriVan.chm"
        End Get
    End Property

    Public ReadOnly Property MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            Return "ET Cogo Inverse.xml"
        End Get
    End Property

    Public ReadOnly Property Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            Return "ET Cogo Inverse"
        End Get
    End Property


    Public ReadOnly Property DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            Return Nothing
        End Get
    End Property


    Public Function GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns True only when ET_Torbi(552988) returns exactly 101; any other value, including a
    ''' different nonzero code, reports the tool as unavailable.
    ''' </summary>
    Public Function IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        pfuncs = New etgw_100_92.ETGW_Core
        Dim s = pfuncs.ET_Torbi(552988)
        If s = 101 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Builds a new array of eight parameters on every read; their positions 0 to 7 are the indexes
    ''' Validate and Execute use, so inserting or reordering a parameter shifts every later index in
    ''' both methods.
    ''' </summary>
    Public ReadOnly Property ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            Try
                Dim array As IArray = New ESRI.ArcGIS.esriSystem.Array
                Dim parameter As IGPParameterEdit = New GPParameter
                Dim featuretype As IGPFeatureClassDomain = New GPFeatureClassDomain
                ' The feature-class domain limits the input to polyline and polygon layers; point
                ' layers are rejected by the framework's validation.
                featuretype.AddType(ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPolyline)
                featuretype.AddType(ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPolygon)
                parameter.DataType = New GPFeatureLayerType
                parameter.Domain = featuretype
                parameter.Value = New GPFeatureLayer
                parameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                parameter.DisplayName = "Input Feature Class"
                parameter.Name = "Input__Feature_Class"
                parameter.Enabled = True
                parameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                array.Add(parameter)

                'Output Feature Class
                parameter = New GPParameter
                ' Output is a feature class description; its schema is filled in later by
                ' Validate, case 1.
                parameter.DataType = New DEFeatureClassType
                parameter.Value = New DEFeatureClass
                parameter.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                parameter.DisplayName = "Output Feature Class"
                parameter.Enabled = True
                parameter.Name = "Output_Feature_Class"
                parameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                array.Add(parameter)

                'Unit of Measure
                parameter = New GPParameter
                parameter.DataType = New GPStringType
                parameter.Value = New GPString
                parameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                parameter.DisplayName = "Unit of Measure"
                parameter.Enabled = True
                parameter.Name = "Unit_of_Measure"
                parameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                ' Coded value domain restricts the unit to these four strings, which Execute
                ' forwards unchanged as text.
                Dim units As IGPCodedValueDomain = New GPCodedValueDomain
                units.AddStringCode("Feet", "Feet")
                units.AddStringCode("Meters", "Meters")
                units.AddStringCode("Chains", "Chains")
                units.AddStringCode("Miles", "Miles")
                parameter.Domain = units
                array.Add(parameter)

                'Counting Sytem Name
                parameter = New GPParameter
                parameter.DataType = New GPStringType
                parameter.Value = New GPString
                parameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                parameter.DisplayName = "Counting System"
                parameter.Enabled = True
                parameter.Name = "Counting_System"
                parameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                ' Execute passes the chosen counting-system string through as text, so these codes
                ' must match what CogoInverse expects.
                Dim systems As IGPCodedValueDomain = New GPCodedValueDomain
                systems.AddStringCode("Point Number", "Point Number")
                systems.AddStringCode("Compass Points", "Compass Points")
                systems.AddStringCode("Angle", "Angle")
                systems.AddStringCode("Azimuth", "Azimuth")
                systems.AddStringCode("Quadrant Bearing", "Quadrant Bearing")
                parameter.Domain = systems
                array.Add(parameter)

                'name index
                parameter = New GPParameter
                parameter.DataType = New GPLongType
                parameter.Value = New GPLong
                parameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                parameter.DisplayName = "Name Index (Age)"
                parameter.Enabled = True
                parameter.Name = "Name_Index__Age_"
                parameter.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                ' Allows an empty value or a whole number from 0 to 8 inclusive at both ends; when
                ' left empty Execute substitutes 2.
                Dim Domain5 As IGPNumericDomain = New GPNumericDomain
                Domain5.AllowEmpty = True
                Domain5.LowLimit = 0
                Domain5.LowLimitInclusive = True
                Domain5.SetHighLimit(True, 8)
                parameter.Domain = Domain5
                array.Add(parameter)

                'unname index
                parameter = New GPParameter
                parameter.DataType = New GPLongType
                parameter.Value = New GPLong
                parameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                parameter.DisplayName = "Unname Index (Layer)"
                parameter.Enabled = True
                parameter.Name = "Unname_Index__Layer_"
                parameter.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                ' Same 0 to 8 inclusive range with empty allowed as the name index; an empty value
                ' also becomes 2 in Execute.
                Dim Domain6 As IGPNumericDomain = New GPNumericDomain
                Domain6.AllowEmpty = True
                Domain6.LowLimit = 0
                Domain6.LowLimitInclusive = True
                Domain6.SetHighLimit(True, 8)
                parameter.Domain = Domain6
                array.Add(parameter)

                'ignore Z values
                parameter = New GPParameter
                ' An unset GPBoolean is read as False by Execute, so leaving this optional box
                ' clear means Z values are used.
                parameter.DataType = New GPBooleanType
                parameter.Value = New GPBoolean
                parameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                parameter.DisplayName = "Ignore Z Values"
                parameter.Enabled = True
                parameter.Name = "Ignore_Z_Values"
                parameter.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                array.Add(parameter)

                'OrthFactor
                parameter = New GPParameter
                parameter.DataType = New GPBooleanType
                parameter.Value = New GPBoolean
                parameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                parameter.DisplayName = "Use Orthometic Factor"
                parameter.Enabled = True
                parameter.Name = "Use_Orthometic_Factor"
                parameter.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                array.Add(parameter)

                Return array
            Catch
                Return Nothing
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Runs the framework's standard checks first, then inspects parameters by position, fixing up
    ''' the input path and, for the output, building the schema the tool will produce so that models
    ''' and downstream tools can see its fields before Execute runs.
    ''' </summary>
    Public Function Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate
        Dim pMessages As IGPMessages = New ESRI.ArcGIS.Geodatabase.GPMessages
        Try
            ' Lazy initialisation: pParameters is filled once and reused across calls.
            If pParameters Is Nothing Then pParameters = ParameterInfo
            ' InternalValidate supplies one message per parameter; the loop below edits these
            ' messages by the same index i.
            pMessages = CType(pGPUtilities, IGPUtilities).InternalValidate(pParameters, paramvalues, updateValues, True, envMgr)
            Dim i As Integer
            For i = 0 To pParameters.Count - 1
                Dim param As IGPParameter
                Dim gpparam As IGPParameter
                param = CType(pParameters.Element(i), IGPParameter)
                ' Definitions and supplied values are paired by index, so paramvalues must follow
                ' the ParameterInfo order.
                gpparam = CType(paramvalues.Element(i), IGPParameter)
                pGPVar = CType(pGPUtilities, IGPUtilities).UnpackGPValue(gpparam)
                Dim pEditMessage As IGPMessage = pMessages.GetMessage(i)
                ' Empty parameters are left to the required/optional checks already done by
                ' InternalValidate.
                If pGPVar.IsEmpty Then Continue For
                Select Case i
                    Case 0
                        ' The input path is only rewritten when the dataset exists; a missing
                        ' input keeps the InternalValidate result.
                        Dim pDataset = CType(pGPUtilities, IGPUtilities).Exists(pGPVar)
                        If pDataset = False Then Continue For
                        Dim tablepath = pGPVar.GetAsText()
                        ' When the path contains a single quote, it is passed through
                        ' VelriVan.ET.getTextStringParts and written back to the value.
                        If tablepath.Contains("'") Then
                            tablepath = VelriVan.ET.getTextStringParts(tablepath)
                            ' The value written back replaces the text the user supplied, so later
                            ' reads of parameter 0 see the processed path.
                            pEditMessage = pGPVar.SetAsText(tablepath)
                        End If
                    Case 1
                        Dim tablepath = pGPVar.GetAsText()
                        If tablepath.Contains("'") Then
                            tablepath = VelriVan.ET.getTextStringParts(tablepath)
                        End If
                        ' Output handling only proceeds when a geodatabase can be derived from the
                        ' output path; an empty result skips schema building for this pass.
                        Dim tablename = DatasetPaths.GeodatabaseOf(tablepath)
                        If tablename = String.Empty Then Continue For
                        Dim pParam5 = CType(paramvalues.Element(0), IGPParameter)
                        Dim pGPValue5 = CType(pGPUtilities, IGPUtilities).UnpackGPValue(pParam5)
                        ' The input is decoded again from parameter 0, so this case depends on the
                        ' input having been supplied; if it cannot be decoded, the loop ends and
                        ' no later parameter is examined.
                        Dim ptable = CType(pGPUtilities, IGPUtilities).DecodeDETable(pGPValue5)
                        If ptable Is Nothing Then Exit For
                        Dim ptableFeatureLayer = CType(ptable, IDEFeatureClass)
                        Dim pFields As IFieldsEdit = CType(ptable.Fields, IFieldsEdit)
                        Dim pCloneFieldPRS = CType(pFields, IClone)
                        ' The input field set is cloned so that adding result fields does not
                        ' change the input's own description.
                        Dim pFieldPRS2 As IFieldsEdit = pCloneFieldPRS.Clone()
                        Dim pFields2 As IFields = Nothing
                        ' Only the two geodatabase names LINES and POINTS are accepted, and both
                        ' map the fields through DatasetPaths.ShapefileFields; for any other name
                        ' an error is placed on this parameter's message and the loop stops.
                        Select Case tablename
                            Case "LINES"
                                pFields2 = DatasetPaths.ShapefileFields(pFieldPRS2)
                            Case "POINTS"
                                pFields2 = DatasetPaths.ShapefileFields(pFieldPRS2)
                            Case Else
                                pMessages.ReplaceError(i, 2, param.DisplayName + " : Incorrect Input Table")
                                Exit For
                        End Select
                        ' If ShapefileFields returns Nothing, the untouched clone is kept as the
                        ' field set.
                        If pFields2 Is Nothing = False Then
                            pFieldPRS2 = CType(pFields2, IFieldsEdit)
                        End If
                        Dim indFieldpNoadd As Long
                        ' Each result field is added only when no field of that name already
                        ' exists, so an input that already carries, for example, a Distance field
                        ' keeps its own definition and is not duplicated.
                        indFieldpNoadd = pFieldPRS2.FindField("Inverse_Name")
                        If indFieldpNoadd = -1 Then
                            Dim pFieldEdit As IFieldEdit = New Field
                            pFieldEdit.Name = "Inverse_Name"
                            pFieldEdit.Type = esriFieldType.esriFieldTypeString
                            pFieldPRS2.AddField(pFieldEdit)
                        End If

                        indFieldpNoadd = pFieldPRS2.FindField("Distance")
                        If indFieldpNoadd = -1 Then
                            Dim pFieldEdit As IFieldEdit = New Field
                            pFieldEdit.Name = "Distance"
                            pFieldEdit.Type = esriFieldType.esriFieldTypeDouble
                            pFieldPRS2.AddField(pFieldEdit)
                        End If

                        'Create Direct Azimuth field
                        indFieldpNoadd = pFieldPRS2.FindField("Direct_Azimuth")
                        If indFieldpNoadd = -1 Then
                            Dim pFieldEdit As IFieldEdit = New Field
                            pFieldEdit.Name = "Direct_Azimuth"
                            pFieldEdit.Type = esriFieldType.esriFieldTypeDouble
                            pFieldPRS2.AddField(pFieldEdit)
                        End If
                        indFieldpNoadd = pFieldPRS2.FindField("Reverse_Azimuth")
                        If indFieldpNoadd = -1 Then
                            Dim pFieldEdit As IFieldEdit = New Field
                            pFieldEdit.Name = "Reverse_Azimuth"
                            pFieldEdit.Type = esriFieldType.esriFieldTypeDouble
                            pFieldPRS2.AddField(pFieldEdit)
                        End If
                        indFieldpNoadd = pFieldPRS2.FindField("Delta_Y")
                        If indFieldpNoadd = -1 Then
                            Dim pFieldEdit As IFieldEdit = New Field
                            pFieldEdit.Name = "Delta_Y"
                            pFieldEdit.Type = esriFieldType.esriFieldTypeDouble
                            pFieldPRS2.AddField(pFieldEdit)
                        End If
                        indFieldpNoadd = pFieldPRS2.FindField("Delta_X")
                        If indFieldpNoadd = -1 Then
                            Dim pFieldEdit As IFieldEdit = New Field
                            pFieldEdit.Name = "Delta_X"
                            pFieldEdit.Type = esriFieldType.esriFieldTypeDouble
                            pFieldPRS2.AddField(pFieldEdit)
                        End If
                        indFieldpNoadd = pFieldPRS2.FindField("Text_String")
                        If indFieldpNoadd = -1 Then
                            Dim pFieldEdit As IFieldEdit = New Field
                            pFieldEdit.Name = "Text_String"
                            pFieldEdit.Type = esriFieldType.esriFieldTypeString
                            pFieldPRS2.AddField(pFieldEdit)
                        End If
                        ' The output value is cloned before its shape type and fields are set, so
                        ' the user's original value object is not edited in place.
                        Dim pOutputFC3 = CType(pGPVar, IClone)
                        Dim pOutputFCGP3 = CType(pOutputFC3.Clone, IGPValue)
                        Dim pFeaClass4 = CType(pOutputFCGP3, IDEFeatureClass)
                        ' The output is described as polyline regardless of whether the input
                        ' holds polylines or polygons.
                        pFeaClass4.ShapeType = esriGeometryType.esriGeometryPolyline
                        Dim pTable3 = CType(pFeaClass4, IDETable)
                        pTable3.Fields = CType(pFieldPRS2, IFields)
                        pOutputFCGP3 = CType(pTable3, IGPValue)
                        ' Packing the edited description back into the supplied parameter is what
                        ' makes the predicted schema visible to the tool dialog and to models.
                        CType(pGPUtilities, IGPUtilities).PackGPValue(pOutputFCGP3, gpparam)
                    ' Parameters 2 to 7 need no checks beyond InternalValidate's domain and type
                    ' checks.
                    Case 2
                    Case 3
                    Case 4, 5
                    Case 6
                    Case 7
                End Select
            Next i
            Return pMessages
        Catch
            pMessages.AddError(2, "Validation error: " + Err.Description + ".")
            Return pMessages
        End Try
    End Function


    ''' <summary>
    ''' Reads all eight parameters in order, unpacking any that are model variables, removes or
    ''' refuses an existing output, then hands everything to CogoInverse in a single call.
    ''' </summary>
    Public Sub Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute
        Try

            ' A fresh helper is created here rather than relying on the one IsLicensed may have
            ' created.
            pfuncs = New etgw_100_92.ETGW_Core
            Dim pParameters As IArray = paramvalues
            Dim pParam0 As IGPParameter = CType(pParameters.Element(0), IGPParameter)
            pGPVar = pParam0.Value
            If TypeOf pGPVar Is IGPVariable Then
                pGPVar = CType(pGPUtilities, IGPUtilities).UnpackGPValue(pGPVar)
            End If
            Dim t1_inputfeatclass As IFeatureClass = Nothing
            Dim t1_qf As IQueryFilter = Nothing
            ' Resolves the input layer to its feature class and query filter; only the feature
            ' class is passed on, so the filter is not applied to the call below.
            CType(pGPUtilities, IGPUtilities).DecodeFeatureLayer(pGPVar, t1_inputfeatclass, t1_qf)
            Dim pParam1 As IGPParameter = CType(pParameters.Element(1), IGPParameter)
            pGPVar = pParam1.Value
            If TypeOf pGPVar Is IGPVariable Then
                pGPVar = CType(pGPUtilities, IGPUtilities).UnpackGPValue(pGPVar)
            End If
            Dim t2_outputfclass As String = pGPVar.GetAsText()
            'delete
            Dim t2_setenvs = CType(envMgr, IGeoProcessorSettings)
            ' An existing output is handled before any other parameter is read: with overwrite
            ' enabled it is deleted after a warning, otherwise the run stops with an error and
            ' nothing is written.
            Dim exist = CType(pGPUtilities, IGPUtilities).Exists(pGPVar)
            If exist = True Then
                If t2_setenvs.OverwriteOutput = True Then
                    message.AddWarning(t2_outputfclass + " : already exists")
                    CType(pGPUtilities, IGPUtilities).Delete(pGPVar)
                Else
                    message.AddError(2, t2_outputfclass + " : already exists")
                    Exit Sub
                End If
            End If
            Dim pParam2 As IGPParameter = CType(pParameters.Element(2), IGPParameter)
            pGPVar = pParam2.Value
            If TypeOf pGPVar Is IGPVariable Then
                pGPVar = CType(pGPUtilities, IGPUtilities).UnpackGPValue(pGPVar)
            End If
            Dim t3_unit As String = pGPVar.GetAsText()
            Dim pParam3 As IGPParameter = CType(pParameters.Element(3), IGPParameter)
            pGPVar = pParam3.Value
            If TypeOf pGPVar Is IGPVariable Then
                pGPVar = CType(pGPUtilities, IGPUtilities).UnpackGPValue(pGPVar)
            End If
            Dim t4_system As String = pGPVar.GetAsText()
            Dim pParam4 As IGPParameter = CType(pParameters.Element(4), IGPParameter)
            pGPVar = pParam4.Value
            If TypeOf pGPVar Is IGPVariable Then
                pGPVar = CType(pGPUtilities, IGPUtilities).UnpackGPValue(pGPVar)
            End If

            Dim t5_nameindex As Integer
            ' An empty index falls back to 2; for example an unset Name Index gives t5_nameindex =
            ' 2, while a supplied 5 gives 5.
            If Len(pGPVar.GetAsText()) = 0 Then
                t5_nameindex = 2
            Else
                ' The text is converted to Integer implicitly; the 0 to 8 numeric domain keeps the
                ' value a whole number in that range.
                t5_nameindex = pGPVar.GetAsText()
            End If

            Dim pParam5 As IGPParameter = CType(pParameters.Element(5), IGPParameter)
            pGPVar = pParam5.Value
            If TypeOf pGPVar Is IGPVariable Then
                pGPVar = CType(pGPUtilities, IGPUtilities).UnpackGPValue(pGPVar)
            End If
            Dim t6_unname As Integer
            If Len(pGPVar.GetAsText()) = 0 Then
                t6_unname = 2
            Else
                t6_unname = pGPVar.GetAsText()
            End If

            Dim pParam6 As IGPParameter = CType(pParameters.Element(6), IGPParameter)
            pGPVar = pParam6.Value
            If TypeOf pGPVar Is IGPVariable Then
                pGPVar = CType(pGPUtilities, IGPUtilities).UnpackGPValue(pGPVar)
            End If

            ' Parameter 6 must unpack to an IGPBoolean; the cast relies on the Boolean data type
            ' set in ParameterInfo.
            Dim t7 As IGPBoolean = CType(pGPVar, IGPBoolean)
            Dim t7_chk As Boolean = t7.Value
            Dim pParam7 As IGPParameter = CType(pParameters.Element(7), IGPParameter)
            pGPVar = pParam7.Value
            If TypeOf pGPVar Is IGPVariable Then
                pGPVar = CType(pGPUtilities, IGPUtilities).UnpackGPValue(pGPVar)
            End If
            t7 = CType(pGPVar, IGPBoolean)
            Dim t8_orth As Boolean = t7.Value


            Dim error_string = String.Empty

            ' Arguments are not in parameter order: the two Booleans come before the unit and
            ' counting-system strings, followed by the two indexes and error_string.
            Dim cogoinverse = pfuncs.CogoInverse(t1_inputfeatclass, t2_outputfclass,
            t7_chk, t8_orth, t3_unit, t4_system, t5_nameindex, t6_unname, error_string)
            ' A Nothing result is the only failure signal checked; the error reports whatever text
            ' error_string holds.
            If cogoinverse Is Nothing Then
                message.AddError(2, "Could not perform point mods : " + error_string)
                Exit Sub
            End If

        Catch
            message.AddError(2, "Error in Execute :" + Err.Description)
        End Try
    End Sub
#End Region

End Class
End Namespace
