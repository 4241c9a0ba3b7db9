' Defines a geoprocessing tool that takes a polyline layer and a second polyline or polygon layer
' and produces a point feature class from their intersection. ParameterInfo defines three
' parameters in a fixed order: line input, dissolve input, point output. Validate and Execute both
' read the parameters by position 0, 1 and 2. Validate checks that the two inputs share a
' geographic coordinate system and builds the output schema from the first input's fields. Execute
' decodes the same three values, handles an existing output according to the overwrite setting,
' and hands the work to ETGW_Core.PointIntersection.
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Geometry
Imports etgw_100_92

Namespace RaldeLia
Public Class LORBEVANPointIntersection
    Implements ESRI.ArcGIS.Geoprocessing.IGPFunction

    ''' <summary>
    ''' Shared by Validate and Execute, which each overwrite it with whatever parameter they are
    ''' working on, so it holds only the last value unpacked.
    ''' </summary>
    Dim pValue As ESRI.ArcGIS.Geodatabase.IGPValue
    ''' <summary>
    ''' Filled lazily by the first Validate call from ParameterInfo and reused afterwards, so the
    ''' definitions are built only once per instance.
    ''' </summary>
    Dim parameters As IArray
    Dim gpUtilities As IGPUtilities = New GPUtilities
    ''' <summary>
    ''' Replaced with a new instance on each IsLicensed and Execute call rather than kept between
    ''' runs.
    ''' </summary>
    Dim pETGW_Core As ETGW_Core
#Region "IGPFunction Members"

    Public ReadOnly Property DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            Return "Point intersection"
        End Get
    End Property

    Public ReadOnly Property FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            ' The name object comes from velriVan.ETFunctionFactory, so the factory decides how
            ' this tool is located and recreated.
            Return CType(velriVan.ETFunctionFactory.CreateFunctionName(55), IName)
        End Get
    End Property

    Public ReadOnly Property MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            Return "LORBEVANPointIntersection.xml"
        End Get
    End Property

    Public ReadOnly Property Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            Return "LORBEVANPointIntersection"
        End Get
    End Property

#End Region

