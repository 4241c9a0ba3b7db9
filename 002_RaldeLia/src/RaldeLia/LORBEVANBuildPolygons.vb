' Defines a geoprocessing tool that turns a polyline feature layer into a new polygon feature
' class. ParameterInfo declares four parameters in a fixed order: input layer, output feature
' class, a boolean and a double. Validate and Execute both read the parameters by those indices.
' Validate runs the standard internal validation, fills the double from the input's cell size,
' shapes the output description as polygon with a cloned field set, and range-checks the double
' against that cell size. Execute reads the same four values, handles an existing output according
' to the overwrite setting, passes everything to Engine.BuildPolygons and reports failures through
' the message list.
Imports BackOffice
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing

Namespace RaldeLia
Public Class LORBEVANBuildPolygons
    Implements ESRI.ArcGIS.Geoprocessing.IGPFunction

#Region "Data Members"
    ''' <summary>
    ''' Scratch holder for the parameter value being examined. Validate and Execute both overwrite
    ''' it, so nothing in it carries over usefully from one call to the next.
    ''' </summary>
    Private value As IGPValue
    ''' <summary>
    ''' Parameter definitions used by Validate. The first Validate call builds them from
    ''' ParameterInfo, and later calls reuse them.
    ''' </summary>
    Private pGPParams As IArray
    Private pGPUtilities As GPUtilities = New GPUtilitiesClass
    ''' <summary>
    ''' IsLicensed creates a fresh instance, and Execute creates another at its start, so each run
    ''' works with its own object.
    ''' </summary>
    Private Engine As etgw_100_92.ETGW_Core
#End Region

