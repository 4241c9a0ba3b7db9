' Geoprocessing tool that turns a polyline, polygon or multipoint feature layer into a new polygon
' feature class by calling FeaturesToBoundingRectangles2 on an etgw_100_92 core object.
' ParameterInfo defines three parameters by position (input layer, output feature class, optional
' option string), and both Validate and Execute read paramvalues by those same indexes. Validate
' caches the parameter list in m_pa, rewrites names containing ifcActive1 through
' CreateTableRefName, and derives the output schema from the input fields. Execute unpacks the
' three values, applies the overwrite setting, maps the option text to an ifcUHxDefRt_Out constant
' and reports failures through the message list.
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.esriSystem

Namespace RaldeLia
''' <summary>
''' Tool class that the geoprocessing framework drives through IGPFunction: ParameterInfo first,
''' then Validate as values change, then Execute.
''' </summary>
Public Class LORBEVANFeaturesToRectangles
    Implements ESRI.ArcGIS.Geoprocessing.IGPFunction

    ''' <summary>
    ''' Scratch holder for the value being processed; Validate and Execute both overwrite it at each
    ''' step, so it carries nothing between calls.
    ''' </summary>
    Private m_v As ESRI.ArcGIS.Geodatabase.IGPValue
    ''' <summary>
    ''' Parameter list cached by Validate on first use; its order must match the indexes used in
    ''' Validate and Execute.
    ''' </summary>
    Private m_pa As ESRI.ArcGIS.esriSystem.IArray
    ''' <summary>
    ''' Created once in the constructor and used for unpacking, packing, existence checks and
    ''' deletion of GP values.
    ''' </summary>
    Private m_gpu As IGPUtilities
    ''' <summary>
    ''' Replaced with a new core object on every IsLicensed and Execute call.
    ''' </summary>
    Private pTransEnt As etgw_100_92.ETGW_Core

    Public Sub New()
        m_gpu = New ESRI.ArcGIS.Geoprocessing.GPUtilities
    End Sub

    Private ReadOnly Property IGPFunction_DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            Return ModETGlobals.pStrToOutput0094
        End Get
    End Property

    Private ReadOnly Property IGPFunction_FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            ' The name object comes from the shared ModFunctionNames lookup by a fixed index.
            Return CType(ModFunctionNames.GPFunctionNameGet(76), ESRI.ArcGIS.esriSystem.IName)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            Return 6110
        End Get
    End Property

    Private ReadOnly Property IGPFunction_HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            ' The help path is the application directory joined to a suffix held in ModETGlobals.
            Return My.Application.Info.DirectoryPath & ModETGlobals.pStrToOutput0095
        End Get
    End Property

    Private ReadOnly Property IGPFunction_MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            Return ModETGlobals.pStrToOutput0096
        End Get
    End Property

    Private ReadOnly Property IGPFunction_Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            Return ModETGlobals.pStrToOutput0097
        End Get
    End Property

    Private ReadOnly Property IGPFunction_DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            ' Returning Nothing leaves the framework to build its own dialog from ParameterInfo.
            Return Nothing
        End Get
    End Property

    Private Function IGPFunction_GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
        Return Nothing
    End Function

    Private Function IGPFunction_IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        ' A fresh core object is created for each license check.
        pTransEnt = New etgw_100_92.ETGW_Core
        With pTransEnt
            Dim dsp As Short
            ' The tool reports itself licensed only when ET_Torbi returns 101 for this fixed
            ' argument; any other code gives False.
            dsp = .ET_Torbi(552988)
            Select Case dsp
                Case 101
                    Return True
                Case Else : Return False
            End Select
        End With
    End Function

    Private ReadOnly Property IGPFunction_ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            Try
                ' Parameters are added in the order input layer (0), output feature class (1),
                ' option (2); reordering them breaks the index-based reads in Validate and
                ' Execute.
                Dim parameters As ESRI.ArcGIS.esriSystem.IArray = New ESRI.ArcGIS.esriSystem.ArrayClass
                Dim inputDomain As ESRI.ArcGIS.Geoprocessing.IGPFeatureClassDomain
                Dim parameterEdit As ESRI.ArcGIS.Geoprocessing.IGPParameterEdit = New ESRI.ArcGIS.Geoprocessing.GPParameterClass
                inputDomain = New ESRI.ArcGIS.Geoprocessing.GPFeatureClassDomainClass
                ' The domain admits polyline, polygon and multipoint layers, so point layers are
                ' not offered as input.
                inputDomain.AddType(esriGeometryType.esriGeometryPolyline)
                inputDomain.AddType(esriGeometryType.esriGeometryPolygon)
                inputDomain.AddType(esriGeometryType.esriGeometryMultipoint)
                parameterEdit.DataType = CType(New ESRI.ArcGIS.Geoprocessing.GPFeatureLayerTypeClass, IGPDataType)
                parameterEdit.Domain = CType(inputDomain, IGPDomain)
                parameterEdit.Value = CType(New ESRI.ArcGIS.Geoprocessing.GPFeatureLayerClass, IGPValue)
                parameterEdit.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                parameterEdit.DisplayName = ModStringTable.StringGet(67215)
                parameterEdit.Name = ModStringTable.StringGet(67242)
                parameterEdit.Enabled = True
                parameterEdit.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                parameters.Add(parameterEdit)

                ' A new parameter object is created before each Add, so every array entry is
                ' distinct.
                parameterEdit = New ESRI.ArcGIS.Geoprocessing.GPParameterClass
                ' The output starts as an empty DE feature class; Validate fills in its shape type
                ' and fields.
                parameterEdit.DataType = CType(New ESRI.ArcGIS.Geodatabase.DEFeatureClassTypeClass, IGPDataType)
                parameterEdit.Value = CType(New ESRI.ArcGIS.Geodatabase.DEFeatureClassClass, IGPValue)
                parameterEdit.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                parameterEdit.DisplayName = ModStringTable.StringGet(67611)
                parameterEdit.Name = ModStringTable.StringGet(67652)
                parameterEdit.Enabled = True
                parameterEdit.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                parameters.Add(parameterEdit)

                parameterEdit = New ESRI.ArcGIS.Geoprocessing.GPParameterClass
                parameterEdit.DataType = CType(New ESRI.ArcGIS.Geoprocessing.GPStringTypeClass, IGPDataType)
                parameterEdit.Value = CType(New ESRI.ArcGIS.Geoprocessing.GPStringClass, IGPValue)
                parameterEdit.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                parameterEdit.DisplayName = ModStringTable.StringGet(89437)
                parameterEdit.Enabled = True
                parameterEdit.Name = ModStringTable.StringGet(89478)
                ' Optional, so Execute must handle an empty value.
                parameterEdit.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                Dim optionDomain As ESRI.ArcGIS.Geodatabase.IGPCodedValueDomain = New ESRI.ArcGIS.Geoprocessing.GPCodedValueDomainClass
                ' Each code's name equals its value, so the text Execute reads matches the same
                ' strings its Select Case compares against.
                optionDomain.AddStringCode(ModETGlobals.pStrToOutput0125, ModETGlobals.pStrToOutput0125)
                optionDomain.AddStringCode(ModETGlobals.pStrToOutput0126, ModETGlobals.pStrToOutput0126)
                optionDomain.AddStringCode(ModETGlobals.pStrToOutput0127, ModETGlobals.pStrToOutput0127)
                parameterEdit.Domain = CType(optionDomain, IGPDomain)
                parameters.Add(parameterEdit)
                Return parameters
            Catch ex As Exception
                ' Any failure returns Nothing instead of a partial list; Validate then lands in
                ' its own Catch, and m_pa stays Nothing so it is rebuilt on the next call.
                Return Nothing
            End Try
        End Get
    End Property

    Private Function IGPFunction_Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate
        Dim iter As Integer
        Dim gpm As ESRI.ArcGIS.Geodatabase.IGPMessages = New ESRI.ArcGIS.Geodatabase.GPMessagesClass
        Dim curCls As IFeatureClass = Nothing
        Dim pPar As IGPParameter
        Dim msg As IGPMessage
        Dim ipd As IGPParameter
        Dim ipe As IGPParameter
        Dim ivo As IGPValue
        Dim tsr As String
        Dim bst As String
        Dim frq As String
        Dim aec As Long
        Dim rkl As IClone
        Dim aux As IDETable
        Dim sfv As IFieldEdit
        Dim cmp As IFieldsEdit
        Dim shp As IFieldsEdit
        Dim mmh As IFields
        Dim ymc As IDEFeatureClass
        Dim def As IDEFeatureClass
        Dim zoe As IGPValue
        Try
            ' Built once per instance and reused across all later validations.
            If m_pa Is Nothing Then
                m_pa = Me.IGPFunction_ParameterInfo
            End If
            ' InternalValidate yields one message per parameter, which the loop reads by the same
            ' index.
            gpm = m_gpu.InternalValidate(m_pa, paramvalues, updateValues, True, envMgr)
            For iter = 0 To m_pa.Count - 1
                pPar = CType(m_pa.Element(iter), ESRI.ArcGIS.Geoprocessing.IGPParameter)
                ipd = CType(paramvalues.Element(iter), ESRI.ArcGIS.Geoprocessing.IGPParameter)
                m_v = m_gpu.UnpackGPValue(ipd)
                msg = gpm.GetMessage(iter)
                ' Parameters without a value are skipped, so an unset output or option is not
                ' processed.
                If (m_v.IsEmpty() = False) Then
                    Select Case iter
                        Case 0
                            ' Only an existing input is touched: text containing ifcActive1 is
                            ' converted by CreateTableRefName and written back into the value.
                            If (m_gpu.Exists(m_v) = True) Then
                                tsr = m_v.GetAsText
                                If tsr.Contains(ModETGlobals.ifcActive1) = True Then
                                    tsr = ModETGlobals.CreateTableRefName(tsr)
                                    msg = m_v.SetAsText(tsr)
                                End If
                            End If
                        Case 1
                            ' The output name gets the same ifcActive1 conversion, and its
                            ' unqualified name then decides which field list to use.
                            bst = m_v.GetAsText
                            If bst.Contains(ModETGlobals.ifcActive1) Then
                                bst = ModETGlobals.CreateTableRefName(bst)
                            End If
                            frq = ModETGlobals.UnqualifiedTableNameGet(bst)
                            ' An empty unqualified name skips schema building entirely.
                            If (frq <> System.String.Empty) Then
                                ipe = CType(paramvalues.Element(0), ESRI.ArcGIS.Geoprocessing.IGPParameter)
                                ivo = m_gpu.UnpackGPValue(ipe)
                                ' The input is decoded as a DE table to reach its fields; if that
                                ' gives Nothing, the loop ends and the option parameter is not
                                ' visited.
                                aux = m_gpu.DecodeDETable(ivo)
                                If (Not (aux Is Nothing)) Then
                                    ymc = CType(aux, IDEFeatureClass)
                                    cmp = CType(aux.Fields, IFieldsEdit)
                                    ' The input fields are cloned so that adding fields below
                                    ' leaves the input's own description unchanged.
                                    rkl = CType(cmp, IClone)
                                    shp = CType(rkl.Clone, IFieldsEdit)
                                    mmh = Nothing
                                    ' Only the two default names are accepted; any other output
                                    ' name puts an error on this parameter and ends the loop
                                    ' without packing a schema.
                                    Select Case frq
                                        Case ModETGlobals.DefaultInputFCParamName
                                            mmh = ModETGlobals.EditableOrRequiredFieldsListGet(CType(shp, IFields))
                                        Case ModETGlobals.DefaultInputFCParamName2
                                            mmh = ModETGlobals.EditableFieldsListGet(CType(shp, IFields))
                                        Case Else
                                            gpm.ReplaceError(iter, esriGPMessageType.esriGPMessageTypeError, pPar.DisplayName & ModETGlobals.pStrToOutput0135)
                                            Exit For
                                    End Select
                                    ' If the list helper returns Nothing, the full cloned field
                                    ' set is kept.
                                    If (Not (mmh Is Nothing)) Then
                                        shp = CType(mmh, IFieldsEdit)
                                    End If
                                    ' FindField returns -1 when a field is absent, so each of the
                                    ' two double fields is added at most once, even when Validate
                                    ' runs repeatedly on the same schema.
                                    aec = shp.FindField(ModETGlobals.FldNameHxDefWd)
                                    If (aec = -1) Then
                                        sfv = New ESRI.ArcGIS.Geodatabase.FieldClass
                                        sfv.Name = ModETGlobals.FldNameHxDefWd
                                        sfv.Type = esriFieldType.esriFieldTypeDouble
                                        shp.AddField(CType(sfv, IField))
                                    End If
                                    aec = shp.FindField(ModETGlobals.FldNameHxDefHt)
                                    If (aec = -1) Then
                                        sfv = New ESRI.ArcGIS.Geodatabase.FieldClass
                                        sfv.Name = ModETGlobals.FldNameHxDefHt
                                        sfv.Type = esriFieldType.esriFieldTypeDouble
                                        shp.AddField(CType(sfv, IField))
                                    End If
                                    ' The output value is cloned and declared polygon whatever the
                                    ' input geometry type, then given the edited fields.
                                    rkl = CType(m_v, IClone)
                                    zoe = CType(rkl.Clone, IGPValue)
                                    def = CType(zoe, IDEFeatureClass)
                                    def.ShapeType = esriGeometryType.esriGeometryPolygon
                                    aux = CType(def, IDETable)
                                    aux.Fields = CType(shp, IFields)
                                    zoe = CType(aux, IGPValue)
                                    ' Packing the edited clone back into the parameter makes the
                                    ' derived schema visible to the framework before Execute runs.
                                    m_gpu.PackGPValue(zoe, ipd)
                                Else
                                    Exit For
                                End If
                            End If
                        Case 2
                            ' The option gets no checks beyond those InternalValidate already
                            ' applied.
                            Exit Select
                    End Select
                End If
            Next iter
            Return gpm
        Catch ex As Exception
            ' Any exception becomes one error with code 2 that wraps Err.Description, and the
            ' messages gathered so far are still returned.
            gpm.AddError(2, ModETGlobals.pStrToOutput0139 & Err.Description & ModETGlobals.pStrToOutput0140)
            Return gpm
        End Try
    End Function

    Private Sub IGPFunction_Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute
        Dim ipu As IGPParameter
        Dim ntx As IQueryFilter = Nothing
        Dim nty As IFeatureClass = Nothing
        Dim tnz As IFeatureClass
        Dim toa As IGPVariable
        Dim tob As IGPVariable
        Dim toc As IGPVariable
        Dim tpa As String
        Dim tpb As String
        Dim ipx As IGeoProcessorSettings
        Dim siv As String
        Dim vof As Boolean
        Dim stg As String
        Try
            ' Each run creates its own core object rather than reusing the one from IsLicensed.
            pTransEnt = New etgw_100_92.ETGW_CoreClass
            ipu = CType(paramvalues.Element(0), IGPParameter)
            m_v = ipu.Value
            ' Values can arrive wrapped as GP variables; they are unpacked only when the cast
            ' succeeds.
            toa = TryCast(m_v, IGPVariable)
            If (Not (toa Is Nothing)) Then
                m_v = m_gpu.UnpackGPValue(m_v)
            End If
            ' DecodeFeatureLayer fills the feature class and query filter through its ByRef
            ' arguments.
            m_gpu.DecodeFeatureLayer(m_v, nty, ntx)
            ipu = CType(paramvalues.Element(1), IGPParameter)
            m_v = ipu.Value
            tob = TryCast(m_v, IGPVariable)
            If (Not (tob Is Nothing)) Then
                m_v = m_gpu.UnpackGPValue(m_v)
            End If
            ' The output path text is kept for the warning and error messages and is passed to the
            ' core as the target.
            stg = m_v.GetAsText
            siv = stg
            ipx = CType(envMgr, IGeoProcessorSettings)
            vof = m_gpu.Exists(m_v)
            ' An existing output is deleted, with a warning, only when the environment allows
            ' overwriting; otherwise the run stops with an error before any work is done.
            If (vof = True) Then
                If (ipx.OverwriteOutput = True) Then
                    message.AddWarning(siv & ModETGlobals.StrOverwrittenWarning)
                    m_gpu.Delete(m_v)
                Else
                    message.AddError(2, siv & ModETGlobals.pStrToOutput0124)
                    Exit Sub
                End If
            End If
            ipu = CType(paramvalues.Element(2), IGPParameter)
            m_v = ipu.Value
            toc = TryCast(m_v, IGPVariable)
            If (Not (toc Is Nothing)) Then
                m_v = m_gpu.UnpackGPValue(m_v)
            End If
            If (m_v.IsEmpty = True) Then
                tpa = ModETGlobals.pStrToOutput0125
            End If
            tpa = m_v.GetAsText
            ' The option text picks one of three ifcUHxDefRt_Out constants, for example the third
            ' coded string gives ifcUHxDefRt_Out_corner; any text outside the three, including an
            ' empty one, uses the same constant as the first option.
            Select Case tpa
                Case ModETGlobals.pStrToOutput0125
                    tpb = ModETGlobals.ifcUHxDefRt_Out_isect
                Case ModETGlobals.pStrToOutput0126
                    tpb = ModETGlobals.ifcUHxDefRt_Out_ctr
                Case ModETGlobals.pStrToOutput0127
                    tpb = ModETGlobals.ifcUHxDefRt_Out_corner
                Case Else
                    tpb = ModETGlobals.ifcUHxDefRt_Out_isect
            End Select
            Dim uz As String
            uz = System.String.Empty
            ' uz receives the core's error text through its ByRef argument, and a Nothing result
            ' signals failure.
            tnz = pTransEnt.FeaturesToBoundingRectangles2(nty, siv, tpb, uz)
            If (tnz Is Nothing) Then
                ' The core's own error text is appended so the cause reaches the user.
                message.AddError(2, ModETGlobals.strToOutput0128 & uz)
                Exit Sub
            End If
        Catch ex As Exception
            ' Exceptions are not rethrown; they become an error with code 2 carrying
            ' Err.Description.
            message.AddError(2, ModETGlobals.strToOutput0129 & Err.Description)
        End Try
    End Sub

End Class
End Namespace
