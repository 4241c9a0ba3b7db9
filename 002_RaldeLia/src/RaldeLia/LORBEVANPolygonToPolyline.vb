' Wraps a polygon-to-polyline conversion as an ArcGIS geoprocessing tool with one polygon feature
' layer as input and one feature class as output. ParameterInfo defines the two parameters.
' Validate caches those definitions on first use, normalizes the input path and, for the output,
' builds a polyline schema copied from the input's fields. Execute unpacks both values, handles an
' existing output according to the overwrite setting, and passes the conversion to ETGW_Core.
' Parameter order is fixed throughout: index 0 is the input and index 1 the output.
Option Explicit On

Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing

Imports RaldeLia.clsTxtLanguage

Namespace RaldeLia
    ''' <summary>
    ''' Summary description for PolygonToPolyline.
    ''' </summary>
    Public Class LORBEVANPolygonToPolyline
        Implements IGPFunction
        '
#Region "class members"
        ''' <summary>
        ''' Scratch slot for the most recently unpacked parameter value. Validate and Execute both
        ''' overwrite it, so its content only means something within the current call.
        ''' </summary>
        Private TargetValue As IGPValue
        ''' <summary>
        ''' Cached parameter definitions, filled lazily by Validate from ParameterInfo and used as
        ''' the template that incoming values are checked against. Validate has a parameter with the
        ''' same name, which is why it uses the Me. prefix to reach this field.
        ''' </summary>
        Private paramvalues As IArray
        Private GPUtilities As GPUtilities
        ''' <summary>
        ''' Core library instance, created anew in IsLicensed and again in Execute rather than once
        ''' in the constructor.
        ''' </summary>
        Private pEtCore As etgw_100_92.ETGW_Core
#End Region

        Public Sub New()
            ' One utilities object per tool instance serves all unpacking, existence checks,
            ' validation and deletion below.
            GPUtilities = New GPUtilitiesClass()
        End Sub