#Region "IGPFunction Members"
    ReadOnly Property DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            Return EngineGeoWizards10.GWTexts(9178)
        End Get
    End Property

    ReadOnly Property FullName() As IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            Return EngineGeoWizards10.pGPFunctionName(8)
        End Get
    End Property

    ReadOnly Property HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            Return 2060
        End Get
    End Property

    ReadOnly Property HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            ' The help path is the directory the application runs from with a relative part
            ' appended, so it follows the assembly's location.
            Return My.Application.Info.DirectoryPath & EngineGeoWizards10.GWTexts(46447)
        End Get
    End Property

    ReadOnly Property MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            Return EngineGeoWizards10.GWTexts(97754)
        End Get
    End Property

    ReadOnly Property Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            Return EngineGeoWizards10.GWTexts(2063)
        End Get
    End Property

    ReadOnly Property DialogCLSID() As UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            Return Nothing
        End Get
    End Property


    Function GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
        Return Nothing
    End Function

    Function IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        Engine = New etgw_100_92.ETGW_Core
        ' Only a result of 101 licenses the tool; 102 and every other value leave it unlicensed.
        Select Case Engine.ET_Torbi(552988)
            Case 101
                Return True
            Case 102
                Return False
            Case Else
                Return False
        End Select

    End Function

    ReadOnly Property ParameterInfo() As IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            ' The order in which the four parameters are added fixes the indices 0 to 3 that
            ' Validate and Execute rely on. Any exception while building them makes the property
            ' return Nothing.
            Try
                Dim array As IArray = New ESRI.ArcGIS.esriSystem.ArrayClass
                Dim parameter As IGPParameterEdit

                parameter = New GPParameterClass
                ' The domain restricts the input to feature layers with polyline geometry.
                Dim pGPFeatureClassDomain As IGPFeatureClassDomain = New GPFeatureClassDomainClass
                pGPFeatureClassDomain.AddType(ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPolyline)
                parameter.DataType = New GPFeatureLayerTypeClass
                parameter.Domain = pGPFeatureClassDomain
                parameter.Value = New GPFeatureLayerClass
                parameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                parameter.DisplayName = EngineGeoWizards10.GWTexts(67215)
                parameter.Name = EngineGeoWizards10.GWTexts(67242)
                parameter.Enabled = True
                parameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                array.Add(parameter)

                ' The output is a feature class description; Validate later rewrites its shape
                ' type and fields.
                parameter = New GPParameterClass
                parameter.DataType = New DEFeatureClassTypeClass
                parameter.Value = New DEFeatureClassClass
                parameter.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                parameter.DisplayName = EngineGeoWizards10.GWTexts(67611)
                parameter.Name = EngineGeoWizards10.GWTexts(67652)
                parameter.Enabled = True
                parameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                array.Add(parameter)

                ' Optional boolean, passed to BuildPolygons as its third argument.
                parameter = New GPParameterClass
                parameter.DataType = New GPBooleanTypeClass
                parameter.Value = New GPBooleanClass
                parameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                parameter.DisplayName = EngineGeoWizards10.GWTexts(97799)
                parameter.Enabled = True
                parameter.Name = EngineGeoWizards10.GWTexts(97844)
                parameter.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                array.Add(parameter)

                ' Optional double, passed to BuildPolygons as its fourth argument. Validate fills
                ' it from the input's cell size unless the user has changed it.
                parameter = New GPParameterClass
                parameter.DataType = New GPDoubleTypeClass
                parameter.Value = New GPDoubleClass
                parameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                parameter.DisplayName = EngineGeoWizards10.GWTexts(79446)
                parameter.Enabled = True
                parameter.Name = EngineGeoWizards10.GWTexts(79477)
                parameter.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                array.Add(parameter)

                Return array
            Catch
                Return Nothing
            End Try

        End Get
    End Property

    Function Validate(ByVal paramvalues As IArray, ByVal updateValues As Boolean, ByVal envMgr As IGPEnvironmentManager) As IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate
        Dim cellsize As Double
        Dim IsNull As Integer
        Dim pFeatureClassIN As IFeatureClass = Nothing
        Dim pMetaGPMessage As IGPMessage
        Dim pGPMessages As IGPMessages
        Dim pFClass As IFeatureClass = Nothing
        pGPMessages = New GPMessagesClass
        Dim pGPParameter As IGPParameter
        Dim pValueParameter As IGPParameter

        Try
            Dim pCLSIDArray As IArray
            Dim pGPValue As IGPValue
            Dim str As String
            Dim strType As String

            ' Lazily built so that the parameter definitions exist even when Validate is the first
            ' member called.
            If pGPParams Is Nothing Then pGPParams = ParameterInfo
            ' Standard validation first yields one message per parameter. The loop below then
            ' replaces individual messages by index.
            pGPMessages = pGPUtilities.InternalValidate(pGPParams, paramvalues, updateValues, True, envMgr)
            ' The loop counter named IsNull is the parameter index. Parameter 0 must be handled
            ' before parameter 3 in the same pass, because cellsize is set only in case 0 and read
            ' only in the checks for index 3. With an empty input, cellsize stays 0 and the ratio
            ' checks below are skipped.
            For IsNull = 0 To pGPParams.Count - 1
                pGPParameter = pGPParams.Element(IsNull)
                pValueParameter = paramvalues.Element(IsNull)
                value = pGPUtilities.UnpackGPValue(pValueParameter)
                pMetaGPMessage = pGPMessages.GetMessage(IsNull)

                ' Empty values get no custom checks and keep whatever message InternalValidate
                ' produced.
                If Not value.IsEmpty Then
                    Select Case IsNull
                        Case 0
                            If (pGPUtilities.Exists(value)) Then
                                str = value.GetAsText
                                ' Path text containing the marker string is rewritten with
                                ' DoubleBackslash and stored back in the value before the layer is
                                ' decoded.
                                If str.Contains(EngineGeoWizards10.GWTexts(41678)) Then
                                    str = EngineGeoWizards10.DoubleBackslash(str)
                                    value.SetAsText(str)
                                End If

                                pGPUtilities.DecodeFeatureLayer(value, pFeatureClassIN, Nothing)
                                ' The value returned here feeds both the default for parameter 3
                                ' and the range checks on it later in the loop.
                                cellsize = GetCellSizeFromFeatCls(pFeatureClassIN)
                                Dim pParamOut As IGPParameter = paramvalues.Element(3)
                                ' A value the user has altered is left alone; only an untouched
                                ' parameter 3 is filled in.
                                If pParamOut.Altered Then
                                    Exit Select
                                End If
                                Dim pValueOut As IGPValue = pGPUtilities.UnpackGPValue(pParamOut)
                                Dim something As IGPMessage = pValueOut.SetAsText(cellsize.ToString(GWTexts(79784)))
                                pGPUtilities.PackGPValue(pValueOut, pParamOut)
                                ' Validation is rerun after packing so the messages match the
                                ' filled-in parameter 3. This replaces the whole message list
                                ' built so far.
                                pGPMessages = pGPUtilities.InternalValidate(pGPParams, paramvalues, updateValues, True, envMgr)
                            End If
                            Exit Select
                        Case 1
                            ' The output path is normalised the same way, but only locally to look
                            ' up its type name. An empty type name skips the rest of this case.
                            str = value.GetAsText
                            If str.Contains(EngineGeoWizards10.GWTexts(41678)) Then
                                str = EngineGeoWizards10.DoubleBackslash(str)
                            End If
                            strType = GetTypeName(str)
                            If strType = String.Empty Then
                                Exit Select
                            End If

                            ' The output schema is derived from the input parameter, so the input
                            ' is decoded again here as a table description.
                            Dim param As IGPParameter = paramvalues.Element(0)
                            Dim GpValueValue As IGPValue
                            GpValueValue = pGPUtilities.UnpackGPValue(param)

                            Dim pDeTableValue As IDETable = pGPUtilities.DecodeDETable(GpValueValue)
                            ' If the input cannot be decoded, Exit For ends the whole loop, so
                            ' parameters 2 and 3 go unchecked on this pass.
                            If (pDeTableValue Is Nothing) Then Exit For

                            Dim pFClassDE As IDEFeatureClass = pDeTableValue

                            'show geometryinfo
                            Dim pFields As IFieldsEdit = pDeTableValue.Fields
                            ' The input's fields are cloned so that editing them for the output
                            ' never alters the input's own description.
                            Dim pOrigClone As IClone = pFields
                            Dim pCloneField As IFieldsEdit = pOrigClone.Clone

                            Dim fld As IFields = Nothing
                            ' Two type names are supported, each with its own field builder. Any
                            ' other type puts an error on the output parameter and also ends the
                            ' loop.
                            Select Case strType

                                Case GWTexts(41110)
                                    fld = FNone(pCloneField)

                                Case GWTexts(41129)
                                    fld = FPolygonPointLine(pCloneField)

                                Case Else
                                    pGPMessages.ReplaceError(IsNull, 2, (pGPParameter.DisplayName & GWTexts(68409)))
                                    Exit For

                            End Select

                            ' A builder that returns Nothing leaves the plain clone of the input
                            ' fields in place.
                            If Not fld Is Nothing Then pCloneField = fld

                            ' The output value is cloned, set to polygon, given the prepared
                            ' fields and packed back into the output parameter, so its description
                            ' carries the polygon schema.
                            pOrigClone = value
                            Dim pValueOutClone As IGPValue = pOrigClone.Clone
                            Dim pDEFClassOUT As IDEFeatureClass = pValueOutClone
                            pDEFClassOUT.ShapeType = esriGeometryType.esriGeometryPolygon
                            pDeTableValue = pDEFClassOUT
                            pDeTableValue.Fields = pCloneField
                            pValueOutClone = pDeTableValue

                            pGPUtilities.PackGPValue(pValueOutClone, pValueParameter)

                        ' The boolean needs no checks beyond the standard validation.
                        Case 2

                        Case Else
                            ' The checks on parameter 3 run in a fixed order and stop at the first
                            ' match. With cellsize 0.5: -1 gives an error and 0 a warning. 60000
                            ' (over 50000) gets the first high warning, 0.001 (under 0.005) the
                            ' low warning, and 600 (over 500) the second high warning; 1 passes.
                            ' Non-numeric text makes CDbl throw, and the outer Catch turns that
                            ' into an error.
                            If IsNull = 3 Then
                                If CDbl(value.GetAsText()) < (0) Then
                                    pGPMessages.ReplaceError(IsNull, 2, (pGPParameter.DisplayName & GWTexts(72892)))
                                Else
                                    If CDbl(value.GetAsText()) = (0) Then
                                        pGPMessages.ReplaceWarning(IsNull, GWTexts(79964))
                                    Else
                                        If CDbl(value.GetAsText()) > (cellsize * 100000) And cellsize <> 0 Then
                                            pGPMessages.ReplaceWarning(IsNull, GWTexts(80091))
                                        Else
                                            If CDbl(value.GetAsText()) < (cellsize / 100) And cellsize <> 0 Then
                                                pGPMessages.ReplaceWarning(IsNull, GWTexts(80253))
                                            Else
                                                If CDbl(value.GetAsText()) > (cellsize * 1000) And cellsize <> 0 Then
                                                    pGPMessages.ReplaceWarning(IsNull, GWTexts(80411))
                                                End If
                                            End If
                                        End If
                                    End If
                                End If

                            End If
                    End Select
                End If
            Next
            Return pGPMessages
        Catch ex As Exception
            ' Any exception ends validation with one added error built from Err.Description.
            ' Messages already set stay in the list.
            pGPMessages.AddError(2, GWTexts(67432) & Err.Description & GWTexts(67439))
            Return pGPMessages

        End Try


    End Function


