' Runs a geoprocessing tool that takes a point feature layer, an output feature class path and an
' optional distance, and passes them to the external etgw core object's ConnectPoints call. The
' framework asks ParameterInfo for the three parameter definitions, and both Validate and Execute
' rely on their fixed order (0 input layer, 1 output, 2 distance). Validate also builds the
' output's schema: it clones the input fields, adapts them to the output workspace type, adds four
' extra fields and marks the output as polyline. Execute unpacks the same three values, handles an
' existing output according to the overwrite setting, and reports failures only as geoprocessing
' messages, never as exceptions.
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geoprocessing

Namespace RaldeLia
''' <summary>
''' Tool class that the geoprocessing framework loads through IGPFunction; the members below are
''' called by the framework, not by one another, except that Validate reads ParameterInfo.
''' </summary>
Public Class LORBEVANConnectPoints
    Implements ESRI.ArcGIS.Geoprocessing.IGPFunction

    ''' <summary>
    ''' Parameter definitions, filled on the first Validate call and reused afterwards; Execute
    ''' declares a local of the same name, so it never reads this field.
    ''' </summary>
    Private m_siParameterInfo As ESRI.ArcGIS.esriSystem.IArray
    ''' <summary>
    ''' Scratch slot for whichever parameter value is being handled; Validate and Execute both
    ''' overwrite it for each parameter, so it holds nothing useful between calls.
    ''' </summary>
    Private m_ipData As ESRI.ArcGIS.Geodatabase.IGPValue
    Private m_ipGPUtilities As New ESRI.ArcGIS.Geoprocessing.GPUtilities
    ''' <summary>
    ''' Replaced with a new core object in both IsLicensed and Execute; nothing else is stored on it
    ''' between calls.
    ''' </summary>
    Private etgw As etgw_100_92.ETGW_Core

