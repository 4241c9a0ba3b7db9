' Registers a geoprocessing tool that reads a point feature layer, a second feature layer, an
' output feature class path, an optional distance and an optional spatial reference, then passes
' them to ETGW_Core.SpiderDiagram to create the output. ParameterInfo fixes the order of the five
' parameters. Validate and Execute then read them by position 0 to 4, so that order is a contract
' between all three members. Validate also derives the output schema (polyline shape plus I, J and
' Length fields) so the tool dialog can show it. The pGPValue and pArguArray fields are shared
' scratch state that Validate and Execute overwrite while they work through the parameters.
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Catalog

Namespace RaldeLia
Public Class LORBEVANSpiderDiagram
    Implements IGPFunction

#Region "Class level variables"
    ''' <summary>
    ''' Holds the parameter value currently being unpacked and is overwritten at every step of
    ''' Validate and Execute, so it only holds meaning inside the step that just set it.
    ''' </summary>
    Dim pGPValue As IGPValue
    ''' <summary>
    ''' Validate builds it from ParameterInfo only when it is Nothing, and Execute overwrites it
    ''' with the run's parameter values and clears it when it finishes.
    ''' </summary>
    Dim pArguArray As IArray
    ''' <summary>
    ''' Created once in the constructor and reused for internal validation, unpacking, decoding,
    ''' existence checks, packing and deletion of parameter values.
    ''' </summary>
    Dim pGPUtilities As IGPUtilities
    ''' <summary>
    ''' Recreated both in IsLicensed and at the start of Execute, so Execute does not depend on a
    ''' licence check having run first on this instance.
    ''' </summary>
    Dim ETGWCore As etgw_100_92.ETGW_Core
#End Region

#Region "Instance"
    Sub New()
        pGPUtilities = New GPUtilities
    End Sub
#End Region

