' Defines a geoprocessing tool that reads a polyline feature layer and writes a point feature
' class of its nodes, with the line, crossing and dead-end node kinds chosen by three optional
' flags. The framework first reads ParameterInfo, which sets the six parameters at fixed indexes.
' Validate then checks and adjusts the values, giving the output a point schema, and Execute reads
' the same indexes back and passes them to ETGW_Core.ExportNodes. The m_pValue field is scratch
' space that Validate and Execute both overwrite while walking the parameters, and m_pCore is
' created anew in IsLicensed and in Execute.
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.Geometry

Namespace RaldeLia
Public Class LORBEVANExportNodes
    Implements IGPFunction

    ''' <summary>
    ''' Scratch holder for the parameter value being handled. Both Validate and Execute overwrite it
    ''' on each step, so it carries no meaning between calls.
    ''' </summary>
    Private m_pValue As IGPValue
    ''' <summary>
    ''' Parameter definitions, built on the first Validate call and reused after that, so later
    ''' validations skip rebuilding the array.
    ''' </summary>
    Private m_pParamInfo As IArray
    Private m_pGPUtilities As IGPUtilities
    ''' <summary>
    ''' Native core object. IsLicensed and Execute each replace it with a new instance rather than
    ''' sharing one.
    ''' </summary>
    Private m_pCore As etgw_100_92.ETGW_Core


    Public Sub New()
        ' Every Validate and Execute call relies on this utilities object for unpacking, packing,
        ' existence checks and deletion.
        m_pGPUtilities = New GPUtilities
    End Sub