#Region "Implementation of IGPFunction"
    'Function returns string containing your function's display name (label/identifier)
    'This is what shows up in the ArcCatalog and the ArcToolbox
    Private ReadOnly Property IGPFunction_DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            Return TextResources.GetText(30686) 'GP Connect Points
        End Get
    End Property

    Private ReadOnly Property IGPFunction_FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            ' Resolved by index through the factory, so this index must match the factory's entry
            ' for this tool.
            Return CType(GPFunctionFactory.GetFunctionName(82), ESRI.ArcGIS.esriSystem.IName) 'ESRI.ArcGIS.Geoprocessing.IGPFunctionName
        End Get
    End Property
    Private ReadOnly Property IGPFunction_HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            Return 6120 'GP Connect Points main VelriVan help Index
        End Get
    End Property
    Private ReadOnly Property IGPFunction_HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            ' The & adds no separator, so any path separator must come from the resource text.
            Return My.Application.Info.DirectoryPath & TextResources.GetText(46447) 'VelriVan_Help.chm
        End Get
    End Property
    Private ReadOnly Property IGPFunction_MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            Return TextResources.GetText(92602) 'LORBEVANConnectPoints.xml
        End Get
    End Property
    Private ReadOnly Property IGPFunction_Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            Return TextResources.GetText(4939) 'GPConnectPoints
        End Get
    End Property
    Private ReadOnly Property IGPFunction_DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            Return Nothing
        End Get
    End Property
    Private Function IGPFunction_GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
        Return Nothing
    End Function
    ''' <summary>
    ''' Creates a fresh core object on every call; the tool counts as licensed only when ET_Torbi
    ''' returns exactly 101 for the fixed argument, and any other return value reports it as
    ''' unlicensed.
    ''' </summary>
    Private Function IGPFunction_IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        etgw = New etgw_100_92.ETGW_CoreClass
        If CType(etgw, etgw_100_92._ETGW_Core).ET_Torbi(552988) = 101 Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Builds a new array on every read. The order of the Add calls sets the indices 0, 1 and 2
    ''' that Validate's Select Case and Execute's Element calls depend on. If anything throws,
    ''' Nothing is returned and Validate then fails inside its Try and reports the general error.
    ''' </summary>
    Private ReadOnly Property IGPFunction_ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            Try
                Dim [paramarray] As ESRI.ArcGIS.esriSystem.IArray = New ESRI.ArcGIS.esriSystem.ArrayClass

                'Connect Features
                Dim pFeatureClassDomain As ESRI.ArcGIS.Geoprocessing.IGPFeatureClassDomain
                Dim parameter As ESRI.ArcGIS.Geoprocessing.IGPParameterEdit = New ESRI.ArcGIS.Geoprocessing.GPParameterClass
                pFeatureClassDomain = New ESRI.ArcGIS.Geoprocessing.GPFeatureClassDomainClass
                ' Limits the input to layers with point geometry, so the framework's own checks
                ' reject other shapes.
                pFeatureClassDomain.AddType(esriGeometryType.esriGeometryPoint)
                parameter.DataType = New ESRI.ArcGIS.Geoprocessing.GPFeatureLayerTypeClass
                parameter.Domain = pFeatureClassDomain
                parameter.Value = New ESRI.ArcGIS.Geoprocessing.GPFeatureLayerClass
                parameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                parameter.DisplayName = TextResources.GetText(67215) 'Connect Features
                parameter.Name = TextResources.GetText(67242) 'connect_features
                parameter.Enabled = True
                parameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                [paramarray].Add(parameter)

                'Output Feature Class
                parameter = New ESRI.ArcGIS.Geoprocessing.GPParameterClass
                ' The output starts as an empty data-element feature class; Validate case 1 later
                ' sets its field list and its polyline shape type.
                parameter.DataType = New ESRI.ArcGIS.Geodatabase.DEFeatureClassTypeClass
                parameter.Value = New ESRI.ArcGIS.Geodatabase.DEFeatureClassClass
                parameter.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                parameter.DisplayName = TextResources.GetText(67611) 'Output Feature Class
                parameter.Enabled = True
                parameter.Name = TextResources.GetText(67652) 'output_feature_class
                parameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                [paramarray].Add(parameter)

                'Connect Distance
                parameter = New ESRI.ArcGIS.Geoprocessing.GPParameterClass
                parameter.DataType = New ESRI.ArcGIS.Geoprocessing.GPDoubleTypeClass
                parameter.Value = New ESRI.ArcGIS.Geoprocessing.GPDoubleClass
                parameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                parameter.DisplayName = TextResources.GetText(82332) 'Connect Distance
                parameter.Enabled = True
                parameter.Name = TextResources.GetText(82363) 'connect_distance
                ' Optional, so it may be empty; Validate skips empty values and Execute reads
                ' empty text as 0.
                parameter.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                [paramarray].Add(parameter)

                Return [paramarray]
            Catch
                Return Nothing
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Runs the standard checks first, then adds tool-specific work for each parameter that has a
    ''' value: it normalises the input path, derives the output schema and rejects negative
    ''' distances. Returns the message list in every case, with a general error added if anything
    ''' throws.
    ''' </summary>
    Private Function IGPFunction_Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate
        Dim messages As ESRI.ArcGIS.Geodatabase.IGPMessages = New ESRI.ArcGIS.Geodatabase.GPMessagesClass
        Dim pInputParamValue As ESRI.ArcGIS.Geoprocessing.IGPParameter
        Dim pInputParamMsg As ESRI.ArcGIS.Geoprocessing.IGPParameter
        Dim pMsgs As ESRI.ArcGIS.Geodatabase.IGPMessage
        Try
            If m_siParameterInfo Is Nothing Then
                m_siParameterInfo = Me.IGPFunction_ParameterInfo
            End If
            ' InternalValidate returns one message per parameter, which lets GetMessage(i) and
            ' ReplaceError(i, ...) below address the same index as the loop.
            messages = m_ipGPUtilities.InternalValidate(m_siParameterInfo, paramvalues, updateValues, True, envMgr)

            For i As Integer = 0 To m_siParameterInfo.Count - 1
                pInputParamValue = CType(m_siParameterInfo.Element(i), ESRI.ArcGIS.Geoprocessing.IGPParameter)
                pInputParamMsg = CType(paramvalues.Element(i), ESRI.ArcGIS.Geoprocessing.IGPParameter)
                ' Unpacks variables and layer references into the underlying value, so GetAsText
                ' and IsEmpty act on real data.
                m_ipData = m_ipGPUtilities.UnpackGPValue(CType(pInputParamMsg, Object))
                pMsgs = messages.GetMessage(i)
                ' Skips unset parameters, so an empty optional distance never reaches CDbl in case
                ' 2.
                If Not m_ipData.IsEmpty() Then
                    Select Case i
                        Case 0
                            If m_ipGPUtilities.Exists(m_ipData) Then
                                Dim pData As String = m_ipData.GetAsText

                                ' The cleaned path is written back into the input value only when
                                ' the input exists and the text contains the resource marker; the
                                ' message returned by SetAsText is ignored.
                                If pData.Contains(TextResources.GetText(41678)) Then
                                    pData = GPDataHelper.CleanPath(pData)
                                    Dim pRes As ESRI.ArcGIS.Geodatabase.IGPMessage = m_ipData.SetAsText(pData)
                                End If

                            End If
                        Case 1
                            ' Here the path is cleaned only in this local string, which is used
                            ' just to find the workspace type; the output value itself keeps its
                            ' text.
                            Dim pData As String = m_ipData.GetAsText

                            If pData.Contains(TextResources.GetText(41678)) Then
                                pData = GPDataHelper.CleanPath(pData)
                            End If

                            Dim pTypee As String = GPDataHelper.GetWorkspaceType(pData)

                            ' An empty workspace type leaves the output untouched, so no schema is
                            ' derived for it yet.
                            If Not pTypee = String.Empty Then
                                Dim pGPValueTable2 As ESRI.ArcGIS.Geoprocessing.IGPParameter
                                Dim pGPValue2 As ESRI.ArcGIS.Geodatabase.IGPValue
                                Dim pDETable As ESRI.ArcGIS.Geodatabase.IDETable
                                Dim pClone As ESRI.ArcGIS.esriSystem.IClone
                                Dim pDEFeatureClass As ESRI.ArcGIS.Geodatabase.IDEFeatureClass
                                Dim pFields As ESRI.ArcGIS.Geodatabase.IFieldsEdit
                                Dim pFieldsClone As ESRI.ArcGIS.Geodatabase.IFieldsEdit

                                'Get DETable
                                pGPValueTable2 = CType(paramvalues.Element(0), ESRI.ArcGIS.Geoprocessing.IGPParameter)
                                pGPValue2 = m_ipGPUtilities.UnpackGPValue(CType(pGPValueTable2, Object))
                                ' The schema comes from the input parameter at index 0; if it
                                ' cannot be decoded, Exit For ends the whole loop, and the
                                ' distance at index 2 then goes unchecked on that pass.
                                pDETable = m_ipGPUtilities.DecodeDETable(pGPValue2)
                                If pDETable Is Nothing Then Exit For
                                pDEFeatureClass = pDETable 'ArcGIS9 Geoprocessing Cookbook p.181
                                pFields = pDETable.Fields
                                'Get fields from DETable
                                'Clone fields so we do not mess up the original DETable
                                pClone = pFields
                                ' Cloning keeps the field edits below off the input's own DETable.
                                pFieldsClone = pClone.Clone
                                'Add fields
                                Dim pOutGPFields As ESRI.ArcGIS.Geodatabase.IFields = Nothing
                                ' Shapefile and geodatabase outputs each get their own field
                                ' preparation; any other type puts an error on the output
                                ' parameter and ends the loop.
                                If pTypee = TextResources.GetText(41110) Then 'Shapefile
                                    pOutGPFields = GPDataHelper.PrepareShapefileFields(CType(pFieldsClone, ESRI.ArcGIS.Geodatabase.IFields))
                                ElseIf pTypee = TextResources.GetText(41129) Then 'Geodatabase
                                    pOutGPFields = GPDataHelper.PrepareGeodatabaseFields(CType(pFieldsClone, ESRI.ArcGIS.Geodatabase.IFields))
                                Else
                                    messages.ReplaceError(i, 2, pInputParamValue.DisplayName & TextResources.GetText(68409))
                                    Exit For
                                End If
                                ' If the helper returns Nothing, the unprepared clone is kept as
                                ' the field list.
                                If Not pOutGPFields Is Nothing Then
                                    pFieldsClone = CType(pOutGPFields, ESRI.ArcGIS.Geodatabase.IFieldsEdit)
                                End If

                                'ET_PointID
                                Dim lFieldNr As Long = pFieldsClone.FindField(TextResources.GetText(92647)) 'ET_PointID
                                If lFieldNr = -1 Then
                                    Dim pField As ESRI.ArcGIS.Geodatabase.IFieldEdit = New ESRI.ArcGIS.Geodatabase.FieldClass
                                    pField.Name = TextResources.GetText(92647) 'ET_PointID
                                    pField.Type = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeInteger
                                    pFieldsClone.AddField(CType(pField, ESRI.ArcGIS.Geodatabase.IField))
                                End If
                                'ET_UsedPointID
                                lFieldNr = pFieldsClone.FindField(TextResources.GetText(92662)) 'ET_UsedPointID
                                If lFieldNr = -1 Then
                                    Dim pField As ESRI.ArcGIS.Geodatabase.IFieldEdit = New ESRI.ArcGIS.Geodatabase.FieldClass
                                    pField.Name = TextResources.GetText(92662) 'ET_UsedPointID
                                    pField.Type = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeInteger
                                    pFieldsClone.AddField(CType(pField, ESRI.ArcGIS.Geodatabase.IField))
                                End If
                                'Z
                                lFieldNr = pFieldsClone.FindField(TextResources.GetText(74555)) 'Z
                                If lFieldNr = -1 Then
                                    Dim pField As ESRI.ArcGIS.Geodatabase.IFieldEdit = New ESRI.ArcGIS.Geodatabase.FieldClass
                                    pField.Name = TextResources.GetText(74555) 'Z
                                    pField.Type = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeDouble
                                    pFieldsClone.AddField(CType(pField, ESRI.ArcGIS.Geodatabase.IField))
                                End If
                                'ET_NoOfPoints
                                lFieldNr = pFieldsClone.FindField(TextResources.GetText(91461)) 'ET_NoOfPoints
                                If lFieldNr = -1 Then
                                    Dim pField As ESRI.ArcGIS.Geodatabase.IFieldEdit = New ESRI.ArcGIS.Geodatabase.FieldClass
                                    pField.Name = TextResources.GetText(91461) 'ET_NoOfPoints
                                    pField.Type = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeDouble
                                    pFieldsClone.AddField(CType(pField, ESRI.ArcGIS.Geodatabase.IField))
                                End If

                                'Write fields to output featureclass pInputParamMsg.derivedvalue
                                pClone = m_ipData
                                Dim outGPValue As ESRI.ArcGIS.Geodatabase.IGPValue = pClone.Clone
                                Dim pOutFeatureClass As ESRI.ArcGIS.Geodatabase.IDEFeatureClass
                                pOutFeatureClass = outGPValue
                                pOutFeatureClass.ShapeType = esriGeometryType.esriGeometryPolyline
                                pDETable = pOutFeatureClass
                                pDETable.Fields = pFieldsClone
                                outGPValue = pDETable

                                ' Packing the result back into paramvalues element 1 lets the
                                ' framework and later tools see the derived output schema.
                                m_ipGPUtilities.PackGPValue(outGPValue, pInputParamMsg)
                            End If
                        Case 2
                            ' CDbl throws on text that is not numeric, which ends in the Catch
                            ' block's general error; 0 passes, and for example -1 is flagged on
                            ' this parameter.
                            Dim distance As Double = CDbl(m_ipData.GetAsText)
                            If distance < 0 Then
                                messages.ReplaceError(i, 2, pInputParamValue.DisplayName & TextResources.GetText(72892)) 'Is invalid!
                            End If
                    End Select
                End If

            Next i

            Return messages
        Catch
            ' Messages already gathered stay in the list, and the general error is appended after
            ' them.
            messages.AddError(2, TextResources.GetText(67432) & Err.Description & TextResources.GetText(67439)) 'A general error occured (Description: Errormessage) in the internal validate!
            Return messages
        End Try
    End Function

    ''' <summary>
    ''' Reads the three parameters in definition order, resolves the input to a feature class,
    ''' handles an existing output, reads the distance and calls ConnectPoints. Every failure path
    ''' adds an error to message and returns, so nothing is rethrown to the framework.
    ''' </summary>
    Private Sub IGPFunction_Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute
        Dim pFC As ESRI.ArcGIS.Geodatabase.IFeatureClass = Nothing
        Try
            etgw = New etgw_100_92.ETGW_CoreClass
            ' The values of this run, in the same order as the parameter info. A local: the field
            ' of this name keeps the definitions that Validate caches.
            Dim m_siParameterInfo As ESRI.ArcGIS.esriSystem.IArray = paramvalues
            Dim gpParam As ESRI.ArcGIS.Geoprocessing.IGPParameter

            gpParam = CType(m_siParameterInfo.Element(0), ESRI.ArcGIS.Geoprocessing.IGPParameter)
            m_ipData = gpParam.Value
            ' A parameter can hold a variable instead of a value; only then is it unpacked, and
            ' plain values are used as they are.
            Dim pGPvar As ESRI.ArcGIS.Geodatabase.IGPVariable = TryCast(m_ipData, ESRI.ArcGIS.Geodatabase.IGPVariable)
            If Not pGPvar Is Nothing Then
                m_ipData = m_ipGPUtilities.UnpackGPValue(CType(m_ipData, Object))
            End If
            Dim pQueryFilter As ESRI.ArcGIS.Geodatabase.IQueryFilter = Nothing
            ' DecodeFeatureLayer fills pFC and pQueryFilter through their ByRef arguments.
            m_ipGPUtilities.DecodeFeatureLayer(m_ipData, pFC, pQueryFilter)

            gpParam = CType(m_siParameterInfo.Element(1), ESRI.ArcGIS.Geoprocessing.IGPParameter)
            m_ipData = gpParam.Value
            pGPvar = TryCast(m_ipData, ESRI.ArcGIS.Geodatabase.IGPVariable)
            If Not pGPvar Is Nothing Then
                m_ipData = m_ipGPUtilities.UnpackGPValue(CType(m_ipData, Object))
            End If
            ' The output's text path, not a data element, is what ConnectPoints receives.
            Dim pOutput As String = m_ipData.GetAsText

            ' The environment manager is cast to the geoprocessor settings to read the overwrite
            ' flag.
            Dim pGeoprocessorExt As ESRI.ArcGIS.Geoprocessing.IGeoProcessorSettings = CType(envMgr, ESRI.ArcGIS.Geoprocessing.IGeoProcessorSettings)

            ' An existing output is deleted with a warning when overwriting is on; otherwise the
            ' tool stops with an error before any processing starts.
            If m_ipGPUtilities.Exists(m_ipData) Then
                If pGeoprocessorExt.OverwriteOutput = True Then
                    message.AddWarning(pOutput & TextResources.GetText(68571)) 'Output xxx already existed, it will be overwritten!
                    m_ipGPUtilities.Delete(m_ipData)
                Else
                    message.AddError(2, pOutput & TextResources.GetText(68634)) 'Overwriting is not allowed, Output xxx already exists!
                    Exit Sub
                End If
            End If

            'Connect Distance
            gpParam = CType(m_siParameterInfo.Element(2), ESRI.ArcGIS.Geoprocessing.IGPParameter)
            m_ipData = gpParam.Value
            pGPvar = TryCast(m_ipData, ESRI.ArcGIS.Geodatabase.IGPVariable)
            If Not pGPvar Is Nothing Then
                m_ipData = m_ipGPUtilities.UnpackGPValue(CType(m_ipData, Object))
            End If
            Dim connectDistance As Double
            ' Text that is empty or not numeric gives 0, so "12.5" becomes 12.5 and "" becomes 0;
            ' negative values are not checked again here and depend on Validate having rejected
            ' them.
            If IsNumeric(m_ipData.GetAsText) Then
                connectDistance = CDbl(m_ipData.GetAsText)
            Else
                connectDistance = 0
            End If

            Dim sFalseMessage As String = String.Empty

            ' A result of Nothing is treated as failure, and whatever text sFalseMessage holds
            ' after the call is appended to the error; a non-Nothing result ends the run without
            ' further use here.
            Dim pOutFC As ESRI.ArcGIS.Geodatabase.IFeatureClass = etgw.ConnectPoints(pFC, pOutput, connectDistance, sFalseMessage)
            If pOutFC Is Nothing Then
                message.AddError(2, TextResources.GetText(92673) & sFalseMessage) 'Process aborted due to following error:
                Exit Sub
            End If
        Catch
            ' Any exception, including one from ConnectPoints, becomes an error message built from
            ' Err.Description.
            message.AddError(2, TextResources.GetText(92764) & Err.Description) 'Unhandled exception:
        End Try
    End Sub
#End Region
End Class
End Namespace
