' Defines a geoprocessing tool that turns a polygon layer into a polyline output class, using a
' tolerance, a chosen field of the input and an optional second output. ParameterInfo defines five
' parameters in a fixed order: input layer, output class, tolerance, field and optional
' selected-features output. Validate and Execute both read them by those positions. Validate runs
' the framework's standard checks, then fills a default tolerance from the input and shapes each
' output's schema. Execute unpacks the same positions, deletes or refuses existing outputs
' according to the overwrite setting, and passes everything to the core object's
' PolygonToPolylineAdvanced call.
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.Geometry
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.esriSystem
Imports etgw_100_92

Namespace RaldeLia
''' <summary>
''' Implements IGPFunction so the geoprocessing framework can query the tool's names, parameters and
''' licensing, validate input as it is edited, and then execute it.
''' </summary>
Public Class LORBEVANPolygonToPolylineAdvanced
    Implements IGPFunction

#Region "Class level variables"
    ''' <summary>
    ''' Shared helper that validates, unpacks, packs, decodes, tests for existence and deletes
    ''' parameter values in both Validate and Execute.
    ''' </summary>
    Private m_gpu As GPUtilities
    ''' <summary>
    ''' Scratch slot holding whichever parameter value is being examined; each loop pass in Validate
    ''' and each step in Execute overwrites it.
    ''' </summary>
    Private m_paramvalues As IGPValue
    ''' <summary>
    ''' Parameter definitions from ParameterInfo, built on the first Validate call and reused
    ''' afterwards; Execute uses its own local of the same name instead.
    ''' </summary>
    Private pVarsArray As IArray
    ''' <summary>
    ''' Core object set by IsLicensed and replaced by a new instance at the start of Execute.
    ''' </summary>
    Private m_core As ETGW_Core
#End Region
    Sub New()
        m_gpu = New GPUtilities
    End Sub

#Region "IGPFunction Members"

    Private ReadOnly Property IGPFunction_DisplayName As String _
        Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            Return GPFunctionNames.ConvertPolygonToPolyline
        End Get
    End Property

    Private ReadOnly Property IGPFunction_FullName As IName _
        Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            Return CType(LORBEVANFunctionFactory.CreateFunctionName(95), IName)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_HelpContext As Integer _
        Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            Return 6260
        End Get
    End Property

    Private ReadOnly Property IGPFunction_HelpFile As String _
        Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            ' The help file is resolved against the running application's directory, so it has to
            ' sit beside the application.
            Return My.Application.Info.DirectoryPath & "\VelriVan.chm"
        End Get
    End Property

    Private ReadOnly Property IGPFunction_MetadataFile As String _
        Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            Return "ConvertPolygonToPolylineAdvanced.xml"
        End Get
    End Property

    Private ReadOnly Property IGPFunction_Name As String _
        Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            ' Name by which scripts and models invoke the tool; changing it changes how existing
            ' callers must refer to it.
            Return "ET_ConvertPolygonToPolylineAdvanced"
        End Get
    End Property

    Private ReadOnly Property IGPFunction_DialogCLSID As ESRI.ArcGIS.esriSystem.UID _
        Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            Return Nothing
        End Get
    End Property

    Private Function IGPFunction_GetRenderer(ByVal pParam As IGPParameter) As Object _
        Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
        Return Nothing
    End Function

    Private Function IGPFunction_IsLicensed() As Boolean _
        Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        ' The tool reports itself licensed only when the core's ET_Torbi call returns 101; any
        ' other value makes it unavailable. The created core is kept in m_core.
        Dim l_EasyTools As New etgw_100_92.ETGW_CoreClass
        m_core = l_EasyTools
        If m_core.ET_Torbi(552988) <> 101 Then Return False
        Return True
    End Function

    Private ReadOnly Property IGPFunction_ParameterInfo As IArray _
        Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            Dim parameterArray As IArray
            Dim featuretype As IGPFeatureClassDomain
            Dim paramDT As IGPFieldDomain
            Dim param As IGPParameterEdit
            Dim u As New UID
            Try
                ' UID of a custom control that is attached to the field parameter below as its
                ' ControlCLSID.
                u.Value = ET.VelriVanClass.GUID_Fieldselector

                ' The order of the Add calls fixes indexes 0 to 4, which Validate and Execute use
                ' directly; inserting a parameter would shift every later index in both.
                parameterArray = New ESRI.ArcGIS.esriSystem.Array

                '0 Parameter
                param = New GPParameter
                featuretype = New GPFeatureClassDomain
                ' The domain limits the input to polygon layers.
                featuretype.AddType(esriGeometryType.esriGeometryPolygon)
                param.DataType = New GPFeatureLayerType
                param.Domain = CType(featuretype, IGPDomain)
                param.Value = New GPFeatureLayer
                param.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                param.DisplayName = "Input Features"
                param.Name = "Input_Features"
                param.Enabled = True
                param.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                parameterArray.Add(param)

                '1 Parameter
                param = New GPParameter
                ' Output data element; Validate later sets its shape type to polyline and fills in
                ' its field list.
                param.DataType = New DEFeatureClassType
                param.Value = New DEFeatureClass
                param.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                param.DisplayName = "OutputFeatures"
                param.Name = "OutputFeatures"
                param.Enabled = True
                param.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                parameterArray.Add(param)

                '2 Parameter
                param = New GPParameter
                ' Starts empty; Validate copies the input's unit value into it until the user
                ' edits it.
                param.DataType = New GPDoubleType
                param.Value = New GPDouble
                param.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                param.DisplayName = "Minimum Tolerance"
                param.Enabled = True
                param.Name = "Minimum_Tolerance"
                param.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                parameterArray.Add(param)

                '3 Parameter
                param = New GPParameter
                param.DataType = New FieldType
                paramDT = New GPFieldDomain
                ' Only short integer, long integer and string fields are offered for selection.
                paramDT.AddType(esriFieldType.esriFieldTypeSmallInteger)
                paramDT.AddType(esriFieldType.esriFieldTypeInteger)
                paramDT.AddType(esriFieldType.esriFieldTypeString)

                param.Domain = CType(paramDT, IGPDomain)
                param.Value = New Field
                param.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                param.DisplayName = "Selected Field"
                param.Enabled = True
                ' The dependency on Input_Features makes the offered field list come from the
                ' layer chosen as parameter 0.
                param.AddDependency("Input_Features")
                param.Name = "Field"
                param.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                param.ControlCLSID = u
                parameterArray.Add(param)

                '4 Parameter
                param = New GPParameter
                param.DataType = New DEFeatureClassType
                param.Value = New DEFeatureClass
                param.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                param.DisplayName = "SelectedFeatures"
                param.Enabled = True
                param.Name = "SelectedFeatures"
                ' Optional second output; Validate gives it point shape type, and Execute passes a
                ' flag showing whether its text is non-blank.
                param.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                parameterArray.Add(param)

                Return parameterArray
            Catch
                Return Nothing
            End Try
        End Get

    End Property

    Private Function IGPFunction_Validate(ByVal paramvalues As IArray, ByVal updateValues As Boolean, ByVal envMgr As IGPEnvironmentManager) As IGPMessages _
      Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate

        Dim UnitValue As Double
        Dim m_outputfc As IFeatureClass

        Dim messages As IGPMessages

        Dim msg As IGPMessage
        m_outputfc = Nothing

        messages = New GPMessages
        Try
            If pVarsArray Is Nothing Then pVarsArray = IGPFunction_ParameterInfo

            ' The standard checks run first; the loop below only replaces or adds messages at each
            ' parameter's index.
            messages = m_gpu.InternalValidate(pVarsArray, paramvalues, updateValues, True, envMgr)

            Dim inputFeatures As IFeatureClass

            inputFeatures = Nothing
            Dim i As Integer
            ' The loop assumes paramvalues lines up with pVarsArray index by index. Index 0 is
            ' visited before 2, so UnitValue is set before the tolerance checks run; if the input
            ' is empty or does not exist, UnitValue stays 0.
            For i = 0 To pVarsArray.Count - 1
                Dim varParam As IGPParameter = CType(pVarsArray.Element(i), IGPParameter)
                Dim userParam As IGPParameter = CType(paramvalues.Element(i), IGPParameter)

                m_paramvalues = m_gpu.UnpackGPValue(userParam)
                msg = messages.GetMessage(i)
                ' Empty values are skipped, so an unset optional output never reaches its case.
                If m_paramvalues.IsEmpty = False Then
                    Select Case i
                        Case 0
                            If m_gpu.Exists(m_paramvalues) Then
                                Dim inputString As String = m_paramvalues.GetAsText
                                If inputString.Contains("\\") Then
                                    inputString = LORBEVAN_Functions.JoinServer(inputString)

                                    Dim newMsg = m_paramvalues.SetAsText(inputString)

                                End If

                                m_gpu.DecodeFeatureLayer(m_paramvalues, inputFeatures, Nothing)
                                ' UnitValue comes from the input class and drives both the default
                                ' tolerance and the range checks in case 2.
                                UnitValue = g_ZUG_Functions.GetLinearUnitToMeter(inputFeatures)

                                Dim ToleranceParam As IGPParameter = CType(paramvalues.Element(2), IGPParameter)
                                ' The default is written only while the user has not edited the
                                ' tolerance, so a typed value is never replaced. The format keeps
                                ' up to 18 decimals and drops trailing zeros: 0.3048 stays 0.3048,
                                ' and 1.0 becomes 1.
                                If ToleranceParam.Altered = False Then
                                    Dim ToleranceValue As IGPValue = m_gpu.UnpackGPValue(ToleranceParam)
                                    Dim newMsg = ToleranceValue.SetAsText(UnitValue.ToString("0.##################"))
                                    m_gpu.PackGPValue(ToleranceValue, ToleranceParam)

                                    'validate the tool parameters
                                    messages = m_gpu.InternalValidate(pVarsArray, paramvalues, updateValues, True, envMgr)
                                End If
                                Exit Select
                            End If
                        Case 1
                            Dim OutputString As String = m_paramvalues.GetAsText()
                            If OutputString.Contains("\\") Then
                                OutputString = LORBEVAN_Functions.JoinServer(OutputString)
                            End If
                            ' The result is matched below against the two supported format names;
                            ' any other non-empty result becomes an invalid-format error.
                            Dim FileName As String = LORBEVAN_Functions.GetNameFromPath(OutputString)

                            If FileName <> String.Empty Then
                                Dim inputFeatureParam As IGPParameter = CType(paramvalues.Element(0), IGPParameter)
                                Dim mValue As IGPValue = m_gpu.UnpackGPValue(inputFeatureParam)

                                Dim sourceFC As IDETable = m_gpu.DecodeDETable(mValue)
                                ' Without a decodable input there is no schema to copy, so
                                ' validation returns here and later parameters are not checked.
                                If sourceFC Is Nothing Then Return messages


                                Dim sourceDEFC As IDEFeatureClass = CType(sourceFC, IDEFeatureClass)
                                Dim inputFields As IFieldsEdit = CType(sourceFC.Fields, IFieldsEdit)
                                Dim outFeatureFields As IFields = Nothing
                                Dim cloneFields As IClone = CType(inputFields, IClone)
                                ' Working on a clone leaves the input's own field set unchanged.
                                Dim outputFields As IFieldsEdit = CType(cloneFields.Clone(), IFieldsEdit)


                                Select Case FileName
                                    Case "Shapefile"
                                        ' The format-specific helpers may return a replacement
                                        ' field set; when they return Nothing, the clone is kept
                                        ' as it is.
                                        outFeatureFields = LORBEVAN_Functions.ShapeFileFields(outputFields)
                                    Case "File Geodatabase"
                                        outFeatureFields = LORBEVAN_Functions.FileGeodatabaseFields(outputFields)
                                    Case Else
                                        messages.ReplaceError(i, 2, varParam.DisplayName & " Error: Invalid Output format.")
                                        Return messages
                                End Select

                                If Not outFeatureFields Is Nothing Then
                                    outputFields = CType(outFeatureFields, IFieldsEdit)
                                End If
                                ' Each field is added only when absent, so repeated validation
                                ' does not duplicate it. ORIG_FID is an integer field, while
                                ' Length and Width are string fields.
                                Dim idx As Long = outputFields.FindField("ORIG_FID")
                                Dim newField As IFieldEdit
                                If idx = -1 Then
                                    newField = New Field
                                    newField.Name = "ORIG_FID"
                                    newField.Type = esriFieldType.esriFieldTypeInteger
                                    outputFields.AddField(newField)
                                End If
                                idx = outputFields.FindField("Length")
                                If idx = -1 Then
                                    newField = New Field
                                    newField.Name = "Length"
                                    newField.Type = esriFieldType.esriFieldTypeString
                                    outputFields.AddField(newField)
                                End If
                                idx = outputFields.FindField("Width")
                                If idx = -1 Then
                                    newField = New Field
                                    newField.Name = "Width"
                                    newField.Type = esriFieldType.esriFieldTypeString
                                    outputFields.AddField(newField)
                                End If

                                ' A clone of the user's output value gets polyline shape type and
                                ' the prepared fields, then is packed back into the user's
                                ' parameter so the framework sees the output's schema.
                                Dim cloneValue As IClone = CType(m_paramvalues, IClone)
                                Dim newOutputFC As IGPValue = CType(cloneValue.Clone, IGPValue)
                                Dim gpfc As IDEFeatureClass = CType(newOutputFC, IDEFeatureClass)
                                gpfc.ShapeType = esriGeometryType.esriGeometryPolyline
                                sourceFC = CType(gpfc, IDETable)
                                sourceFC.Fields = CType(outputFields, IFields)
                                newOutputFC = CType(sourceFC, IGPValue)
                                m_gpu.PackGPValue(newOutputFC, userParam)
                                Exit Select
                            End If

                        Case 2
                            ' CDbl throws on non-numeric text, and the outer Catch turns that into
                            ' an error. The checks run in order and the first match wins. With
                            ' UnitValue 1, 0.005 is too small (below 0.01), 2000 is too large
                            ' (above 1000, though not above 100000), and 500 passes.
                            Dim ToleranceValue As Double = CDbl(m_paramvalues.GetAsText)
                            If ToleranceValue < 0 Then
                                messages.ReplaceError(i, 2, varParam.DisplayName & "Error: Tolerance value can not be negative.")
                                Exit Select
                            End If
                            If ToleranceValue = 0 Then
                                messages.ReplaceWarning(i, "Process will use default tolerance of 0.25 meters.")
                                Exit Select
                            End If

                            ' The UnitValue <> 0 guards skip every range check when no unit value
                            ' was obtained from the input.
                            If ToleranceValue > UnitValue * 100000 And UnitValue <> 0 Then
                                messages.ReplaceWarning(i, "Minimum Tolerance too large. Process will use default value.")
                                Exit Select
                            End If

                            If ToleranceValue < UnitValue / 100 And UnitValue <> 0 Then
                                messages.ReplaceWarning(i, "Minimum Tolerance too small. Process will use default value.")
                                Exit Select
                            End If

                            If ToleranceValue > UnitValue * 1000 And UnitValue <> 0 Then
                                messages.ReplaceWarning(i, "Minimum Tolerance too large. Process will use default value.")
                                Exit Select
                            End If
                            Exit Select
                        Case 4
                            ' Prepares the optional output's schema as case 1 does, but ensures
                            ' only ORIG_FID and sets point shape type.
                            Dim FieldString As String = m_paramvalues.GetAsText()
                            If FieldString.Contains("\\") Then
                                FieldString = LORBEVAN_Functions.JoinServer(FieldString)
                            End If
                            Dim FileName As String = LORBEVAN_Functions.GetNameFromPath(FieldString)

                            If FileName <> String.Empty Then
                                Dim inputFeatureParam As IGPParameter = CType(paramvalues.Element(0), IGPParameter)
                                Dim mValue As IGPValue = m_gpu.UnpackGPValue(inputFeatureParam)

                                Dim sourceFC As IDETable = m_gpu.DecodeDETable(mValue)
                                ' As in case 1, a missing input stops validation here.
                                If sourceFC Is Nothing Then Return messages


                                Dim inputFields As IFieldsEdit = CType(sourceFC.Fields, IFieldsEdit)
                                Dim outFeatureFields As IFields = Nothing
                                Dim cloneFields As IClone = CType(inputFields, IClone)
                                Dim outputFields As IFieldsEdit = CType(cloneFields.Clone(), IFieldsEdit)


                                Select Case FileName
                                    Case "Shapefile"
                                        outFeatureFields = LORBEVAN_Functions.ShapeFileFields(outputFields)
                                    Case "File Geodatabase"
                                        outFeatureFields = LORBEVAN_Functions.FileGeodatabaseFields(outputFields)
                                    Case Else
                                        messages.ReplaceError(i, 2, varParam.DisplayName & " Error: Invalid Output format.")
                                        Return messages
                                End Select

                                If Not outFeatureFields Is Nothing Then
                                    outputFields = CType(outFeatureFields, IFieldsEdit)
                                End If
                                Dim idx As Long = outputFields.FindField("ORIG_FID")
                                Dim newField As IFieldEdit
                                If idx = -1 Then
                                    newField = New Field
                                    newField.Name = "ORIG_FID"
                                    newField.Type = esriFieldType.esriFieldTypeInteger
                                    outputFields.AddField(newField)
                                End If

                                Dim cloneValue As IClone = CType(m_paramvalues, IClone)
                                Dim newOutputFC As IGPValue = CType(cloneValue.Clone, IGPValue)
                                Dim gpfc As IDEFeatureClass = CType(newOutputFC, IDEFeatureClass)
                                gpfc.ShapeType = esriGeometryType.esriGeometryPoint
                                sourceFC = CType(gpfc, IDETable)
                                sourceFC.Fields = CType(outputFields, IFields)
                                newOutputFC = CType(gpfc, IGPValue)
                                m_gpu.PackGPValue(newOutputFC, userParam)
                            End If
                            Exit Select
                        Case Else
                            Exit Select
                    End Select
                End If
            Next
            Return messages
        Catch
            ' Any exception, including a failed cast or number conversion, is reported as an error
            ' in the returned messages.
            messages.AddError(2, "Input parameter warning in validate: " & Err.Description & ".")
            Return messages
        End Try
    End Function

    Private Sub IGPFunction_Execute(ByVal paramvalues As IArray, ByVal trackcancel As ITrackCancel, ByVal envMgr As IGPEnvironmentManager, ByVal message As IGPMessages) _
        Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute

        Try

            ' Execute uses a fresh core instance rather than the one created in IsLicensed.
            m_core = New ETGW_CoreClass
            Dim inputFeatures As IFeatureClass = Nothing
            Dim outputFeatures As IFeatureClass
            ' This local shadows the field of the same name; here it holds the user's values, read
            ' by the fixed indexes from ParameterInfo.
            Dim pVarsArray As IArray = paramvalues

            Dim param As IGPParameter = CType(pVarsArray.Element(0), IGPParameter)
            m_paramvalues = param.Value

            ' A value held as a variable is unpacked to its underlying value before decoding; the
            ' same step is repeated for each parameter below.
            Dim gpBadCheck As IGPVariable = TryCast(m_paramvalues, IGPVariable)

            If Not gpBadCheck Is Nothing Then 'A View was passed instead of a table
                m_paramvalues = m_gpu.UnpackGPValue(m_paramvalues)
            End If
            ' DecodeFeatureLayer fills inputFeatures, which is passed to the core as the input.
            m_gpu.DecodeFeatureLayer(m_paramvalues, inputFeatures, Nothing)

            param = CType(pVarsArray.Element(1), IGPParameter)
            m_paramvalues = param.Value

            Dim gv As IGPVariable = TryCast(m_paramvalues, IGPVariable)


            If Not gv Is Nothing Then 'A View was passed instead of a table
                m_paramvalues = m_gpu.UnpackGPValue(m_paramvalues)
            End If
            ' The output path text is both checked for existence and passed to the core.
            Dim MyString As String = m_paramvalues.GetAsText()

            Dim envman As IGeoProcessorSettings = CType(envMgr, IGeoProcessorSettings)

            ' With overwrite on, the existing output is deleted before the core writes it. With
            ' overwrite off, an error message is added and the tool stops.
            If m_gpu.Exists(m_paramvalues) Then
                If envman.OverwriteOutput Then
                    message.AddWarning(MyString & " already exists. It will be overwritten.")
                    m_gpu.Delete(m_paramvalues)
                Else
                    message.AddError(2, MyString & " already exists. Change output name or turn on Overwrite Existing Files in Geoprocessing Options.")
                    Return
                End If
            End If

            param = CType(pVarsArray.Element(2), IGPParameter)
            m_paramvalues = param.Value

            gv = TryCast(m_paramvalues, IGPVariable)


            If Not gv Is Nothing Then 'A View was passed instead of a table
                m_paramvalues = m_gpu.UnpackGPValue(m_paramvalues)
            End If

            ' Same numeric conversion as in Validate; non-numeric text ends in the Catch below.
            Dim ValueTolerance As Double = CDbl(m_paramvalues.GetAsText)

            param = CType(pVarsArray.Element(3), IGPParameter)
            m_paramvalues = param.Value

            If TypeOf m_paramvalues Is IGPVariable Then
                m_paramvalues = m_gpu.UnpackGPValue(m_paramvalues)
            End If
            ' The field parameter reaches the core as its text, not as a field object.
            Dim Field As String = m_paramvalues.GetAsText

            param = CType(pVarsArray.Element(4), IGPParameter)
            m_paramvalues = param.Value

            gv = TryCast(m_paramvalues, IGPVariable)
            If Not gv Is Nothing Then  'A View was passed instead of a table
                m_paramvalues = m_gpu.UnpackGPValue(m_paramvalues)
            End If
            Dim OutputString As String = m_paramvalues.GetAsText

            ' checkTest is True only when the optional output has non-blank text; for example, "
            ' " trims to length 0 and gives False. It is passed to the core together with that
            ' text.
            Dim OutName As String = Trim(OutputString)
            Dim checkTest As Boolean
            If Len(OutName) = 0 Then
                checkTest = False
            Else
                checkTest = True
            End If
            ' Same overwrite handling as the main output, applied to the optional output.
            If m_gpu.Exists(m_paramvalues) Then
                If envman.OverwriteOutput Then
                    message.AddWarning(OutputString & " already exists. It will be overwritten.")
                    m_gpu.Delete(m_paramvalues)
                Else
                    message.AddError(2, OutputString & " already exists. Change output name or turn on Overwrite Existing Files in Geoprocessing Options.")
                    Return
                End If
            End If


            Dim ErrorMessage As String = String.Empty
            ' A Nothing result from the core counts as failure; ErrorMessage starts empty and is
            ' appended to the error text as it is.
            outputFeatures = m_core.PolygonToPolylineAdvanced(inputFeatures, MyString, ValueTolerance, Field, checkTest, OutputString, Nothing, ErrorMessage)
            If outputFeatures Is Nothing Then
                message.AddError(2, "Processing error occured." & ErrorMessage)
                Return
            End If
            Return

        Catch
            ' Any exception during unpacking or processing is reported as an error with its
            ' description instead of propagating.
            message.AddError(2, "Processing error occured. " & Err.Description)

        End Try

    End Sub

#End Region

End Class
End Namespace
