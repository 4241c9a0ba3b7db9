' Defines a geoprocessing tool that builds spider-diagram output linking point features to a
' second feature layer through matching ID fields, and hands the actual work to an ETGW_Core
' instance. ParameterInfo declares eight parameters in a fixed order: point layer, its ID field,
' survey layer, its ID field, output feature class, two booleans and a search radius. Validate and
' Execute both read these parameters by position, so any reordering must be matched in both.
' Validate checks that inputs exist, rewrites path-form names, compares the two layers' spatial
' references and builds a polyline output schema from the point layer's fields. Execute unpacks
' each value, handles an existing output according to the overwrite setting, then calls
' SpiderDiagramLink and reports any failure through the messages object.
Imports System.Xml
Imports System.Math
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Editor
Imports etgw_100_92

Namespace RaldeLia
''' <summary>
''' The geoprocessing framework reaches every member only through IGPFunction, since all of them are
''' private interface implementations. It calls ParameterInfo, then Validate (possibly many times),
''' then Execute.
''' </summary>
Public Class LORBEVANSpiderLink
    Implements ESRI.ArcGIS.Geoprocessing.IGPFunction

    ''' <summary>
    ''' Scratch value reused by Validate and Execute for whichever parameter is currently being
    ''' read; it carries no meaning between calls.
    ''' </summary>
    Private pValue As IGPValue
    ''' <summary>
    ''' Holds the declared parameter template during Validate and the run's values during Execute.
    ''' </summary>
    Private pParamValues As IArray
    ''' <summary>
    ''' Created once in the constructor and used for unpacking, decoding, existence checks and
    ''' deletion in both Validate and Execute.
    ''' </summary>
    Private pGPUtilities As GPUtilities
    ''' <summary>
    ''' Recreated on every IsLicensed and Execute call rather than kept from one call to the next.
    ''' </summary>
    Private pETGWCore As ETGW_Core

#Region "IGPFunction Implementation"

    Public Sub New()
        pGPUtilities = New GPUtilitiesClass
    End Sub

    Private ReadOnly Property IGPFunction_DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            Return "ET GuidePoint Link"
        End Get
    End Property

    Private ReadOnly Property IGPFunction_FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            ' The tool's name object comes from GetFunctionObject for this fixed identifier.
            Dim pName As Integer = 102
            Return GetFunctionObject(pName)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            Return 6310
        End Get
    End Property

    Private ReadOnly Property IGPFunction_HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            ' The help file is resolved relative to the application's install directory, so it
            ' must ship in the ET GeoWizards\Help subfolder there.
            Return My.Application.Info.DirectoryPath + "\ET GeoWizards\Help\ETGW_Tools.CHM"
        End Get
    End Property

    Private ReadOnly Property IGPFunction_MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            Return "GPSpiderLink.xml"
        End Get
    End Property

    Private ReadOnly Property IGPFunction_Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            Return "LORBEVANSpiderLink"
        End Get
    End Property

    Private ReadOnly Property IGPFunction_DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            ' Returning Nothing leaves the framework to build its standard dialog from
            ' ParameterInfo.
            Return Nothing
        End Get
    End Property

    Private Function IGPFunction_GetRenderer(ByVal pParam As IGPParameter) As Object Implements IGPFunction.GetRenderer
        Return Nothing
    End Function

    Private Function IGPFunction_IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        pETGWCore = New ETGW_Core

        ' The tool reports itself licensed only when the core check returns exactly 101; any other
        ' result disables it.
        If pETGWCore.ET_Torbi(552988) = 101 Then Return True Else Return False
    End Function

    Private ReadOnly Property IGPFunction_ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            ' One control UID is shared by both ID-field parameters, so both get the same
            ' field-picker control.
            Dim pSelUID As UID = New UIDClass
            ' Any failure while building the array returns Nothing rather than a partial list.
            Try
                'field selection
                pSelUID.Value = gcCOLREFDSE
                Dim pParamArray As IArray = New ESRI.ArcGIS.esriSystem.Array
                Dim pParam As IGPParameterEdit = New GPParameterClass
                Dim pFCDomain As IGPFeatureClassDomain = New GPFeatureClassDomain
                ' Only point layers are accepted as the first input.
                pFCDomain.AddType(esriGeometryType.esriGeometryPoint)
                pParam.DataType = New GPFeatureLayerType
                pParam.Domain = CType(pFCDomain, IGPDomain)
                pParam.Value = New GPFeatureLayer
                pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParam.DisplayName = "GuidePoints"
                pParam.Enabled = True
                pParam.Name = "GPLayer"
                pParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pParamArray.Add(pParam)

                pParam = New GPParameterClass
                pParam.DataType = New FieldType
                Dim pFieldDomain As IGPFieldDomain = New GPFieldDomainClass
                ' Numeric and text fields are allowed as link IDs; the same set is repeated for
                ' the survey field below so both sides can hold matching key types.
                pFieldDomain.AddType(ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeDouble)
                pFieldDomain.AddType(ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeInteger)
                pFieldDomain.AddType(ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeSingle)
                pFieldDomain.AddType(ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeSmallInteger)
                pFieldDomain.AddType(ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeString)
                pParam.Domain = CType(pFieldDomain, IGPDomain)
                pParam.Value = New Field
                pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParam.DisplayName = "Link ID Field"
                pParam.Enabled = True
                ' The dependency fills the field list from the layer named GPLayer, so this string
                ' must stay in step with the first parameter's Name.
                pParam.AddDependency("GPLayer")
                pParam.Name = "GPField"
                pParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pParam.ControlCLSID = pSelUID
                pParamArray.Add(pParam)


                'layer to link
                pParam = New GPParameterClass
                ' No geometry domain is set here, so unlike the first input any feature layer type
                ' is accepted.
                pParam.DataType = New GPFeatureLayerType
                pParam.Value = New GPFeatureLayer
                pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParam.DisplayName = "SurveyFeatures"
                pParam.Enabled = True
                pParam.Name = "SurveyFeatures"
                pParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pParamArray.Add(pParam)

                pParam = New GPParameterClass
                pParam.DataType = New FieldType
                pFieldDomain = New GPFieldDomainClass
                pFieldDomain.AddType(ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeDouble)
                pFieldDomain.AddType(ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeInteger)
                pFieldDomain.AddType(ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeSingle)
                pFieldDomain.AddType(ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeSmallInteger)
                pFieldDomain.AddType(ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeString)
                pParam.Domain = CType(pFieldDomain, IGPDomain)
                pParam.Value = New Field
                pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParam.DisplayName = "Link ID Field"
                pParam.Enabled = True
                ' Field choices come from the SurveyFeatures layer; this parameter's own Name is
                ' taken from a shared constant rather than a literal.
                pParam.AddDependency("SurveyFeatures")
                pParam.Name = gcCOLREF2
                pParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pParam.ControlCLSID = pSelUID
                pParamArray.Add(pParam)

                pParam = New GPParameterClass
                ' The output is a new feature class whose schema Validate fills in from the point
                ' layer's fields.
                pParam.DataType = New DEFeatureClassType
                pParam.Value = New DEFeatureClass
                pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                pParam.DisplayName = "Output Spider Diagram Features"
                pParam.Enabled = True
                pParam.Name = "OutSpiderLines"
                pParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pParamArray.Add(pParam)

                'Boolean
                pParam = New GPParameterClass
                pParam.DataType = New GPBooleanType
                pParam.Value = New GPBoolean
                pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParam.DisplayName = "Create Feature Connections"
                pParam.Enabled = True
                pParam.Name = "CreateOLLinks"
                pParam.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                pParamArray.Add(pParam)

                'Boolean
                pParam = New GPParameterClass
                pParam.DataType = New GPBooleanType
                pParam.Value = New GPBoolean
                pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParam.DisplayName = "Search Linked Table"
                pParam.Enabled = True
                pParam.Name = "SearchTable"
                pParam.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                pParamArray.Add(pParam)

                'Search Radius
                pParam = New GPParameterClass
                pParam.DataType = New GPDoubleType 'Double type
                pParam.Value = New GPDouble
                pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParam.DisplayName = "Search Radius"
                pParam.Enabled = True
                pParam.Name = "SearchRadius"
                ' The radius is optional; when it is left empty, Execute's IsNumeric check fails
                ' and the distance becomes 0.
                pParam.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                pParamArray.Add(pParam)

                Return pParamArray
            Catch
                Return Nothing
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Runs the framework's standard checks first, then adds tool-specific checks per parameter
    ''' index and, for the output, builds its schema. It returns one message per parameter, with
    ''' errors replacing the defaults where a rule fails.
    ''' </summary>
    Private Function IGPFunction_Validate(ByVal paramvalues As IArray, ByVal updateValues As Boolean, ByVal envMgr As IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate
        Dim pFClass As IFeatureClass = Nothing
        Dim pMessage As IGPMessage
        Dim pGPMessages As IGPMessages
        Dim pGPParam, pGPValueTemp As IGPParameter
        Dim pInFeatureClass As IFeatureClass = Nothing

        pGPMessages = New GPMessages
        Dim sOutputDEType As String = String.Empty
        Try

            ' Built on first use so that InternalValidate has the declared parameters to compare
            ' against. Execute later overwrites this field with the run's values
            ' and clears it when it finishes.
            If Me.pParamValues Is Nothing Then Me.pParamValues = Me.IGPFunction_ParameterInfo

            ' InternalValidate returns one message per parameter; the loop below reads each
            ' message by the same index and may replace it.
            pGPMessages = pGPUtilities.InternalValidate(pParamValues, paramvalues, updateValues, True, envMgr)

            Dim iLoop As Integer
            For iLoop = 0 To pParamValues.Count - 1
                pGPParam = pParamValues.Element(iLoop)
                pGPValueTemp = paramvalues.Element(iLoop)
                ' Values may arrive wrapped in variables, so they are unpacked before any check.
                pValue = pGPUtilities.UnpackGPValue(pGPValueTemp)
                pMessage = pGPMessages.GetMessage(iLoop)

                ' Empty parameters keep whatever message InternalValidate already produced.
                If Not pValue.IsEmpty Then
                    Select Case iLoop
                        Case 0 'Layer
                            ' When the dataset is missing, control jumps to the label at the
                            ' loop's end, skipping the rest of this parameter's checks and leaving
                            ' InternalValidate's message in place.
                            If Not pGPUtilities.Exists(pValue) Then GoTo Err_Handler
                            Dim pName As String = pValue.GetAsText
                            ' Names containing gcPATH are converted with Path2Des, and the
                            ' converted text is set back on the unpacked value.
                            If pName.Contains(gcPATH) Then
                                pName = Path2Des(pName)
                                pValue.SetAsText(pName)
                            End If
                            ' pFClass is kept for the spatial-reference comparison in case 2; if
                            ' this layer is empty or missing, it stays Nothing and that comparison
                            ' is skipped.
                            pGPUtilities.DecodeFeatureLayer(pValue, pFClass, Nothing)

                        Case 1 'Field

                        Case 2 'Layer
                            If Not pGPUtilities.Exists(pValue) Then GoTo Err_Handler
                            Dim pName As String = pValue.GetAsText
                            If pName.Contains(gcPATH) Then
                                pName = Path2Des(pName)
                                Dim pGPMessage As IGPMessage = pValue.SetAsText(pName)
                            End If
                            pGPUtilities.DecodeFeatureLayer(pValue, pInFeatureClass, Nothing)
                            ' Both layers must have spatial references that CompareSpatRefIsEqual
                            ' accepts; a mismatch puts an error on the survey-layer parameter.
                            If Not pFClass Is Nothing Then
                                Dim pGeoDS As IGeoDataset
                                Dim pSpatRef1, pSpatRef2 As ISpatialReference
                                pGeoDS = CType(pFClass, IGeoDataset)
                                pSpatRef1 = pGeoDS.SpatialReference
                                pGeoDS = CType(pInFeatureClass, IGeoDataset)
                                pSpatRef2 = pGeoDS.SpatialReference
                                If Not CompareSpatRefIsEqual(pSpatRef1, pSpatRef2) Then
                                    pGPMessages.ReplaceError(iLoop, 2, gc_SpatialRefNotEqual)
                                    GoTo Err_Handler
                                End If
                            End If
                        Case 3 'Field
                            ' nothing
                        Case 4 'Output features

                            ' Despite the variable name, this holds the output dataset's name.
                            Dim pField As String = pValue.GetAsText
                            If pField.Contains(gcPATH) Then pField = Path2Des(pField)
                            ' An empty code skips schema building entirely. Only TPFS and TPFSD
                            ' lead to a schema; any other non-empty code puts an error on the
                            ' output parameter and stops the loop.
                            Dim pShFieldNameOut As String = GetShortFieldname(pField)
                            If pShFieldNameOut <> String.Empty Then
                                Dim pDEInputDataset As IDETable
                                Dim pGPValue As IGPValue
                                Dim pGPDEInfp As IGPParameter
                                ' The schema is taken from the first parameter's raw value,
                                ' independently of the case-0 result above.
                                pGPDEInfp = DirectCast(paramvalues.Element(0), IGPParameter)
                                pGPValue = pGPUtilities.UnpackGPValue(pGPDEInfp)
                                pDEInputDataset = pGPUtilities.DecodeDETable(pGPValue)

                                If Not pDEInputDataset Is Nothing Then
                                    Dim pDEFC As IDEFeatureClass = DirectCast(pDEInputDataset, IDEFeatureClass)
                                    Dim pFields As IFieldsEdit = DirectCast(pDEInputDataset.Fields, IFieldsEdit)
                                    ' The fields are cloned so that adding columns does not change
                                    ' the input dataset's own field collection.
                                    Dim pFieldClone As IClone = CType(pFields, IClone)
                                    Dim pFieldsEdit As IFieldsEdit = CType(pFieldClone.Clone, IFieldsEdit)
                                    Dim pReturnFields As IFields = Nothing
                                    If pShFieldNameOut = "TPFS" Then
                                        pReturnFields = GetPointFields(CType(pFieldsEdit, IFields))
                                    Else
                                        If pShFieldNameOut = "TPFSD" Then
                                            pReturnFields = GetPointFieldsD(CType(pFieldsEdit, IFields))
                                        Else
                                            pGPMessages.ReplaceError(iLoop, 2, pGPParam.DisplayName & gc_Unexpected_Field)
                                            Exit For
                                        End If
                                    End If
                                    ' If the helper returns Nothing, the unmodified clone is kept.
                                    If Not pReturnFields Is Nothing Then pFieldsEdit = CType(pReturnFields, IFieldsEdit)

                                    Dim pFieldIndex As Long
                                    ' Each of the next four columns is added only when absent, so
                                    ' repeated Validate calls never duplicate them. The code and
                                    ' two size columns are integers; the angle column is a double.
                                    pFieldIndex = pFieldsEdit.FindField(gcCOLREFCODE)
                                    If pFieldIndex = -1 Then
                                        Dim pFieldEdit As IFieldEdit = New Field
                                        pFieldEdit.Name = gcCOLREFCODE
                                        pFieldEdit.Type = esriFieldType.esriFieldTypeInteger
                                        pFieldsEdit.AddField(pFieldEdit)
                                    End If

                                    pFieldIndex = pFieldsEdit.FindField(COLREFSIZEX)
                                    If pFieldIndex = -1 Then
                                        Dim pFieldEdit As IFieldEdit = New Field
                                        pFieldEdit.Name = COLREFSIZEX
                                        pFieldEdit.Type = esriFieldType.esriFieldTypeInteger
                                        pFieldsEdit.AddField(pFieldEdit)
                                    End If

                                    pFieldIndex = pFieldsEdit.FindField(COLREFSIZEY)
                                    If pFieldIndex = -1 Then
                                        Dim pFieldEdit As IFieldEdit = New Field
                                        pFieldEdit.Name = COLREFSIZEY
                                        pFieldEdit.Type = esriFieldType.esriFieldTypeInteger
                                        pFieldsEdit.AddField(pFieldEdit)
                                    End If

                                    pFieldIndex = pFieldsEdit.FindField(COLREFANGLE)
                                    If pFieldIndex = -1 Then
                                        Dim pFieldEdit As IFieldEdit = New Field
                                        pFieldEdit.Name = COLREFANGLE
                                        pFieldEdit.Type = esriFieldType.esriFieldTypeDouble
                                        pFieldsEdit.AddField(pFieldEdit)
                                    End If

                                    Dim pOutValue As IGPValue
                                    ' The output value is cloned, set to polyline, given the new
                                    ' fields and packed back into the parameter, so the output
                                    ' schema is visible before the tool runs.
                                    pFieldClone = CType(pValue, IClone)
                                    pOutValue = CType(pFieldClone.Clone, IGPValue)
                                    pDEFC = CType(pOutValue, IDEFeatureClass)
                                    pDEFC.ShapeType = esriGeometryType.esriGeometryPolyline
                                    pDEInputDataset = CType(pDEFC, IDETable)
                                    pDEInputDataset.Fields = pFieldsEdit
                                    pOutValue = CType(pDEInputDataset, IGPValue)
                                    pGPUtilities.PackGPValue(pOutValue, pGPValueTemp)
                                Else
                                    ' When the input cannot be decoded as a table, checks on the
                                    ' remaining parameters stop and the messages gathered so far
                                    ' are returned.
                                    Exit For
                                End If
                            End If
                        Case 5, 6
                            ' nothing
                        Case 7
                            ' Zero passes and only negatives are flagged. Non-numeric text makes
                            ' CDbl throw, and the Catch below turns that into a general error.
                            If CDbl(pValue.GetAsText) < 0 Then
                                pGPMessages.ReplaceError(iLoop, 2, pGPParam.DisplayName & gc_MustBePositive)
                            End If

                    End Select

                End If
' Target of the GoTo jumps above. It sits inside the loop, so the next parameter is still checked.
Err_Handler:
            Next
            Return pGPMessages
        Catch
            ' In an unstructured Catch, VB sets the Err object, so Err.Description carries the
            ' exception's message.
            pGPMessages.AddError(2, gcERRORDESCR1 & Err.Description & gcERRORDESCR2)
            Return pGPMessages
        End Try

    End Function

    ''' <summary>
    ''' Reads the eight parameters by position, unpacking each from a variable where needed, and
    ''' passes them to SpiderDiagramLink. Success or failure is reported only through message.
    ''' </summary>
    Private Sub IGPFunction_Execute(ByVal paramvalues As IArray, ByVal trackcancel As ITrackCancel, ByVal envMgr As IGPEnvironmentManager, ByVal message As IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute
        Dim pGeoProcSett As IGeoProcessorSettings
        Dim pFClassIn As IFeatureClass = Nothing
        Dim pDEFC As IFeatureClass
        Dim pOutName, pStrFieldFrom, pStrFieldTo As String
        Dim bCreateOLLinks, bSearchTable As Boolean
        Dim dSearchDistance As Double
        Dim pGPPARAM As IGPParameter
        Dim pGPBool As IGPBoolean
        Dim pLinkFClass As IFeatureClass = Nothing

        Try

            pETGWCore = New ETGW_Core
            ' pParamValues now holds this run's values; Finally clears it, so a later Validate
            ' rebuilds the declared template.
            pParamValues = paramvalues
            pGPPARAM = pParamValues.Element(0)
            pValue = pGPPARAM.Value
            Dim pGPVariable As IGPVariable = TryCast(pValue, ESRI.ArcGIS.Geodatabase.IGPVariable)
            If Not pGPVariable Is Nothing Then
                pValue = pGPUtilities.UnpackGPValue(pValue)
            End If
            ' Decodes the point layer into pFClassIn. The two ID fields are passed to the core
            ' only as their text names.
            pGPUtilities.DecodeFeatureLayer(pValue, pFClassIn, Nothing)

            pGPPARAM = pParamValues.Element(1)
            pValue = pGPPARAM.Value
            If TypeOf (pValue) Is IGPVariable Then pValue = pGPUtilities.UnpackGPValue(pValue)
            pStrFieldFrom = pValue.GetAsText

            pGPPARAM = pParamValues.Element(2)
            pValue = pGPPARAM.Value
            Dim pGPVariableTemp As IGPVariable = TryCast(pValue, ESRI.ArcGIS.Geodatabase.IGPVariable)
            If Not pGPVariableTemp Is Nothing Then
                pValue = pGPUtilities.UnpackGPValue(pValue)
            End If
            pGPUtilities.DecodeFeatureLayer(pValue, pLinkFClass, Nothing)

            pGPPARAM = pParamValues.Element(3)
            pValue = pGPPARAM.Value
            Dim pGPVariableA As IGPVariable = TryCast(pValue, ESRI.ArcGIS.Geodatabase.IGPVariable)
            If Not pGPVariableA Is Nothing Then
                pValue = pGPUtilities.UnpackGPValue(pValue)
            End If
            pStrFieldTo = pValue.GetAsText

            pGPPARAM = pParamValues.Element(4)
            pValue = pGPPARAM.Value
            Dim pGPVariableB As IGPVariable = TryCast(pValue, ESRI.ArcGIS.Geodatabase.IGPVariable)
            If Not pGPVariableB Is Nothing Then
                pValue = pGPUtilities.UnpackGPValue(pValue)
            End If
            pOutName = pValue.GetAsText

            ' The overwrite check runs before the optional parameters are read, so an existing
            ' output with overwrite off ends the run with a single error.
            pGeoProcSett = CType(envMgr, IGeoProcessorSettings)
            If pGPUtilities.Exists(pValue) Then
                If pGeoProcSett.OverwriteOutput Then
                    message.AddWarning(pOutName & gcOUTPUTOVERWRITE)
                    ' The old output is deleted here, before the core runs, so a later failure
                    ' leaves no output at all.
                    pGPUtilities.Delete(pValue)
                Else
                    message.AddError(2, pOutName & gcOUTPUTALREADYEXISTS)
                    Exit Sub
                End If
            End If
            'createOLLinks
            pGPPARAM = pParamValues.Element(5)
            pValue = pGPPARAM.Value
            Dim pGPVariableC As IGPVariable = TryCast(pValue, ESRI.ArcGIS.Geodatabase.IGPVariable)
            If Not pGPVariableC Is Nothing Then
                pValue = pGPUtilities.UnpackGPValue(pValue)
            End If
            ' CType throws if the value is not a GPBoolean, and the Catch below reports that as a
            ' generation error.
            pGPBool = CType(pValue, IGPBoolean)
            bCreateOLLinks = pGPBool.Value
            'is linked table to be searched
            pGPPARAM = pParamValues.Element(6)
            pValue = pGPPARAM.Value
            If TypeOf (pValue) Is IGPVariable Then pValue = pGPUtilities.UnpackGPValue(pValue)
            pGPBool = CType(pValue, IGPBoolean)
            bSearchTable = pGPBool.Value

            pGPPARAM = pParamValues.Element(7)
            pValue = pGPPARAM.Value
            Dim pGPVariableD As IGPVariable = TryCast(pValue, ESRI.ArcGIS.Geodatabase.IGPVariable)
            If Not pGPVariableD Is Nothing Then
                pValue = pGPUtilities.UnpackGPValue(pValue)
            End If
            ' For example, the text 25.5 gives a distance of 25.5, while an empty or non-numeric
            ' radius silently gives 0.
            If IsNumeric(pValue.GetAsText) Then
                dSearchDistance = CDbl(pValue.GetAsText)
            Else
                dSearchDistance = 0
            End If

            Dim sMessage As String = String.Empty
            ' The core fills sMessage, which is added to the error only when the result is
            ' Nothing; the returned feature class is not used further here.
            pDEFC = pETGWCore.SpiderDiagramLink(pFClassIn, pStrFieldFrom, pLinkFClass, pStrFieldTo, pOutName, bCreateOLLinks, bSearchTable, dSearchDistance, sMessage)
            If pDEFC Is Nothing Then
                message.AddError(2, "Error in function ETGW_SpiderDiagramLink ! " & sMessage)
                Exit Sub
            End If

        Catch
            message.AddError(2, "Error in Generating Spider Link Features: " & Err.Description)
            Exit Sub
        Finally
            ' Runs on every exit path, including the early Exit Sub calls.
            pParamValues = Nothing
        End Try


    End Sub
#End Region
End Class
End Namespace
