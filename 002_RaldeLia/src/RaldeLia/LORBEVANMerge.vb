' Implements an ArcGIS geoprocessing tool that merges two input feature layers into one new output
' feature class. The framework reads the tool's name, help and parameter definitions from the
' properties below. It calls Validate while the user edits the dialog and Execute to run the tool.
' Validate compares the two inputs' feature class names and spatial references and builds the
' output schema from the first input. Execute decodes both layers, deals with an existing output
' according to the overwrite setting, and passes the work to the ETGW_Core Merge call.
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework

Namespace RaldeLia
Public Class LORBEVANMerge
    Implements IGPFunction

    ''' <summary>
    ''' Holds the most recently unpacked parameter value; Validate and Execute both overwrite it for
    ''' each parameter, so it only means something within the current step.
    ''' </summary>
    Private m_pInValue As IGPValue
    ''' <summary>
    ''' Parameter definitions from ParameterInfo, filled on the first Validate call and reused after
    ''' that; positions 0, 1 and 2 must match the Select Case indices in Validate and the Element
    ''' indices in Execute.
    ''' </summary>
    Private m_pParamvalues As IArray
    Private m_GpUtility As GPUtilities = New GPUtilitiesClass
    ''' <summary>
    ''' Created anew in IsLicensed and again in Execute.
    ''' </summary>
    Private m_app As etgw_100_92.ETGW_Core


