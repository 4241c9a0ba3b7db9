' Provides a geoprocessing tool that reads a feature layer and writes its features to a new
' feature class through the core object's Explode call. The geoprocessing framework gets two
' required parameters from ParameterInfo. It calls Validate as values change and Execute when the
' tool runs. Validate builds the output parameter's schema from the input's fields plus an integer
' code field, so the expected fields show before running. Execute decodes the input layer, deletes
' or rejects an existing output depending on the overwrite setting, and then calls the core
' object. pInputValue is a scratch slot reused by both methods, and pParameters is filled on the
' first validation.
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Display

Namespace RaldeLia
    ''' <summary>
    ''' Every IGPFunction member is implemented as a Private interface member, so outside code
    ''' reaches the tool only through IGPFunction.
    ''' </summary>
    Public Class LORBEVANExplodeMultiPart
        Implements IGPFunction
        ''' <summary>
        ''' Holds whichever parameter value was unpacked last; Validate and Execute both overwrite
        ''' it, so it carries no meaning between calls.
        ''' </summary>
        Private pInputValue As IGPValue
        ''' <summary>
        ''' Cached parameter definitions, built once by Validate; index 0 is the input layer and
        ''' index 1 the output feature class.
        ''' </summary>
        Private pParameters As IArray
        ''' <summary>
        ''' Created in the constructor so every member can unpack, check, decode and pack values
        ''' without creating its own instance.
        ''' </summary>
        Private pGpUtilities As ESRI.ArcGIS.Geoprocessing.GPUtilities
        ''' <summary>
        ''' Replaced with a new instance in IsLicensed and Execute, so each of those calls works
        ''' with a fresh core object.
        ''' </summary>
        Private ETGWCore As etgw_100_92.ETGW_Core

        Public Sub New()
            pGpUtilities = New ESRI.ArcGIS.Geoprocessing.GPUtilities
        End Sub

