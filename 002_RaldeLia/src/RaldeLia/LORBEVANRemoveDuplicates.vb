' Exposes a geoprocessing tool that passes an input feature layer, an optional reference layer and
' an output path to the core object's RemoveExactDuplicates. ParameterInfo fixes the three
' parameters at positions 0, 1 and 2, and both Validate and Execute read them by those positions.
' Validate caches the definitions in m_paramvarray, checks that the two layers share a spatial
' reference, and gives the output a schema copied from the input. That schema carries an integer
' ET_GeoWizards field. Execute unpacks the same positions, handles an existing output according to
' the overwrite setting, and then runs the core call. It clears m_paramvarray afterwards, so the
' next Validate rebuilds the definitions.
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geoprocessing

Namespace RaldeLia
Public Class LORBEVANRemoveDuplicates
    Implements ESRI.ArcGIS.Geoprocessing.IGPFunction

#Region "Global Variables"
    ''' <summary>
    ''' Holds whichever parameter value was unpacked last; Validate and Execute both overwrite it on
    ''' every pass, so it carries nothing useful between calls.
    ''' </summary>
    Private m_value As IGPValue
    'define the input and output parameters
    Private m_paramvarray As IArray
    Private m_gpUtilities As GPUtilities = New GPUtilities
    ''' <summary>
    ''' A new core object is assigned here by both IsLicensed and Execute, replacing any earlier
    ''' one.
    ''' </summary>
    Private _ETTool As etgw_100_92.ETGW_Core
#End Region