#Region "IGPFunction Members"

    Private ReadOnly Property IGPFunction_DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            Return "ET_TRANSFER_EXPORT_NODES"
        End Get
    End Property

    Private ReadOnly Property IGPFunction_FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            ' The name object is taken from ET_Msgs.SendMsg and cast with DirectCast, so a result
            ' that does not implement IName throws here instead of returning Nothing.
            Return DirectCast(ET_Msgs.SendMsg(7), ESRI.ArcGIS.esriSystem.IName)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            Return 2190
        End Get
    End Property

    Private ReadOnly Property IGPFunction_HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            ' The help file is found relative to the running application's folder, so it must sit
            ' in a Documentation subfolder next to the binaries.
            Return My.Application.Info.DirectoryPath & "\Documentation\NorlaTros10.chm"
        End Get
    End Property

    Private ReadOnly Property IGPFunction_MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            Return "ET_ExportNodes_GPFunction.xml"
        End Get
    End Property

    Private ReadOnly Property IGPFunction_Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            Return "ET_ExportNodes"
        End Get
    End Property

    Private ReadOnly Property IGPFunction_DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            ' Returning Nothing leaves the framework to build its standard dialog from
            ' ParameterInfo.
            Return Nothing
        End Get
    End Property

    Private Function IGPFunction_GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
        Return Nothing
    End Function

    Private Function IGPFunction_IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        ' The license check builds its own core instance and replaces any earlier one held in
        ' m_pCore.
        m_pCore = New etgw_100_92.ETGW_Core
        ' The tool counts as licensed only when ET_Torbi, called with this fixed argument, returns
        ' exactly 101; any other result disables it.
        If m_pCore.ET_Torbi(552988) = 101 Then Return True
        Return False
    End Function

    Private ReadOnly Property IGPFunction_ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            Dim pParamArray As IArray
            ' This UID is assigned below as the control class of the PointID parameter.
            Dim pClipUID As UID = New UIDClass()
            Try

                pClipUID.Value = "esriGeoprocessingUI.PrjCoordSystemUIDlg"

                ' Parameters are added in order, and their positions (0 input, 1 output, 2
                ' PointID, 3 to 5 flags) are the indexes that Validate and Execute read, so
                ' reordering them here breaks both methods.
                pParamArray = New Array
                Dim pParameterEdit As IGPParameterEdit = New GPParameter
                ' The domain accepts only polyline feature classes as input.
                Dim pFCDomain As IGPFeatureClassDomain = New GPFeatureClassDomain
                pFCDomain.AddType(ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPolyline)
                pParameterEdit.DataType = New GPFeatureLayerType
                pParameterEdit.Domain = pFCDomain
                pParameterEdit.Value = New GPFeatureLayer
                pParameterEdit.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParameterEdit.DisplayName = "ET_STRING_INPUTNODES"
                pParameterEdit.Name = "Input_Nodes"
                pParameterEdit.Enabled = True
                pParameterEdit.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pParamArray.Add(pParameterEdit)

                pParameterEdit = New GPParameter
                pParameterEdit.DataType = New DEFeatureClassType
                pParameterEdit.Value = New DEFeatureClass
                pParameterEdit.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                pParameterEdit.DisplayName = "ET_STRING_OUTPUTNODES"
                pParameterEdit.Name = "Output_Nodes"
                pParameterEdit.Enabled = True
                pParameterEdit.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pParamArray.Add(pParameterEdit)

                pParameterEdit = New GPParameter
                pParameterEdit.DataType = New FieldType
                ' The ID field may be a small integer, an integer or a string field. Its
                ' dependency on Input_Nodes makes the field list come from the chosen input layer.
                Dim pFieldDomain As IGPFieldDomain = New GPFieldDomain
                pFieldDomain.AddType(ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeSmallInteger)
                pFieldDomain.AddType(ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeInteger)
                pFieldDomain.AddType(ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeString)
                pParameterEdit.Domain = pFieldDomain
                pParameterEdit.Value = New ESRI.ArcGIS.Geodatabase.Field
                pParameterEdit.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParameterEdit.DisplayName = "ET_STRING_GPPARAMPNAME"
                pParameterEdit.Enabled = True
                pParameterEdit.AddDependency("Input_Nodes")
                pParameterEdit.Name = "PointID"
                pParameterEdit.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeRequired
                pParameterEdit.ControlCLSID = pClipUID
                pParamArray.Add(pParameterEdit)

                ' The three Boolean flags are optional and start as new GPBoolean values. Execute
                ' treats all three being false as a request for every node kind.
                pParameterEdit = New GPParameter
                pParameterEdit.DataType = New GPBooleanType
                pParameterEdit.Value = New GPBoolean
                pParameterEdit.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParameterEdit.DisplayName = "LORBEVAN_PARAM_EXPORTLINENODE"
                pParameterEdit.Enabled = True
                pParameterEdit.Name = "Export_LineNode"
                pParameterEdit.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                pParamArray.Add(pParameterEdit)

                pParameterEdit = New GPParameter
                pParameterEdit.DataType = New GPBooleanType
                pParameterEdit.Value = New GPBoolean
                pParameterEdit.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParameterEdit.DisplayName = "LORBEVAN_PARAM_EXPORTCROSSNODE"
                pParameterEdit.Enabled = True
                pParameterEdit.Name = "Export_CrossNode"
                pParameterEdit.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                pParamArray.Add(pParameterEdit)

                pParameterEdit = New GPParameter
                pParameterEdit.DataType = New GPBooleanType
                pParameterEdit.Value = New GPBoolean
                pParameterEdit.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParameterEdit.DisplayName = "LORBEVAN_PARAM_EXPORTDEADEND"
                pParameterEdit.Enabled = True
                pParameterEdit.Name = "Export_DeadEnd"
                pParameterEdit.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                pParamArray.Add(pParameterEdit)

                Return pParamArray
            Catch
                Return Nothing
            End Try
        End Get
    End Property

    Private Function IGPFunction_Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate
        Dim intParam As Integer

        '32 these lines create a Messages object to store any messages that are returned from validate
        Dim pMessages As IGPMessages = New GPMessages
        Try

            ' The definitions are built only once and then cached in the field for later calls.
            If (m_pParamInfo Is Nothing) Then m_pParamInfo = IGPFunction_ParameterInfo
            ' The framework's standard validation runs first and fills pMessages with one message
            ' per parameter. The loop below only adjusts values and adds no new messages.
            pMessages = m_pGPUtilities.InternalValidate(m_pParamInfo, paramvalues, updateValues, True, envMgr)

            Dim pOutFC As IDEFeatureClass

            ' The index order of m_pParamInfo and paramvalues must match, because the Select Case
            ' acts on position and not on parameter name.
            For intParam = 0 To m_pParamInfo.Count - 1

                Dim pParam As IGPParameter = m_pParamInfo.Element(intParam)
                Dim pValueParam As IGPParameter = paramvalues.Element(intParam)

                m_pValue = m_pGPUtilities.UnpackGPValue(pValueParam)
                Dim pMessage As IGPMessage = pMessages.GetMessage(intParam)

                ' Empty values are skipped, so an unset output gets no schema here.
                If Not m_pValue.IsEmpty Then
                    Select Case intParam
                        Case 0
                            ' For an existing input whose text contains "*", the text is cut down
                            ' to the file name part by ET_FNC.GetFileNameFromPath. A non-existing
                            ' input is left as it is.
                            If m_pGPUtilities.Exists(m_pValue) Then
                                Dim sTemp As String = m_pValue.GetAsText
                                If sTemp.Contains("*") Then
                                    sTemp = ET_FNC.GetFileNameFromPath(sTemp)
                                    Dim pSetMessage As IGPMessage = m_pValue.SetAsText(sTemp)
                                End If
                            Else
                                Exit Select
                            End If
                        Case 1
                            Dim sTemp As String = m_pValue.GetAsText
                            If sTemp.Contains("*") Then sTemp = ET_FNC.GetFileNameFromPath(sTemp)
                            Dim sDir As String = ET_FNC.GetDirectoryFromPath(sTemp)
                            ' With no directory part, the output path gets no schema this pass.
                            If sDir = String.Empty Then Exit Select

                            ' The new Fields object starts out with no fields, so each FindField
                            ' check below returns -1 and all five fields are added in the order
                            ' PNTID (object ID), INNODE, COD, XPOS, YPOS.
                            Dim pNewF As IFieldsEdit = New Fields

                            Dim lRet As Long = pNewF.FindField("PNTID")
                            If lRet = -1 Then
                                Dim pPntIDFld As IFieldEdit = New Field
                                pPntIDFld.Name_2 = "PNTID"
                                pPntIDFld.Type_2 = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeOID
                                pNewF.AddField(pPntIDFld)
                            End If

                            lRet = pNewF.FindField("INNODE")
                            If lRet = -1 Then
                                Dim pPntIDFld As IFieldEdit = New Field
                                pPntIDFld.Name_2 = "INNODE"
                                pPntIDFld.Type_2 = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeInteger
                                pNewF.AddField(pPntIDFld)
                            End If

                            lRet = pNewF.FindField("COD")
                            If lRet = -1 Then
                                Dim pPntIDFld As IFieldEdit = New Field
                                pPntIDFld.Name_2 = "COD"
                                pPntIDFld.Type_2 = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeInteger
                                pNewF.AddField(pPntIDFld)
                            End If

                            lRet = pNewF.FindField("XPOS")
                            If lRet = -1 Then
                                Dim pPntIDFld As IFieldEdit = New Field
                                pPntIDFld.Name_2 = "XPOS"
                                pPntIDFld.Type_2 = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeInteger
                                pNewF.AddField(pPntIDFld)
                            End If

                            lRet = pNewF.FindField("YPOS")
                            If lRet = -1 Then
                                Dim pPntIDFld As IFieldEdit = New Field
                                pPntIDFld.Name_2 = "YPOS"
                                pPntIDFld.Type_2 = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeInteger
                                pNewF.AddField(pPntIDFld)
                            End If

                            ' The output value is cloned, given a point shape type and the new
                            ' field set, and then packed back into the parameter. This lets the
                            ' framework and later model steps see the output's schema before
                            ' Execute runs.
                            Dim pClone As IClone = m_pValue
                            Dim pNewValue As IGPValue = pClone.Clone
                            pOutFC = pNewValue
                            pOutFC.ShapeType = esriGeometryType.esriGeometryPoint
                            Dim pDET As IDETable = pOutFC
                            pDET.Fields = pNewF
                            pNewValue = pDET
                            m_pGPUtilities.PackGPValue(pNewValue, pValueParam)
                        ' Parameters 2 to 5 need no work beyond the standard validation.
                        Case 2

                        Case 3
                        Case 4
                        Case 5
                    End Select

                End If

            Next

            '41 output the updated messages
            Return pMessages

        Catch e As Exception
            '42 put the error message into the output messages if there is an exception in validate code
            pMessages.AddError(2, "ET_MSG_CODEERROR" & Err.Description & "")
            ' Any exception is reported as a single error built from Err.Description, with the
            ' standard validation messages kept.
            Return pMessages
        End Try

    End Function

    Private Sub IGPFunction_Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute
        Dim bLineNode As Boolean
        Dim bCrossNode As Boolean
        Dim bDeadEnd As Boolean
        Dim pGPBoolean As IGPBoolean

        Dim pFCSel As IFeatureClass = Nothing
        Dim pFC As IFeatureClass
        Dim sIn As String = String.Empty

        Try

            ' A new core instance is created for each run, separate from the one made by the
            ' license check.
            m_pCore = New etgw_100_92.ETGW_Core


            ' A local: the field of this name keeps the definitions that Validate caches.
            Dim m_pParamInfo As IArray = paramvalues

            Dim pParam As IGPParameter = m_pParamInfo.Element(0)
            m_pValue = pParam.Value

            ' Model variables wrap their values, so each parameter is unpacked before use. Without
            ' this, the casts and text reads below would act on the variable and not on its value.
            Dim pVariable As IGPVariable = TryCast(m_pValue, IGPVariable)
            If pVariable IsNot Nothing Then
                m_pValue = m_pGPUtilities.UnpackGPValue(m_pValue)
            End If

            Dim pQueryFilter As IQueryFilter = Nothing
            ' DecodeFeatureLayer fills pFCSel with the input's feature class. The query filter it
            ' returns is not passed on to ExportNodes.
            m_pGPUtilities.DecodeFeatureLayer(m_pValue, pFCSel, pQueryFilter)

            pParam = m_pParamInfo.Element(1)
            m_pValue = pParam.Value

            pVariable = TryCast(m_pValue, IGPVariable)
            If pVariable IsNot Nothing Then
                m_pValue = m_pGPUtilities.UnpackGPValue(m_pValue)
            End If

            Dim sOut As String = m_pValue.GetAsText

            Dim pGPEnvMgr As IGeoProcessorSettings = CType(envMgr, IGeoProcessorSettings)

            ' An output that already exists is deleted with a warning only when the environment
            ' allows overwriting. Otherwise the run stops with an error and the core is never
            ' called.
            If m_pGPUtilities.Exists(m_pValue) Then
                If pGPEnvMgr.OverwriteOutput Then
                    message.AddWarning(sOut & "ET_MSG_ISDELETED")
                    m_pGPUtilities.Delete(m_pValue)
                Else
                    message.AddError(2, sOut & "ET_MSG_ALREADYEXISTS")
                    Exit Sub
                End If
            End If

            pParam = m_pParamInfo.Element(2)
            m_pValue = pParam.Value

            If TypeOf m_pValue Is IGPVariable Then
                m_pValue = m_pGPUtilities.UnpackGPValue(m_pValue)
            End If

            ' An empty PointID leaves sIn as String.Empty. A set value is trimmed, so " NAME "
            ' becomes "NAME".
            If Not m_pValue.IsEmpty Then
                sIn = Trim(m_pValue.GetAsText)
            End If

            pParam = m_pParamInfo.Element(3)
            m_pValue = pParam.Value

            pVariable = TryCast(m_pValue, IGPVariable)
            If pVariable IsNot Nothing Then
                m_pValue = m_pGPUtilities.UnpackGPValue(m_pValue)
            End If

            ' Each flag value is cast straight to IGPBoolean, so parameters 3 to 5 must hold
            ' Boolean values once unpacked.
            pGPBoolean = m_pValue
            bLineNode = pGPBoolean.Value

            pParam = m_pParamInfo.Element(4)
            m_pValue = pParam.Value

            If TypeOf m_pValue Is IGPVariable Then
                m_pValue = m_pGPUtilities.UnpackGPValue(m_pValue)
            End If

            pGPBoolean = m_pValue
            bCrossNode = pGPBoolean.Value

            pParam = m_pParamInfo.Element(5)
            m_pValue = pParam.Value

            pVariable = TryCast(m_pValue, IGPVariable)
            If pVariable IsNot Nothing Then
                m_pValue = m_pGPUtilities.UnpackGPValue(m_pValue)
            End If

            pGPBoolean = m_pValue
            bDeadEnd = pGPBoolean.Value

            ' With no flag checked, all three are switched on. For example, False/False/False
            ' becomes True/True/True, while True/False/False stays as it is.
            If bLineNode = False And bCrossNode = False And bDeadEnd = False Then
                bLineNode = True : bCrossNode = True : bDeadEnd = True
            End If

            Dim sErr As String = String.Empty
            ' ExportNodes gets the input class, the output path, the three flags and the field
            ' name. It returns the new class, or Nothing with a reason in sErr, and that reason is
            ' added to the error message.
            pFC = m_pCore.ExportNodes(pFCSel, sOut, bLineNode, bCrossNode, bDeadEnd, sIn, sErr)
            If pFC Is Nothing Then
                message.AddError(2, "ET_MSG_FCNOTCREATED" & sErr)
                Exit Sub
            End If


        Catch
            ' Any exception during reading the parameters or exporting ends the run with one error
            ' message built from Err.Description.
            message.AddError(2, "ET_MSG_CODEERROR" & Err.Description)
        End Try

    End Sub


#End Region
End Class
End Namespace