#Region "IGPFunction Members"

        Public ReadOnly Property DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
            Get
                ' The caption comes from the language dictionary, so the tool name follows the
                ' active UI language.
                DisplayName = LanguageTextDictionnary.Item("frmpolygontopolyline.Caption")
            End Get
        End Property

        Public ReadOnly Property FullName() As IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
            Get
                Return CType(GPFunctionsModule.GetFunctionName(14), IName)
            End Get
        End Property

        Public ReadOnly Property HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
            Get
                Return 2350
            End Get
        End Property

        Public ReadOnly Property HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
            Get
                Return System.IO.Path.Combine(My.Application.Info.DirectoryPath, "ET_GeoWizards_Help.chm")
            End Get
        End Property

        Public ReadOnly Property MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
            Get
                Return "PolygonToPolyline_metadata.xml"
            End Get
        End Property

        Public ReadOnly Property Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
            Get
                Return "PolygonToPolyline"
            End Get
        End Property

        Public ReadOnly Property DialogCLSID() As UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
            Get
                ' Returning Nothing leaves the tool on the framework's default dialog.
                Return Nothing
            End Get
        End Property

        Public Function GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
            Return Nothing
        End Function

        Public Function IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
            pEtCore = New etgw_100_92.ETGW_Core
            ' The license check passes only when the core check returns exactly 101; any other
            ' result makes the tool unavailable.
            If pEtCore.ET_Torbi(552988) = 101 Then Return True
            Return False
        End Function

        Public ReadOnly Property ParameterInfo() As IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
            Get
                Try
                    ' The order in which parameters are added to this array defines the indices 0
                    ' and 1 used by Validate and Execute.
                    Dim pArray As IArray = New ESRI.ArcGIS.esriSystem.Array

                    '=========================================================================================
                    ' 1. Input Feature: FeatureLayer with Geometry Type = Polygon
                    '=========================================================================================
                    Dim pParam As IGPParameterEdit = New ESRI.ArcGIS.Geoprocessing.GPParameterClass
                    Dim pFilter As IGPFeatureClassDomain = New ESRI.ArcGIS.Geoprocessing.GPFeatureClassDomainClass
                    ' With polygon as the only allowed geometry type, only polygon layers are
                    ' accepted for this parameter.
                    pFilter.AddType(esriGeometryType.esriGeometryPolygon)
                    pParam.DataType = New ESRI.ArcGIS.Geoprocessing.GPFeatureLayerTypeClass
                    pParam.Domain = pFilter
                    pParam.Value = New ESRI.ArcGIS.Geoprocessing.GPFeatureLayerClass
                    pParam.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                    pParam.DisplayName = LanguageTextDictionnary.Item("GPLib.InputFeature")           'Input Feature
                    pParam.Name = "Input_Features"
                    pParam.Enabled = True
                    pParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                    pArray.Add(pParam)

                    '=========================================================================================
                    '2. Output Feature 
                    '=========================================================================================
                    pParam = New ESRI.ArcGIS.Geoprocessing.GPParameterClass
                    pParam.DataType = New ESRI.ArcGIS.Geodatabase.DEFeatureClassTypeClass
                    ' This empty data element is filled with the user's path by the framework;
                    ' Validate later replaces it with a polyline copy that carries the input's
                    ' fields.
                    pParam.Value = New ESRI.ArcGIS.Geodatabase.DEFeatureClassClass
                    pParam.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionOutput
                    pParam.DisplayName = LanguageTextDictionnary.Item("sewer017.OutputFeatureClass")     'Output Feature Class
                    pParam.Enabled = True
                    pParam.Name = "Output_Feature_Class"
                    pParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                    pArray.Add(pParam)

                    '=========================================================================================

                    ParameterInfo = pArray
                Catch
                    ' Any failure while building the definitions returns Nothing instead of a
                    ' partially filled array.
                    Return Nothing
                End Try
            End Get
        End Property

        Public Function Validate(ByVal paramvalues As IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate
            Dim Messages As IGPMessages
            Messages = New GPMessagesClass()
            Dim pDETable As IDETable
            Dim pParam As IGPParameter
            Dim cpParam As IGPParameter
            Dim pMsg As IGPMessage

            Try
                ' The first call caches the definitions, and later calls reuse the same array.
                If (Not Me.paramvalues Is Nothing) Then
                Else
                    Me.paramvalues = Me.ParameterInfo
                End If
                ' Validate values and return any error messages.
                Messages = GPUtilities.InternalValidate(Me.paramvalues, paramvalues, updateValues, True, envMgr)
                '------------------------------------------------------
                For i = 0 To Me.paramvalues.Count - 1
                    pParam = DirectCast(Me.paramvalues.Element(i), IGPParameter)
                    cpParam = DirectCast(paramvalues.Element(i), IGPParameter)
                    TargetValue = GPUtilities.UnpackGPValue(cpParam)
                    pMsg = Messages.GetMessage(i)
                    ' Empty values are left to the framework's messages and skip the custom
                    ' checks.
                    If TargetValue.IsEmpty Then GoTo NEXTOBJ

                    Dim vPath As String
                    If i = 0 Then

                        ' Only an existing input has its path normalized: when the text contains
                        ' ET.SHP_FIELD_NAME, the path is rewritten through ET_Wizard.IsShapeFile
                        ' and written back into the value.
                        If Not GPUtilities.Exists(TargetValue) Then GoTo NEXTOBJ
                        vPath = TargetValue.GetAsText
                        If vPath.Contains(ET.SHP_FIELD_NAME) Then
                            vPath = ET_Wizard.IsShapeFile(vPath)
                            TargetValue.SetAsText(vPath)
                        End If

                    ElseIf i = 1 Then

                        vPath = TargetValue.GetAsText()
                        ' Here the rewritten path is used only to derive the file name; the output
                        ' value itself keeps its original text.
                        If vPath.Contains(ET.SHP_FIELD_NAME) Then vPath = ET_Wizard.IsShapeFile(vPath)

                        Dim vFileName As String = ET_Wizard.GetFileNameFromPath(vPath)
                        ' An output with no derivable file name gets no schema preparation.
                        If vFileName = String.Empty Then GoTo NEXTOBJ

                        Dim pInParam As IGPParameter = CType(paramvalues.Element(0), IGPParameter)
                        Dim Param As IGPValue = GPUtilities.UnpackGPValue(pInParam)
                        ' The output schema is derived from the input, so when the input cannot be
                        ' decoded as a data element the loop ends through Exit For.
                        pDETable = GPUtilities.DecodeDETable(Param)


                        If Not pDETable Is Nothing Then
                            Dim pDEFeatureClass As IDEFeatureClass = CType(pDETable, IDEFeatureClass)
                            Dim pFieldsEdit As IFieldsEdit = CType(pDETable.Fields, IFieldsEdit)
                            Dim pClone As IClone = CType(pFieldsEdit, IClone)
                            ' The fields are cloned so that the input's own field collection is
                            ' not changed.
                            Dim pNewFieldsEdit As IFieldsEdit = CType(pClone.Clone, IFieldsEdit)
                            Dim pFields As IFields = Nothing

                            ' Only these two exact names are accepted. For example, "Personal
                            ' Geodatabase Feature Class" goes through CreatePGDBFields, while any
                            ' other name replaces the output's message with an
                            ' invalid-feature-class error and ends the loop.
                            If vFileName = "Personal Geodatabase Feature Class" Then
                                pFields = ET_Wizard.CreatePGDBFields(CType(pNewFieldsEdit, IFields))
                            ElseIf vFileName = "File Geodatabase Feature Class" Then
                                pFields = ET_Wizard.CreateFGDBFields(CType(pNewFieldsEdit, IFields))
                            Else
                                Messages.ReplaceError(i, 2, pParam.DisplayName & LanguageTextDictionnary.Item("GPLib.MessageInvalidFeatureClass"))
                                Exit For
                            End If

                            ' If the helper returns Nothing, the unmodified cloned fields are
                            ' kept.
                            If Not pFields Is Nothing Then pNewFieldsEdit = CType(pFields, IFieldsEdit)

                            Dim FieldIndex As Long
                            FieldIndex = pNewFieldsEdit.FindField(ET.FCT_VERSION_NAME)
                            ' The integer field ET.FCT_VERSION_NAME is added only when FindField
                            ' reports -1, so repeated validation never adds it twice.
                            If FieldIndex = -1 Then
                                Dim l_Field As IFieldEdit = New ESRI.ArcGIS.Geodatabase.FieldClass
                                l_Field.Name_2 = ET.FCT_VERSION_NAME
                                l_Field.Type_2 = esriFieldType.esriFieldTypeInteger
                                pNewFieldsEdit.AddField(l_Field)
                            End If
                            ' The output value is cloned before its shape type and fields change,
                            ' then packed back into the caller's parameter so the output shows a
                            ' polyline schema.
                            pClone = DirectCast(TargetValue, IClone)
                            Dim gpValue As IGPValue = DirectCast(pClone.Clone, IGPValue)
                            pDEFeatureClass = CType(gpValue, IDEFeatureClass)
                            pDEFeatureClass.ShapeType = esriGeometryType.esriGeometryPolyline
                            pDETable = CType(pDEFeatureClass, IDETable)
                            pDETable.Fields = pNewFieldsEdit
                            gpValue = CType(pDETable, IGPValue)
                            GPUtilities.PackGPValue(gpValue, cpParam)
                        Else
                            Exit For
                        End If

                    End If
NEXTOBJ:
                Next

                Validate = Messages
            Catch ex As Exception
                ' Any exception produces a single error built from Err.Description, and the
                ' messages gathered so far are still returned.
                Messages.AddError(2, LanguageTextDictionnary.Item("GPLib.MessageExecute") & Err.Description & LanguageTextDictionnary.Item("gplib.geocoding.resume.message"))
                Validate = Messages
            End Try
        End Function

        Public Sub Execute(ByVal paramvalues As IArray, ByVal trackcancel As ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute
            Dim pFeatureClass As IFeatureClass = Nothing

            Try
                ' A fresh core instance is created for each run.
                pEtCore = New etgw_100_92.ETGW_Core
                '..........................................
                'Retrieve parameters...
                Dim pOutputFC As IFeatureClass

                '------------------------------------------------------
                Dim param As IGPParameter = CType(paramvalues.Element(0), IGPParameter)
                TargetValue = param.Value
                Dim GPVariable As IGPVariable = TryCast(TargetValue, IGPVariable)
                ' Model variables wrap the real value, so they are unpacked before decoding.
                If Not GPVariable Is Nothing Then TargetValue = GPUtilities.UnpackGPValue(TargetValue)
                '------------------------------------------------------
                'Make sure that it represents a valid value...
                Dim pQueryFilter As IQueryFilter = Nothing
                ' DecodeFeatureLayer fills pFeatureClass and pQueryFilter through its arguments;
                ' only the feature class is passed on to the conversion.
                GPUtilities.DecodeFeatureLayer(TargetValue, pFeatureClass, pQueryFilter)
                '------------------------------------------------------
                'Retrieve parameters...
                param = CType(paramvalues.Element(1), IGPParameter)
                TargetValue = param.Value

                GPVariable = TryCast(TargetValue, IGPVariable)
                If Not GPVariable Is Nothing Then TargetValue = GPUtilities.UnpackGPValue(TargetValue)
                '------------------------------------------------------
                Dim strOutputFC As String = CStr(TargetValue.GetAsText())
                Dim gpEM As IGeoProcessorSettings = CType(envMgr, IGeoProcessorSettings)
                ' For an existing output, an enabled overwrite setting gives a warning and deletes
                ' it before conversion. Otherwise the code records an error and returns without
                ' running the conversion.
                If GPUtilities.Exists(TargetValue) Then
                    If gpEM.OverwriteOutput = True Then
                        message.AddWarning(strOutputFC & LanguageTextDictionnary.Item("GPLib.MessageWillOverwrite"))
                        GPUtilities.Delete(TargetValue)
                    Else
                        message.AddError(2, strOutputFC & LanguageTextDictionnary.Item("GPLib.MessageAlreadyExists"))
                        Exit Sub
                    End If
                End If


                Dim l_OutputFeature As String = String.Empty

                ' The output path text goes straight to the core routine. l_OutputFeature starts
                ' empty and is appended to the error text when no feature class comes back.
                pOutputFC = pEtCore.PolygonToPolyline(pFeatureClass, strOutputFC, l_OutputFeature)
                If pOutputFC Is Nothing Then
                    message.AddError(2, LanguageTextDictionnary.Item("GPLib.CouldNotCreateFeature") & l_OutputFeature)
                    Exit Sub
                End If


            Catch ex As Exception
                ' An exception from any step becomes one error message instead of propagating to
                ' the framework.
                message.AddError(2, LanguageTextDictionnary.Item("GPLib.ArcgisError") & Err.Description)
            End Try

        End Sub


#End Region

    End Class
End Namespace
