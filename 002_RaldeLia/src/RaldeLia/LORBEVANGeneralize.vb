' Registers a geoprocessing tool that simplifies polyline features from an input layer into a new
' feature class, using a distance tolerance. ParameterInfo defines three parameters in a fixed
' order: input lines, output class and distance. Validate and Execute both read the parameters by
' those positions. Validate runs the framework's built-in checks, then builds an output schema
' from the input's fields plus an integer ID field and writes it back into the output parameter.
' Execute decodes the input layer, handles an existing output according to the overwrite setting,
' and hands the work to the external core object, reporting its error text on failure.
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.CatalogUI
Namespace RaldeLia
Public Class LORBEVANGeneralize
    Implements ESRI.ArcGIS.Geoprocessing.IGPFunction
    ''' <summary>
    ''' Scratch holder for the unpacked value being examined; Validate and Execute both overwrite
    ''' it, so it carries nothing useful between calls.
    ''' </summary>
    Dim pArgValue As IGPValue
    ''' <summary>
    ''' Parameter definitions are cached on the first Validate call, so the list is built only once
    ''' per instance.
    ''' </summary>
    Dim pParamsArr As IArray
    Dim gpUtilities As ESRI.ArcGIS.Geoprocessing.IGPUtilities = New ESRI.ArcGIS.Geoprocessing.GPUtilities
    ''' <summary>
    ''' External core object, created anew in IsLicensed and again at the start of Execute rather
    ''' than kept from earlier calls.
    ''' </summary>
    Dim et_core As etgw_100_92.ETGW_Core

#Region "Properties"
    Private ReadOnly Property ETIGPFunction_DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            Return ("Generalize Line: ETGW - FMEditor") 'Do not localize
        End Get
    End Property

    Private ReadOnly Property ETIGPFunction_FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            ' The tool's name object comes from the shared factory, selected by a fixed index.
            Return CType(GPFunctionNames.CreateFunctionName(11), ESRI.ArcGIS.esriSystem.IName) 'Do not localize
        End Get
    End Property
    Private ReadOnly Property ETIGPFunction_HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            Return (2210)
        End Get
    End Property
    Private ReadOnly Property ETIGPFunction_HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            ' The help file is looked up in the running application's install directory, so it
            ' must ship in that same folder.
            Return (My.Application.Info.DirectoryPath & ("\ET_GeoWizards_10_Helps.chm"))
        End Get
    End Property

    Private ReadOnly Property ETIGPFunction_MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            Return ("ET_Generalize.xml")
        End Get
    End Property
    Private ReadOnly Property ETIGPFunction_Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            Return ("ET_Generalize") 'Do not localize
        End Get
    End Property
    Private ReadOnly Property ETIGPFunction_DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            ' Returning Nothing leaves the framework to show its default parameter dialog.
            Return Nothing
        End Get
    End Property
