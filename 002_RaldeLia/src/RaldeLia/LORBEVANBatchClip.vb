Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Geometry

Namespace RaldeLia
''' <summary>
''' Geoprocessing tool, the sibling of LORBEVANBatchErase that keeps what the polygons cover instead of
''' taking it away. Parameters by position: 0 a value table of feature layers, 1 the clip polygon
''' layer, 2 the output workspace, 3 an optional text added to each output's name, 4 an optional
''' tolerance. Each input layer gets its own output in the workspace.
''' </summary>
Public Class LORBEVANBatchClip
    Implements IGPFunction
    ''' <summary>
    ''' Validate fills this field with the parameter definitions on its first call, so ParameterInfo
    ''' is built once per instance. Execute reads its values through a local of the same name
    ''' instead.
    ''' </summary>
    Dim pParams As IArray
    Dim pGPUtilities As GPUtilities = New GPUtilities
    ''' <summary>
    ''' IsLicensed and Execute each replace this with a new core object, so no state carries from
    ''' one to the other.
    ''' </summary>
    Private ET As etgw_100_92.ETGW_Core

    Public ReadOnly Property DisplayName() As String Implements IGPFunction.DisplayName
        Get
            Return ResourceText.GetText("LORBEVANBatchClip.DisplayName")
        End Get
    End Property

    Public ReadOnly Property FullName() As IName Implements IGPFunction.FullName
        Get
            ' Index 52 of the name table is "ETBatchClip", the same text Name returns; the two
            ' must stay equal.
            Return CType(GPFunctionNames.CreateFunctionName(52), IName)
        End Get
    End Property

    Public ReadOnly Property HelpContext() As Integer Implements IGPFunction.HelpContext
        Get
            Return 4010
        End Get
    End Property

    Public ReadOnly Property HelpFile() As String Implements IGPFunction.HelpFile
        Get
            ' The help file is looked for in the running application's folder.
            Return My.Application.Info.DirectoryPath & "\VelriVan.chm"
        End Get
    End Property

    Public ReadOnly Property MetadataFile() As String Implements IGPFunction.MetadataFile
        Get
            Return "BatchClip.xml"
        End Get
    End Property

    Public ReadOnly Property Name() As String Implements IGPFunction.Name
        Get
            Return "ETBatchClip"
        End Get
    End Property

    Public ReadOnly Property DialogCLSID() As UID Implements IGPFunction.DialogCLSID
        Get
            Return Nothing
        End Get
    End Property

    Public Function GetRenderer(ByVal pParam As IGPParameter) As Object Implements IGPFunction.GetRenderer
        Return Nothing
    End Function

    ''' <summary>Licensed only when ET_Torbi returns 101, as for the other batch tools.</summary>
    Public Function IsLicensed() As Boolean Implements IGPFunction.IsLicensed
        ET = New etgw_100_92.ETGW_Core
        ' A fresh core object is created for each check. Any result other than 101 leaves the tool
        ' unlicensed, and an exception here is not caught.
        Return ET.ET_Torbi(552988) = 101
    End Function

    Public ReadOnly Property ParameterInfo() As IArray Implements IGPFunction.ParameterInfo
        Get
            Try
                Dim parameterArray As IArray = New ESRI.ArcGIS.esriSystem.Array
                ' The value table has a single column of feature layers, with 100 passed as the
                ' column width.
                Dim pVTType As IGPValueTableType = New GPValueTableType()
                Dim pLayerType As IGPDataType = New GPFeatureLayerType()
                pVTType.AddDataType(pLayerType, "Layer", 100, Nothing)
                ' The empty default value gets the same single layer column, so it matches the
                ' type above.
                Dim pVT As IGPValueTable = New GPValueTable
                pVT.AddDataType(pLayerType)
                parameterArray.Add(NewParameter(pVTType, pVT, "in_layers", esriGPParameterType.esriGPParameterTypeRequired))

                ' The domain limits the clip layer to polygon feature classes, so the host turns
                ' away points or lines before Validate's own check.
                Dim pFCDomain As IGPFeatureClassDomain = New GPFeatureClassDomain()
                pFCDomain.AddType(esriGeometryType.esriGeometryPolygon)
                Dim pParam = NewParameter(New GPFeatureLayerType, New GPFeatureLayer, "clip_layer", esriGPParameterType.esriGPParameterTypeRequired)
                pParam.Domain = pFCDomain
                parameterArray.Add(pParam)

                ' Positions 2 to 4 are read back by index in Validate and Execute, so the order
                ' here fixes those indexes.
                parameterArray.Add(NewParameter(New DEWorkspaceType, New DEWorkspace, "out_workspace", esriGPParameterType.esriGPParameterTypeRequired))
                parameterArray.Add(NewParameter(New GPStringType, New GPString, "name_suffix", esriGPParameterType.esriGPParameterTypeOptional))
                parameterArray.Add(NewParameter(New GPDoubleType, New GPDouble, "tolerance", esriGPParameterType.esriGPParameterTypeOptional))
                Return parameterArray
            Catch
                ' On any failure the host receives Nothing rather than a partial list.
                Return Nothing
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Every parameter is an input. Its display name is the resource under "LORBEVANBatchClip."
    ''' plus the parameter name, for example LORBEVANBatchClip.tolerance.
    ''' </summary>
    Private Shared Function NewParameter(ByVal type As IGPDataType, ByVal value As IGPValue, ByVal name As String, ByVal kind As esriGPParameterType) As IGPParameterEdit
        Dim pParam As IGPParameterEdit = New GPParameter
        pParam.DataType = type
        pParam.Value = value
        pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
        pParam.DisplayName = ResourceText.GetText("LORBEVANBatchClip." & name)
        pParam.Enabled = True
        pParam.Name = name
        pParam.ParameterType = kind
        Return pParam
    End Function

    ''' <summary>The host's checks, and a negative tolerance is an error.</summary>
    Public Function Validate(ByVal paramvalues As IArray, ByVal updateValues As Boolean, ByVal envMgr As IGPEnvironmentManager) As IGPMessages Implements IGPFunction.Validate
        Dim iMsgs As IGPMessages = New GPMessages()
        Try
            ' The definitions are built here because Validate can run before ParameterInfo has
            ' been asked for.
            If pParams Is Nothing Then pParams = Me.ParameterInfo
            ' The host's checks run first; the tolerance check below may then overwrite the
            ' message for parameter 4.
            iMsgs = pGPUtilities.InternalValidate(pParams, paramvalues, updateValues, True, envMgr)
            Dim tolerance As IGPValue = pGPUtilities.UnpackGPValue(paramvalues.Element(4))
            ' The tolerance text is converted to a number implicitly for the comparison: "-0.5"
            ' raises the error and "0" passes. Text that is not a number throws and ends in the
            ' Catch, which adds a validation-failed error.
            If Not tolerance.IsEmpty AndAlso tolerance.GetAsText() < 0 Then
                ' This puts an error with code 2 into parameter 4's message slot, prefixed by that
                ' parameter's display name.
                iMsgs.ReplaceError(4, 2, DirectCast(pParams.Element(4), IGPParameter).DisplayName & ResourceText.GetText("LORBEVANBatchClip.NegativeTolerance"))
            End If
            Return iMsgs
        Catch
            iMsgs.AddError(2, ResourceText.GetText("LORBEVANBatchClip.ValidateFailed") & Err.Description)
            Return iMsgs
        End Try
    End Function

    Public Sub Execute(ByVal paramvalues As IArray, ByVal trackcancel As ITrackCancel, ByVal envMgr As IGPEnvironmentManager, ByVal message As IGPMessages) Implements IGPFunction.Execute
        Try
            ' A new core instance is created for each run, independent of the one IsLicensed made.
            Me.ET = New etgw_100_92.ETGW_CoreClass
            Dim pParams As IArray = paramvalues
            ' Layers that are empty or do not exist leave their slot Nothing, as in the batch erase.
            Dim pLayers As IGPValueTable = pGPUtilities.UnpackGPValue(pParams.Element(0))
            ' VB sizes an array by its upper bound, so 3 records give slots 0 to 3. Slot 3, and
            ' any row skipped below, stay Nothing when the array reaches BatchClip.
            Dim InFeat(pLayers.RecordCount) As IFeatureClass
            For i As Integer = 0 To pLayers.RecordCount - 1
                Dim pGPValue As IGPValue = pLayers.GetValue(i, 0)
                ' DecodeFeatureLayer fills InFeat(i) through its ByRef argument; rows that are
                ' empty or missing are passed over.
                If Not pGPValue.IsEmpty AndAlso pGPUtilities.Exists(pGPValue) Then pGPUtilities.DecodeFeatureLayer(pGPValue, InFeat(i), Nothing)
            Next

            Dim ClipFeat As IFeatureClass = Nothing
            ' The clip layer is decoded without the empty or exists check that the input rows get.
            pGPUtilities.DecodeFeatureLayer(pGPUtilities.UnpackGPValue(pParams.Element(1)), ClipFeat, Nothing)
            Dim sWorkspace As String = pGPUtilities.UnpackGPValue(pParams.Element(2)).GetAsText()
            Dim sSuffix As String = pGPUtilities.UnpackGPValue(pParams.Element(3)).GetAsText()
            Dim sTolerance As String = pGPUtilities.UnpackGPValue(pParams.Element(4)).GetAsText()
            ' An empty or non-numeric tolerance falls back to 1E-9. For example, "0.01" gives 0.01
            ' and "" gives 0.000000001. IsNumeric and CDbl follow the current culture.
            Dim dTolerance As Double = If(IsNumeric(sTolerance), CDbl(sTolerance), 0.000000001)

            Dim objErr As String = String.Empty
            ' BatchClip takes the tolerance before the suffix, unlike the parameter order. On
            ' False its reason in objErr is appended to the Failed text.
            If Not ET.BatchClip(InFeat, ClipFeat, sWorkspace, dTolerance, sSuffix, objErr) Then
                message.AddError(2, ResourceText.GetText("LORBEVANBatchClip.Failed") & objErr)
            End If
        Catch
            ' Any exception, including one from decoding, becomes one error message and does not
            ' reach the host.
            message.AddError(2, ResourceText.GetText("LORBEVANBatchClip.ExecuteFailed") & Err.Description)
        End Try
    End Sub
End Class
End Namespace