#Region "IGPFunction Members"

    Private ReadOnly Property DisplayName() As String Implements IGPFunction.DisplayName
        Get
            Return LORBEVANSpiderDiagram_DisplayName
        End Get
    End Property

    Private ReadOnly Property FullName() As IName Implements IGPFunction.FullName
        Get
            Return CType(gnrFunctionFactory.GetFunctionName(41), IName)
        End Get
    End Property

    Private ReadOnly Property HelpContext() As Integer Implements IGPFunction.HelpContext
        Get
            Return 3040
        End Get
    End Property

    Private ReadOnly Property HelpFile() As String Implements IGPFunction.HelpFile
        Get
            ' Plain string concatenation with no path joining, so the help file constant must
            ' carry its own leading separator.
            Return My.Application.Info.DirectoryPath & LORBEVANSpiderDiagram_HelpFile
        End Get
    End Property

    Private ReadOnly Property MetadataFile() As String Implements IGPFunction.MetadataFile
        Get
            Return LORBEVANSpiderDiagram_MetadataXMLFileName
        End Get
    End Property

    Private ReadOnly Property Name() As String Implements IGPFunction.Name
        Get
            Return LORBEVANSpiderDiagram_Name
        End Get
    End Property

    Private ReadOnly Property DialogCLSID() As UID Implements IGPFunction.DialogCLSID
        Get
            ' Returning Nothing leaves the tool on the standard geoprocessing dialog.
            Return Nothing
        End Get
    End Property

    Private Function GetRenderer(pParam As IGPParameter) As Object Implements IGPFunction.GetRenderer
        ' No custom renderer is supplied for any parameter.
        Return Nothing
    End Function

    Private Function IsLicensed() As Boolean Implements IGPFunction.IsLicensed
        ' The status code is compared with one exact value: 101 gives True, and any other returned
        ' value gives False. An exception from the constructor or the call is not caught here.
        ETGWCore = New etgw_100_92.ETGW_Core
        Dim etgwLicenseState As Short = ETGWCore.ET_Torbi(552988)
        If etgwLicenseState <> 101 Then
           Return False
        End If
        Return True
    End Function

    Private ReadOnly Property ParameterInfo() As IArray Implements IGPFunction.ParameterInfo
        Get
            Try
                ' A new array is built on every call. The position of each Add below becomes the
                ' index that Validate and Execute use, so inserting or reordering parameters
                ' shifts every index in both methods.
                Dim etgwParams As IArray = New ESRI.ArcGIS.esriSystem.Array()
                Dim etgwParam As IGPParameterEdit
                Dim etgwDomain As IGPFeatureClassDomain

                'Input point layer
                etgwParam = New GPParameter
                ' The domain restricts only the first layer to point geometry. The second layer
                ' gets no domain, so this definition accepts any geometry type there.
                etgwDomain = New GPFeatureClassDomain
                etgwDomain.AddType(esriGeometryType.esriGeometryPoint)
                etgwParam.DataType = New GPFeatureLayerType
                etgwParam.Domain = etgwDomain
                etgwParam.Value = New GPFeatureLayer
                etgwParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                etgwParam.DisplayName = LORBEVANSpiderDiagram_inputFeatures
                etgwParam.Name = LORBEVANSpiderDiagram_inputFeatures
                etgwParam.Enabled = True
                etgwParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                etgwParams.Add(etgwParam)

                'Centroids
                etgwParam = New GPParameter
                etgwParam.DataType = New GPFeatureLayerType
                etgwParam.Value = New GPFeatureLayer
                etgwParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                etgwParam.DisplayName = LORBEVANSpiderDiagram_inputfeaturesPoints
                etgwParam.Enabled = True
                etgwParam.Name = LORBEVANSpiderDiagram_inputfeaturesPoints
                etgwParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                etgwParams.Add(etgwParam)

                'Result
                etgwParam = New GPParameter
                ' The output is declared as a data-element feature class so that Validate can
                ' attach a derived shape type and field list to it.
                etgwParam.DataType = New DEFeatureClassType
                etgwParam.Value = New DEFeatureClass
                etgwParam.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                etgwParam.DisplayName = LORBEVANSpiderDiagram_outputFeatures
                etgwParam.Enabled = True
                etgwParam.Name = LORBEVANSpiderDiagram_outputFeatures
                etgwParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                etgwParams.Add(etgwParam)

                'Maximum distance
                etgwParam = New GPParameter
                ' Optional. Execute treats empty or non-numeric text as 0.0, and Validate rejects
                ' negative numbers.
                etgwParam.DataType = New GPDoubleType
                etgwParam.Value = New GPDouble
                etgwParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                etgwParam.DisplayName = LORBEVANSpiderDiagram_inputDistance
                etgwParam.Enabled = True
                etgwParam.Name = LORBEVANSpiderDiagram_inputDistance
                etgwParam.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                etgwParams.Add(etgwParam)

                'Projektion
                etgwParam = New GPParameter
                ' Optional. Execute falls back to the point layer's own spatial reference when
                ' this is left empty.
                etgwParam.DataType = New GPSpatialReferenceType
                etgwParam.Value = New GPSpatialReference
                etgwParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                etgwParam.DisplayName = LORBEVANSpiderDiagram_outputCoordinateSystem
                etgwParam.Enabled = True
                etgwParam.Name = LORBEVANSpiderDiagram_outputCoordinateSystem
                etgwParam.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                etgwParams.Add(etgwParam)

                Return etgwParams

            Catch
                Return Nothing
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Runs the standard internal validation first, then adds tool-specific checks per parameter
    ''' index and rewrites the output parameter with a derived schema; it returns the message list,
    ''' with one message per parameter position.
    ''' </summary>
    Private Function Validate(ByVal paramvalues As IArray, ByVal updateValues As Boolean, ByVal envMgr As IGPEnvironmentManager) As IGPMessages Implements IGPFunction.Validate
        Dim etgwI As Integer
        Dim etgwPointFC As IFeatureClass = Nothing
        Dim etgwCentroidFC As IFeatureClass = Nothing
        Dim etgwMessage As IGPMessage
        Dim etgwMessages As IGPMessages = New GPMessages
        Dim etgwParamDef As IGPParameter
        Dim etgwParamValue As IGPParameter
        Dim etgwResult As IGPMessages
        Dim etgwFilter As IQueryFilter = Nothing
        Try
            'reset global arguArray if neccessary
            If pArguArray Is Nothing Then pArguArray = ParameterInfo
            'call internal validate
            etgwMessages = pGPUtilities.InternalValidate(pArguArray, paramvalues, updateValues, True, envMgr)
            ' Definitions and values are walked in parallel by index, so paramvalues must hold at
            ' least as many elements as the definition array.
            For etgwI = 0 To pArguArray.Count - 1
                'loop through all elements of the parameter array
                etgwParamDef = CType(pArguArray.Element(etgwI), IGPParameter)
                etgwParamValue = CType(paramvalues.Element(etgwI), IGPParameter)
                pGPValue = pGPUtilities.UnpackGPValue(etgwParamValue)
                etgwMessage = etgwMessages.GetMessage(etgwI)
                'ensure that feature class key word exists in parameter value
                If pGPValue.IsEmpty = False Then
                    Select Case etgwI
                        Case 0, 1
                            'retrieve feature class from feature layer parameter
                            If pGPUtilities.Exists(pGPValue) = False Then GoTo NextI
                            Dim etgwPath As String = pGPValue.GetAsText
                            ' The table keyword is stripped and written back into the value before
                            ' decoding, so the decoder sees the bare path.
                            If etgwPath.Contains(KEY_TABLE) = True Then
                                etgwPath = gnrDataset.RemoveTableKeyword(etgwPath)
                                Dim etgwSetMessage As IGPMessage = pGPValue.SetAsText(etgwPath)
                            End If
                            Select Case etgwI
                                Case 0
                                    ' The decoded point feature class is kept for the later
                                    ' iterations; cases 1 and 4 rely on index 0 having been
                                    ' visited first in this same loop.
                                    pGPUtilities.DecodeFeatureLayer(pGPValue, etgwPointFC, etgwFilter)
                                Case 1
                                    pGPUtilities.DecodeFeatureLayer(pGPValue, etgwCentroidFC, etgwFilter)
                                    'Feature Class should be in same spatial reference system
                                    If Not etgwPointFC Is Nothing Then
                                        Dim etgwGeo1 As IGeoDataset = etgwPointFC
                                        Dim etgwSpReDef1 As ISpatialReference = etgwGeo1.SpatialReference
                                        Dim etgwGeo2 As IGeoDataset = etgwCentroidFC
                                        Dim etgwSpRe2 As ISpatialReference = etgwGeo2.SpatialReference
                                        ' A mismatch replaces the centroid parameter's message
                                        ' with a severity-2 error, whatever the internal
                                        ' validation had put there.
                                        If Not gnrGeometry.SameSpatialReference(etgwSpReDef1, etgwSpRe2) Then
                                            etgwMessages.ReplaceError(etgwI, 2, DIFFERENT_SPATIALREFERENCE_Message)
                                        End If
                                    End If
                            End Select
                        Case 2 'output parameter
                            Dim etgwOutPath As String = pGPValue.GetAsText
                            If etgwOutPath.Contains(KEY_TABLE) = True Then
                                etgwOutPath = gnrDataset.RemoveTableKeyword(etgwOutPath)
                            End If
                            'verify that the output label field is defined
                            Dim etgwFieldsKind As String = gnrDataset.GetOutputFieldsKind(etgwOutPath)
                            Select Case etgwFieldsKind
                                Case String.Empty
                                    Exit Select
                                Case Else
                                    Dim etgwPVaPa As IGPParameter
                                    Dim etgwGPValue As IGPValue
                                    Dim etgwpTable As IDETable
                                    Dim etgwInputDEFC As IDEFeatureClass
                                    Dim etgwFldsEdit As IFieldsEdit
                                    Dim etgwFieldsClone As IClone
                                    Dim etgwFldsEdit2 As IFieldsEdit
                                    Dim etgwFieldNum As Long
                                    Dim etgwFieldEdit As IFieldEdit

                                    ' The derived schema starts from the fields of parameter 0,
                                    ' the point layer, not from the second layer.
                                    etgwPVaPa = CType(paramvalues.Element(0), IGPParameter)
                                    etgwGPValue = pGPUtilities.UnpackGPValue(etgwPVaPa)
                                    etgwpTable = pGPUtilities.DecodeDETable(etgwGPValue)
                                    ' If parameter 0 cannot be decoded as a table, Exit For ends
                                    ' the whole loop, so parameters 3 and 4 are not checked on
                                    ' this pass.
                                    If etgwpTable Is Nothing Then
                                        Exit For
                                    Else
                                        etgwInputDEFC = CType(etgwpTable, IDEFeatureClass)
                                        etgwFldsEdit = CType(etgwpTable.Fields, IFieldsEdit)
                                        etgwFieldsClone = CType(etgwFldsEdit, IClone)
                                        ' Fields are added to a clone, so the input table's own
                                        ' field collection is left as it was.
                                        etgwFldsEdit2 = CType(etgwFieldsClone.Clone, IFieldsEdit)
                                        Dim etgwFlds As IFields = Nothing
                                        ' Only the two endpoint kinds are accepted. Any other
                                        ' non-empty kind turns into an error on the output
                                        ' parameter and ends the loop before the schema is packed.
                                        Select Case etgwFieldsKind
                                            Case FIELDENDPOINTS_CHAIN
                                                etgwFlds = gnrDataset.AddChainEndpointFields(CType(etgwFldsEdit2, IFields))
                                            Case FIELDENDPOINTS_STERN
                                                etgwFlds = gnrDataset.AddSternEndpointFields(CType(etgwFldsEdit2, IFields))
                                            Case Else
                                                Dim etgwOutParamDef As IGPParameter = CType(etgwParamDef, IGPParameter)
                                                etgwMessages.ReplaceError(etgwI, 2, etgwOutParamDef.DisplayName & DOESNT_CONTAIN_LABELFLDS_Error)
                                                Exit For
                                        End Select
                                        ' When the helper returns Nothing, the clone without the
                                        ' endpoint fields is used as it is.
                                        If Not etgwFlds Is Nothing Then
                                            etgwFldsEdit2 = CType(etgwFlds, IFieldsEdit)
                                        End If
                                        'field I
                                        etgwFieldNum = etgwFldsEdit2.FindField(S_I)
                                        If etgwFieldNum = -1 Then
                                            etgwFieldEdit = New Field
                                            etgwFieldEdit.Name = S_I
                                            etgwFieldEdit.Type = esriFieldType.esriFieldTypeInteger
                                            etgwFldsEdit2.AddField(etgwFieldEdit)
                                        End If

                                        'field J
                                        etgwFieldNum = etgwFldsEdit2.FindField(S_J)
                                        If etgwFieldNum = -1 Then
                                            etgwFieldEdit = New Field
                                            etgwFieldEdit.Name = S_J
                                            etgwFieldEdit.Type = esriFieldType.esriFieldTypeInteger
                                            etgwFldsEdit2.AddField(etgwFieldEdit)
                                        End If

                                        'field length
                                        etgwFieldNum = etgwFldsEdit2.FindField(S_Length)
                                        If etgwFieldNum = -1 Then
                                            etgwFieldEdit = New Field
                                            etgwFieldEdit.Name = S_Length
                                            etgwFieldEdit.Type = esriFieldType.esriFieldTypeDouble
                                            etgwFldsEdit2.AddField(etgwFieldEdit)
                                        End If

                                        ' The output value is cloned, set to polyline, given the
                                        ' derived fields and packed back into the parameter value,
                                        ' so the dialog and models see the output schema before
                                        ' the tool runs.
                                        Dim etgwValueClone As IClone = CType(pGPValue, IClone)
                                        Dim etgwOutValue As IGPValue = CType(etgwValueClone.Clone, IGPValue)
                                        Dim etgwOutDEFC As IDEFeatureClass
                                        etgwOutDEFC = CType(etgwOutValue, IDEFeatureClass)
                                        etgwOutDEFC.ShapeType = esriGeometryType.esriGeometryPolyline
                                        etgwpTable = CType(etgwOutDEFC, IDETable)
                                        etgwpTable.Fields = CType(etgwFldsEdit2, IFields)
                                        etgwOutValue = CType(etgwpTable, IGPValue)
                                        pGPUtilities.PackGPValue(etgwOutValue, etgwParamValue)
                                    End If
                                End Select

                        Case 3 'condition expression
                            ' Non-numeric text passes here without an error and later becomes 0.0
                            ' in Execute. A value such as -5 is rejected, while 0 is allowed.
                            If IsNumeric(pGPValue.GetAsText) Then
                                If CDbl(pGPValue.GetAsText) < 0.0 Then
                                    etgwMessages.ReplaceError(etgwI, 2, etgwParamDef.DisplayName & LengthMustBeZero_Error)
                                    Exit Select
                                End If
                            End If
                        Case 4  'Projection
                            ' A model variable wraps the real value and must be unpacked before
                            ' the cast to a spatial reference.
                            Dim arVar As IGPVariable = TryCast(pGPValue, IGPVariable)
                            If Not arVar Is Nothing Then
                                'the value is a variable, so unpack it
                                pGPValue = pGPUtilities.UnpackGPValue(pGPValue)
                            End If

                            Dim etgwGPSpaRef As IGPSpatialReference = CType(pGPValue, IGPSpatialReference)
                            Dim etgwSpRe1 As ISpatialReference = etgwGPSpaRef.SpatialReference

                            If Not etgwPointFC Is Nothing Then
                                Dim etgwGeo1 As IGeoDataset = etgwPointFC
                                Dim etgwSpReDef1 As ISpatialReference = etgwGeo1.SpatialReference
                                ' A differing reference is reported only as a warning on parameter
                                ' 4, because Execute then substitutes the input layer's reference.
                                If Not gnrGeometry.SameSpatialReference(etgwSpReDef1, etgwSpRe1) Then
                                    etgwMessages.ReplaceWarning(4, OUTPUTSPATIALREFERENCE_differs_from_Inputs_Warning)
                                End If
                            End If
                    End Select
                End If
' Target of the skip used when an input layer does not exist; it moves on to the next parameter.
NextI:
            Next etgwI
            etgwResult = etgwMessages
        Catch
            ' Any exception adds a severity-2 error with the exception text and returns the
            ' messages collected up to that point.
            etgwMessages.AddError(2, Validate_inGP_Error1 & Err.Description & Validate_inGP_Error2)
            etgwResult = etgwMessages
        End Try

        Return etgwResult
    End Function

    ''' <summary>
    ''' Reads the five parameters in ParameterInfo order, unpacking model variables. It settles the
    ''' output path, the distance and the spatial reference, then hands everything to SpiderDiagram
    ''' and reports failures as messages.
    ''' </summary>
    Private Sub Execute(ByVal paramvalues As IArray, ByVal trackcancel As ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As IGPMessages) Implements IGPFunction.Execute
        Dim etgwMaxDistance As Double
        Dim etgwGeSR As ISpatialReference = Nothing

        Dim etgwPointFC As IFeatureClass = Nothing
        Dim etgwCentroidFC As IFeatureClass = Nothing
        Dim etgwpFilter As IQueryFilter = Nothing
        Dim etgwParaVal As IGPParameter

        Try
            ETGWCore = New etgw_100_92.ETGW_Core
            pArguArray = paramvalues

            '1. Input Point Layer laden
            etgwParaVal = CType(pArguArray.Element(0), IGPParameter)
            pGPValue = etgwParaVal.Value
            ' The same unpack-if-variable step is repeated for each parameter, so both plain
            ' values and model variables work.
            If TypeOf pGPValue Is IGPVariable Then pGPValue = pGPUtilities.UnpackGPValue(pGPValue)
            pGPUtilities.DecodeFeatureLayer(pGPValue, etgwPointFC, etgwpFilter)

            '2. input Centroids laden
            etgwParaVal = CType(pArguArray.Element(1), IGPParameter)
            pGPValue = etgwParaVal.Value
            If TypeOf pGPValue Is IGPVariable Then pGPValue = pGPUtilities.UnpackGPValue(pGPValue)
            pGPUtilities.DecodeFeatureLayer(pGPValue, etgwCentroidFC, etgwpFilter)

            '3. Output Layer lesen
            etgwParaVal = CType(pArguArray.Element(2), IGPParameter)
            pGPValue = etgwParaVal.Value
            If TypeOf pGPValue Is IGPVariable Then pGPValue = pGPUtilities.UnpackGPValue(pGPValue)
            Dim etgwAusgabeFeatureClass As String = pGPValue.GetAsText
            Dim etgwGPS As IGeoProcessorSettings = CType(envMgr, IGeoProcessorSettings)

            ' If the output already exists, it is deleted with a warning when the environment
            ' allows overwriting. Otherwise the run stops with an error before SpiderDiagram is
            ' called.
            If pGPUtilities.Exists(pGPValue) Then
                If etgwGPS.OverwriteOutput = True Then
                    message.AddWarning(etgwAusgabeFeatureClass & Overwriting_File_Warning)
                    pGPUtilities.Delete(pGPValue)
                Else
                    message.AddError(2, etgwAusgabeFeatureClass & "already exists. Unable to overwrite File")
                    Exit Sub
                End If
            End If

            '4. Maximale Distanz lesen
            etgwParaVal = CType(pArguArray.Element(3), IGPParameter)
            pGPValue = etgwParaVal.Value
            If TypeOf pGPValue Is IGPVariable Then pGPValue = pGPUtilities.UnpackGPValue(pGPValue)
            ' Example: empty text gives 0.0, and "250" gives 250.0.
            If Not IsNumeric(pGPValue.GetAsText) Then
                etgwMaxDistance = 0.0
            Else
                etgwMaxDistance = CDbl(pGPValue.GetAsText)
            End If

            '5. Projektion
            etgwParaVal = CType(pArguArray.Element(4), IGPParameter)
            pGPValue = etgwParaVal.Value
            If TypeOf pGPValue Is IGPVariable Then pGPValue = pGPUtilities.UnpackGPValue(pGPValue)
            ' The point layer must have been decoded; if it is Nothing, reading its spatial
            ' reference raises and the Catch below reports it.
            Dim etgwInputGeo As IGeoDataset = etgwPointFC
            Dim etgwAusgabeSr As ISpatialReference = etgwInputGeo.SpatialReference
            If pGPValue.IsEmpty = False Then
                Dim etgwGeoP As IGPSpatialReference = CType(pGPValue, IGPSpatialReference)
                etgwGeSR = etgwGeoP.SpatialReference

                ' Across the three branches, the reference passed on always matches the point
                ' layer by SameSpatialReference. An empty value or a differing choice both end up
                ' as the layer's own reference.
                If Not gnrGeometry.SameSpatialReference(etgwAusgabeSr, etgwGeSR) Then
                    message.AddWarning(OUTPUTSPATIALREFERENCE_differs_from_Inputs_Warning)
                    etgwGeSR = etgwAusgabeSr
                End If
            Else
                etgwGeSR = etgwAusgabeSr
            End If

            'Hauptteil Spider Diagram generieren
            Dim etgwErrorInfo As String = String.Empty
            ' A Nothing result counts as failure, and the etgwErrorInfo text is appended to the
            ' reported error.
            Dim etgwSpiderFC As IFeatureClass = ETGWCore.SpiderDiagram(etgwPointFC, etgwCentroidFC, etgwAusgabeFeatureClass, etgwMaxDistance, etgwGeSR, etgwErrorInfo)
            If etgwSpiderFC Is Nothing Then
                message.AddError(2, Spiderize_Genauer & etgwErrorInfo)
                Exit Sub
            End If

        Catch
            ' Any exception in the run becomes a severity-2 error carrying the exception
            ' description.
            message.AddError(2, Execute_inGP_Error & Err.Description)
        Finally
            ' Finally runs after the early Exit Sub returns as well, so the field is always
            ' cleared before the next Validate.
            pArguArray = Nothing
        End Try
    End Sub
#End Region

End Class
End Namespace