#End Region
    Private Function ETIGPFunction_GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
        Return Nothing
    End Function
    Private Function ETIGPFunction_IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        et_core = New etgw_100_92.ETGW_CoreClass
        ' Licensing depends solely on the core object's answer to this fixed call; any result
        ' other than 101 reports the tool as unlicensed.
        If et_core.ET_Torbi(552988) = 101 Then
            Return True
        End If
        Return False
    End Function

    Private ReadOnly Property ETIGPFunction_ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            Try
                ' Parameters are added in a fixed order, and that order gives the indices 0, 1 and
                ' 2 used in Validate and Execute, so inserting or reordering here requires
                ' changing both.
                Dim pParams As IArray = New ESRI.ArcGIS.esriSystem.Array
                'in_features
                Dim pParam As IGPParameterEdit = New ESRI.ArcGIS.Geoprocessing.GPParameter
                ' The domain limits the input to layers with polyline geometry.
                Dim pFeatureLayerDomain As IGPFeatureClassDomain = New GPFeatureClassDomain
                pFeatureLayerDomain.AddType(ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPolyline)
                pParam.DataType = New ESRI.ArcGIS.Geoprocessing.GPFeatureLayerType
                pParam.Domain = pFeatureLayerDomain
                pParam.Value = New GPFeatureLayer
                pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParam.DisplayName = ("Input Line Features") 'Do not localize
                pParam.Name = ("in_features") 'Do not localize
                pParam.Enabled = True
                pParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pParams.Add(pParam)
                'out_features
                pParam = New ESRI.ArcGIS.Geoprocessing.GPParameter
                ' The output is typed as a feature class data element, which Validate later fills
                ' with a schema.
                pParam.DataType = New ESRI.ArcGIS.Geodatabase.DEFeatureClassType
                pParam.Value = New DEFeatureClass
                pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                pParam.DisplayName = ("Output Feature Class") 'Do not localize
                pParam.Name = ("out_features") 'Do not localize
                pParam.Enabled = True
                pParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pParams.Add(pParam)

                'Generalization Distance
                pParam = New ESRI.ArcGIS.Geoprocessing.GPParameter
                pParam.DataType = New ESRI.ArcGIS.Geoprocessing.GPDoubleType
                pParam.Value = New ESRI.ArcGIS.Geoprocessing.GPDouble
                pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParam.DisplayName = ("Generalization Distance") 'Do not localize
                pParam.Name = ("generalization_distance") 'Do not localize
                pParam.Enabled = True
                pParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pParams.Add(pParam)

                Return pParams
            Catch
                Return Nothing
            End Try
        End Get
    End Property

    Private Function ETIGPFunction_Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate
        Dim pCatPath As IGPValue
        Dim pFeatureClass As IFeatureClass = Nothing
        Dim pDEFClass As IDEFeatureClass
        Dim pDETable As IDETable
        Dim pMessages As IGPMessages = New GPMessages
        Dim pType As IGPDataType
        Dim pDomain As IGPDomain
        Dim pMessage As IGPMessage

        Try
            If pParamsArr Is Nothing Then
                pParamsArr = ETIGPFunction_ParameterInfo
            End If
            ' Built-in validation fills one message per parameter in the same order; the checks
            ' below only replace entries in that set.
            pMessages = gpUtilities.InternalValidate(pParamsArr, paramvalues, updateValues, True, envMgr)

            For i As Integer = 0 To pParamsArr.Count - 1
                Dim pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter = pParamsArr.Element(i)
                pType = pParam.DataType
                pDomain = pParam.Domain

                ' paramvalues holds the user's value at the same index as each definition.
                Dim paramvar As ESRI.ArcGIS.Geoprocessing.IGPParameter = paramvalues.Element(i)
                pArgValue = gpUtilities.UnpackGPValue(paramvar)

                pMessage = pMessages.GetMessage(i)

                ' Empty values are left to the built-in validation, which handles required
                ' parameters.
                If pArgValue.IsEmpty Then Continue For

                Select Case i
                    Case 0
                        ' A nonexistent input is skipped here; the catalog-path rewrite is only
                        ' attempted for data that exists.
                        If Not gpUtilities.Exists(pArgValue) Then Continue For
                        Dim pcatPath1 As String = pArgValue.GetAsText

                        'Get something like geodatabase path
                        If pcatPath1.Contains("<Databases>") Then
                            ' Catalog paths that go through the database connections node are
                            ' turned into file system paths before further use.
                            pcatPath1 = Utilities.CatPath2FSPath(pcatPath1)
                            pArgValue.SetAsText(pcatPath1)
                        End If
                    Case 1
                        Dim pCatPath1 As String = pArgValue.GetAsText

                        'Get something like geodatabase path
                        If pCatPath1.Contains("<Databases>") Then
                            pCatPath1 = Utilities.CatPath2FSPath(pCatPath1)
                        End If

                        'Get folder path and check
                        Dim pFolderPath1 As String = Utilities.GetFolderPath(pCatPath1)
                        ' An empty folder path skips the schema setup entirely and leaves the
                        ' output value as entered.
                        If Not pFolderPath1 = String.Empty Then
                            Dim pIDValue As ESRI.ArcGIS.Geoprocessing.IGPParameter = paramvalues.Element(0)
                            pCatPath = gpUtilities.UnpackGPValue(pIDValue)
                            pDETable = gpUtilities.DecodeDETable(pCatPath)

                            ' If the input can't be decoded as a table, there is nothing to base
                            ' the schema on, so the loop ends and the distance parameter gets only
                            ' the built-in check.
                            If pDETable Is Nothing Then Exit For
                            ' Assigning to the feature class interface requires the input to be a
                            ' feature class; if the cast fails, the Catch below reports it.
                            pDEFClass = pDETable

                            Dim pFieldsEdit As IFieldsEdit = pDETable.Fields
                            Dim pClone As IClone = pFieldsEdit
                            ' The fields are cloned so the additions below change only the output
                            ' schema, not the input's.
                            Dim pFieldsEditOUT As IFieldsEdit = pClone.Clone
                            Dim pOutFields As IFields = Nothing

                            ' Only the two folder values In_memory and UNKNOWN are accepted; any
                            ' other folder records an error on the output parameter and stops the
                            ' loop.
                            Select Case pFolderPath1
                                Case ("In_memory") 'Do not localize
                                    pOutFields = Utilities.CreateCustomFieldsFromGeometryType(CType(pFieldsEditOUT, IFields))
                                Case ("UNKNOWN") 'Do not localize
                                    pOutFields = Utilities.CreateCustomFieldsFromSRPath(CType(pFieldsEditOUT, IFields))
                                Case Else
                                    pMessages.ReplaceError(i, 2, pParam.DisplayName & _
                                    ("could not be created. Please contact ET GeoWizards.")) 'Do not localize
                                    Exit For
                            End Select

                            ' When the helper returns Nothing, the cloned input fields stay as the
                            ' schema.
                            If Not pOutFields Is Nothing Then
                                pFieldsEditOUT = pOutFields
                            End If

                            'give featureclass needed props
                            Dim iIndex As Long = pFieldsEditOUT.FindField("FMEditor_ID") 'Do not localize
                            ' FindField gives -1 when the field is absent, so the integer ID field
                            ' is added only once even if the input already carries it.
                            If iIndex = -1 Then
                                Dim pFss As IFieldEdit = New Field
                                pFss.Name = ("FMEditor_ID") 'Do not localize
                                pFss.Type = esriFieldType.esriFieldTypeInteger
                                pFieldsEditOUT.AddField(pFss)
                            End If

                            'create an instance of the featureclass to export data to
                            Dim pClone1 As IClone = pArgValue
                            ' The entered output value is cloned, given the input's shape type and
                            ' the new field set, then packed back into the parameter so the output
                            ' shows the expected schema before execution.
                            Dim pGPVar As IGPValue = pClone1.Clone

                            Dim pFeatClsClone As IDEFeatureClass = pGPVar
                            pFeatClsClone.ShapeType = pDEFClass.ShapeType

                            pDETable = pFeatClsClone
                            pDETable.Fields = pFieldsEditOUT

                            pGPVar = pDETable
                            gpUtilities.PackGPValue(pGPVar, paramvar)
                        End If

                    Case 2
                        Dim varVar As Double
                        ' The text is converted to Double implicitly, and non-numeric text throws
                        ' and ends in the Catch with a generic error. For example, -5 is below 0
                        ' and replaces the distance message with an error, while 0 passes.
                        varVar = pArgValue.GetAsText
                        If varVar < 0 Then
                            pMessages.ReplaceError(i, 2, pParam.DisplayName & ("Distance must be over 0.")) 'Do not localize
                        End If
                End Select
            Next i

            Return pMessages
        Catch
            ' Any exception adds one error to the messages gathered so far and returns them rather
            ' than throwing.
            pMessages.AddError(2, ("Unexpected Error while trying to validate input parameters. Error description: ") & Err.Description & ("")) 'Do not localize
            Return pMessages
        End Try
    End Function
    Private Sub ETIGPFunction_Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute
        Dim pFeatureClass As IFeatureClass = Nothing
        Try
            ' A fresh core object is created for each run.
            et_core = New etgw_100_92.ETGW_CoreClass
            Dim pParamsArr As IArray = paramvalues

            'in_features
            Dim param As ESRI.ArcGIS.Geoprocessing.IGPParameter = pParamsArr.Element(0)
            pArgValue = param.Value
            Dim pTestGpVar As IGPVariable = TryCast(pArgValue, IGPVariable)
            ' Parameters bound to variables are unpacked to their actual value before decoding.
            If Not pTestGpVar Is Nothing Then pArgValue = gpUtilities.UnpackGPValue(pArgValue)

            Dim pQueryFilter As IQueryFilter = Nothing
            ' DecodeFeatureLayer fills the feature class and query filter through its ByRef
            ' arguments.
            gpUtilities.DecodeFeatureLayer(pArgValue, pFeatureClass, pQueryFilter)
            'out_features
            param = pParamsArr.Element(1)
            pArgValue = param.Value
            If TypeOf pArgValue Is IGPVariable Then pArgValue = gpUtilities.UnpackGPValue(pArgValue)
            ' The text form of the output is passed to the core as the target path.
            Dim pCatPath As String = pArgValue.GetAsText
            Dim pGPSettings As IGeoProcessorSettings = envMgr
            ' An existing output is deleted when the environment's overwrite setting allows it;
            ' otherwise an error is added and the run stops before any processing.
            If gpUtilities.Exists(pArgValue) = True Then

                If pGPSettings.OverwriteOutput = True Then
                    message.AddWarning(pCatPath & (" exists.Overwriting existing file.")) 'Do not localize
                    gpUtilities.Delete(pArgValue)
                Else
                    message.AddError(2, pCatPath & (" exists.Overwriting existing file is not permitted.")) 'Do not localize
                    Return
                End If
            End If

            'generalization_distance
            param = pParamsArr.Element(2)
            pArgValue = param.Value
            Dim pTestGpVar2 As IGPVariable = TryCast(pArgValue, IGPVariable)
            If Not pTestGpVar2 Is Nothing Then pArgValue = gpUtilities.UnpackGPValue(pArgValue)
            ' The same implicit text-to-Double conversion as in Validate applies here.
            Dim GeneralizationDistance As Double = pArgValue.GetAsText

            Dim pOUTFC As IFeatureClass
            Dim sError As String = String.Empty

            ' The core returns the new feature class on success, or Nothing with a reason in
            ' sError; nothing more is done with the result on success.
            pOUTFC = et_core.GeneralizePolylines(pFeatureClass, pCatPath, GeneralizationDistance, sError)
            If pOUTFC Is Nothing Then
                message.AddError(2, ("Error generalizing features: ") & sError) 'Do not localize
                Return
            End If
        Catch
            ' Exceptions become a single error message instead of propagating to the framework.
            message.AddError(2, ("Unexpected Error while trying to execute. Error description: ") & Err.Description) 'Do not localize
        End Try
    End Sub
End Class
End Namespace