#Region "IGPFunction Members"

        Private ReadOnly Property EIGPFunction_DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
            Get
                Return RM.GetString("LORBEVANExplodeMultiPart_C")
            End Get
        End Property

        Private ReadOnly Property EIGPFunction_FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
            Get
                ' DirectCast throws if the created object does not implement IName, rather than
                ' returning Nothing.
                Return DirectCast(Globals.CreateFunctionName(105), IName)
            End Get
        End Property

        Private ReadOnly Property EIGPFunction_HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
            Get
                ' Fixed topic id, used together with the path that HelpFile returns.
                Return 7000
            End Get
        End Property
        Private ReadOnly Property EIGPFunction_HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
            Get
                ' The directory and the looked-up string are joined with no separator added, so
                ' the looked-up value must begin with one.
                Return My.Application.Info.DirectoryPath + RM.GetString("GPFunctions_CHM_Path")
            End Get
        End Property

        Private ReadOnly Property EIGPFunction_MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
            Get
                Return RM.GetString("LORBEVANExplodeMultiPart_Metadata_XML")
            End Get
        End Property

        Private ReadOnly Property EIGPFunction_Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
            Get
                Return RM.GetString("LORBEVANExplodeMultiPart_Name")
            End Get
        End Property

        Private ReadOnly Property EIGPFunction_DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
            Get
                ' Returning Nothing leaves the framework to use its default tool dialog.
                Return Nothing
            End Get
        End Property

        Private Function EIGPFunction_GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
            ' No parameter gets a custom renderer.
            Return Nothing
        End Function

        Private Function EIGPFunction_IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
            ' The tool counts as licensed only when the core call returns exactly 101; any other
            ' code gives False.
            ETGWCore = New etgw_100_92.ETGW_Core
            Dim nTorbiCode As Short = ETGWCore.ET_Torbi(552988)
            If nTorbiCode = 101 Then
                Return True
            End If

            Return False
        End Function

        Private ReadOnly Property EIGPFunction_ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
            Get
                Try
                    ' The order of the Add calls fixes the parameter indices that Validate and
                    ' Execute read: 0 for input and 1 for output.
                    Dim pParamArr As IArray = New ESRI.ArcGIS.esriSystem.Array
                    Dim pParam As IGPParameterEdit = New GPParameter
                    With pParam
                        ' The input takes a feature layer and starts with an empty layer value.
                        .DataType = New GPFeatureLayerTypeClass
                        .Value = New GPFeatureLayerClass
                        .Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                        .DisplayName = RM.GetString("LORBEVANExplodeMultiPart_In_Layer_C")
                        .Name = RM.GetString("LORBEVANExplodeMultiPart_In_Layer_N")
                        .Enabled = True
                        .ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                        pParamArr.Add(pParam)
                    End With

                    pParam = New GPParameter
                    With pParam
                        ' The output is a feature class data element, so Validate can set its
                        ' shape type and fields before it exists.
                        .DataType = New DEFeatureClassTypeClass
                        .Value = New DEFeatureClass
                        .Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                        .DisplayName = RM.GetString("LORBEVANExplodeMultiPart_Out_FC_C")
                        .Enabled = True
                        .Name = RM.GetString("LORBEVANExplodeMultiPart_Out_FC_N")
                        .ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                        pParamArr.Add(pParam)
                    End With

                    Return pParamArr
                Catch
                    Return Nothing
                End Try
            End Get
        End Property
        ''' <summary>
        ''' Runs the framework's standard checks first and then adds tool-specific handling for each
        ''' non-empty value, mainly filling the output schema.
        ''' </summary>
        Private Function EIGPFunction_Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate
            Dim pMessages As IGPMessages = New GPMessages
            Dim pParam As IGPParameter
            Dim pValue As IGPValue
            Dim pMessage As IGPMessage
            Try
                ' Builds the definitions on the first call only, so every later validation
                ' compares against the same array.
                If pParameters Is Nothing Then pParameters = EIGPFunction_ParameterInfo
                ' The messages returned here are indexed like the parameters, which is why
                ' GetMessage(iParam) matches the parameter in the loop.
                pMessages = pGpUtilities.InternalValidate(pParameters, paramvalues, updateValues, True, envMgr)

                For iParam As Integer = 0 To pParameters.Count - 1
                    pParam = pParameters.Element(iParam)
                    Dim pVarParam As IGPParameter = paramvalues.Element(iParam)
                    pInputValue = pGpUtilities.UnpackGPValue(pVarParam)
                    pMessage = pMessages.GetMessage(iParam)
                    ' Empty values get no extra handling, and their framework messages stay as
                    ' they are.
                    If pInputValue.IsEmpty = False Then
                        Select Case iParam
                            Case 0
                                ' An input that does not exist passes on without an added error.
                                If pGpUtilities.Exists(pInputValue) = False Then
                                    Continue For
                                Else
                                    Dim sText As String = pInputValue.GetAsText
                                    If sText.Contains(RM.GetString("Etgw_ArcGIS_Variables_Path")) Then
                                        sText = ET.General.AfterPathProject_Path(sText)
                                        Dim pOPValue As IGPMessage = pInputValue.SetAsText(sText)
                                    End If
                                End If

                            Case 1
                                Dim sText As String = pInputValue.GetAsText
                                If sText.Contains(RM.GetString("Etgw_ArcGIS_Variables_Path")) Then
                                    sText = ET.General.AfterPathProject_Path(sText)
                                End If
                                ' If the output path gives no file name, the schema is not built
                                ' and the loop moves on.
                                Dim sFileName As String = ET.General.PathToName(sText)
                                If sFileName <> String.Empty Then
                                    Dim pInParam As IGPParameter = paramvalues.Element(0)
                                    pValue = pGpUtilities.UnpackGPValue(pInParam)
                                    Dim pDETable As ESRI.ArcGIS.Geodatabase.IDETable
                                    pDETable = pGpUtilities.DecodeDETable(pValue)
                                    ' If the input does not decode to a table, Validate returns
                                    ' the messages at once, and no later parameter is handled.
                                    If pDETable Is Nothing Then
                                        'It's not a table so skip this
                                        Return pMessages
                                    Else
                                        Dim pInFeatClass As ESRI.ArcGIS.Geodatabase.IDEFeatureClass = pDETable
                                        Dim pInFlds As IFieldsEdit = pDETable.Fields
                                        Dim pClone As IClone = pInFlds
                                        ' Cloning means that adding the code field below does not
                                        ' change the input's own field collection.
                                        Dim pFlds As IFieldsEdit = pClone.Clone
                                        Dim pEditflds As IFields = Nothing

                                        ' Only these two postfixes pick a field builder. Any other
                                        ' postfix puts an error on the output parameter and returns
                                        ' at once, so later parameters are not checked.
                                        Select Case System.IO.Path.GetExtension(sFileName).TrimStart("."c).ToLowerInvariant()
                                            Case "txt"
                                                pEditflds = ET.General.CreateCustomFields(pFlds)
                                            Case "dbf"
                                                pEditflds = ET.General.CreateCustomFields_DBF(pFlds)
                                            Case Else
                                                pMessages.ReplaceError(iParam, 2, pParam.DisplayName & " has an unrecognised postfix.")
                                                Return pMessages
                                        End Select
                                        ' If a builder returns Nothing, the cloned input fields
                                        ' are used unchanged.
                                        If pEditflds IsNot Nothing Then
                                            pFlds = pEditflds
                                        End If
                                        ' The code field is added only when it is missing, so
                                        ' repeated validation never adds it twice.
                                        Dim iFld As Long = pFlds.FindField(RM.GetString("LORBEVANExplodeMultiPart_Out_Field_CodeN"))
                                        If iFld = -1 Then
                                            Dim pFieldEdit As IFieldEdit = New Field
                                            pFieldEdit.Name = RM.GetString("LORBEVANExplodeMultiPart_Out_Field_CodeN")
                                            pFieldEdit.Type = esriFieldType.esriFieldTypeInteger
                                            pFlds.AddField(pFieldEdit)
                                        End If
                                        Dim pClone2 As IClone = pInputValue
                                        ' The output value is cloned, and the copy takes the
                                        ' input's shape type and the field set built above.
                                        Dim pOutValue As IGPValue = pClone2.Clone
                                        Dim pOutFeatClass As ESRI.ArcGIS.Geodatabase.IDEFeatureClass = pOutValue
                                        pOutFeatClass.ShapeType = pInFeatClass.ShapeType
                                        Dim pOutTable As ESRI.ArcGIS.Geodatabase.IDETable = pOutFeatClass
                                        pOutTable.Fields = pFlds
                                        pOutValue = pOutTable
                                        ' Packing writes the schema back into the output
                                        ' parameter, so the dialog and later steps see the
                                        ' expected fields.
                                        pGpUtilities.PackGPValue(pOutValue, pVarParam)
                                    End If
                                End If
                        End Select
                    End If
                Next
                Return pMessages
            Catch
                ' Any exception becomes a single error message that carries the error text,
                ' instead of being passed up to the framework.
                pMessages.AddError(2, RM.GetString("GPFUNCTION_Error") & Err.Description & RM.GetString("GPFUNCTION_TryRerunning"))
                Return pMessages
            End Try
        End Function

        ''' <summary>
        ''' Reads both parameters, handles an existing output, and then asks the core object to
        ''' write the exploded feature class.
        ''' </summary>
        Private Sub EIGPFunction_Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute
            Dim pInFeatClass As IFeatureClass = Nothing
            Try
                ETGWCore = New etgw_100_92.ETGW_Core
                Dim pParameters As IArray = paramvalues
                Dim pParam As IGPParameter
                pParam = pParameters.Element(0)
                pInputValue = pParam.Value
                ' A parameter may hold a variable instead of a value, so it is unpacked to reach
                ' the real layer.
                Dim pVar As IGPVariable = TryCast(pInputValue, IGPVariable)
                If pVar IsNot Nothing Then
                    pInputValue = pGpUtilities.UnpackGPValue(pInputValue)
                End If
                Dim pQueryFilter As IQueryFilter = Nothing
                ' Fills pInFeatClass and pQueryFilter from the layer value through ByRef
                ' arguments.
                pGpUtilities.DecodeFeatureLayer(pInputValue, pInFeatClass, pQueryFilter)
                pParam = pParameters.Element(1)
                pInputValue = pParam.Value
                pVar = TryCast(pInputValue, IGPVariable)
                If pVar IsNot Nothing Then
                    pInputValue = pGpUtilities.UnpackGPValue(pInputValue)
                End If
                Dim sOutputFC As String = pInputValue.GetAsText
                Dim pSettings As IGeoProcessorSettings = envMgr

                ' An existing output is deleted with a warning when overwriting is on; otherwise
                ' an error is added and Execute stops before anything is written.
                If pGpUtilities.Exists(pInputValue) = True Then 'Output consumes path and file name
                    If pSettings.OverwriteOutput = True Then
                        message.AddWarning(sOutputFC & RM.GetString("GPFUNCTION_WillBeOverwritten"))
                        pGpUtilities.Delete(pInputValue)
                    Else
                        message.AddError(2, sOutputFC & RM.GetString("GPFUNCTION_AlreadyExists"))
                        Return
                    End If
                End If

                Dim sErrorMessage As String = String.Empty
                ' A Nothing result counts as failure, and the error message then has sErrorMessage
                ' appended.
                Dim pOutputFC As IFeatureClass = ETGWCore.Explode(pInFeatClass, sOutputFC, sErrorMessage)
                If pOutputFC Is Nothing Then
                    message.AddError(2, RM.GetString("GPFUNCTION_Message") & sErrorMessage)
                    Return
                End If
            Catch
                ' Exceptions are reported as an error message and not rethrown, so the failure
                ' reaches the caller through the messages.
                message.AddError(2, RM.GetString("GPFUNCTION_Error") & Err.Description)
            End Try
        End Sub
#End Region
    End Class

End Namespace
