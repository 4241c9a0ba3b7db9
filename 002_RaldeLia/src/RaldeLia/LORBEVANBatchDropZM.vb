Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geoprocessing

Namespace RaldeLia
''' <summary>
''' Geoprocessing tool, the batch form of LORBEVANDropZM in the pattern of LORBEVANBatchErase.
''' Parameters by position: 0 a value table of feature layers, 1 the output workspace, 2 an optional
''' text added to each output's name. Each input layer gets its own output in the workspace: its
''' features without Z and M values.
''' </summary>
Public Class LORBEVANBatchDropZM
    Implements IGPFunction
    ''' <summary>
    ''' This field holds the parameter definitions, cached on the first Validate. Execute works from
    ''' its own local of the same name.
    ''' </summary>
    Dim pParams As IArray
    Dim pGPUtilities As GPUtilities = New GPUtilities
    ''' <summary>
    ''' IsLicensed and Execute each create their own core object here, so nothing is shared between
    ''' a licence check and a run.
    ''' </summary>
    Private ET As etgw_100_92.ETGW_Core

    Public ReadOnly Property DisplayName() As String Implements IGPFunction.DisplayName
        Get
            Return ResourceText.GetText("LORBEVANBatchDropZM.DisplayName")
        End Get
    End Property

    Public ReadOnly Property FullName() As IName Implements IGPFunction.FullName
        Get
            ' Index 60 of the name table is "ETBatchDropZM", matching Name; renumbering the table
            ' would point this at another tool.
            Return CType(GPFunctionNames.CreateFunctionName(60), IName)
        End Get
    End Property

    Public ReadOnly Property HelpContext() As Integer Implements IGPFunction.HelpContext
        Get
            Return 6010
        End Get
    End Property

    Public ReadOnly Property HelpFile() As String Implements IGPFunction.HelpFile
        Get
            Return My.Application.Info.DirectoryPath & "\VelriVan.chm"
        End Get
    End Property

    Public ReadOnly Property MetadataFile() As String Implements IGPFunction.MetadataFile
        Get
            Return "BatchDropZM.xml"
        End Get
    End Property

    Public ReadOnly Property Name() As String Implements IGPFunction.Name
        Get
            Return "ETBatchDropZM"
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
        ' Each licence check builds a new core object. Only a result of 101 licenses the tool, and
        ' a thrown exception is not caught here.
        Return ET.ET_Torbi(552988) = 101
    End Function

    Public ReadOnly Property ParameterInfo() As IArray Implements IGPFunction.ParameterInfo
        Get
            Try
                Dim parameterArray As IArray = New ESRI.ArcGIS.esriSystem.Array
                Dim pVTType As IGPValueTableType = New GPValueTableType()
                Dim pLayerType As IGPDataType = New GPFeatureLayerType()
                ' The value table has one column of feature layers, 100 wide, mirrored in the
                ' empty default value below.
                pVTType.AddDataType(pLayerType, "Layer", 100, Nothing)
                Dim pVT As IGPValueTable = New GPValueTable
                pVT.AddDataType(pLayerType)
                parameterArray.Add(NewParameter(pVTType, pVT, "in_layers", esriGPParameterType.esriGPParameterTypeRequired))
                ' With only three parameters, Execute reads the workspace at 1 and the suffix at
                ' 2, not at 2 and 3 as the batch clip does.
                parameterArray.Add(NewParameter(New DEWorkspaceType, New DEWorkspace, "out_workspace", esriGPParameterType.esriGPParameterTypeRequired))
                parameterArray.Add(NewParameter(New GPStringType, New GPString, "name_suffix", esriGPParameterType.esriGPParameterTypeOptional))
                Return parameterArray
            Catch
                ' On any failure the host gets Nothing instead of a partial definition list.
                Return Nothing
            End Try
        End Get
    End Property

    Private Shared Function NewParameter(ByVal type As IGPDataType, ByVal value As IGPValue, ByVal name As String, ByVal kind As esriGPParameterType) As IGPParameterEdit
        Dim pParam As IGPParameterEdit = New GPParameter
        pParam.DataType = type
        pParam.Value = value
        pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
        ' Display names come from the resource under "LORBEVANBatchDropZM." plus the parameter
        ' name, for example LORBEVANBatchDropZM.out_workspace.
        pParam.DisplayName = ResourceText.GetText("LORBEVANBatchDropZM." & name)
        pParam.Enabled = True
        pParam.Name = name
        pParam.ParameterType = kind
        Return pParam
    End Function

    ''' <summary>The host's checks, and each layer of the table must hold Z or M values.</summary>
    Public Function Validate(ByVal paramvalues As IArray, ByVal updateValues As Boolean, ByVal envMgr As IGPEnvironmentManager) As IGPMessages Implements IGPFunction.Validate
        Dim iMsgs As IGPMessages = New GPMessages()
        Try
            ' The definitions are built on demand, because InternalValidate needs them and
            ' Validate may be the first call made.
            If pParams Is Nothing Then pParams = Me.ParameterInfo
            iMsgs = pGPUtilities.InternalValidate(pParams, paramvalues, updateValues, True, envMgr)
            Dim pLayers As IGPValueTable = pGPUtilities.UnpackGPValue(paramvalues.Element(0))
            ' Rows that are empty or name no existing layer are skipped, which leaves them to the
            ' host's own messages.
            For i As Integer = 0 To pLayers.RecordCount - 1
                Dim pGPValue As IGPValue = pLayers.GetValue(i, 0)
                If pGPValue.IsEmpty OrElse Not pGPUtilities.Exists(pGPValue) Then Continue For
                Dim pFeatClass As IFeatureClass = Nothing
                pGPUtilities.DecodeFeatureLayer(pGPValue, pFeatClass, Nothing)
                ' Or, not OrElse, evaluates HasM even when HasZ is True. A layer passes when it
                ' has either Z or M values, and fails only when it has neither.
                If Not (ShapeValues.HasZ(pFeatClass) Or ShapeValues.HasM(pFeatClass)) Then
                    ' Every failing layer writes into the same message slot of parameter 0. With
                    ' two layers lacking Z and M, only the last one's name is shown.
                    iMsgs.ReplaceError(0, 2, pGPValue.GetAsText() & ResourceText.GetText("LORBEVANBatchDropZM.NoZM"))
                End If
            Next
            Return iMsgs
        Catch
            ' An exception while decoding or checking a layer becomes a general error with the
            ' caught message.
            iMsgs.AddError(2, ResourceText.GetText("LORBEVANBatchDropZM.ValidateFailed") & Err.Description)
            Return iMsgs
        End Try
    End Function

    Public Sub Execute(ByVal paramvalues As IArray, ByVal trackcancel As ITrackCancel, ByVal envMgr As IGPEnvironmentManager, ByVal message As IGPMessages) Implements IGPFunction.Execute
        Try
            Me.ET = New etgw_100_92.ETGW_CoreClass
            Dim pParams As IArray = paramvalues
            ' Layers that are empty or do not exist leave their slot Nothing, as in the batch erase.
            Dim pLayers As IGPValueTable = pGPUtilities.UnpackGPValue(pParams.Element(0))
            ' The array has one slot more than the records, because VB counts to the upper bound.
            ' That last slot and any skipped row stay Nothing.
            Dim InFeat(pLayers.RecordCount) As IFeatureClass
            For i As Integer = 0 To pLayers.RecordCount - 1
                Dim pGPValue As IGPValue = pLayers.GetValue(i, 0)
                ' The ByRef second argument receives the decoded feature class for row i.
                If Not pGPValue.IsEmpty AndAlso pGPUtilities.Exists(pGPValue) Then pGPUtilities.DecodeFeatureLayer(pGPValue, InFeat(i), Nothing)
            Next

            ' A blank suffix is passed as it stands; GetAsText returns the workspace path as text.
            Dim sWorkspace As String = pGPUtilities.UnpackGPValue(pParams.Element(1)).GetAsText()
            Dim sSuffix As String = pGPUtilities.UnpackGPValue(pParams.Element(2)).GetAsText()

            Dim objErr As String = String.Empty
            ' BatchDropZM receives the whole array, Nothing slots included. On False, its objErr
            ' text follows the Failed message.
            If Not ET.BatchDropZM(InFeat, sWorkspace, sSuffix, objErr) Then
                message.AddError(2, ResourceText.GetText("LORBEVANBatchDropZM.Failed") & objErr)
            End If
        Catch
            ' Any exception in the run is reported as a single error with code 2 and goes no
            ' further.
            message.AddError(2, ResourceText.GetText("LORBEVANBatchDropZM.ExecuteFailed") & Err.Description)
        End Try
    End Sub
End Class
End Namespace
