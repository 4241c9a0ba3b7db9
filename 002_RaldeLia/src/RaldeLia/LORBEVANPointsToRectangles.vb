' Exposes a geoprocessing tool that builds rectangle polygons from point features and hands the
' geometry work to an external core object. ParameterInfo defines six parameters in a fixed order:
' input point layer, output feature class, identifier field, height field, width field and
' orientation code. Validate and Execute both read those parameters by that index, so the order
' must stay in step across all three members. Validate runs the framework's standard checks,
' normalises geodatabase paths and rewrites the output parameter's schema as a polygon class that
' carries a point identifier field. Execute unpacks the six values, deals with an existing output
' according to the overwrite setting, maps the orientation code and calls PointsToRectangles,
' reporting any failure through the message list.
Imports System.Text
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geometry
Namespace RaldeLia
Public Class LORBEVANPointsToRectangles
    Implements IGPFunction
    ''' <summary>
    ''' Holds whichever parameter value was unpacked most recently. Validate's loop and Execute both
    ''' overwrite it as they move through the parameters, so it carries no meaning between calls.
    ''' </summary>
    Private value As IGPValue
    ''' <summary>
    ''' Parameter definitions that Validate builds once from ParameterInfo and then reuses on later
    ''' validations.
    ''' </summary>
    Private m_parameters As IArray
    Private GPUtilities As ESRI.ArcGIS.Geoprocessing.GPUtilities = New ESRI.ArcGIS.Geoprocessing.GPUtilities
    ''' <summary>
    ''' IsLicensed and Execute each assign a new core instance here, so neither depends on the other
    ''' having run first.
    ''' </summary>
    Private velriVanTools As etgw_100_92.ETGW_Core

    Public ReadOnly Property DisplayName() As String Implements IGPFunction.DisplayName
        Get
            Return ET_ResourceManager.GetString("LORBEVANPointsToRectangles_DisplayName")
        End Get
    End Property

    Public ReadOnly Property FullName() As ESRI.ArcGIS.esriSystem.IName Implements IGPFunction.FullName
        Get
            ' The tool's name object is looked up from the function factory by a fixed index.
            Return CType(LORBEVANFunctionFactory.GetFunctionName(103), ESRI.ArcGIS.esriSystem.IName)
        End Get
    End Property

    Public ReadOnly Property HelpContext() As Integer Implements IGPFunction.HelpContext
        Get
            Return 6300
        End Get
    End Property

    Public ReadOnly Property HelpFile() As String Implements IGPFunction.HelpFile
        Get
            ' The help file path is the application's install directory joined with the file name
            ' by a literal backslash.
            Return My.Application.Info.DirectoryPath & "\ET_Help_GP.chm"
        End Get
    End Property

    Public ReadOnly Property MetadataFile() As String Implements IGPFunction.MetadataFile
        Get
            Return "pointsrectangles.xml"
        End Get
    End Property

    Public ReadOnly Property Name() As String Implements IGPFunction.Name
        Get
            Return "PointsToRectangles_ET"
        End Get
    End Property

    Public ReadOnly Property DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements IGPFunction.DialogCLSID
        Get
            ' Returning Nothing supplies no custom dialog class for the tool.
            Return Nothing
        End Get
    End Property

    Public Function GetRenderer(ByVal pParam As IGPParameter) As Object Implements IGPFunction.GetRenderer
        ' No custom renderer is provided for any parameter.
        Return Nothing
    End Function

    Public Function IsLicensed() As Boolean Implements IGPFunction.IsLicensed
        ' A new core object is created on every call, and the instance is also kept in the shared
        ' field.
        velriVanTools = New etgw_100_92.ETGW_CoreClass
        ' The result is True only when the core call returns exactly 101; any other return value
        ' gives False.
        If velriVanTools.ET_Torbi(552988) = 101 Then
            Return True
        Else
            Return False
        End If
    End Function

    Public ReadOnly Property ParameterInfo() As IArray Implements IGPFunction.ParameterInfo
        Get

            Dim gpParameter As IGPParameterEdit
            Dim gpParameters As IArray
            Dim fieldChooserUID As UID = New UID
            Try
                ' This single control UID is reused by all three field parameters, so each of them
                ' gets the same field chooser control.
                fieldChooserUID.Value = "esriGeoDatabaseUI.ParameterFieldChooserControl"

                gpParameters = New ESRI.ArcGIS.esriSystem.Array

                gpParameter = New GPParameter
                Dim domain As IGPFeatureClassDomain = New GPFeatureClassDomain
                ' The domain accepts only point geometry, so line or polygon layers are rejected
                ' as input.
                DirectCast(domain, IGPFeatureClassDomain).AddType(esriGeometryType.esriGeometryPoint)

                gpParameter.DataType = New GPFeatureLayerType
                gpParameter.Domain = DirectCast(domain, IGPDomain)
                ' Parameter 0: Execute decodes it as a feature layer, and Validate reads its table
                ' to build the output schema.
                gpParameter.Value = New GPFeatureLayer
                gpParameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                gpParameter.DisplayName = ET_ResourceManager.GetString("LORBEVANPointsToRectangles_InputPoints")
                gpParameter.Name = "InputPoints"
                gpParameter.Enabled = True
                gpParameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                gpParameters.Add(gpParameter)

                gpParameter = New GPParameter
                ' Parameter 1: the output feature class. Validate later replaces its schema with a
                ' polygon version of the input's fields.
                gpParameter.DataType = New DEFeatureClassType
                gpParameter.Value = New DEFeatureClass
                gpParameter.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                gpParameter.DisplayName = ET_ResourceManager.GetString("LORBEVANPointsToRectangles_OutputRectangles")
                gpParameter.Enabled = True
                gpParameter.Name = "OutputRectangles"
                gpParameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                gpParameters.Add(gpParameter)

                gpParameter = New GPParameter
                gpParameter.DataType = New FieldType
                Dim codedValueDomain As IGPCodedValueDomain
                Dim fieldDomain As IGPFieldDomain
                ' Limits the choice to four numeric field types. The same four types are repeated
                ' for the height and width parameters that follow.
                fieldDomain = New GPFieldDomain
                fieldDomain.AddType(esriFieldType.esriFieldTypeDouble)
                fieldDomain.AddType(esriFieldType.esriFieldTypeInteger)
                fieldDomain.AddType(esriFieldType.esriFieldTypeSingle)
                fieldDomain.AddType(esriFieldType.esriFieldTypeSmallInteger)
                gpParameter.Domain = DirectCast(fieldDomain, IGPDomain)
                gpParameter.Value = New ESRI.ArcGIS.Geodatabase.Field
                gpParameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                gpParameter.DisplayName = ET_ResourceManager.GetString("LORBEVANPointsToRectangles_InputField")
                gpParameter.Enabled = True
                ' The dependency on InputPoints makes the field list come from the chosen input
                ' layer, so this parameter cannot be filled before parameter 0.
                gpParameter.AddDependency("InputPoints")
                gpParameter.Name = "InputPointsFieldID"
                gpParameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                gpParameter.ControlCLSID = fieldChooserUID
                gpParameters.Add(gpParameter)

                gpParameter = New GPParameter
                gpParameter.DataType = New FieldType
                fieldDomain = New GPFieldDomain
                fieldDomain.AddType(esriFieldType.esriFieldTypeDouble)
                fieldDomain.AddType(esriFieldType.esriFieldTypeInteger)
                fieldDomain.AddType(esriFieldType.esriFieldTypeSingle)
                fieldDomain.AddType(esriFieldType.esriFieldTypeSmallInteger)
                gpParameter.Domain = DirectCast(fieldDomain, IGPDomain)
                gpParameter.Value = New ESRI.ArcGIS.Geodatabase.Field
                gpParameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                gpParameter.DisplayName = ET_ResourceManager.GetString("LORBEVANPointsToRectangles_RectangleHeightField")
                gpParameter.Enabled = True
                ' Height field, parameter 3. Execute passes its name to PointsToRectangles
                ' together with a literal zero.
                gpParameter.AddDependency("InputPoints")
                gpParameter.Name = "InputPointsFieldRectangleHeight"
                gpParameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                gpParameter.ControlCLSID = fieldChooserUID
                gpParameters.Add(gpParameter)

                gpParameter = New GPParameter
                gpParameter.DataType = New FieldType
                fieldDomain = New GPFieldDomain
                fieldDomain.AddType(esriFieldType.esriFieldTypeDouble)
                fieldDomain.AddType(esriFieldType.esriFieldTypeInteger)
                fieldDomain.AddType(esriFieldType.esriFieldTypeSingle)
                fieldDomain.AddType(esriFieldType.esriFieldTypeSmallInteger)
                gpParameter.Domain = DirectCast(fieldDomain, IGPDomain)
                gpParameter.Value = New ESRI.ArcGIS.Geodatabase.Field
                gpParameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                gpParameter.DisplayName = ET_ResourceManager.GetString("LORBEVANPointsToRectangles_RectangleWidthField")
                gpParameter.Enabled = True
                ' Width field, parameter 4. Like the height field, it is limited to numeric types
                ' and depends on the input layer.
                gpParameter.AddDependency("InputPoints")
                gpParameter.Name = "InputPointsFieldRectangleWidth"
                gpParameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                gpParameter.ControlCLSID = fieldChooserUID
                gpParameters.Add(gpParameter)

                gpParameter = New GPParameter
                gpParameter.DataType = New GPStringType
                gpParameter.Value = New GPString
                gpParameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                gpParameter.DisplayName = ET_ResourceManager.GetString("LORBEVANPointsToRectangles_Direction")
                gpParameter.Enabled = True
                gpParameter.Name = "rectangleOrientation"
                gpParameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                ' The coded domain allows exactly five codes, N, NE, E, SE and S, and Execute's
                ' mapping branches cover the same set.
                codedValueDomain = New GPCodedValueDomain
                codedValueDomain.AddStringCode("N", "N")
                codedValueDomain.AddStringCode("NE", "NE")
                codedValueDomain.AddStringCode("E", "E")
                codedValueDomain.AddStringCode("SE", "SE")
                codedValueDomain.AddStringCode("S", "S")
                gpParameter.Domain = DirectCast(codedValueDomain, IGPDomain)

                gpParameters.Add(gpParameter)

                Return gpParameters


            Catch ex As Exception

                ' On any exception no parameter array is returned, and Validate would then cache
                ' Nothing.
                Return Nothing

            End Try

        End Get
    End Property

    Public Function Validate(ByVal paramvalues As IArray, ByVal updateValues As Boolean, ByVal envMgr As IGPEnvironmentManager) As IGPMessages Implements IGPFunction.Validate

        Dim fcInput As IFeatureClass = Nothing
        Dim gpMessage As IGPMessage
        Dim gpMessages As IGPMessages = New GPMessages
        Dim gpParameter As IGPParameter
        Dim gpParameterExisting As IGPParameter

        Dim fieldName As String = String.Empty
        Dim fieldNameCopy As String

        Try

            ' Built lazily on the first validation and reused. Execute leaves it as it is.
            If (m_parameters Is Nothing) Then
                m_parameters = ParameterInfo
            End If

            ' The framework's standard validation runs first, and its message list is returned.
            ' The loop below then only refines individual entries or replaces their errors.
            gpMessages = GPUtilities.InternalValidate(m_parameters, paramvalues, updateValues, True, envMgr)

            For i As Integer = 0 To m_parameters.Count - 1

                gpParameter = CType(m_parameters.Element(i), IGPParameter)
                ' paramvalues is assumed to match the cached definitions index by index, with the
                ' same count and order.
                gpParameterExisting = CType(paramvalues.Element(i), IGPParameter)
                value = GPUtilities.UnpackGPValue(gpParameterExisting)
                gpMessage = gpMessages.GetMessage(i)

                ' Empty parameters are skipped, so an unfilled output does not trigger the schema
                ' rebuild.
                If Not value.IsEmpty Then
                    Select Case i

                        Case 0

                            If GPUtilities.Exists(value) Then

                                fieldName = value.GetAsText

                                ' Paths that contain the separator from the resource string are
                                ' converted, and the converted text is written back into the input
                                ' value so later steps see the normalised path.
                                If fieldName.Contains(ET_ResourceManager.GetString("LORBEVANPointsToRectangles_PathSeparator")) Then
                                    fieldName = ET.GeodatabaseTools.ConvertGeodatabasePath(fieldName)
                                    value.SetAsText(fieldName)

                                End If

                            End If

                        Case 1

                            fieldName = value.GetAsText

                            If fieldName.Contains(ET_ResourceManager.GetString("LORBEVANPointsToRectangles_PathSeparator")) Then
                                fieldName = ET.GeodatabaseTools.ConvertGeodatabasePath(fieldName)
                            End If

                            ' The output name without its extension decides which standard field
                            ' set is used. An empty name skips this parameter without adding an
                            ' error.
                            fieldNameCopy = ET.GeodatabaseTools.GetFileNameWithoutExtension(fieldName)
                            If fieldNameCopy = String.Empty Then
                                Continue For
                            End If

                            Dim gpParam As IGPParameter
                            Dim gpValue As IGPValue
                            Dim paramDETable As IDETable
                            Dim testFeatureClass As IDEFeatureClass
                            Dim includeFields As IFieldsEdit
                            Dim includeFields2 As IFieldsEdit
                            Dim clonedFields As IClone
                            Dim excludeFields As IFields = Nothing
                            gpParam = CType(paramvalues.Element(0), IGPParameter)
                            gpValue = GPUtilities.UnpackGPValue(gpParam)
                            ' The input's table description is decoded again from parameter 0. If
                            ' it cannot be decoded, the loop stops and the remaining parameters
                            ' are not examined.
                            paramDETable = GPUtilities.DecodeDETable(gpValue)
                            If paramDETable Is Nothing Then
                                Exit For
                            End If

                            Dim newField As IFieldEdit
                            Dim tempValue As IGPValue
                            testFeatureClass = DirectCast(paramDETable, IDEFeatureClass)
                            includeFields = DirectCast(paramDETable.Fields, IFieldsEdit)
                            clonedFields = DirectCast(includeFields, IClone)
                            ' The input's fields are cloned so that the edits below do not touch
                            ' the input parameter's own schema.
                            includeFields2 = DirectCast(clonedFields.Clone, IFieldsEdit)

                            ' Only two standard names are recognised, and each uses its own
                            ' exclusion routine. Any other name puts an error on the output
                            ' parameter and ends the loop.
                            If (fieldNameCopy = ET_ResourceManager.GetString("LORBEVANPointsToRectangles_PointID_Standard1")) Then
                                excludeFields = ET.GeodatabaseTools.FieldExcludeStandardID1(DirectCast(includeFields2, IFields))

                            ElseIf (fieldNameCopy = ET_ResourceManager.GetString("LORBEVANPointsToRectangles_PointID_Standard2")) Then
                                excludeFields = ET.GeodatabaseTools.FieldExcludeStandardID2(DirectCast(includeFields2, IFields))
                            Else
                                gpMessages.ReplaceError(i, 2, gpParameter.DisplayName & ET_ResourceManager.GetString("LORBEVANPointsToRectangles_FieldCannotBeFound"))
                                Exit For
                            End If

                            ' If the exclusion routine returns Nothing, the unfiltered clone is
                            ' kept as the field set.
                            If Not excludeFields Is Nothing Then
                                includeFields2 = DirectCast(excludeFields, IFieldsEdit)
                            End If

                            ' The identifier field is added as an integer only when the field set
                            ' does not already have it, which keeps repeated validations from
                            ' adding it twice.
                            Dim existingFieldIndex As Long = includeFields2.FindField(ET_ResourceManager.GetString("LORBEVANPointsToRectangles_PointID"))
                            If existingFieldIndex = -1 Then
                                newField = New Field
                                newField.Name = ET_ResourceManager.GetString("LORBEVANPointsToRectangles_PointID")
                                newField.Type = esriFieldType.esriFieldTypeInteger
                                includeFields2.AddField(newField)
                            End If

                            clonedFields = DirectCast(value, IClone)
                            ' The output value is cloned, and the clone gets polygon shape type
                            ' and the edited fields. It is then packed back into the existing
                            ' parameter so downstream tools see the output schema before the tool
                            ' runs.
                            tempValue = DirectCast(clonedFields.Clone, IGPValue)

                            Dim testFeatureClass1 As IDEFeatureClass = DirectCast(tempValue, IDEFeatureClass)
                            testFeatureClass1.ShapeType = esriGeometryType.esriGeometryPolygon

                            paramDETable = DirectCast(testFeatureClass1, IDETable)
                            paramDETable.Fields = DirectCast(includeFields2, IFields)

                            tempValue = DirectCast(paramDETable, IGPValue)
                            GPUtilities.PackGPValue(tempValue, gpParameterExisting)

                        ' Parameters 2 to 5 need no extra checks beyond the framework's standard
                        ' validation.
                        Case 2

                        Case 3

                        Case 4

                        Case 5

                    End Select
                End If

            Next i

            Return gpMessages

        Catch ex As Exception

            ' Any exception is reported as an error and the messages are still returned. The error
            ' text is the resource prefix, the Err description and a resource suffix joined
            ' together.
            gpMessages.AddError(2, ET_ResourceManager.GetString("LORBEVANPointsToRectangles_InternalError") & Err.Description & ET_ResourceManager.GetString("LORBEVANPointsToRectangles_ContactSupport"))
            Return gpMessages
        End Try
    End Function

    Public Sub Execute(ByVal paramvalues As IArray, ByVal trackcancel As ITrackCancel, ByVal envMgr As IGPEnvironmentManager, ByVal message As IGPMessages) Implements IGPFunction.Execute

        Dim fcInput As IFeatureClass = Nothing
        Try

            ' A fresh core object is made here as well, so Execute does not rely on IsLicensed
            ' having been called.
            velriVanTools = New etgw_100_92.ETGW_CoreClass

            Dim m_parameters As IArray = paramvalues
            Dim fcOutput As IFeatureClass
            Dim gpParameter As IGPParameter = DirectCast(m_parameters.Element(0), IGPParameter)

            value = gpParameter.Value
            ' Values may arrive wrapped as variables, for example from a model. Each of the six
            ' reads unwraps them before use.
            If TypeOf value Is IGPVariable Then
                value = GPUtilities.UnpackGPValue(value)
            End If

            Dim queryFilter As IQueryFilter = Nothing
            ' DecodeFeatureLayer fills fcInput and queryFilter through their ByRef arguments.
            GPUtilities.DecodeFeatureLayer(value, fcInput, queryFilter)

            gpParameter = DirectCast(m_parameters.Element(1), IGPParameter)
            value = gpParameter.Value
            If TypeOf value Is IGPVariable Then
                value = GPUtilities.UnpackGPValue(value)
            End If
            Dim fcOutputFileName As String = value.GetAsText

            Dim gpSettings As IGeoProcessorSettings = CType(envMgr, IGeoProcessorSettings)
            ' If the output already exists and overwriting is on, it is deleted and a warning is
            ' added. If overwriting is off, an error is added and the tool stops before any work
            ' is done.
            If GPUtilities.Exists(value) Then
                If gpSettings.OverwriteOutput Then
                    message.AddWarning(fcOutputFileName & ET_ResourceManager.GetString("LORBEVANPointsToRectangles_OutputOverwritten"))
                    GPUtilities.Delete(value)
                Else
                    message.AddError(2, fcOutputFileName & ET_ResourceManager.GetString("LORBEVANPointsToRectangles_OutputExists"))
                    Exit Sub
                End If
            End If

            gpParameter = DirectCast(m_parameters.Element(2), IGPParameter)
            value = gpParameter.Value
            If TypeOf value Is IGPVariable Then
                value = GPUtilities.UnpackGPValue(value)
            End If
            ' Only the field names are read as text here. The core call resolves them against the
            ' input class.
            Dim pointsIdentifierField As String = value.GetAsText

            gpParameter = DirectCast(m_parameters.Element(3), IGPParameter)
            value = gpParameter.Value
            If TypeOf value Is IGPVariable Then
                value = GPUtilities.UnpackGPValue(value)
            End If
            Dim rectangleInputPointsFieldHeight As String = value.GetAsText

            gpParameter = DirectCast(m_parameters.Element(4), IGPParameter)
            value = gpParameter.Value
            If TypeOf value Is IGPVariable Then
                value = GPUtilities.UnpackGPValue(value)
            End If
            Dim rectangleInputPointsFieldWidth As String = value.GetAsText

            gpParameter = DirectCast(m_parameters.Element(5), IGPParameter)
            value = gpParameter.Value
            If TypeOf value Is IGPVariable Then
                value = GPUtilities.UnpackGPValue(value)
            End If
            Dim directionRectangle As String = value.GetAsText

            ' Each code is replaced by its localised resource string. For example NE becomes the
            ' NorthEast resource value. Any other text, including S, is passed on as the literal
            ' S.
            If directionRectangle = "N" Then
                directionRectangle = ET_ResourceManager.GetString("LORBEVANPointsToRectangles_North")
            ElseIf directionRectangle = "NE" Then
                directionRectangle = ET_ResourceManager.GetString("LORBEVANPointsToRectangles_NorthEast")
            ElseIf directionRectangle = "E" Then
                directionRectangle = ET_ResourceManager.GetString("LORBEVANPointsToRectangles_East")
            ElseIf directionRectangle = "SE" Then
                directionRectangle = ET_ResourceManager.GetString("LORBEVANPointsToRectangles_SouthEast")
            Else
                directionRectangle = "S"
            End If

            Dim ouputErrorMessage As String = String.Empty

            ' The height, width and one other argument are passed as literal zeros next to the
            ' field names. ouputErrorMessage receives any error text from the core call.
            fcOutput = velriVanTools.PointsToRectangles(fcInput,
                                                            fcOutputFileName,
                                                            pointsIdentifierField,
                                                            0,
                                                            rectangleInputPointsFieldHeight,
                                                            0,
                                                            rectangleInputPointsFieldWidth,
                                                            0,
                                                            directionRectangle,
                                                            ouputErrorMessage)

            ' A Nothing result is treated as failure, and the core's own message is appended to
            ' the error.
            If fcOutput Is Nothing Then
                message.AddError(2, ET_ResourceManager.GetString("LORBEVANPointsToRectangles_InternalError_OperationFailed") + ouputErrorMessage)
                Exit Sub
            End If

        Catch ex As Exception

            ' Exceptions are turned into a tool error built from the Err description, so no
            ' exception leaves Execute.
            message.AddError(2, ET_ResourceManager.GetString("LORBEVANPointsToRectangles_ExecuteError") + Err.Description)
        End Try
    End Sub

End Class
End Namespace