#End Region

    Sub Execute(ByVal paramvalues As IArray, ByVal trackcancel As ITrackCancel, ByVal envMgr As IGPEnvironmentManager, ByVal message As IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute
        Dim Pragnaneit As Boolean
        Dim pboolPragnaneit As IGPBoolean
        Dim dCellSize As Double
        Dim pFClassIN As IFeatureClass = Nothing


        Try
            Engine = New etgw_100_92.ETGW_CoreClass
            ' This local hides the field of the same name and holds the live parameter values,
            ' indexed as in ParameterInfo.
            Dim pGPParams As IArray = paramvalues

            Dim param As IGPParameter = pGPParams.Element(0)
            value = param.Value
            ' A value may arrive wrapped in a variable; unpacking gives the underlying value
            ' before it is decoded.
            If TypeOf value Is IGPVariable Then
                value = pGPUtilities.UnpackGPValue(value)
            End If

            pGPUtilities.DecodeFeatureLayer(value, pFClassIN, Nothing)

            param = pGPParams.Element(1)
            value = param.Value
            If TypeOf value Is IGPVariable Then value = pGPUtilities.UnpackGPValue(value)
            Dim strOUTFeatureClassName As String = value.GetAsText

            Dim pgpEnv As IGeoProcessorSettings = envMgr
            ' An existing output is deleted, with a warning, only when the environment allows
            ' overwriting. Otherwise the tool stops with an error before any work is done.
            If (pGPUtilities.Exists(value)) Then

                If pgpEnv.OverwriteOutput Then
                    message.AddWarning(strOUTFeatureClassName & GWTexts(68571))
                    pGPUtilities.Delete(value)

                Else
                    message.AddError(2, strOUTFeatureClassName & GWTexts(68634))
                    Exit Sub

                End If
            End If

            param = pGPParams.Element(2)
            value = param.Value
            If TypeOf value Is IGPVariable Then value = pGPUtilities.UnpackGPValue(value)
            ' A value at index 2 that is not a boolean makes this cast throw, which the Catch
            ' below reports.
            pboolPragnaneit = CType(value, IGPBoolean)
            Pragnaneit = pboolPragnaneit.Value


            param = pGPParams.Element(3)
            value = param.Value
            If TypeOf value Is IGPVariable Then value = pGPUtilities.UnpackGPValue(value)
            ' Empty or non-numeric text in parameter 3 falls back to 0.000000001 instead of being
            ' rejected.
            If IsNumeric(value.GetAsText()) Then
                dCellSize = CDbl(value.GetAsText())
            Else
                dCellSize = 0.000000001
            End If

            'initialise message
            Dim ErrMsg As String = String.Empty
            'start process
            Dim pResFClass As IFeatureClass = Engine.BuildPolygons(pFClassIN, strOUTFeatureClassName, Pragnaneit, dCellSize, ErrMsg)
            'check if error is returned
            If pResFClass Is Nothing Then
                ' BuildPolygons signals failure by returning Nothing and filling ErrMsg, which is
                ' appended to the error text.
                message.AddError(2, GWTexts(97875) & ErrMsg)
                Exit Sub
            End If

        Catch
            ' Any exception is reported as a single error, and Execute returns without rethrowing.
            message.AddError(2, GWTexts(97964) & Err.Description)
        End Try
    End Sub

End Class
End Namespace