#Region "IDE"
    Private ReadOnly Property IGPFunction_DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get

            Return "Merge"


        End Get
    End Property
    Private ReadOnly Property IGPFunction_FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            Return GP_FunctionName(39)
        End Get
    End Property
    Private ReadOnly Property IGPFunction_HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            Return 2480
        End Get
    End Property
    Private ReadOnly Property IGPFunction_HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            ' The help file is resolved relative to the application's directory, so the Help
            ' folder must sit beside it.
            Return System.IO.Path.Combine(My.Application.Info.DirectoryPath, "Help\Help.chm")

        End Get
    End Property
    Private ReadOnly Property IGPFunction_MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            Return "Merge_metadata.xml"
        End Get
    End Property
    Private ReadOnly Property IGPFunction_Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            Return "LORBEVANMerge"
        End Get
    End Property
    Private ReadOnly Property IGPFunction_DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            ' Returning Nothing lets the framework build its standard dialog from ParameterInfo.
            Return Nothing
        End Get
    End Property
    Private Function IGPFunction_GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
        Return Nothing
    End Function
    Private Function IGPFunction_IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        ' The ETGW_Core object decides licensing: the tool counts as licensed only when ET_Torbi
        ' returns 101 for this argument, and any other result disables it.
        m_app = New etgw_100_92.ETGW_Core
        If m_app.ET_Torbi(552988) = 101 Then
            Return True
        Else
            Return False
        End If
    End Function
    Private ReadOnly Property IGPFunction_ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            ' Any exception while building the definitions makes the property return Nothing, and
            ' Validate would then store that in m_pParamvalues.
            Try
                ' create a new array of parameters
                Dim pArray As IArray = New ESRI.ArcGIS.esriSystem.Array
                'Check out Geoprocessing Function help to see methods to add parameters
                Dim pParam0 As IGPParameterEdit3 = New GPParameter
                ' Parameter 0 is the first input layer; Validate and Execute read it at position 0
                ' and take the output schema from it.
                pParam0.DataType = New GPFeatureLayerType
                pParam0.Value = New GPFeatureLayer
                pParam0.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParam0.DisplayName = "Input Feature"
                pParam0.Name = "Input_Features"
                pParam0.Enabled = True
                pParam0.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pArray.Add(pParam0)

                ' This parameter has the same display name as parameter 0, so the dialog shows two
                ' fields labelled "Input Feature" and only Name tells them apart.
                Dim pParam1 As IGPParameterEdit3 = New GPParameter
                pParam1.DataType = New GPFeatureLayerType
                pParam1.Value = New GPFeatureLayer
                pParam1.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParam1.DisplayName = "Input Feature"
                pParam1.Enabled = True
                pParam1.Name = "Input_Features2"
                pParam1.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pArray.Add(pParam1)

                ' The output is a DEFeatureClass at position 2; Validate fills in its shape type
                ' and fields so the schema is known before the tool runs.
                Dim pParam8 As IGPParameterEdit3 = New GPParameter
                pParam8.DataType = New DEFeatureClassType
                pParam8.Value = New DEFeatureClass()
                pParam8.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                pParam8.DisplayName = "Output Feature"
                pParam8.Name = "Output_Feature"
                pParam8.Enabled = True
                pParam8.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pArray.Add(pParam8)

                Return pArray
            Catch ex As Exception
                Return Nothing
            End Try
        End Get
    End Property
    Private Function IGPFunction_Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate
        Dim gpmsgs As IGPMessages = New GPMessages
        Try
            Dim pFclsShp As IFeatureClass = Nothing
            Dim pFeatClass2 As IFeatureClass = Nothing

            ' set the array of parameters to global if not set already with ParameterInfo
            If m_pParamvalues Is Nothing Then
                m_pParamvalues = IGPFunction_ParameterInfo
            End If

            Dim pParam As IGPParameter
            Dim fPath As String
            Dim fStr As String
            Dim pGPmsg As IGPMessage
            Dim paramGui As IGPParameter

            'do initial validation
            gpmsgs = m_GpUtility.InternalValidate(m_pParamvalues, paramvalues, updateValues, True, envMgr)

            'validate the input parameters
            Dim n As Integer = 0
            ' Each stored definition is paired with the user's value at the same position, and
            ' GetMessage(n) gives the message InternalValidate produced for that position.
            For n = 0 To m_pParamvalues.Count - 1
                pParam = m_pParamvalues.Element(n)
                paramGui = paramvalues.Element(n)
                m_pInValue = m_GpUtility.UnpackGPValue(paramGui)
                pGPmsg = gpmsgs.GetMessage(n)

                ' skip empty values
                If m_pInValue.IsEmpty() = True Then
                    ' Empty values get no further checks, so the case logic only runs once the
                    ' user has filled in a parameter.
                    Continue For
                End If

                Select Case n
                    Case 0
                        ' An input that does not exist is left with the message InternalValidate
                        ' produced, and pFclsShp stays Nothing.
                        If m_GpUtility.Exists(m_pInValue) = False Then
                            Continue For
                        End If
                        fPath = m_pInValue.GetAsText
                        ' Paths that contain "File_gdb" go through GP_CleanPath, and the cleaned
                        ' text is written back into the value before decoding.
                        If fPath.Contains("File_gdb") = True Then
                            fPath = GP_CleanPath(fPath)
                            m_pInValue.SetAsText(fPath)
                        End If

                        Dim pFltrDef As IQueryFilter = Nothing
                        ' DecodeFeatureLayer fills pFclsShp, which case 1 needs; the loop visits
                        ' position 0 first, so case 1 sees the first input whenever that input was
                        ' decoded.
                        m_GpUtility.DecodeFeatureLayer(m_pInValue, pFclsShp, pFltrDef)

                    Case 1
                        If m_GpUtility.Exists(m_pInValue) = False Then
                            Continue For
                        End If
                        fStr = m_pInValue.GetAsText
                        If fStr.Contains("File_gdb") = True Then
                            fStr = GP_CleanPath(fStr)
                            pGPmsg = m_pInValue.SetAsText(fStr)
                        End If

                        Dim pFltrDef As IQueryFilter = Nothing
                        m_GpUtility.DecodeFeatureLayer(m_pInValue, pFeatClass2, pFltrDef)

                        ' When the first input was empty or missing, the comparisons are skipped
                        ' and position 1 gets no error from this tool.
                        If pFclsShp Is Nothing Then Continue For
                        Dim feaName As String = GP_FeatureClassName(pFclsShp)
                        Dim fea2Name As String = GP_FeatureClassName(pFeatClass2)

                        'Possible errors
                        If fea2Name <> feaName Then
                            ' ReplaceError overwrites the message at position 1, so the error
                            ' shows on the second input.
                            gpmsgs.ReplaceError(n, 2, "Feature name is not the same, please select the same shape type to merge!")
                        End If

                        Dim Ds2 As IGeoDataset = pFclsShp
                        Dim pprjCs2 As ISpatialReference
                        pprjCs2 = Ds2.SpatialReference

                        Dim Ds3 As IGeoDataset = pFeatClass2
                        Dim pPrjCs3 As ISpatialReference
                        pPrjCs3 = Ds3.SpatialReference

                        ' A spatial reference mismatch also replaces the message at this position,
                        ' so if both checks fail only this second error remains.
                        If GP_SpatialRefsAreEqualx(pprjCs2, pPrjCs3) = False Then
                            gpmsgs.ReplaceError(n, 2, "The spatial reference of the input file are different, please check again!")

                        End If
                    ' Case 2 does not check the output; it builds the output's schema so that
                    ' later tools can see it before execution.
                    Case 2
                        Dim pInVl As IGPValue
                        Dim fCalPath As String
                        Dim pDETb As IDETable

                        fPath = m_pInValue.GetAsText
                        If fPath.Contains("File_gdb") = True Then
                            fPath = GP_CleanPath(fPath)
                        End If

                        ' The result of GP_ExtractPath selects how fields are handled: "GRID" and
                        ' "DBASE" are accepted, an empty result skips the output, and any other
                        ' value raises an error and ends the loop.
                        fCalPath = GP_ExtractPath(fPath)
                        If fCalPath = String.Empty Then Continue For

                        Dim pInputParam As IGPParameter = paramvalues.Element(0)
                        pInVl = m_GpUtility.UnpackGPValue(pInputParam)
                        ' The schema comes from the first input in paramvalues, not from the
                        ' output value; if that input cannot be decoded as a table, the loop ends
                        ' with no schema set.
                        pDETb = m_GpUtility.DecodeDETable(pInVl)

                        If pDETb Is Nothing Then
                            Exit For
                        Else
                            Dim pDEFeatclass As IDEFeatureClass = CType(pDETb, IDEFeatureClass)
                            Dim pFields As IFieldsEdit = pDETb.Fields
                            Dim pClone As IClone = pFields
                            ' The fields are cloned so the edits below leave the input's own field
                            ' collection unchanged.
                            Dim pFieldsEdit As IFieldsEdit = pClone.Clone
                            Dim pFClass2 As IFields = Nothing


                            If fCalPath = "GRID" Then
                                pFClass2 = GP_RetrieveFields(CType(pFieldsEdit, IFields))
                            ElseIf fCalPath = "DBASE" Then
                                pFClass2 = GP_RetrieveDbaseFields(CType(pFieldsEdit, IFields))
                            Else
                                gpmsgs.ReplaceError(n, 2, pParam.DisplayName & " Table or Feature class is not supported by this tool!")
                                Exit For
                            End If


                            ' If the helper returns Nothing, the cloned fields are kept as they
                            ' were.
                            If pFClass2 IsNot Nothing Then
                                pFieldsEdit = CType(pFClass2, IFieldsEdit)
                            End If
                            Dim i_flag As Long = pFieldsEdit.FindField("Shape_Area")

                            ' FindField returns -1 when the field is absent, and only then is the
                            ' field added, so an input that already has Shape_Area keeps its own
                            ' definition.
                            If i_flag = -1 Then
                                Dim pField As IFieldEdit = New Field
                                pField.Name_2 = "Shape_Area"
                                pField.Type_2 = esriFieldType.esriFieldTypeInteger
                                pFieldsEdit.AddField(pField)
                            End If

                            ' build the output value from a copy of the current one
                            Dim pGPinValue As IGPValue = CType(m_pInValue, IClone).Clone

                            ' A clone of the current output value is reshaped to take the first
                            ' input's shape type and the edited fields, then packed back into the
                            ' dialog's parameter.
                            Dim pDEFeatclass2 As IDEFeatureClass = CType(pGPinValue, IDEFeatureClass)
                            pDEFeatclass2.ShapeType = pDEFeatclass.ShapeType
                            pDETb = CType(pDEFeatclass2, IDETable)
                            pDETb.Fields = CType(pFieldsEdit, IFields)

                            ' set the new data type
                            pGPinValue = CType(pDETb, IGPValue)

                            ' pass the result back to the original input
                            m_GpUtility.PackGPValue(pGPinValue, paramGui)

                        End If

                End Select

            Next n
            ' The messages stay indexed by parameter position, as InternalValidate created them.
            Return gpmsgs

        Catch ex As Exception
            ' Any exception yields one general error instead of per-parameter messages.
            gpmsgs.AddError(2, "An error has occured during validation. " & Err.Description & "Tools can be added and used in ModelBuilder.")
            Return gpmsgs
        End Try

    End Function
    Private Sub IGPFunction_Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute

        Try
            m_app = New etgw_100_92.ETGW_Core

            Dim pfClass1 As IFeatureClass = Nothing
            Dim pFClass2 As IFeatureClass = Nothing

            ' At run time the array passed in is read here; the definitions stored during
            ' validation are kept.
            Dim m_pParamvalues As IArray = paramvalues

            'get the inputs
            Dim pParam As IGPParameter
            pParam = m_pParamvalues.Element(0)
            m_pInValue = pParam.Value

            'if the value is a variable then get the object using unpack
            ' GPVariables don't have an objectname so need to unpack them 
            ' even if they contain a simple type
            Dim pVar As IGPVariable = TryCast(m_pInValue, IGPVariable)
            If Not (pVar Is Nothing) Then
                m_pInValue = m_GpUtility.UnpackGPValue(m_pInValue)
            End If

            ' Nothing is passed for the filter, so only the feature class is taken from the first
            ' layer.
            m_GpUtility.DecodeFeatureLayer(m_pInValue, pfClass1, Nothing)

            pParam = m_pParamvalues.Element(1)
            m_pInValue = pParam.Value
            pVar = TryCast(m_pInValue, IGPVariable)
            If Not (pVar Is Nothing) Then
                m_pInValue = m_GpUtility.UnpackGPValue(m_pInValue)
            End If

            m_GpUtility.DecodeFeatureLayer(m_pInValue, pFClass2, Nothing)

            pParam = m_pParamvalues.Element(2)
            m_pInValue = pParam.Value
            pVar = TryCast(m_pInValue, IGPVariable)
            If Not (pVar Is Nothing) Then
                m_pInValue = m_GpUtility.UnpackGPValue(m_pInValue)
            End If
            ' The output path text serves both as message text and as the target path handed to
            ' Merge.
            Dim fPath As String = m_pInValue.GetAsText

            'adjust environment based on equivalent gp environments
            Dim gpSett As IGeoProcessorSettings = envMgr
            ' An existing output is deleted only when the environment allows overwriting;
            ' otherwise the tool stops with an error before merging.
            If m_GpUtility.Exists(m_pInValue) = True Then
                If gpSett.OverwriteOutput = True Then
                    message.AddWarning(fPath & "  exists.  Overwriting it.")
                    m_GpUtility.Delete(m_pInValue)
                Else
                    message.AddError(2, fPath & "  exists. Cannot overwrite")
                    Exit Sub
                End If
            End If

            'setup and run the processing function
            Dim strMessage As String
            strMessage = String.Empty
            ' Merge receives both decoded classes and the output path; strMessage starts empty and
            ' is read only when Merge returns Nothing, to add detail to the error.
            Dim pFeatCls As IFeatureClass = m_app.Merge(pfClass1, pFClass2, fPath, strMessage)
            If pFeatCls Is Nothing Then
                message.AddError(2, "Could not merge data. " & strMessage)
                Exit Sub
            End If

        Catch ex As Exception
            ' Err.Description supplies the text of the caught exception, so failures in decoding,
            ' deleting or merging all end up as this single error.
            message.AddError(2, "Error occured while processing. " & Err.Description)
        End Try

    End Sub
#End Region

End Class
End Namespace
