' Defines a geoprocessing tool that takes a polyline layer, a second feature layer, an output path
' and an optional snap distance, and passes them to the external core object's SplitPolylineLayer,
' which produces the output feature class. ParameterInfo defines four parameters at fixed indexes,
' and Validate and Execute both read them by those indexes, so reordering the array breaks both.
' Validate walks the parameters in index order and carries state forward: the feature class
' decoded at index 0 is needed at index 1, and the point-layer flag set at index 1 is read at
' index 3. Execute decodes the same values, handles an existing output and then clears the shared
' parameter array.
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.esriSystem

Imports ETGW = etgw_100_92

Namespace RaldeLia

''' <summary>
''' Each member below is reached only through the IGPFunction interface, because every
''' implementation is private or named after its interface member.
''' </summary>
Public Class LORBEVANSplitPolylines
    Implements IGPFunction
    ''' <summary>
    ''' Holds the most recently unpacked parameter value. Validate and Execute overwrite it for each
    ''' parameter, so it carries nothing meaningful from one call to the next.
    ''' </summary>
    Private pEnumGPParam As IGPValue
    ''' <summary>
    ''' Validate fills this lazily from ParameterInfo. Execute overwrites it with the runtime values
    ''' array and clears it when it finishes.
    ''' </summary>
    Private [paramArray] As IArray
    ''' <summary>
    ''' One GPUtilities instance does all the unpacking, decoding, existence checks and deletion for
    ''' the life of this tool object.
    ''' </summary>
    Private pGPUtils As New GPUtilities
    ''' <summary>
    ''' Created again by IsLicensed and again at the start of Execute, so Execute does not rely on
    ''' IsLicensed having run first.
    ''' </summary>
    Private pETGW As ETGW.ETGW_Core
