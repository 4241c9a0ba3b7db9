' Implements an ArcGIS geoprocessing tool that takes a polyline feature layer or feature class and
' writes a point feature class through ETGW_Core.PolylineZMToPoint. The framework reads
' ParameterInfo for a fixed list of two parameters, calls Validate while the user edits values,
' and calls Execute to run, with IsLicensed gating the tool on a check against ETGW_Core. All
' three parameter users depend on index 0 being the input and index 1 being the output. Validate
' checks the input geometry kind and predicts the output schema by cloning the input fields,
' adjusting them for the target workspace type and adding a set of extra fields. The class fields
' are shared across calls, and each call reassigns inputVariant before reading it.
Imports System.Runtime.InteropServices
Imports System.Security.Permissions
Imports System.Reflection

Imports ESRI.ArcGIS
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.DataSourcesFile
Imports etgw_100_92


Namespace RaldeLia
    Public Class LORBEVANPolylineZMToPoints : Implements IGPFunction
        ''' <summary>
        ''' Holds the most recently unpacked parameter value. Validate and Execute both reassign it
        ''' for each parameter, so its content depends on the last call and the last index
        ''' processed.
        ''' </summary>
        Private inputVariant As IGPValue
        ''' <summary>
        ''' Nothing until the first Validate call fills it. Execute never reads it and uses its own
        ''' paramvalues argument instead.
        ''' </summary>
        Private paramvalues As IArray
        ''' <summary>
        ''' One GPUtilities instance per tool object, used for unpacking, packing, existence checks
        ''' and decoding of layers and tables.
        ''' </summary>
        Private gpUtilities As GPUtilities = New GPUtilitiesClass()
        ''' <summary>
        ''' Set by IsLicensed and replaced again at the start of Execute, so Execute never depends
        ''' on the instance that IsLicensed created.
        ''' </summary>
        Private m_ETGWCore As ETGW_Core

#Region "IGPFunction Members"

        ReadOnly Property DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
            Get
                Return "Poly-line z to Point"
            End Get
        End Property

        ReadOnly Property FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
            Get
                Return GetFullName(25)
            End Get
        End Property

        ReadOnly Property HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
            Get
                Return 2380
            End Get
        End Property

        ReadOnly Property HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
            Get
                ' Builds the help path by appending the GPHELPFILES constant to the application's
                ' directory path, so the help file location is relative to where the application
                ' runs.
                Return My.Application.Info.DirectoryPath & GPHELPFILES
            End Get
        End Property

        ReadOnly Property MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
            Get
                Return UTILITY_GP_TOOLS_ARCGIS10_NUMERIC_ID.LORBEVANPolylineToPoints_MetaData
            End Get
        End Property

        ReadOnly Property Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
            Get
                Return cETPolylineZMToPoints
            End Get
        End Property

        ReadOnly Property DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
            Get
                ' Returning Nothing leaves the framework to use its default tool dialog.
                Return Nothing
            End Get
        End Property

        Function GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
            ' No custom renderer is supplied for any parameter.
            Return Nothing
        End Function

        Function IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
            ' A fresh ETGW_Core is created on every call and stored in m_ETGWCore.
            m_ETGWCore = New ETGW_Core
            ' The core is cast to its _ETGW_Core interface to call ET_Torbi. The tool counts as
            ' licensed only when that call returns exactly 101; any other value returns False.
            If CType( _
                m_ETGWCore, _
                _ETGW_Core).ET_Torbi( _
            552988) <> 101 Then Return False
            Return True
        End Function

        ReadOnly Property ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
            Get
                ' Any failure while building the parameters returns Nothing instead of raising an
                ' exception.
                Try
                    Dim array As IArray = New ESRI.ArcGIS.esriSystem.Array
                    Dim parameter As IGPParameterEdit = New GPParameter
                    Dim featureClassDomain As IGPFeatureClassDomain = New GPFeatureClassDomain
                    ' The domain limits the input to polyline feature classes. The Z and M check
                    ' happens later, in Validate.
                    featureClassDomain.AddType(esriGeometryType.esriGeometryPolyline)
                    parameter.DataType = New ESRI.ArcGIS.Geoprocessing.GPFeatureLayerType
                    parameter.Domain = featureClassDomain
                    parameter.Value = New ESRI.ArcGIS.Geoprocessing.GPFeatureLayer
                    parameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    parameter.DisplayName = "Input Polyline 3D Layer or Feature Class"
                    parameter.Name = "Input_Polyline_3D_Layer_or_Feature_Class"

                    parameter.Enabled = True
                    parameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired

                    ' This is position 0 in the array, and Validate and Execute both address the
                    ' input by this index.
                    array.Add(parameter)

                    parameter = New GPParameter
                    ' The output is a DEFeatureClass so that Validate can set its shape type and
                    ' fields before the tool runs.
                    parameter.DataType = New ESRI.ArcGIS.Geodatabase.DEFeatureClassType
                    parameter.Value = New ESRI.ArcGIS.Geodatabase.DEFeatureClass
                    parameter.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                    parameter.DisplayName = "Output Point Layer or Feature Class"
                    parameter.Enabled = True
                    parameter.Name = "Output_Point_Layer_or_Feature_Class"
                    parameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                    ' This is position 1. The order of the Add calls fixes the indexes used
                    ' everywhere else.
                    array.Add(parameter)

                    Return array
                Catch ex As Exception
                    Return Nothing
                End Try
            End Get
        End Property

        ''' <summary>
        ''' Me.paramvalues holds the tool's parameter definitions, built on the first call. The
        ''' paramvalues argument holds the user's current values.
        ''' </summary>
        Function Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate
            Dim gpMessages As IGPMessages = New GPMessages
            Dim lngTryCastLongValue As Long
            Dim e As Integer
            Dim pInputFeatureClass As IFeatureClass = Nothing
            Dim gpMessage As IGPMessage
            Try
                ' Parameter definitions are built once and reused across Validate calls.
                ' InternalValidate needs them to check the user's values against type and domain.
                If Not Me.paramvalues Is Nothing Then

                Else
                    Me.paramvalues = Me.ParameterInfo

                End If
                ' The messages returned here are addressed by parameter index, and the loop below
                ' replaces the entry at that index when it finds a problem.
                gpMessages = Me.gpUtilities.InternalValidate(Me.paramvalues, paramvalues, updateValues, True, envMgr)

                Dim inputParameter, outputParameter As IGPParameter
                Dim inputGPVariant As IGPValue
                Dim detable As IDETable
                Dim fields As IFieldsEdit
                Dim newField As IFieldsEdit
                Dim cloneFields As IClone
                Dim cloneFields2 As IClone
                Dim clonePOutputGPVariant As IClone
                Dim outputFeatureClass As IDEFeatureClass
                Dim outputIGPVariant As IGPValue
                Dim inputIGPVariant As IGPParameter
                ' Walks the parameters in order. Any Exit For means later parameters, including
                ' the output schema at index 1, are not worked out on that pass.
                For e = 0 To Me.paramvalues.Count - 1
                    outputParameter = Me.paramvalues.Element(e)
                    inputParameter = paramvalues.Element(e)
                    Me.inputVariant = Me.gpUtilities.UnpackGPValue(inputParameter)

                    gpMessage = gpMessages.GetMessage(e)
                    ' Empty values are skipped, so a parameter that has not been filled in gets no
                    ' extra message.
                    If Not inputVariant.IsEmpty() Then
                        If e = 0 Then
                            ' Only an existing input is decoded. An input that does not exist is
                            ' left to the messages from InternalValidate.
                            If Me.gpUtilities.Exists(inputVariant) Then
                                Dim userInputText As String
                                userInputText = inputVariant.GetAsText
                                ' Text containing a single quote is passed through
                                ' GetCleanVariable and written back into the value before
                                ' decoding, so the decoded layer uses the cleaned text.
                                If userInputText.Contains("'") Then
                                    userInputText = GetCleanVariable(userInputText)
                                    Dim paramMessageStatus As IGPMessage
                                    paramMessageStatus = inputVariant.SetAsText(userInputText)
                                End If
                                Call Me.gpUtilities.DecodeFeatureLayer(Me.inputVariant, pInputFeatureClass, Nothing)
                                ' The input must satisfy IsFeatureClassH3D or IsFeatureClassM. If
                                ' it satisfies neither, the error replaces message 0 and the loop
                                ' stops, so no output schema is built.
                                If Not (IsFeatureClassH3D(pInputFeatureClass) Or IsFeatureClassM(pInputFeatureClass)) Then
                                    gpMessages.ReplaceError(e, 2, outputParameter.DisplayName & " must be open Polyline M Layer or Feature Class.")
                                    Exit For
                                End If
                            End If

                        ElseIf e = 1 Then
                            ' For the output, the cleaned path text is passed to GetWorkspace to
                            ' find the target workspace kind.
                            Dim userInputText As String
                            userInputText = inputVariant.GetAsText
                            If userInputText.Contains("'") Then
                                userInputText = GetCleanVariable(userInputText)
                            End If
                            Dim ws As String = GetWorkspace(userInputText)
                            Dim dirInf As IO.DirectoryInfo = My.Computer.FileSystem.GetDirectoryInfo(userInputText)


                            ' An empty workspace string skips schema prediction entirely and
                            ' raises no error.
                            If ws <> String.Empty Then
                                inputIGPVariant = paramvalues.Element(0)
                                inputGPVariant = Me.gpUtilities.UnpackGPValue(inputIGPVariant)
                                ' The output schema is derived from the input parameter's table.
                                ' If that value cannot be decoded as a table, the loop stops and
                                ' no output schema is set.
                                detable = Me.gpUtilities.DecodeDETable(inputGPVariant)
                                If Not detable Is Nothing Then
                                    outputFeatureClass = detable

                                    fields = detable.Fields

                                    ' The fields are cloned so the additions below never alter the
                                    ' input's own field set.
                                    cloneFields = fields
                                    newField = cloneFields.Clone
                                    Dim clonedFields As IFields = Nothing

                                    ' Personal and file geodatabases each get their own field
                                    ' adjustment. Any other workspace text becomes an error on the
                                    ' output parameter and stops validation.
                                    Select Case ws
                                        Case "Personal Geodatabase"
                                            clonedFields = CreateFields(newField)
                                        Case "File Geodatabase"
                                            clonedFields = FieldsGDB(newField)
                                        Case Else
                                            gpMessages.ReplaceError(e, 2, outputParameter.DisplayName & " Please specify output workspace as either File Geodatabase, or Personal Geodatabase.")
                                            Exit For
                                    End Select


                                    ' If the workspace-specific builder returns Nothing, the plain
                                    ' clone is kept.
                                    If Not clonedFields Is Nothing Then
                                        newField = clonedFields
                                    End If

                                    Dim pField As IFieldEdit

                                    ' Each extra field is added only when FindField returns -1,
                                    ' meaning the field is absent. For example, an input that
                                    ' already has Site keeps its own Site and no duplicate name is
                                    ' added, while a missing ClaimNumber is appended as a double.
                                    lngTryCastLongValue = newField.FindField("Shape_Length")
                                    If lngTryCastLongValue = -1 Then
                                        pField = New Field
                                        pField.Name = "Shape_Length"
                                        pField.Type = esriFieldType.esriFieldTypeDouble
                                        newField.AddField(pField)
                                    End If

                                    lngTryCastLongValue = newField.FindField("Shape_Area")
                                    If lngTryCastLongValue = -1 Then
                                        pField = New Field
                                        pField.Name = "Shape_Area"
                                        pField.Type = esriFieldType.esriFieldTypeInteger

                                        newField.AddField(pField)
                                    End If

                                    lngTryCastLongValue = newField.FindField("Field3")
                                    If lngTryCastLongValue = -1 Then
                                        pField = New Field
                                        pField.Name = "Field3"
                                        pField.Type = esriFieldType.esriFieldTypeDouble
                                        newField.AddField(pField)
                                    End If

                                    lngTryCastLongValue = newField.FindField("Site")
                                    If lngTryCastLongValue = -1 Then
                                        pField = New Field
                                        pField.Name = "Site"
                                        pField.Type = esriFieldType.esriFieldTypeString
                                        newField.AddField(pField)
                                    End If

                                    lngTryCastLongValue = newField.FindField("RouteISPopup")
                                    If lngTryCastLongValue = -1 Then
                                        pField = New Field
                                        pField.Name = "RouteISPopup"
                                        pField.Type = esriFieldType.esriFieldTypeInteger
                                        newField.AddField(pField)
                                    End If

                                    lngTryCastLongValue = newField.FindField("ConcessionNumber")
                                    If lngTryCastLongValue = -1 Then
                                        pField = New Field
                                        pField.Name = "ConcessionNumber"
                                        pField.Type = esriFieldType.esriFieldTypeDouble
                                        newField.AddField(pField)
                                    End If


                                    lngTryCastLongValue = newField.FindField("ClaimNumber")
                                    If lngTryCastLongValue = -1 Then
                                        pField = New Field
                                        pField.Name = "ClaimNumber"
                                        pField.Type = esriFieldType.esriFieldTypeDouble
                                        newField.AddField(pField)
                                    End If

                                    lngTryCastLongValue = newField.FindField("OrigFID")
                                    If lngTryCastLongValue = -1 Then
                                        pField = New Field
                                        pField.Name = "OrigFID"
                                        pField.Type = esriFieldType.esriFieldTypeDouble
                                        newField.AddField(pField)
                                    End If

                                    lngTryCastLongValue = newField.FindField("ST_LENGTH")
                                    If lngTryCastLongValue = -1 Then
                                        pField = New Field
                                        pField.Name = "ST_LENGTH"
                                        pField.Type = esriFieldType.esriFieldTypeDouble
                                        newField.AddField(pField)
                                    End If


                                    ' At this point inputVariant holds the output parameter's
                                    ' value, because the loop unpacked index 1. Its clone becomes
                                    ' the described output, and the user's original value object
                                    ' is not edited in place.
                                    cloneFields2 = Me.inputVariant
                                    clonePOutputGPVariant = cloneFields2.Clone
                                    outputIGPVariant = clonePOutputGPVariant

                                    outputFeatureClass = outputIGPVariant
                                    ' The output is declared as points, whatever the input's
                                    ' shape, and it carries the field set built above.
                                    outputFeatureClass.ShapeType = esriGeometryType.esriGeometryPoint

                                    detable = outputFeatureClass
                                    detable.Fields = newField

                                    outputIGPVariant = CType(detable, IGPValue)
                                    ' Packing the clone into the parameter at index 1 publishes
                                    ' the predicted point schema on the output parameter before
                                    ' Execute runs.
                                    Me.gpUtilities.PackGPValue(outputIGPVariant, inputParameter)

                                Else
                                    Exit For
                                End If


                            End If
                        End If
                    End If
                Next
            Catch
                ' Any exception is reported as one added error carrying Err.Description. The
                ' messages gathered so far are still returned.
                gpMessages.AddError(2, "!An error has occured in function Validate: " & Err.Description & " . Contact us.")

            End Try
            Return gpMessages

        End Function

        Sub Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute

            Dim pInputFeatureClass As IFeatureClass = Nothing
            Try

                ' A new core object is made here, independent of the one IsLicensed created.
                m_ETGWCore = New ETGW_Core


                ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                Dim inputIGPVariant As IGPParameter = paramvalues.Element(0)

                Me.inputVariant = inputIGPVariant.Value
                ' Values that come from model variables arrive wrapped in IGPVariable and are
                ' unpacked first; plain values are used directly.
                If TypeOf (Me.inputVariant) Is IGPVariable Then
                    Me.inputVariant = gpUtilities.UnpackGPValue(Me.inputVariant)
                End If
                ' pInputFeatureClass receives the feature class behind the input layer or path.
                Call Me.gpUtilities.DecodeFeatureLayer(Me.inputVariant, pInputFeatureClass, Nothing)
                ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                Dim strOutputFileName As String
                Dim gpEnvMgr As IGeoProcessorSettings
                inputIGPVariant = paramvalues.Element(1)
                Me.inputVariant = inputIGPVariant.Value
                If TypeOf (Me.inputVariant) Is IGPVariable Then
                    Me.inputVariant = gpUtilities.UnpackGPValue(Me.inputVariant)
                End If
                ' The output parameter's text is the path handed to the conversion.
                strOutputFileName = Me.inputVariant.GetAsText()
                gpEnvMgr = envMgr

                ' An existing output is deleted only when the environment allows overwriting.
                ' Otherwise the tool stops with an error before any conversion takes place.
                If gpUtilities.Exists(Me.inputVariant) Then
                    If gpEnvMgr.OverwriteOutput = True Then
                        message.AddWarning(strOutputFileName & " currently exists.  " & _
                                           "This file will be overwritten with the output from this tool.")
                        gpUtilities.Delete(Me.inputVariant)
                    Else
                        message.AddError(2, strOutputFileName & " currently exists.")
                        Exit Sub
                    End If
                End If

                Dim strExtension As String = String.Empty
                Dim pPoutputFeatureClass As IFeatureClass
                ' strExtension starts empty. Whatever it holds after the call is appended to the
                ' error text when no feature class comes back.
                pPoutputFeatureClass = m_ETGWCore.PolylineZMToPoint(pInputFeatureClass, strOutputFileName, strExtension)

                ' A result of Nothing is the only failure signal checked here. A returned feature
                ' class ends the run with no further message.
                If pPoutputFeatureClass Is Nothing Then
                    message.AddError(2, "created by converting 3D Polyline. " & " " & strExtension)
                    Exit Sub
                End If

            Catch
                ' Exceptions raised while unpacking, deleting or converting all end up as one
                ' error carrying Err.Description.
                message.AddError(2, "!An error has occured in Execute of function: " & Err.Description)
            End Try
        End Sub

#End Region

    End Class
End Namespace
