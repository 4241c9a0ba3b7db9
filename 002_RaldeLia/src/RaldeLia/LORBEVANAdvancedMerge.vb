' Defines a geoprocessing tool that hands two polygon feature layers, an output name, a choice
' string and a distance to the core component's AdvancedMerge routine. The framework reads
' ParameterInfo for the tool's five parameters, calls Validate repeatedly while the user edits
' them, and calls Execute once to run. Validate unpacks each value by position, defaults the
' distance from the first layer's tolerance, compares the second layer's spatial reference with
' the first, shapes the output schema and range-checks the distance. Execute reads the same five
' positions, applies the overwrite setting to an existing output and maps the choice text to a
' numeric strictness. The parameter order built in ParameterInfo is relied on by index in both
' Validate and Execute, so any reordering must be made in all three.
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.DataSourcesGDB
Imports System.Windows.Forms

Namespace RaldeLia
''' <summary>
''' Implements IGPFunction, so every member here is reached through the geoprocessing framework
''' rather than called directly by other code in this document.
''' </summary>
Public Class LORBEVANAdvancedMerge
    Implements ESRI.ArcGIS.Geoprocessing.IGPFunction

#Region "Function Methods"
    ''' <summary>
    ''' Holds the most recently unpacked parameter value; Validate and Execute both overwrite it on
    ''' each parameter, so it carries no meaning between calls.
    ''' </summary>
    Private pGPvalue As ESRI.ArcGIS.Geodatabase.IGPValue
    Private gpUtils As ESRI.ArcGIS.Geoprocessing.GPUtilities
    ''' <summary>
    ''' Created afresh by IsLicensed and again at the start of Execute, so Execute does not depend
    ''' on IsLicensed having run first.
    ''' </summary>
    Private m_core As ETGW_100_92.ETGW_Core

    Public Sub New()
        gpUtils = New ESRI.ArcGIS.Geoprocessing.GPUtilities
    End Sub

    Public ReadOnly Property DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            Return StringTable.GetString(21616)
        End Get
    End Property

    Public ReadOnly Property FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            ' Function names are looked up by a fixed index, so this tool's index must not collide
            ' with another tool's.
            Return DirectCast(FunctionNames.GetFunctionName(54), ESRI.ArcGIS.esriSystem.IName)
        End Get
    End Property

    Public ReadOnly Property HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            Return 4050
        End Get
    End Property

    Public ReadOnly Property HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            Return My.Application.Info.DirectoryPath & StringTable.GetString(46447)
        End Get
    End Property

    Public ReadOnly Property MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            Return StringTable.GetString(96894)
        End Get
    End Property

    Public ReadOnly Property Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            Return StringTable.GetString(3783)
        End Get
    End Property

    ''' <summary>
    ''' Returning Nothing makes the framework show its standard dialog built from ParameterInfo.
    ''' </summary>
    Public ReadOnly Property DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' No custom renderer is supplied for any parameter, so outputs draw with the framework
    ''' defaults.
    ''' </summary>
    Public Function GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
        Return Nothing
    End Function

    ''' <summary>
    ''' The license answer rests solely on the core component's return value: exactly 101 means
    ''' licensed and any other value, including an error code, disables the tool.
    ''' </summary>
    Public Function IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        m_core = New ETGW_100_92.ETGW_Core
        If m_core.ET_Torbi(552988) = 101 Then
            Return True
        Else
            Return False
        End If
    End Function




    ''' <summary>
    ''' Builds a fresh parameter array on every read; index 0 is the first polygon layer, 1 the
    ''' second polygon layer, 2 the output feature class, 3 a choice string, 4 a distance as a
    ''' double.
    ''' </summary>
    Public ReadOnly Property ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get

            Try
                Dim parameters As ESRI.ArcGIS.esriSystem.IArray
                parameters = New ESRI.ArcGIS.esriSystem.Array
                Dim inParam1 As ESRI.ArcGIS.Geoprocessing.IGPParameterEdit
                inParam1 = New ESRI.ArcGIS.Geoprocessing.GPParameter
                Dim inFDEdom1 As ESRI.ArcGIS.Geoprocessing.IGPFeatureClassDomain
                inFDEdom1 = New ESRI.ArcGIS.Geoprocessing.GPFeatureClassDomain
                ' Restricting the domain to polygons makes the framework reject line or point
                ' layers before Validate ever sees them.
                inFDEdom1.AddType(ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPolygon)
                inParam1.DataType = New ESRI.ArcGIS.Geoprocessing.GPFeatureLayerType
                inParam1.Domain = inFDEdom1
                inParam1.Value = New ESRI.ArcGIS.Geoprocessing.GPFeatureLayer

                inParam1.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                inParam1.DisplayName = StringTable.GetString(67215)
                inParam1.Name = StringTable.GetString(67242)
                inParam1.Enabled = True
                inParam1.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeRequired
                parameters.Add(inParam1)

                Dim sourceLayerParamEdit2 As ESRI.ArcGIS.Geoprocessing.IGPParameterEdit
                sourceLayerParamEdit2 = New ESRI.ArcGIS.Geoprocessing.GPParameter


                Dim inFDEdom2 As ESRI.ArcGIS.Geoprocessing.IGPFeatureClassDomain
                inFDEdom2 = New ESRI.ArcGIS.Geoprocessing.GPFeatureClassDomain
                inFDEdom2.AddType(ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPolygon)
                sourceLayerParamEdit2.DataType = New ESRI.ArcGIS.Geoprocessing.GPFeatureLayerType
                sourceLayerParamEdit2.Domain = inFDEdom2
                sourceLayerParamEdit2.Value = New ESRI.ArcGIS.Geoprocessing.GPFeatureLayer
                sourceLayerParamEdit2.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput

                sourceLayerParamEdit2.DisplayName = StringTable.GetString(80792)
                sourceLayerParamEdit2.Enabled = True
                sourceLayerParamEdit2.Name = StringTable.GetString(80819)
                sourceLayerParamEdit2.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeRequired
                ' Index 1 is declared exactly like index 0, so both inputs accept only polygon
                ' feature layers and both are required.
                parameters.Add(sourceLayerParamEdit2)

                Dim paramEdit As ESRI.ArcGIS.Geoprocessing.IGPParameterEdit
                paramEdit = New ESRI.ArcGIS.Geoprocessing.GPParameter
                Dim featureClassOutType As ESRI.ArcGIS.Geodatabase.IGPDataType
                featureClassOutType = New ESRI.ArcGIS.Geodatabase.DEFeatureClassType
                paramEdit.DataType = featureClassOutType
                ' An empty DEFeatureClass value is given so Validate can later clone it and set
                ' its fields and shape type to describe the output.
                paramEdit.Value = New ESRI.ArcGIS.Geodatabase.DEFeatureClass()
                paramEdit.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionOutput
                paramEdit.DisplayName = StringTable.GetString(67611)
                paramEdit.Name = StringTable.GetString(67652)
                paramEdit.Enabled = True
                paramEdit.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeRequired
                parameters.Add(paramEdit)

                paramEdit = New ESRI.ArcGIS.Geoprocessing.GPParameter
                paramEdit.DataType = New ESRI.ArcGIS.Geoprocessing.GPStringType
                paramEdit.Value = New ESRI.ArcGIS.Geoprocessing.GPString
                paramEdit.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                paramEdit.DisplayName = StringTable.GetString(96939)
                paramEdit.Enabled = True
                paramEdit.Name = StringTable.GetString(96968)
                paramEdit.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeRequired
                ' The coded-value domain limits index 3 to four strings, each used as both its
                ' code and its display text, so the framework's own validation rejects anything
                ' else.
                Dim fieldTestVals As ESRI.ArcGIS.Geodatabase.IGPCodedValueDomain
                fieldTestVals = New ESRI.ArcGIS.Geoprocessing.GPCodedValueDomain
                fieldTestVals.AddStringCode(StringTable.GetString(10590), StringTable.GetString(10590))
                fieldTestVals.AddStringCode(StringTable.GetString(96997), StringTable.GetString(96997))
                fieldTestVals.AddStringCode(StringTable.GetString(97004), StringTable.GetString(97004))
                fieldTestVals.AddStringCode(StringTable.GetString(97021), StringTable.GetString(97021))

                paramEdit.Domain = fieldTestVals
                parameters.Add(paramEdit)

                paramEdit = New ESRI.ArcGIS.Geoprocessing.GPParameter
                ' Index 4 is a plain double with no domain; its sign and magnitude are checked by
                ' hand in Validate.
                paramEdit.DataType = New ESRI.ArcGIS.Geoprocessing.GPDoubleType
                paramEdit.Value = New ESRI.ArcGIS.Geoprocessing.GPDouble
                paramEdit.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                paramEdit.DisplayName = StringTable.GetString(79446)
                paramEdit.Enabled = True
                paramEdit.Name = StringTable.GetString(79477)
                paramEdit.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeRequired
                parameters.Add(paramEdit)

                Return parameters
            Catch

                ' Any failure while building parameters yields Nothing, which leaves the framework
                ' without a parameter list for the tool.
                Return Nothing
            End Try
        End Get
    End Property

    'Methods - intrinsic to geoprocessing tool.  
    Private [paramArray] As ESRI.ArcGIS.esriSystem.IArray

    ''' <summary>
    ''' Runs the framework's standard checks first, then walks the parameters in index order adding
    ''' tool-specific errors, warnings and default values; the order matters because later indices
    ''' reuse the feature class and tolerance found at index 0.
    ''' </summary>
    Public Function Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate
        Dim Xcorr As Double
        Dim FClass As ESRI.ArcGIS.Geodatabase.IFeatureClass = Nothing
        Dim aFClass As ESRI.ArcGIS.Geodatabase.IFeatureClass = Nothing
        Dim queryFilter As ESRI.ArcGIS.Geodatabase.IQueryFilter
        Dim message As ESRI.ArcGIS.Geodatabase.IGPMessage
        Dim gpMessages As ESRI.ArcGIS.Geodatabase.IGPMessages
        Dim v_Param1 As ESRI.ArcGIS.Geoprocessing.IGPParameter
        Dim gp_Param1 As ESRI.ArcGIS.Geoprocessing.IGPParameter
        Dim x As Integer
        gpMessages = New ESRI.ArcGIS.Geodatabase.GPMessages
        Try
            ' The parameter definitions are built once and kept in paramArray for later
            ' validations.
            If [paramArray] Is Nothing Then [paramArray] = Me.ParameterInfo
            ' InternalValidate produces one message per parameter in the same order as paramArray,
            ' which is why GetMessage and ReplaceError below use the loop index.
            gpMessages = CType(gpUtils.InternalValidate([paramArray], paramvalues, updateValues, True, envMgr), ESRI.ArcGIS.Geodatabase.IGPMessages)
            For x = 0 To [paramArray].Count - 1
                v_Param1 = CType([paramArray].Element(x), ESRI.ArcGIS.Geoprocessing.IGPParameter)
                ' paramvalues is assumed to have the same count and order as paramArray; a shorter
                ' array would raise an error caught at the end of the method.
                gp_Param1 = CType(paramvalues.Element(x), ESRI.ArcGIS.Geoprocessing.IGPParameter)
                pGPvalue = gpUtils.UnpackGPValue(gp_Param1)
                message = gpMessages.GetMessage(x)

                ' Empty parameters are skipped rather than flagged, since the required-parameter
                ' check was already done by InternalValidate.
                If pGPvalue.IsEmpty = True Then GoTo hell1

                Select Case x
                    Case 0
                        ' A layer that does not exist is skipped here, which also leaves FClass
                        ' and Xcorr unset for the later indices.
                        If gpUtils.Exists(pGPvalue) = False Then GoTo hell1
                        Dim filePath As String = pGPvalue.GetAsText
                        ' Paths containing the checked text are rewritten by FixQuotes and written
                        ' back into the parameter value before the layer is decoded.
                        If filePath.Contains(StringTable.GetString(41678)) = True Then
                            filePath = GPHelpers.FixQuotes(filePath)
                            message = pGPvalue.SetAsText(filePath)
                        End If


                        queryFilter = Nothing
                        gpUtils.DecodeFeatureLayer(pGPvalue, FClass, queryFilter)
                        ' Xcorr holds the first layer's default tolerance and is the reference for
                        ' the distance checks at index 4; if index 0 was skipped it stays 0 and
                        ' those ratio checks are bypassed.
                        Xcorr = SpatialHelpers.GetDefaultTolerance(FClass)

                        Dim gpParm3 As ESRI.ArcGIS.Geoprocessing.IGPParameter
                        gpParm3 = CType(paramvalues.Element(4), ESRI.ArcGIS.Geoprocessing.IGPParameter)
                        ' The default distance is filled in only while the user has not changed
                        ' index 4, so a typed value is never overwritten on later validations.
                        If gpParm3.Altered = False Then
                            Dim ClusterDist As ESRI.ArcGIS.Geodatabase.IGPValue
                            ClusterDist = gpUtils.UnpackGPValue(gpParm3)
                            message = ClusterDist.SetAsText(Xcorr.ToString(StringTable.GetString(79784)))
                            ' After packing the new distance, messages are rebuilt from
                            ' InternalValidate so that index 4's message reflects the default
                            ' rather than the previous empty value.
                            gpUtils.PackGPValue(ClusterDist, gpParm3)
                            'Reevaluate gpMessages
                            gpMessages = CType(gpUtils.InternalValidate([paramArray], paramvalues, updateValues, True, envMgr), ESRI.ArcGIS.Geodatabase.IGPMessages)
                        End If

                    Case 1
                        If gpUtils.Exists(pGPvalue) = False Then GoTo hell1
                        Dim filePath As String = pGPvalue.GetAsText
                        If filePath.Contains(StringTable.GetString(41678)) = True Then
                            filePath = GPHelpers.FixQuotes(filePath)
                            message = pGPvalue.SetAsText(filePath)
                        End If

                        queryFilter = Nothing
                        ' The second layer is decoded into aFClass so its spatial reference can be
                        ' compared with the first.
                        gpUtils.DecodeFeatureLayer(pGPvalue, aFClass, queryFilter)

                        ' The comparison only happens when index 0 produced a feature class in
                        ' this same pass; otherwise the second layer is accepted without a
                        ' projection check.
                        If FClass IsNot Nothing Then
                            'Check the projection of the layer(compare with base layer)
                            Dim vDS As ESRI.ArcGIS.Geodatabase.IGeoDataset = FClass
                            Dim vSR As ESRI.ArcGIS.Geometry.ISpatialReference = vDS.SpatialReference
                            Dim aDS As ESRI.ArcGIS.Geodatabase.IGeoDataset = aFClass
                            Dim aSR As ESRI.ArcGIS.Geometry.ISpatialReference = aDS.SpatialReference

                            ' A mismatch replaces index 1's message with an error, which blocks
                            ' the tool from running until both layers share a spatial reference.
                            If SpatialHelpers.SameSpatialReference(vSR, aSR) = False Then
                                gpMessages.ReplaceError(x, 2, StringTable.GetString(79791))

                            End If
                        End If


                    Case 2
                        'Test for bad chars in name 
                        Dim tablename As String = pGPvalue.GetAsText

                        If tablename.Contains(StringTable.GetString(41678)) = True Then
                            tablename = GPHelpers.FixQuotes(tablename)
                        End If

                        ' GetOutputType derives the output format from the path text; an empty
                        ' result means the format cannot be determined and schema shaping is
                        ' skipped.
                        Dim fileName As String = GPHelpers.GetOutputType(tablename)

                        If fileName = String.Empty Then GoTo hell1

                        'Modify output Schema
                        Dim pTabParam, pTabOutput As ESRI.ArcGIS.Geodatabase.IGPValue

                        'get field based on schematype
                        Dim tableFields As ESRI.ArcGIS.Geodatabase.IFields

                        'Get requested schema to create output with
                        pTabParam = gpUtils.UnpackGPValue(paramvalues.Element(0))
                        Dim pDETable As ESRI.ArcGIS.Geodatabase.IDETable
                        ' The schema source is the first input parameter decoded as a data element
                        ' table; if it cannot be decoded the loop ends and indices 3 and 4 get no
                        ' custom checks.
                        pDETable = gpUtils.DecodeDETable(pTabParam)
                        If pDETable Is Nothing Then
                            Exit For
                        End If

                        Dim tableEdit As ESRI.ArcGIS.Geodatabase.IDEFeatureClass = pDETable
                        Dim tableFieldsEdit As ESRI.ArcGIS.Geodatabase.IFieldsEdit = pDETable.Fields
                        ' The field set is cloned so that preparing the output schema never edits
                        ' the first input's own field collection.
                        Dim Target_Fields As ESRI.ArcGIS.Geodatabase.IFieldsEdit = CType(CType(tableFieldsEdit, ESRI.ArcGIS.esriSystem.IClone).Clone, ESRI.ArcGIS.Geodatabase.IFieldsEdit)
                        tableFields = Nothing
                        Dim sourceFields As ESRI.ArcGIS.Geodatabase.IFields

                        'decode table
                        Select Case fileName
                            ' Each recognised output format gets its own field preparation; any
                            ' other format adds an error to the output parameter and ends the
                            ' loop.
                            Case StringTable.GetString(41110)
                                sourceFields = Target_Fields
                                tableFields = GPHelpers.PrepareFieldsA(sourceFields)
                            Case StringTable.GetString(41129)
                                sourceFields = Target_Fields
                                tableFields = GPHelpers.PrepareFieldsB(sourceFields)
                            Case Else
                                gpMessages.ReplaceError(x, 2, v_Param1.DisplayName & StringTable.GetString(68409))
                                Exit For
                        End Select


                        ' If a preparation routine returns Nothing, the untouched clone of the
                        ' input fields is used instead.
                        If tableFields IsNot Nothing Then
                            Target_Fields = CType(tableFields, ESRI.ArcGIS.Geodatabase.IFieldsEdit)
                        End If

                        'add field info to table
                        'addfields to target table
                        Dim idx As Long = Target_Fields.FindField(StringTable.GetString(69028))

                        ' The integer field is added only when absent, so repeated validations or
                        ' inputs that already carry it do not produce a duplicate field.
                        If idx = -1 Then
                            Dim field1 As ESRI.ArcGIS.Geodatabase.IFieldEdit = New ESRI.ArcGIS.Geodatabase.Field
                            field1.Name = StringTable.GetString(69028)
                            field1.Type = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeInteger
                            Target_Fields.AddField(field1)
                        End If


                        'modify output
                        pTabOutput = CType(CType(pGPvalue, ESRI.ArcGIS.esriSystem.IClone).Clone, ESRI.ArcGIS.Geodatabase.IGPValue)
                        ' The output value is cloned before editing so the user's original
                        ' parameter value is replaced only by the PackGPValue call below.
                        Dim Options1 As ESRI.ArcGIS.Geodatabase.IDEFeatureClass
                        Options1 = pTabOutput
                        ' The output is always declared as polygon, matching the polygon-only
                        ' domains on both inputs.
                        Options1.ShapeType = ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPolygon
                        pDETable = Options1
                        pDETable.Fields = Target_Fields
                        pTabOutput = pDETable

                        ' Packing the edited clone into the output parameter lets downstream tools
                        ' in a model see the expected fields and shape type before Execute runs.
                        gpUtils.PackGPValue(pTabOutput, gp_Param1)
                    ' Index 3 needs no extra checks because its coded-value domain is enforced by
                    ' InternalValidate.
                    Case 3
                    Case 4
                        ' A non-numeric distance throws here and is reported by the Catch block as
                        ' a general validation error.
                        Dim myvar As Double = CDbl(pGPvalue.GetAsText)
                        ' Negative distances are errors and zero only a warning; other checks
                        ' compare against Xcorr, testing the 100000-times bound before the
                        ' 1000-times bound so the stronger warning wins. With Xcorr 0.001: 150
                        ' exceeds 100 and gets the first warning, 2 exceeds 1 but not 100 and gets
                        ' the last, and 0.000005 is below 0.00001 and gets the too-small warning.
                        If myvar < 0 Then
                            gpMessages.ReplaceError(x, 2, v_Param1.DisplayName & StringTable.GetString(72892))
                        ElseIf myvar = 0 Then
                            gpMessages.ReplaceWarning(x, StringTable.GetString(79964))
                        ElseIf myvar > Xcorr * 100000 And Xcorr <> 0 Then
                            gpMessages.ReplaceWarning(x, StringTable.GetString(80091))
                        ElseIf myvar < Xcorr / 100 And Xcorr <> 0 Then
                            gpMessages.ReplaceWarning(x, StringTable.GetString(80253))
                        ElseIf myvar > Xcorr * 1000 And Xcorr <> 0 Then
                            gpMessages.ReplaceWarning(x, StringTable.GetString(80411))
                        End If
                End Select
' Jump target that moves straight on to the next parameter without further checks.
hell1:
            Next x
        Catch
            ' Any exception during the loop adds one error around the exception description
            ' instead of per-parameter messages.
            gpMessages.AddError(2, StringTable.GetString(67432) & Err.Description & StringTable.GetString(67439))
        End Try

        ' Returns the messages even after an error so the framework can show which parameters
        ' failed.
        Return gpMessages
    End Function


    'Execute code
    Public Sub Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute
        'begin of module.
        Try

            'Make a new ETGW toolset
            m_core = New ETGW_100_92.ETGW_Core

            ' Execute reads values straight from the passed array; the paramArray field used by
            ' Validate is not consulted here.
            Dim [paramArray] As ESRI.ArcGIS.esriSystem.IArray = paramvalues

            Dim outTable As ESRI.ArcGIS.Geodatabase.IFeatureClass
            Dim FClass1 As ESRI.ArcGIS.Geodatabase.IFeatureClass = Nothing
            Dim FClass2 As ESRI.ArcGIS.Geodatabase.IFeatureClass = Nothing
            Dim queryFilter As ESRI.ArcGIS.Geodatabase.IQueryFilter
            Dim inParam As ESRI.ArcGIS.Geoprocessing.IGPParameter

            'Acquire parameters
            inParam = CType([paramArray].Element(0), ESRI.ArcGIS.Geoprocessing.IGPParameter)
            pGPvalue = inParam.Value
            ' Values from model variables are unpacked first so decoding and GetAsText see the
            ' underlying data rather than the variable wrapper.
            If TypeOf pGPvalue Is ESRI.ArcGIS.Geodatabase.IGPVariable Then
                pGPvalue = gpUtils.UnpackGPValue(pGPvalue)
            End If

            'Decode the feature layer
            queryFilter = Nothing
            ' DecodeFeatureLayer fills FClass1 through its ByRef argument; the query filter it may
            ' return is not passed on to AdvancedMerge.
            gpUtils.DecodeFeatureLayer(pGPvalue, FClass1, queryFilter)

            'Acquire other parameters
            inParam = CType([paramArray].Element(1), ESRI.ArcGIS.Geoprocessing.IGPParameter)
            pGPvalue = inParam.Value
            If TypeOf pGPvalue Is ESRI.ArcGIS.Geodatabase.IGPVariable Then
                pGPvalue = gpUtils.UnpackGPValue(pGPvalue)
            End If
            'Decode the feature layer
            queryFilter = Nothing
            gpUtils.DecodeFeatureLayer(pGPvalue, FClass2, queryFilter)

            inParam = CType([paramArray].Element(2), ESRI.ArcGIS.Geoprocessing.IGPParameter)
            pGPvalue = inParam.Value
            If TypeOf pGPvalue Is ESRI.ArcGIS.Geodatabase.IGPVariable Then
                pGPvalue = gpUtils.UnpackGPValue(pGPvalue)
            End If
            Dim str_nOutTable As String
            ' The output's text path is passed on to AdvancedMerge and also used in the overwrite
            ' messages below.
            str_nOutTable = pGPvalue.GetAsText

            Dim geoProcessorsettings As ESRI.ArcGIS.Geoprocessing.IGeoProcessorSettings
            geoProcessorsettings = CType(envMgr, ESRI.ArcGIS.Geoprocessing.IGeoProcessorSettings)

            ' An existing output is deleted only when the overwrite setting allows it; otherwise
            ' the run stops with an error before any work is done.
            If gpUtils.Exists(pGPvalue) = True Then
                If geoProcessorsettings.OverwriteOutput = True Then
                    message.AddWarning(str_nOutTable & StringTable.GetString(68571))
                    gpUtils.Delete(pGPvalue)
                Else
                    message.AddError(2, str_nOutTable & StringTable.GetString(68634))
                    Exit Sub
                End If
            End If


            Dim CleanField As String

            inParam = CType([paramArray].Element(3), ESRI.ArcGIS.Geoprocessing.IGPParameter)
            pGPvalue = inParam.Value
            If TypeOf pGPvalue Is ESRI.ArcGIS.Geodatabase.IGPVariable Then
                pGPvalue = gpUtils.UnpackGPValue(pGPvalue)
            End If
            ' The choice string read here is matched, upper-cased, against the table entries below
            ' to choose a strictness.
            CleanField = pGPvalue.GetAsText

            Dim cluster_dist As Double

            inParam = CType([paramArray].Element(4), ESRI.ArcGIS.Geoprocessing.IGPParameter)
            pGPvalue = inParam.Value

            If TypeOf pGPvalue Is ESRI.ArcGIS.Geodatabase.IGPVariable Then
                pGPvalue = gpUtils.UnpackGPValue(pGPvalue)
            End If
            ' Validate has already rejected non-numeric text, but a failure here still ends in the
            ' Catch block's error.
            cluster_dist = CDbl(pGPvalue.GetAsText)

            'Set strictness method
            Dim strictness As Short

            ' Maps the upper-cased choice text to strictness -1, 0, 1 or 2; text matching none of
            ' the cases leaves strictness at its default of 0.
            Select Case UCase(CleanField)
                Case StringTable.GetString(97030)
                    strictness = -1
                Case StringTable.GetString(97041)
                    strictness = 0
                Case StringTable.GetString(97048)
                    strictness = 1
                Case StringTable.GetString(97065)
                    strictness = 2

            End Select

            ' Receives the core component's description of a failure through the ByRef argument of
            ' AdvancedMerge.
            Dim returnstr As String = String.Empty

            ' All decoded inputs are handed to the core component, which is given only the output
            ' path and returns the created feature class.
            outTable = m_core.AdvancedMerge(FClass1, FClass2, str_nOutTable, cluster_dist, strictness, returnstr)
            ' A Nothing result is the only failure signal checked; the returned text is appended
            ' to the error so the user sees the core component's reason.
            If outTable Is Nothing Then
                message.AddError(2, StringTable.GetString(97074) & returnstr)
                Exit Sub
            End If


        Catch
            ' Any exception, including bad casts or decoding failures above, ends the run with a
            ' single error carrying the exception description.
            message.AddError(2, StringTable.GetString(97165) & Err.Description)

        End Try

    End Sub
#End Region

End Class
End Namespace