#Region "GPFunction Interface"
    Private ReadOnly Property IGPFunction_DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            ' The tool's display label is built from character codes each time it is read.
            IGPFunction_DisplayName = Chr(69) & Chr(84) & Chr(71) & Chr(101) & Chr(111) & Chr(87) & Chr(105) & Chr(122) & Chr(97) & Chr(114) & Chr(100) & Chr(115) & Chr(32) & Chr(58) & Chr(32) & Chr(83) & Chr(112) & Chr(108) & Chr(105) & Chr(116) & Chr(32) & Chr(80) & Chr(111) & Chr(108) & Chr(121) & Chr(108) & Chr(105) & Chr(110) & Chr(101) & Chr(115) & Chr(32) & Chr(65) & Chr(116) & Chr(32) & Chr(90) & Chr(45) & Chr(86) & Chr(97) & Chr(108) & Chr(117) & Chr(101) & Chr(115)
        End Get
    End Property
    Private ReadOnly Property IGPFunction_FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            ' The name object comes from the shared GetFunctionName helper, which is passed the
            ' fixed argument 45.
            Return GetFunctionName(45)
        End Get
    End Property
    Private ReadOnly Property IGPFunction_HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            Return 3000
        End Get
    End Property
    Private ReadOnly Property IGPFunction_HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            ' The help file name is appended directly to the extension's DirectoryPath, and no
            ' separator is inserted here.
            Return g_pExt.Info.DirectoryPath & Chr(69) & Chr(84) & Chr(71) & Chr(101) & Chr(111) & Chr(87) & Chr(105) & Chr(122) & Chr(97) & Chr(114) & Chr(100) & Chr(115) & Chr(80) & Chr(114) & Chr(111) & Chr(46) & Chr(100) & Chr(111) & Chr(99)
        End Get
    End Property
    Private ReadOnly Property IGPFunction_MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            Return Chr(101) & Chr(116) & Chr(103) & Chr(101) & Chr(111) & Chr(119) & Chr(105) & Chr(122) & Chr(97) & Chr(114) & Chr(100) & Chr(115) & Chr(95) & Chr(67) & Chr(97) & Chr(110) & Chr(118) & Chr(97) & Chr(115) & Chr(66) & Chr(97) & Chr(115) & Chr(101) & Chr(100) & Chr(70) & Chr(117) & Chr(110) & Chr(99) & Chr(116) & Chr(105) & Chr(111) & Chr(110) & Chr(46) & Chr(120) & Chr(109) & Chr(108)
        End Get
    End Property
    Private ReadOnly Property IGPFunction_Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            Return Chr(115) & Chr(112) & Chr(108) & Chr(105) & Chr(116) & Chr(80) & Chr(111) & Chr(108) & Chr(121) & Chr(108) & Chr(105) & Chr(110) & Chr(101) & Chr(115)
        End Get
    End Property
    Private ReadOnly Property IGPFunction_DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            ' Returning Nothing leaves building the tool dialog to the geoprocessing framework,
            ' which uses ParameterInfo to do it.
            Return Nothing
        End Get
    End Property

    Private Function IGPFunction_GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
        Return Nothing
    End Function

    Function IGPFunction_IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        ' The core object created here stays in pETGW, and the license answer depends entirely on
        ' what that object returns.
        pETGW = New ETGW.ETGW_CoreClass
        ' The tool is licensed only when ET_Torbi returns 101 for the fixed argument; any other
        ' return value reports it as unlicensed.
        If pETGW.ET_Torbi(552988) = 101 Then Return True
        Return False
    End Function

    Private ReadOnly Property IGPFunction_ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            ' A new array and new parameter objects are built on every read. Any exception makes
            ' the property return Nothing instead of a partly filled array.
            Try
                Dim [paramArray] As IArray = New ESRI.ArcGIS.esriSystem.Array
                Dim lSourceFC As IGPFeatureClassDomain
                Dim lParam As IGPParameterEdit

                ' Index 0 is a required input feature layer whose domain admits only polyline
                ' geometry.
                lParam = New GPParameter : lSourceFC = New GPFeatureClassDomain
                lSourceFC.AddType(esriGeometryType.esriGeometryPolyline)
                lParam.DataType = New GPFeatureLayerType : lParam.Domain = lSourceFC
                lParam.Value = New GPFeatureLayer : lParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                lParam.DisplayName = Chr(83) & Chr(111) & Chr(117) & Chr(114) & Chr(99) & Chr(101) & Chr(32) & Chr(80) & Chr(111) & Chr(108) & Chr(121) & Chr(108) & Chr(105) & Chr(110) & Chr(101) & Chr(115) : lParam.Name = Chr(115) & Chr(111) & Chr(117) & Chr(114) & Chr(99) & Chr(101) & Chr(80) & Chr(111) & Chr(108) & Chr(121) & Chr(108) & Chr(105) & Chr(110) & Chr(101)
                lParam.Enabled = True : lParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                [paramArray].Add(lParam)

                ' Index 1 is a required input feature layer with no geometry domain, so any shape
                ' type is accepted. Validate and Execute then treat a point layer here
                ' differently.
                lParam = New GPParameter : lParam.DataType = New GPFeatureLayerType : lParam.Value = New GPFeatureLayer
                lParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                lParam.DisplayName = Chr(83) & Chr(112) & Chr(108) & Chr(105) & Chr(116) & Chr(80) & Chr(111) & Chr(108) & Chr(121) & Chr(108) & Chr(105) & Chr(110) & Chr(101) & Chr(115) : lParam.Enabled = True
                lParam.Name = Chr(115) & Chr(112) & Chr(108) & Chr(105) & Chr(116) & Chr(80) & Chr(111) & Chr(108) & Chr(121) & Chr(108) & Chr(105) & Chr(110) & Chr(101) & Chr(115)
                lParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                [paramArray].Add(lParam)

                ' Index 2 is the required output, a DE feature class; Validate fills in its schema
                ' from the index 0 layer.
                lParam = New GPParameter : lParam.DataType = New DEFeatureClassType : lParam.Value = New DEFeatureClass
                lParam.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                lParam.DisplayName = Chr(103) & Chr(114) & Chr(111) & Chr(117) & Chr(112) & Chr(105) & Chr(110) & Chr(103) & Chr(123) & Chr(80) & Chr(114) & Chr(105) & Chr(109) & Chr(97) & Chr(114) & Chr(121) & Chr(32) & Chr(75) & Chr(101) & Chr(121) & Chr(125)
                lParam.Name = Chr(111) & Chr(117) & Chr(116) & Chr(112) & Chr(117) & Chr(116) : lParam.Enabled = True
                lParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                [paramArray].Add(lParam)

                ' Index 3 is an optional double. Execute turns an empty value into 0, unless the
                ' index 1 layer holds points.
                lParam = New GPParameter : lParam.DataType = New GPDoubleType : lParam.Value = New GPDouble
                lParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                lParam.DisplayName = Chr(40) & Chr(79) & Chr(112) & Chr(116) & Chr(105) & Chr(111) & Chr(110) & Chr(97) & Chr(108) & Chr(41) & Chr(32) & Chr(83) & Chr(110) & Chr(97) & Chr(112) & Chr(32) & Chr(68) & Chr(105) & Chr(115) & Chr(116) & Chr(97) & Chr(110) & Chr(99) & Chr(101) : lParam.Enabled = True
                lParam.Name = Chr(115) & Chr(110) & Chr(97) & Chr(112) & Chr(68) & Chr(105) & Chr(115) & Chr(116) & Chr(97) : lParam.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                [paramArray].Add(lParam)

                IGPFunction_ParameterInfo = [paramArray]
            Catch
                IGPFunction_ParameterInfo = Nothing
            End Try
        End Get
    End Property
    Private Function IGPFunction_Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate
        Dim ResBool As Boolean, m As Integer, pSFC As IFeatureClass = Nothing, pGPMessage As IGPMessage, pGPMessages As IGPMessages = New GPMessages
        Dim pGPParam As IGPParameter, pGPValue As IGPParameter, v As String, v2 As String, pGds As IGeoDataset, pSR As ISpatialReference, pSR2 As ISpatialReference, pFC As IFeatureClass = Nothing

        ' Any exception inside the loop adds one error with its description to the messages
        ' gathered so far, and those messages are still returned.
        Try
            ' ParameterInfo builds fresh objects on every read, so the definitions are cached here
            ' and reused across repeated Validate calls until Execute clears them.
            If IsNothing([paramArray]) Then [paramArray] = IGPFunction_ParameterInfo
            ' InternalValidate returns one message per parameter, in paramArray order. The
            ' ReplaceError calls below use that order when they address a message by index m.
            pGPMessages = pGPUtils.InternalValidate([paramArray], paramvalues, updateValues, True, envMgr)

            For m = 0 To [paramArray].Count - 1
                pGPParam = [paramArray].Element(m) : pGPValue = paramvalues.Element(m)
                pEnumGPParam = pGPUtils.UnpackGPValue(pGPValue) : pGPMessage = pGPMessages.GetMessage(m)
                ' Of the empty values, only the optional snap distance gets a custom error. It is
                ' raised only when ResBool was set at index 1 earlier in this same pass: a point
                ' layer at index 1 with index 3 blank is an error, but a polyline layer there is
                ' not.
                If pEnumGPParam.IsEmpty Then
                    If m = 3 Then
                        If ResBool Then pGPMessages.ReplaceError(m, 2, pGPParam.DisplayName & Chr(32) & Chr(109) & Chr(117) & Chr(115) & Chr(116) & Chr(32) & Chr(104) & Chr(97) & Chr(118) & Chr(101) & Chr(32) & Chr(97) & Chr(32) & Chr(118) & Chr(97) & Chr(108) & Chr(117) & Chr(101))
                    End If
                Else
                    Select Case m
                        Case 0
                            ' A source that does not exist yet is skipped. pSFC then stays
                            ' Nothing, which also skips the spatial reference check at index 1.
                            If Not pGPUtils.Exists(pEnumGPParam) Then Exit Select
                            v = pEnumGPParam.GetAsText
                            ' Text that contains the checked character is reduced by
                            ' ETSeparateGPString and written back into the value before the layer
                            ' is decoded from it.
                            If v.Contains(Chr(59)) = True Then
                                v = ETSeparateGPString(v)
                                pEnumGPParam.SetAsText(v)
                            End If
                            Dim pQF As IQueryFilter = Nothing
                            ' DecodeFeatureLayer fills pSFC, which the index 1 branch uses later
                            ' in this loop. The query filter it returns is not used.
                            pGPUtils.DecodeFeatureLayer(pEnumGPParam, pSFC, pQF)
                        Case 1
                            If Not pGPUtils.Exists(pEnumGPParam) Then Exit Select
                            v2 = pEnumGPParam.GetAsText
                            If v2.Contains(Chr(59)) Then
                                v2 = ETSeparateGPString(v2)
                                pEnumGPParam.SetAsText(v2)
                            End If
                            Dim pQF As IQueryFilter = Nothing
                            pGPUtils.DecodeFeatureLayer(pEnumGPParam, pFC, pQF)
                            ' Spatial references are compared only when index 0 decoded. A
                            ' mismatch replaces index 1's message with an error.
                            If pSFC Is Nothing Then Exit Select
                            pGds = pSFC : pSR = pGds.SpatialReference : pGds = pFC : pSR2 = pGds.SpatialReference
                            If Not SameSpatialReference(pSR, pSR2) Then pGPMessages.ReplaceError(m, 2, Chr(84) & Chr(104) & Chr(101) & Chr(114) & Chr(101) & Chr(32) & Chr(105) & Chr(115) & Chr(32) & Chr(97) & Chr(110) & Chr(32) & Chr(105) & Chr(110) & Chr(99) & Chr(111) & Chr(104) & Chr(101) & Chr(114) & Chr(101) & Chr(110) & Chr(116) & Chr(32) & Chr(109) & Chr(105) & Chr(115) & Chr(109) & Chr(97) & Chr(116) & Chr(99) & Chr(104) & Chr(32) & Chr(105) & Chr(110) & Chr(32) & Chr(76) & Chr(97) & Chr(121) & Chr(101) & Chr(114) & Chr(115) & Chr(39) & Chr(32) & Chr(115) & Chr(112) & Chr(97) & Chr(116) & Chr(105) & Chr(97) & Chr(108) & Chr(32) & Chr(114) & Chr(101) & Chr(102) & Chr(101) & Chr(114) & Chr(101) & Chr(110) & Chr(99) & Chr(101) & Chr(115))
                            ' ResBool records whether the second layer holds points, and index 3
                            ' reads it later in this loop. It is set only when both layers
                            ' decoded; otherwise it stays at its False default.
                            If pFC.ShapeType = esriGeometryType.esriGeometryPoint Then : ResBool = True : Else : ResBool = False : End If
                        Case 2
                            v = pEnumGPParam.GetAsText : If v.Contains(Chr(59)) Then v = ETSeparateGPString(v)
                            ' The output's file name decides which schema to build. When there is
                            ' no file name yet, the output value is left untouched.
                            v2 = ETGetFileNameFromPath(v) : If v2 = String.Empty Then Exit Select
                            Dim pDEhandler As IGPValue, pDQtable As IDETable, pSrcParam As IGPParameter
                            ' The output schema comes from the layer at index 0.
                            pSrcParam = paramvalues.Element(0) : pDEhandler = pGPUtils.UnpackGPValue(pSrcParam) : pDQtable = pGPUtils.DecodeDETable(pDEhandler)
                            ' If the index 0 layer cannot be decoded as a DE table, the loop ends
                            ' here, so index 3 is not checked in this pass.
                            If pDQtable Is Nothing Then Exit For
                            Dim pFtrCls As IDEFeatureClass = pDQtable, pFlds As IFieldsEdit, pFld As IFieldEdit, cloneFields As IClone, pNewFlds As IGPValue, pOutFC As IDEFeatureClass
                            Dim pFieldsEdit As IFieldsEdit, baseFields As IClone, pFields As IFields = Nothing
                            ' The source fields are cloned, so appending fields never changes the
                            ' source layer's own field set.
                            pFlds = pDQtable.Fields : baseFields = pFlds : pFieldsEdit = baseFields.Clone
                            ' The file name must match one of two fixed names, and each name picks
                            ' its own field-appending helper. Any other name puts an error on the
                            ' output and ends validation without checking index 3.
                            Select Case v2
                                Case Chr(80) & Chr(111) & Chr(105) & Chr(110) & Chr(116)
                                    pFields = ETAppendCalculateFields(pFieldsEdit)
                                Case Chr(80) & Chr(111) & Chr(108) & Chr(121) & Chr(108) & Chr(105) & Chr(110) & Chr(101)
                                    pFields = ETAppendPolylineFields(pFieldsEdit)
                                Case Else
                                    pGPMessages.ReplaceError(m, 2, pGPParam.DisplayName & Chr(32) & Chr(83) & Chr(104) & Chr(111) & Chr(117) & Chr(108) & Chr(100) & Chr(32) & Chr(98) & Chr(101) & Chr(32) & Chr(80) & Chr(111) & Chr(105) & Chr(110) & Chr(116) & Chr(32) & Chr(111) & Chr(114) & Chr(32) & Chr(80) & Chr(111) & Chr(108) & Chr(121) & Chr(108) & Chr(105) & Chr(110) & Chr(101) & Chr(46) & Chr(46) & Chr(46) & Chr(46))
                                    Exit For
                            End Select
                            ' A helper that returns Nothing leaves the plain cloned fields in
                            ' place.
                            If pFields IsNot Nothing Then pFieldsEdit = pFields
                            Dim FNdx As Long = pFieldsEdit.FindField(Chr(71) & Chr(85) & Chr(73) & Chr(68) & Chr(95) & Chr(84) & Chr(101) & Chr(120) & Chr(116))
                            ' The integer field with this fixed name is added only when FindField
                            ' returns -1, so validating again does not add it a second time.
                            If FNdx = -1 Then : pFld = New Field : pFld.Name = Chr(71) & Chr(85) & Chr(73) & Chr(68) & Chr(95) & Chr(84) & Chr(101) & Chr(120) & Chr(116) : pFld.Type = esriFieldType.esriFieldTypeInteger : pFieldsEdit.AddField(pFld) : End If
                            ' The output value is cloned and given the source's shape type and the
                            ' assembled fields. It is then packed back into paramvalues, so the
                            ' framework and later tools see this schema for the output.
                            cloneFields = pEnumGPParam : pNewFlds = cloneFields.Clone : pOutFC = pNewFlds : pOutFC.ShapeType = pFtrCls.ShapeType : pDQtable = pOutFC : pDQtable.Fields = pFieldsEdit : pNewFlds = pDQtable : pGPUtils.PackGPValue(pNewFlds, pGPValue)
                        Case 3
                            ' GetAsText is converted to Double implicitly. Non-numeric text throws
                            ' and ends in the Catch as a method error; 0 and 2.5 pass, while -1
                            ' gets an error.
                            Dim tmpStr As Double : tmpStr = pEnumGPParam.GetAsText : If tmpStr < 0 Then pGPMessages.ReplaceError(m, 2, pGPParam.DisplayName & Chr(32) & Chr(84) & Chr(104) & Chr(101) & Chr(32) & Chr(118) & Chr(97) & Chr(108) & Chr(117) & Chr(101) & Chr(32) & Chr(109) & Chr(117) & Chr(115) & Chr(116) & Chr(32) & Chr(98) & Chr(101) & Chr(32) & Chr(62) & Chr(61) & Chr(32) & Chr(48))
                    End Select
                End If
            Next m

            IGPFunction_Validate = pGPMessages
        Catch : pGPMessages.AddError(2, Chr(77) & Chr(101) & Chr(116) & Chr(104) & Chr(111) & Chr(100) & Chr(32) & Chr(69) & Chr(114) & Chr(114) & Chr(58) & Chr(32) & Err.Description & Chr(41)) : IGPFunction_Validate = pGPMessages : End Try
    End Function
    Private Sub IGPFunction_Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute
        Try
            ' From here paramArray points at the runtime values instead of the definitions.
            ' Finally clears it even after an Exit Sub, so the next Validate rebuilds the
            ' definitions from ParameterInfo.
            pETGW = New ETGW.ETGW_CoreClass : [paramArray] = paramvalues
            Dim pGPParam As IGPParameter = [paramArray].Element(0) : pEnumGPParam = pGPParam.Value
            Dim InFC As IFeatureClass = Nothing, Clip As IFeatureClass = Nothing, v As String, pQF As IQueryFilter = Nothing
            Dim SnapDist As Double, ErrMsg As String, OutFC As IFeatureClass
            ' A value bound to a model variable is unpacked before it is decoded, and the same
            ' step is repeated for each parameter below.
            If TypeOf (pEnumGPParam) Is IGPVariable Then pEnumGPParam = pGPUtils.UnpackGPValue(pEnumGPParam)
            pGPUtils.DecodeFeatureLayer(pEnumGPParam, InFC, pQF) : pGPParam = [paramArray].Element(1) : pEnumGPParam = pGPParam.Value
            If TypeOf (pEnumGPParam) Is IGPVariable Then pEnumGPParam = pGPUtils.UnpackGPValue(pEnumGPParam)
            ' The query filter is reset, so nothing from decoding the source layer carries over
            ' into decoding the second layer.
            pQF = Nothing : pGPUtils.DecodeFeatureLayer(pEnumGPParam, Clip, pQF) : pGPParam = [paramArray].Element(2) : pEnumGPParam = pGPParam.Value
            If TypeOf (pEnumGPParam) Is IGPVariable Then pEnumGPParam = pGPUtils.UnpackGPValue(pEnumGPParam)
            v = pEnumGPParam.GetAsText : Dim pGPEnv As IGeoProcessorSettings = envMgr
            ' When the output already exists and the environment allows overwriting, it is deleted
            ' with a warning. Otherwise an error is added and nothing else runs.
            If pGPUtils.Exists(pEnumGPParam) Then
                If pGPEnv.OverwriteOutput = True Then
                    message.AddWarning(v & Chr(32) & Chr(42) & Chr(60) & Chr(111) & Chr(117) & Chr(116) & Chr(112) & Chr(117) & Chr(116) & Chr(62) & Chr(60) & Chr(47) & Chr(111) & Chr(117) & Chr(116) & Chr(112) & Chr(117) & Chr(116) & Chr(62) & Chr(42) & Chr(32) & Chr(105) & Chr(115) & Chr(32) & Chr(97) & Chr(108) & Chr(114) & Chr(101) & Chr(97) & Chr(100) & Chr(121) & Chr(32) & Chr(97) & Chr(32) & Chr(99) & Chr(108) & Chr(105) & Chr(112) & Chr(32) & Chr(111) & Chr(114) & Chr(32) & Chr(112) & Chr(114) & Chr(111) & Chr(106) & Chr(101) & Chr(99) & Chr(116) & Chr(105) & Chr(111) & Chr(110) & Chr(32) & Chr(116) & Chr(111) & Chr(32) & Chr(111) & Chr(117) & Chr(116) & Chr(112) & Chr(117) & Chr(116) & Chr(32) & Chr(108) & Chr(97) & Chr(121) & Chr(101) & Chr(114) & Chr(32) & Chr(105) & Chr(110) & Chr(32) & Chr(116) & Chr(104) & Chr(101) & Chr(32) & Chr(87) & Chr(111) & Chr(114) & Chr(107) & Chr(115) & Chr(112) & Chr(97) & Chr(99) & Chr(101))
                    pGPUtils.Delete(pEnumGPParam)
                Else : message.AddError(2, v & Chr(32) & Chr(42) & Chr(60) & Chr(111) & Chr(117) & Chr(116) & Chr(112) & Chr(117) & Chr(116) & Chr(62) & Chr(60) & Chr(47) & Chr(111) & Chr(117) & Chr(116) & Chr(112) & Chr(117) & Chr(116) & Chr(62) & Chr(42) & Chr(32) & Chr(105) & Chr(115) & Chr(32) & Chr(97) & Chr(108) & Chr(114) & Chr(101) & Chr(97) & Chr(100) & Chr(121) & Chr(32) & Chr(97) & Chr(32) & Chr(99) & Chr(108) & Chr(105) & Chr(112) & Chr(32) & Chr(111) & Chr(114) & Chr(32) & Chr(112) & Chr(114) & Chr(111) & Chr(106) & Chr(101) & Chr(99) & Chr(116) & Chr(105) & Chr(111) & Chr(110) & Chr(32) & Chr(116) & Chr(111) & Chr(32) & Chr(111) & Chr(117) & Chr(116) & Chr(112) & Chr(117) & Chr(116) & Chr(32) & Chr(108) & Chr(97) & Chr(121) & Chr(101) & Chr(114) & Chr(32) & Chr(105) & Chr(110) & Chr(32) & Chr(116) & Chr(104) & Chr(101) & Chr(32) & Chr(87) & Chr(111) & Chr(114) & Chr(107) & Chr(115) & Chr(112) & Chr(97) & Chr(99) & Chr(101)) : Exit Sub : End If
            End If

            pGPParam = [paramArray].Element(3) : pEnumGPParam = pGPParam.Value
            If TypeOf (pEnumGPParam) Is IGPVariable Then pEnumGPParam = pGPUtils.UnpackGPValue(pEnumGPParam)
            ' When the snap distance is blank, a point second layer stops the run with an error,
            ' and any other layer runs with a snap distance of 0.
            If Len(pEnumGPParam.GetAsText) = 0 Then
                If Clip.ShapeType = esriGeometryType.esriGeometryPoint Then message.AddError(2, Chr(67) & Chr(108) & Chr(105) & Chr(112) & Chr(32) & Chr(70) & Chr(101) & Chr(97) & Chr(116) & Chr(117) & Chr(114) & Chr(101) & Chr(115) & Chr(32) & Chr(109) & Chr(117) & Chr(115) & Chr(116) & Chr(32) & Chr(104) & Chr(97) & Chr(118) & Chr(101) & Chr(32) & Chr(97) & Chr(32) & Chr(118) & Chr(97) & Chr(108) & Chr(117) & Chr(101) & Chr(32) & Chr(102) & Chr(111) & Chr(114) & Chr(32) & Chr(90) & Chr(45) & Chr(86) & Chr(97) & Chr(108) & Chr(117) & Chr(101) & Chr(46)) : Exit Sub
                SnapDist = 0.0#
            Else : SnapDist = pEnumGPParam.GetAsText : End If
            ' SplitPolylineLayer writes to the output path v. A Nothing result is reported
            ' together with the ErrMsg it filled in, and a returned feature class is not used any
            ' further here.
            ErrMsg = String.Empty : OutFC = pETGW.SplitPolylineLayer(InFC, Clip, v, SnapDist, ErrMsg) : If OutFC Is Nothing Then : message.AddError(2, Chr(86) & Chr(97) & Chr(108) & Chr(117) & Chr(101) & Chr(58) & Chr(32) & ErrMsg) : Exit Sub : End If
        Catch : message.AddError(2, Chr(69) & Chr(120) & Chr(101) & Chr(99) & Chr(117) & Chr(116) & Chr(101) & Chr(32) & Chr(69) & Chr(114) & Chr(114) & Chr(111) & Chr(114) & Chr(58) & Chr(32) & Err.Description)
        Finally : [paramArray] = Nothing : End Try
    End Sub
#End Region
End Class

End Namespace