#Region "IGPFunction1 Members"

    Public ReadOnly Property DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            ' Topic number looked up inside the compiled help file returned by HelpFile.
            Return 4060
        End Get
    End Property

    Public ReadOnly Property HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            ' The help file is looked up relative to the directory path reported by My.Application.Info.
            Return My.Application.Info.DirectoryPath & "\help\VelriVan.chm"
        End Get
    End Property

    Public Function IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        ' A fresh core object is created here so that the licence check does not depend on an
        ' earlier Execute having run.
        pETGW_Core = New ETGW_Core
        ' The tool is licensed only when ET_Torbi returns exactly 101 for this argument; any other
        ' result disables the tool.
        If pETGW_Core.ET_Torbi(552988) <> 101 Then Return False
        Return True
    End Function

    Public Function GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
        Return Nothing
    End Function

    Public ReadOnly Property ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            ' Any failure while building the parameters makes this property return Nothing instead
            ' of a partial array.
            Try


                '-------------------------------------------------------------------------------------
                'Create an array of parameters
                Dim parameters As IArray = New ESRI.ArcGIS.esriSystem.Array
                '-------------------------------------------------------------------------------------

                '-------------------------------------------------------------------------------------
                'in_features - parameter

                Dim in_features As IGPParameterEdit = New ESRI.ArcGIS.Geoprocessing.GPParameter
                ' The first input accepts only polyline feature classes; the domain is attached to
                ' the parameter below.
                Dim in_feature_classes As IGPFeatureClassDomain = New ESRI.ArcGIS.Geoprocessing.GPFeatureClassDomain

                'Allowed geometry types
                in_feature_classes.AddType(ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPolyline)

                ' A feature layer type with an empty GPFeatureLayer value lets the user pick
                ' either a layer or a feature class path.
                in_features.DataType = New ESRI.ArcGIS.Geoprocessing.GPFeatureLayerType
                in_features.Domain = in_feature_classes
                in_features.Value = New ESRI.ArcGIS.Geoprocessing.GPFeatureLayer
                in_features.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                in_features.DisplayName = mdlTextDictionary.getDictionaryText("in_features-display")
                in_features.Name = "in_features"
                in_features.Enabled = True
                in_features.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeRequired

                ' Position 0 in the array; Validate and Execute both read the line input from
                ' index 0.
                parameters.Add(in_features)

                ' The same local variables are reused for the second input, so a fresh parameter
                ' and domain must be created before changing them.
                in_features = New ESRI.ArcGIS.Geoprocessing.GPParameter
                in_feature_classes = New ESRI.ArcGIS.Geoprocessing.GPFeatureClassDomain

                'Allowed geometry types
                in_feature_classes.AddType(ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPolyline)
                ' Unlike the first input, this one also accepts polygons.
                in_feature_classes.AddType(ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPolygon)


                in_features.DataType = New ESRI.ArcGIS.Geoprocessing.GPFeatureLayerType
                in_features.Domain = in_feature_classes
                in_features.Value = New ESRI.ArcGIS.Geoprocessing.GPFeatureLayer
                in_features.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                in_features.DisplayName = mdlTextDictionary.getDictionaryText("dissolve_features-display")
                in_features.Name = "dissolve_features"
                in_features.Enabled = True
                in_features.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeRequired

                ' Position 1, read by Validate and Execute as the dissolve layer.
                parameters.Add(in_features)

                Dim out_features As IGPParameterEdit3 = New ESRI.ArcGIS.Geoprocessing.GPParameter

                ' The output is described as a DEFeatureClass; Validate later replaces its value
                ' with a point-type schema.
                out_features.DataType = New ESRI.ArcGIS.Geodatabase.DEFeatureClassType
                out_features.Value = New ESRI.ArcGIS.Geodatabase.DEFeatureClass

                'Get the out_features
                out_features.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionOutput
                out_features.DisplayName = mdlTextDictionary.getDictionaryText("Intersected_point-display")
                out_features.Name = "Intersected_point"
                out_features.Enabled = True
                out_features.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeRequired

                ' Position 2, the last parameter; Validate treats index 2 as the output and
                ' rebuilds its schema there.
                parameters.Add(out_features)

                '-------------------------------------------------------------------------------------

                Return parameters
            Catch
                Return Nothing
            End Try
        End Get
    End Property

    Public Function Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate
        Dim pFC2 As IFeatureClass = Nothing
        Dim gpMessages As IGPMessages = New GPMessages()
        Try
            ' ParameterInfo builds new objects on every call, so the definitions are cached here
            ' and compared against the incoming values each time.
            If (Me.parameters Is Nothing) Then
                Me.parameters = Me.ParameterInfo
            End If

            ' The standard checks run first and produce one message per parameter; the loop below
            ' only replaces individual messages with its own errors.
            gpMessages = Me.gpUtilities.InternalValidate(Me.parameters, paramvalues, updateValues, True, envMgr)

            '-------------------------------------------------------------------------------------
            Dim pFC As IFeatureClass = Nothing

            Dim pGPParameter As IGPParameter
            Dim pParameter As IGPParameter
            Dim pGPMessage As IGPMessage

            ' The definitions and paramvalues are walked in parallel, which relies on both arrays
            ' sharing the order set by ParameterInfo.
            For i As Integer = 0 To Me.parameters.Count - 1
                pParameter = CType(parameters.Element(i), IGPParameter)
                pGPParameter = CType(paramvalues.Element(i), IGPParameter)
                pValue = Me.gpUtilities.UnpackGPValue(pGPParameter)

                pGPMessage = gpMessages.GetMessage(i)
                'Skip the parameter if no value is specified
                If pValue.IsEmpty Then
                    Continue For
                Else
                    If i = 0 Then
                        ' A path that does not exist is left to the standard message, and pFC
                        ' stays unset for the coordinate check at index 1.
                        If Me.gpUtilities.Exists(pValue) = False Then Continue For
                        Dim strpValue As String = pValue.GetAsText()
                        ' Text containing an apostrophe is passed through getTextStringParts and
                        ' written back to the value, so DecodeFeatureLayer reads the cleaned text.
                        If strpValue.Contains("'") Then
                            strpValue = velriVan.ET.getTextStringParts(strpValue)
                            pValue.SetAsText(strpValue)
                        End If
                        ' pFC is filled here and kept for the next pass, when index 1 compares its
                        ' spatial reference with the second layer's.
                        Me.gpUtilities.DecodeFeatureLayer(pValue, pFC, Nothing)
                    ElseIf i = 1 Then
                        If Me.gpUtilities.Exists(pValue) = False Then Continue For
                        Dim strpValue As String = pValue.GetAsText()
                        If strpValue.Contains("'") Then
                            strpValue = velriVan.ET.getTextStringParts(strpValue)
                            ' SetAsText returns a message object, which is kept in pGPMessage
                            ' instead of being dropped.
                            pGPMessage = pValue.SetAsText(strpValue)
                        End If
                        Me.gpUtilities.DecodeFeatureLayer(pValue, pFC2, Nothing)
                        'If the first layer exists check the GCS
                        If Not pFC Is Nothing Then
                            Dim pGeoDS, pGeoDS2 As IGeoDataset
                            Dim pSpatRef, pSpatRef2 As ISpatialReference
                            pGeoDS = pFC
                            pSpatRef = pGeoDS.SpatialReference
                            pGeoDS2 = pFC2
                            pSpatRef2 = pGeoDS2.SpatialReference
                            If velriVan.ET.TorvaRiaWzSpatialRef.IsMatchingGCS(pSpatRef, pSpatRef2) = False Then
                                ' The standard message for the dissolve parameter is replaced with
                                ' error severity 2, so the tool cannot run while the coordinate
                                ' systems differ.
                                gpMessages.ReplaceError(i, 2, mdlTextDictionary.getDictionaryText("CoordinateSystemsDoNotMatch"))
                            End If
                        End If
                    ElseIf i = 2 Then
                        'get the input value as a string and remove any eventual string parts
                        Dim strTable As String = pValue.GetAsText()
                        If strTable.Contains("'") Then
                            strTable = velriVan.ET.getTextStringParts(strTable)
                        End If

                        'Get a path, file and extension from the string
                        Dim strExtension = ET.TorvaRiaWzFileHandling.GetFileNameParts(strTable)

                        'Continue only if a file extension exists
                        If strExtension <> String.Empty Then

                            'Get the input layer as a DETable and test to see if it exists
                            Dim pGPPar As IGPParameter = CType(paramvalues.Element(0), IGPParameter)
                            ' The output schema is derived from the first input (index 0), not
                            ' from the output value being checked.
                            Dim pGPVal As IGPValue = gpUtilities.UnpackGPValue(pGPPar)
                            Dim pDETable As IDETable = gpUtilities.DecodeDETable(pGPVal)
                            If pDETable Is Nothing Then
                                ' If the input cannot be decoded as a table, the loop ends; since
                                ' index 2 is the last parameter, this only skips the schema step.
                                Exit For
                            End If
                            Dim pDEFeatClass As IDEFeatureClass = CType(pDETable, IDEFeatureClass)
                            Dim pFields As IFieldsEdit = CType(pDETable.Fields, IFieldsEdit)

                            'Clone the fields from the input layer
                            Dim pClone As IClone = CType(pFields, IClone)
                            ' The fields are cloned so that adding output fields does not change
                            ' the input layer's own field collection.
                            Dim pClonedFields As IFieldsEdit = CType(pClone.Clone(), IFieldsEdit)

                            Dim pOutFields As IFields = Nothing
                            'Depending on the file type, determine what default fields to add
                            Select Case strExtension
                                Case ".txt"
                                    pOutFields = ET.TorvaRiaWzTableHandling.BuildIntersectionTextFields(pClonedFields)

                                Case ".dbf"
                                    pOutFields = ET.TorvaRiaWzTableHandling.BuildIntersectionDbfFields(pClonedFields)
                                Case Else
                                    ' Any extension other than the two handled ones, for example
                                    ' one returned as ".shp", becomes an error on the output
                                    ' parameter.
                                    gpMessages.ReplaceError(i, 2, pParameter.DisplayName & mdlTextDictionary.getDictionaryText("TheOutTableMustBeATxtFileOrADbfFile"))
                                    Exit For
                            End Select
                            ' If the builder returns Nothing, the cloned input fields are used
                            ' unchanged.
                            If pOutFields Is Nothing Then
                            Else
                                pClonedFields = CType(pOutFields, IFieldsEdit)
                            End If

                            'Set the out featureclass to be a point feature class
                            Dim pClonedValue As IClone = CType(pValue, IClone)
                            ' The output value is cloned before its shape type is changed, so the
                            ' edited schema is a new object and not the value held by the dialog.
                            Dim pOutDEFeatClass As IDEFeatureClass = CType(pClonedValue.Clone(), IDEFeatureClass)
                            pOutDEFeatClass.ShapeType = esriGeometryType.esriGeometryPoint

                            'Set the fields of the output table
                            Dim pOutDETable As IDETable = CType(pOutDEFeatClass, IDETable)

                            ' DEFeatureClass also implements IDETable, so the same object gets the
                            ' fields through this interface before it is cast to IGPValue.
                            pOutDETable.Fields = pClonedFields
                            Dim pNewOutFeatClass As IGPValue = CType(pOutDETable, IGPValue)

                            'Set the outgoing schema from the cloned values
                            gpUtilities.PackGPValue(pNewOutFeatClass, pGPParameter)
                        End If
                    End If
                End If

            Next i
            Return gpMessages
            '-------------------------------------------------------------------------------------

        Catch ex As Exception
            ' The exception is not inspected; the text comes from Err.Description, which in VB
            ' mirrors the caught exception.
            gpMessages.AddError(2, "Error: " & Err.Description & " in initializing.")
            Return gpMessages
        End Try
    End Function

    Public Sub Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute

        Dim pFC, pFC2, pFC_Out As IFeatureClass
        pFC = Nothing
        pFC2 = Nothing

        Try
            'Get the Parameters
            pETGW_Core = New ETGW_Core
            ' From here on, the local parameters holds this run's values; Me.parameters keeps the
            ' definitions built by ParameterInfo.
            Dim parameters As IArray = paramvalues

            '-------------------------------------------------------------------------------------
            'in feature

            Dim pGPParam As IGPParameter = parameters.Element(0)
            ' In Execute the values are read directly from the parameters, unlike Validate, which
            ' unpacks every value first.
            pValue = pGPParam.Value

            'Get the featureclass from the parameter (input layer)
            If TypeOf pValue Is IGPVariable Then
                ' A value held in a model variable is unpacked so that DecodeFeatureLayer receives
                ' the layer or feature class itself.
                pValue = Me.gpUtilities.UnpackGPValue(pValue)
            End If
            Me.gpUtilities.DecodeFeatureLayer(pValue, pFC, Nothing)

            pGPParam = parameters.Element(1)
            pValue = pGPParam.Value

            If TypeOf pValue Is IGPVariable Then
                pValue = Me.gpUtilities.UnpackGPValue(pValue)
            End If
            Me.gpUtilities.DecodeFeatureLayer(pValue, pFC2, Nothing)

            'Get the out_point parameter (output layer)
            pGPParam = parameters.Element(2)
            pValue = pGPParam.Value
            If TypeOf pValue Is IGPVariable Then
                pValue = Me.gpUtilities.UnpackGPValue(pValue)
            End If
            ' The output's text form is used both in the messages and as the name passed to
            ' PointIntersection.
            Dim outName As String = pValue.GetAsText

            'Set the environment settings
            Dim gPEnvMgr As IGeoProcessorSettings
            ' The environment manager is used through IGeoProcessorSettings only to read the
            ' overwrite setting.
            gPEnvMgr = envMgr
            'Delete the output if this is checked
            If Me.gpUtilities.Exists(pValue) = True Then

                If gPEnvMgr.OverwriteOutput = True Then
                    message.AddWarning(outName & mdlTextDictionary.getDictionaryText("outputexistsdeleting"))
                    ' An existing output is deleted only when overwriting is enabled, and a
                    ' warning is logged first.
                    Me.gpUtilities.Delete(pValue)
                Else
                    message.AddError(2, outName & mdlTextDictionary.getDictionaryText("outputexistsoverwritenotset"))
                    ' Without the overwrite setting the tool stops with an error and never calls
                    ' PointIntersection.
                    Return
                End If
            End If

            '-------------------------------------------------------------------------------------
            'Run the point intersection
            Dim strError As String = String.Empty
            ' strError is passed in empty; PointIntersection reports failure by returning Nothing
            ' and leaves its reason in strError.
            pFC_Out = pETGW_Core.PointIntersection(pFC, pFC2, outName, strError)


            If pFC_Out Is Nothing Then
                ' The dictionary text is followed by strError, so the user sees the core's own
                ' reason for the failure.
                message.AddError(2, mdlTextDictionary.getDictionaryText("thereoccurringerrorinthetoolprocessing") & strError)
                Return
            End If

        Catch ex As Exception
            ' Errors raised anywhere in Execute, including while decoding or deleting, end up here
            ' as one error message.
            message.AddError(2, mdlTextDictionary.getDictionaryText("unexpectederrorwhileexecutingthetool") & Err.Description)
        End Try

    End Sub

#End Region

End Class
End Namespace