#Region "IGPFunction Members"
    Private ReadOnly Property IGPFunction_DisplayName() As String Implements IGPFunction.DisplayName
        Get
            Return "RemoveDuplicates"
        End Get
    End Property

    Private ReadOnly Property IGPFunction_FullName() As IName Implements IGPFunction.FullName
        Get
            Return Fullname(66)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_HelpContext() As Integer Implements IGPFunction.HelpContext
        Get
            Return 5060
        End Get
    End Property

    Private ReadOnly Property IGPFunction_HelpFile() As String Implements IGPFunction.HelpFile
        Get
            ' The help file is looked up under a Help folder beside the running application's
            ' directory.
            Return My.Application.Info.DirectoryPath & "\Help\toolbox.chm"
        End Get
    End Property

    Private ReadOnly Property IGPFunction_MetadataFile() As String Implements IGPFunction.MetadataFile
        Get
            Return "ET.xml"
        End Get
    End Property

    Private ReadOnly Property IGPFunction_Name() As String Implements IGPFunction.Name
        Get
            Return "RemoveDuplicates"
        End Get
    End Property

    Private ReadOnly Property IGPFunction_ToolboxCLSID() As ESRI.ArcGIS.esriSystem.UID Implements IGPFunction.DialogCLSID
        Get
            Return Nothing
        End Get
    End Property

    Private Function IGPFunction_GetRenderer(ByVal pParam As IGPParameter) As Object Implements IGPFunction.GetRenderer
        Return Nothing
    End Function

    Private Function IGPFunction_IsLicensed() As Boolean Implements IGPFunction.IsLicensed
        _ETTool = New etgw_100_92.ETGW_CoreClass
        ' The licence answer depends only on whether ET_Torbi returns 101 for this fixed argument;
        ' every other return value reports the tool as unlicensed.
        Select Case _ETTool.ET_Torbi(&H90FEC)
            Case 101
                Return True
            Case Else
                Return False
        End Select
    End Function

    Private ReadOnly Property IGPFunction_ParameterInfo() As IArray Implements IGPFunction.ParameterInfo
        Get
            Try
                ' The order of the Add calls fixes the indices 0, 1 and 2 that Validate and
                ' Execute use, so reordering here means changing both of them.
                Dim pParamary As IArray = New ESRI.ArcGIS.esriSystem.Array
                'input FeatureLayer
                Dim pParam1 As IGPParameterEdit = New GPParameter
                With pParam1
                    .DataType = New GPFeatureLayerType
                    .Value = New GPFeatureLayer
                    .Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    .DisplayName = "Inputfeaturelayer"
                    .Name = "InputfeatureLayer"
                    .Enabled = True
                    .ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                End With
                pParamary.Add(pParam1)

                'input FeatureLayer
                Dim pParam2 As IGPParameterEdit = New GPParameter
                With pParam2
                    .DataType = New GPFeatureLayerType
                    .Value = New GPFeatureLayer
                    .Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    .DisplayName = "Referencelayer"
                    .Name = "ReferenceLayer"
                    .Enabled = True
                    ' Because this parameter is optional, Execute decodes it only when it is not
                    ' empty, and otherwise passes Nothing.
                    .ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                End With
                pParamary.Add(pParam2)

                'output feature class
                Dim pParam5 As IGPParameterEdit = New GPParameter
                With pParam5
                    ' Validate later replaces this value with a clone that carries the input's
                    ' shape type and an adjusted field list.
                    .DataType = New DEFeatureClassType
                    .Value = New DEFeatureClass
                    .Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                    .DisplayName = "Outputfeatureclass"
                    .Enabled = True
                    .Name = "Outputfeatureclass"
                    .ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                End With
                pParamary.Add(pParam5)


                Return pParamary
            Catch
                Return Nothing
            End Try
        End Get
    End Property

    Private Function IGPFunction_Validate(ByVal paramvalues As IArray, ByVal updateValues As Boolean, _
                                          ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements IGPFunction.Validate

        Dim pTarget As IFeatureClass = Nothing
        Dim pReference As IFeatureClass = Nothing
        Dim pGPMessages As IGPMessages = New GPMessages
        Try
            ' The definitions are cached and reused across repeated validations until Execute
            ' clears them.
            If m_paramvarray Is Nothing Then m_paramvarray = IGPFunction_ParameterInfo()

            'Internal Validate
            pGPMessages = m_gpUtilities.InternalValidate(m_paramvarray, paramvalues, updateValues, True, envMgr)

            'modify parameters after internal validate here
            For i As Integer = 0 To m_paramvarray.Count - 1
                ' 0 = Inputfeaturelayer, 1= Referencelayer
                Dim pParameter As IGPParameter = m_paramvarray.Element(i)
                ' The value at each index lines up with the definition at the same index.
                Dim pParamvalue As IGPParameter = paramvalues.Element(i)
                m_value = m_gpUtilities.UnpackGPValue(pParamvalue)
                ' The message at the same index is the one replaced when the spatial reference
                ' check fails.
                Dim pMessage As IGPMessage = pGPMessages.GetMessage(i)


                'If empty do nothing
                If m_value.IsEmpty Then Continue For

                'Check if Source Feature set exists.
                If i = 0 Then
                    If m_gpUtilities.Exists(m_value) Then
                        Dim sTemp As String = m_value.GetAsText
                        ' Text containing a double quote goes through RemoveQuotes and is written
                        ' back before the layer is decoded.
                        If sTemp.Contains("""") = True Then
                            sTemp = RemoveQuotes(sTemp)
                            m_value.SetAsText(sTemp)
                        End If
                        Call m_gpUtilities.DecodeFeatureLayer(m_value, pTarget, Nothing)
                    Else
                        Continue For
                    End If
                ElseIf i = 1 Then
                    If m_gpUtilities.Exists(m_value) Then
                        Dim sTemp As String = m_value.GetAsText
                        If sTemp.Contains("""") = True Then
                            sTemp = RemoveQuotes(sTemp)
                            Dim pError As IGPMessage = m_value.SetAsText(sTemp)
                        End If
                        Call m_gpUtilities.DecodeFeatureLayer(m_value, pReference, Nothing)

                        'Check if the source and overwrite shape fields are the same
                        If pTarget Is Nothing Then Continue For
                        Dim pIGeoDS As IGeoDataset = pTarget
                        Dim PosrcFld As ISpatialReference = pIGeoDS.SpatialReference
                        pIGeoDS = pReference
                        Dim PoOverWriteFld As ISpatialReference = pIGeoDS.SpatialReference
                        ' The error is attached to the reference parameter's slot, so the input
                        ' layer itself stays valid in the dialog messages.
                        If SameSpatialReference(PosrcFld, PoOverWriteFld) = False Then pGPMessages.ReplaceError(i, esriMessageSeverity.esriMessageSeverityError, "Coordinatesystemsarenotforthesamedataset")
                    Else
                        Continue For
                    End If
                    ' 2= output featureclass
                ElseIf i = 2 Then
                    ' The output path need not exist yet; GetWorkspaceType classifies it, for
                    ' example as GEODATABASE or SHAPEFILE.
                    Dim sPath As String = m_value.GetAsText
                    If sPath.Contains("""") = True Then
                        sPath = RemoveQuotes(sPath)
                    End If
                    Dim sParentPath As String = GetWorkspaceType(sPath)
                    ' In Visual Basic, comparing a String with Nothing treats Nothing as an empty
                    ' string. An empty or Nothing result therefore skips schema building and
                    ' leaves the output value unchanged.
                    If sParentPath <> Nothing Then
                        ' The schema comes from the input layer at index 0, whatever the variable
                        ' name suggests.
                        Dim pOutpuTparam As IGPParameter = paramvalues.Element(0)
                        Dim pGPValue As IGPValue = m_gpUtilities.UnpackGPValue(pOutpuTparam)
                        Dim pTargetDETable As IDETable = m_gpUtilities.DecodeDETable(pGPValue)

                        ' Exit For ends the loop; since the output is the last index, its only
                        ' effect is that no schema is built.
                        If pTargetDETable Is Nothing Then Exit For 'If we cannot decode then reject
                        Dim pTargetDEFC As IDEFeatureClass = pTargetDETable
                        Dim pFields As IFieldsEdit
                        pFields = pTargetDETable.Fields
                        Dim pClone As IClone
                        ' The fields are cloned through IClone so that the field changes below do
                        ' not alter the input's data element.
                        pClone = pFields
                        Dim pOutFCFields As IFieldsEdit = pClone.Clone
                        Dim temp As IFields = Nothing
                        ' Only geodatabase and shapefile outputs get their fields adapted; any
                        ' other type puts an error on the output parameter and stops the loop.
                        If sParentPath = "GEODATABASE" Then
                            temp = GetGeodatabaseFields(pOutFCFields)
                        ElseIf sParentPath = "SHAPEFILE" Then
                            temp = GetShapefileFields(pOutFCFields)
                        Else
                            pGPMessages.ReplaceError(i, esriMessageSeverity.esriMessageSeverityError, pParameter.DisplayName & "Filetypenotcompatible")
                            Exit For
                        End If

                        ' When the adapting helper returns Nothing, the unadjusted clone is kept.
                        If Not temp Is Nothing Then pOutFCFields = temp
                        'Check fields
                        Dim fld As Long = pOutFCFields.FindField("ET_GeoWizards")
                        ' FindField returns -1 when the field is missing, so ET_GeoWizards is
                        ' added at most once and an existing field is left as it is.
                        If fld = -1 Then
                            'Add need Unique ID Field to Output.
                            Dim pFld As IFieldEdit = New Field
                            pFld.Name = "ET_GeoWizards"
                            pFld.Type = esriFieldType.esriFieldTypeInteger
                            pOutFCFields.AddField(pFld)
                        End If

                        ' The current output value is cloned, given the input's shape type and the
                        ' adjusted fields, and then packed back into this parameter's value.
                        Dim pTempVal As IGPValue = CType(m_value, IClone).Clone
                        Dim pNewFC As IDEFeatureClass = pTempVal

                        pNewFC.ShapeType = pTargetDEFC.ShapeType

                        pTargetDETable = pNewFC
                        pTargetDETable.Fields = pOutFCFields
                        pTempVal = pTargetDETable
                        m_gpUtilities.PackGPValue(pTempVal, pParamvalue)
                    End If


                End If

            Next
            Return pGPMessages

        Catch ex As Exception
            ' Any exception ends validation with one appended error (code 2); the messages
            ' gathered before it are still returned.
            pGPMessages.AddError(2, "Anerroroccured" & Err.Description & ".")
            Return pGPMessages
        End Try
    End Function

    Private Sub IGPFunction_Execute(ByVal paramvalues As IArray, ByVal trackcancel As ITrackCancel, _
                                    ByVal envMgr As IGPEnvironmentManager, ByVal message As IGPMessages) Implements IGPFunction.Execute
        Dim pInFeatureClass As IFeatureClass
        Dim pFcInputFeature As IFeatureClass = Nothing
        Dim pInFeatureClass2 As IFeatureClass = Nothing

        Dim pQueryFilter As ESRI.ArcGIS.Geodatabase.IQueryFilter = Nothing
        Try

            _ETTool = New etgw_100_92.ETGW_CoreClass
            ' The runtime values are read by the same positions that ParameterInfo defined.
            m_paramvarray = paramvalues

            '0= Input FeatureLayer
            Dim parameter As IGPParameter = m_paramvarray.Element(0)
            m_value = parameter.Value
            ' A value wrapped in a variable is unpacked to the underlying value before it is
            ' decoded.
            If TypeOf m_value Is IGPVariable Then
                m_value = m_gpUtilities.UnpackGPValue(m_value)
            End If
            Call m_gpUtilities.DecodeFeatureLayer(m_value, pFcInputFeature, pQueryFilter)

            '1= optional Feature Layer
            parameter = m_paramvarray.Element(1)
            m_value = parameter.Value

            If TypeOf m_value Is IGPVariable Then
                m_value = m_gpUtilities.UnpackGPValue(m_value)
            End If
            ' With an empty reference layer, pInFeatureClass2 stays Nothing and is passed to the
            ' core call as Nothing.
            If m_value.IsEmpty = False Then
                Call m_gpUtilities.DecodeFeatureLayer(m_value, pInFeatureClass2, Nothing)
            End If

            '2= output feature class
            parameter = m_paramvarray.Element(2)
            m_value = parameter.Value

            If TypeOf m_value Is IGPVariable Then
                m_value = m_gpUtilities.UnpackGPValue(m_value)
            End If

            'Get the feature class name.
            Dim sOutPath As String = m_value.GetAsText
            Dim pSettings As IGeoProcessorSettings = envMgr

            ' An existing output is deleted with a warning when the overwrite setting is on.
            ' Otherwise an error is added and the tool returns without running.
            If m_gpUtilities.Exists(m_value) Then
                If pSettings.OverwriteOutput Then
                    message.AddWarning(sOutPath & "Deleted.")
                    m_gpUtilities.Delete(m_value)
                Else
                    message.AddError(2, sOutPath & "alreadyexists.")
                    Exit Sub
                End If
            End If

            Dim sErrorMsg As String = String.Empty

            ' The core call writes to sOutPath and receives sErrorMsg by reference; a Nothing
            ' result signals failure.
            pInFeatureClass = _ETTool.RemoveExactDuplicates(pFcInputFeature, sOutPath, pInFeatureClass2, sErrorMsg)

            If pInFeatureClass Is Nothing Then
                message.AddError(2, "Unabletocreateoutput." & sErrorMsg)
                Exit Sub
            End If


        Catch ex As Exception
            ' Any exception is reported as error code 2 with the error description appended.
            message.AddError(2, "Anerroroccurred." & Err.Description)
        Finally
            ' Clearing this makes the next Validate rebuild the definitions from ParameterInfo
            ' instead of reusing these runtime values.
            m_paramvarray = Nothing
        End Try
    End Sub

#End Region
End Class
End Namespace
