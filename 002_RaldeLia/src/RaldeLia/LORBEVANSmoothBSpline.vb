' Defines a geoprocessing tool that takes a polyline feature layer, an output feature class path,
' a polynomial degree, an output vertex count and a YES/NO choice for extra fields, then hands
' them to ETGW_Core.SmoothPolylines3 to write the output. ParameterInfo adds the five parameters
' in a fixed order. Validate and Execute read values only by those positions (0 to 4), so any
' reordering must be mirrored in both. Validate keeps the ParameterInfo array in m_paramvalues as
' its template and, while the user edits, builds the output schema from the input's fields.
' Execute puts the caller's array into m_paramvalues and clears it in Finally, so the next
' Validate rebuilds the template.
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.esriSystem

Imports etgw_100_92


Namespace RaldeLia
Public Class LORBEVANSmoothBSpline : Implements IGPFunction

    'class members
    Private m_pInputValue As IGPValue
    ''' <summary>
    ''' In Validate this is the template from ParameterInfo. During Execute it is the caller's
    ''' array, and it is reset to Nothing when Execute ends.
    ''' </summary>
    Private m_paramvalues As IArray
    Private m_gpUtilities As GPUtilities
    ''' <summary>
    ''' Created anew in both IsLicensed and Execute rather than once per instance.
    ''' </summary>
    Private m_coreTools As ETGW_Core


#Region "IGPFunction Interface Implementations"
    Public Sub New()
        ' One GPUtilities per tool instance, shared by Validate and Execute for unpacking,
        ' packing, existence checks and deletion.
        m_gpUtilities = New GPUtilities
    End Sub

    Private ReadOnly Property DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            Return ETWZ_ET_SmoothBSpline_DName
        End Get
    End Property

    Private ReadOnly Property FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            Return CType(LORBEVANFactory.GetFunctionName(5), ESRI.ArcGIS.esriSystem.IName)
        End Get
    End Property

    Private ReadOnly Property HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            Return 2420
        End Get
    End Property

    Private ReadOnly Property HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            ' The constant is appended directly to the application folder, with no path separator
            ' added here.
            Return My.Application.Info.DirectoryPath & ETWZ_GP_HelpFile
        End Get
    End Property

    Private ReadOnly Property MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            Return ETWZ_ET_SmoothBSpline_MetaFile
        End Get
    End Property

    Private ReadOnly Property Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            Return ETWZ_ET_SmoothBSpline_Name
        End Get
    End Property

    Private ReadOnly Property DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            ' Returning Nothing leaves the tool on the standard geoprocessing dialog.
            Return Nothing
        End Get
    End Property

    Private Function IGPFunction_GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
        ' No custom renderer is supplied for any parameter.
        Return Nothing
    End Function

    Private Function IGPFunction_IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        m_coreTools = New ETGW_CoreClass
        ' Only a return of 101 counts as licensed. Every other value falls through to False.
        Select Case m_coreTools.ET_Torbi(552988)
            Case 101
                Return True
        End Select


        Return False
    End Function

    Private ReadOnly Property ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            Try

                ' The order of the Add calls below fixes the indexes that Validate and Execute
                ' use: 0 input layer, 1 output, 2 degree, 3 vertex count, 4 extra-fields choice.
                Dim psa As IArray = New ESRI.ArcGIS.esriSystem.Array
                'Add Parameters of Tool    

                Dim fcDomain As IGPFeatureClassDomain
                Dim pParam As ESRI.ArcGIS.Geoprocessing.IGPParameterEdit = New ESRI.ArcGIS.Geoprocessing.GPParameter
                fcDomain = New ESRI.ArcGIS.Geoprocessing.GPFeatureClassDomain
                ' The domain admits only polyline feature classes as input.
                fcDomain.AddType(esriGeometryType.esriGeometryPolyline)
                pParam.DataType = New ESRI.ArcGIS.Geoprocessing.GPFeatureLayerType
                pParam.Domain = fcDomain
                pParam.Value = New ESRI.ArcGIS.Geoprocessing.GPFeatureLayer
                pParam.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                pParam.DisplayName = ETWZ_Parameter_InputLineLayer
                pParam.Name = ETWZ_Parameter_InputLineLayer
                pParam.Enabled = True
                pParam.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeRequired
                psa.Add(pParam)

                Dim pParamOutput_Feature As ESRI.ArcGIS.Geoprocessing.IGPParameterEdit = New ESRI.ArcGIS.Geoprocessing.GPParameter
                ' The output is a DEFeatureClass value. Validate clones this value and fills in
                ' its shape type and fields before execution.
                pParamOutput_Feature.DataType = New ESRI.ArcGIS.Geodatabase.DEFeatureClassType
                pParamOutput_Feature.Value = New ESRI.ArcGIS.Geodatabase.DEFeatureClass
                pParamOutput_Feature.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionOutput
                pParamOutput_Feature.DisplayName = ETWZ_ET_SmoothBSpline_Parameter_SmoothedOutputLayer
                pParamOutput_Feature.Name = ETWZ_ET_SmoothBSpline_Parameter_SmoothedOutputLayer
                pParamOutput_Feature.Enabled = True
                pParamOutput_Feature.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeRequired
                psa.Add(pParamOutput_Feature)

                Dim pParam2 As ESRI.ArcGIS.Geoprocessing.IGPParameterEdit = New ESRI.ArcGIS.Geoprocessing.GPParameter

                pParam2.DataType = New ESRI.ArcGIS.Geoprocessing.GPLongType
                pParam2.Value = New ESRI.ArcGIS.Geoprocessing.GPLong
                pParam2.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                pParam2.DisplayName = ETWZ_ET_SmoothBSpline_Parameter_DegreeOfPolynomial
                pParam2.Enabled = True
                pParam2.Name = ETWZ_ET_SmoothBSpline_Parameter_DegreeOfPolynomial
                pParam2.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeRequired
                Dim dND As ESRI.ArcGIS.Geoprocessing.IGPNumericDomain = New ESRI.ArcGIS.Geoprocessing.GPNumericDomain
                dND.AllowEmpty = False
                ' The degree must lie between 2 and 20, with both ends inclusive and an empty
                ' value rejected.
                dND.LowLimit = 2
                dND.LowLimitInclusive = True
                dND.SetHighLimit(True, 20)
                pParam2.Domain = dND
                psa.Add(pParam2)

                Dim pParam3 As ESRI.ArcGIS.Geoprocessing.IGPParameterEdit = New ESRI.ArcGIS.Geoprocessing.GPParameter
                pParam3.DataType = New ESRI.ArcGIS.Geoprocessing.GPLongType
                pParam3.Value = New ESRI.ArcGIS.Geoprocessing.GPLong
                pParam3.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                pParam3.DisplayName = ETWZ_Parameter_NumberOfOutputVertices
                pParam3.Enabled = True
                pParam3.Name = ETWZ_Parameter_NumberOfOutputVertices
                pParam3.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeRequired
                Dim dND2 As IGPNumericDomain = New ESRI.ArcGIS.Geoprocessing.GPNumericDomain
                dND2.AllowEmpty = False
                ' The output vertex count must lie between 3 and 10, inclusive, so it always fits
                ' the Short used in Execute.
                dND2.LowLimit = 3
                dND2.LowLimitInclusive = True
                dND2.SetHighLimit(True, 10)
                pParam3.Domain = dND2

                psa.Add(pParam3)

                Dim pParam5 As ESRI.ArcGIS.Geoprocessing.IGPParameterEdit = New ESRI.ArcGIS.Geoprocessing.GPParameter
                pParam5.DataType = New ESRI.ArcGIS.Geoprocessing.GPStringType
                pParam5.Value = New ESRI.ArcGIS.Geoprocessing.GPString
                pParam5.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                pParam5.DisplayName = ETWZ_ET_SmoothBSpline_Parameter_GenerateAdditionalOutputFields
                pParam5.Enabled = True
                pParam5.Name = ETWZ_ET_SmoothBSpline_Parameter_GenerateAdditionalOutputFields
                pParam5.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeRequired
                ' The choice is restricted to the YES and NO constants. Validate reports any other
                ' text as an error.
                Dim dCD As IGPCodedValueDomain = New ESRI.ArcGIS.Geoprocessing.GPCodedValueDomain
                dCD.AddStringCode(ETWZ_Parameter_YES, ETWZ_Parameter_YES)
                dCD.AddStringCode(ETWZ_Parameter_NO, ETWZ_Parameter_NO)
                pParam5.Domain = dCD
                psa.Add(pParam5)

                Return psa

            Catch ex As Exception
                ' Any failure yields Nothing rather than a partial array. In Validate,
                ' m_paramvalues.Count then throws, and the outer Catch reports the error.
                Return Nothing
            End Try
        End Get
    End Property

    Private Function IGPFunction_Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate

        Dim gpMessages As IGPMessages = New GPMessages
        Dim pMsg As ESRI.ArcGIS.Geodatabase.IGPMessage
        Dim pGPParam As IGPParameter
        Dim pGPParam2 As IGPParameter

        Try

            ' The template is built lazily on the first call, and again after Execute has cleared
            ' it.
            If m_paramvalues Is Nothing Then m_paramvalues = Me.ParameterInfo
            ' The standard checks (required values, domains, existence) produce one message per
            ' parameter. The loop addresses these messages by the same index i.
            gpMessages = m_gpUtilities.InternalValidate(m_paramvalues, paramvalues, updateValues, True, envMgr)

            ' The loop runs over the template's count, so the incoming array must hold at least
            ' five elements.
            For i As Integer = 0 To m_paramvalues.Count - 1
                pGPParam = m_paramvalues.Element(i)
                pGPParam2 = paramvalues.Element(i)
                m_pInputValue = m_gpUtilities.UnpackGPValue(pGPParam2)
                pMsg = gpMessages.GetMessage(i)

                ' Empty parameters are skipped. The output schema is therefore built only once an
                ' output path is present.
                If m_pInputValue.IsEmpty Then Continue For

                'check layer: is layer valid
                If i = 0 Then


                    ' A missing input layer is left to the message InternalValidate already
                    ' produced.
                    If Not m_gpUtilities.Exists(m_pInputValue) Then
                        Continue For
                    End If

                    Dim sLayerName As String = m_pInputValue.GetAsText
                    ' When the text contains Seperator, it is replaced by the result of
                    ' ET.GetLayerNameFromString and written back. A failed SetAsText is simply
                    ' skipped.
                    If sLayerName.Contains(Seperator) Then
                        sLayerName = ET.GetLayerNameFromString(sLayerName)
                        Dim errorMessage As IGPMessage = m_pInputValue.SetAsText(sLayerName)
                        If Not errorMessage Is Nothing Then Continue For
                    End If
                ElseIf i = 1 Then
                    Dim sInputLayerName As String = m_pInputValue.GetAsText
                    If sInputLayerName.Contains(Seperator) Then sInputLayerName = ET.GetLayerNameFromString(sInputLayerName)
                    ' An empty workspace path for the output means no schema is built yet.
                    Dim sValue As String = ET.GetWorkspacePathFromString(sInputLayerName)
                    If sValue = String.Empty Then Continue For
                    Dim pInputGPParameter As IGPParameter
                    Dim pInputGPValue As IGPValue
                    Dim pInTable, pOutTable As IDETable
                    ' The input layer is read directly from parameter 0 of the caller's array,
                    ' because the schema of output parameter 1 is derived from it.
                    pInputGPParameter = paramvalues.Element(0)
                    pInputGPValue = m_gpUtilities.UnpackGPValue(pInputGPParameter)
                    pInTable = m_gpUtilities.DecodeDETable(pInputGPValue)

                    ' An input that cannot be decoded into a table leaves the output schema
                    ' untouched.
                    If pInTable Is Nothing Then
                        Continue For
                    End If

                    Dim enumFields As IFieldsEdit
                    Dim cloneFields As IClone
                    Dim fieldsEdit As IFieldsEdit
                    Dim modifyFields As IFields = Nothing
                    enumFields = pInTable.Fields
                    cloneFields = enumFields
                    ' The input's fields are cloned, so the edits below never alter the input
                    ' table's own field collection.
                    fieldsEdit = cloneFields.Clone
                    modifyFields = Nothing
                    ' Parameter 4 is read ahead of its turn in the loop because it decides which
                    ' field set the output gets.
                    Dim sAddFields As String = m_gpUtilities.UnpackGPValue(paramvalues.Element(4)).GetAsText
                    If sAddFields = ETWZ_Parameter_NO Then
                        modifyFields = ET.ReadOnlyFields(fieldsEdit)
                    ElseIf sAddFields = ETWZ_Parameter_YES Then
                        modifyFields = ET.ModifyFields(fieldsEdit)
                    Else
                        ' Text other than the two coded values replaces the message of the output
                        ' parameter (index i = 1) with an error of severity 2.
                        gpMessages.ReplaceError(i, 2, pGPParam.DisplayName & ETWZ_Messages_IsInvalidEx)
                        Continue For
                    End If

                    ' If the helper returns no field set, the output keeps whatever schema it had.
                    If modifyFields Is Nothing Then Continue For
                    fieldsEdit = modifyFields

                    Dim index As Long
                    ' The line field is added as an integer only when FindField returns -1, so it
                    ' is never duplicated when the source fields already contain it.
                    index = fieldsEdit.FindField(ET_ET_SSSR_Line)
                    If index = -1 Then
                        Dim fieldEdit As IFieldEdit
                        fieldEdit = New ESRI.ArcGIS.Geodatabase.Field
                        fieldEdit.Name = ET_ET_SSSR_Line
                        fieldEdit.Type = esriFieldType.esriFieldTypeInteger
                        fieldsEdit.AddField(fieldEdit)
                    End If

                    ' Here m_pInputValue is the output value itself. It is cloned so the schema is
                    ' set on a copy, which is then packed back.
                    cloneFields = m_pInputValue
                    Dim pOutputGPValue As IGPValue
                    pOutputGPValue = cloneFields.Clone

                    Dim pOutputFeatureClass As IDEFeatureClass
                    ' The cast relies on the output's declared DEFeatureClass type. Any other
                    ' value throws, and the outer Catch reports it.
                    pOutputFeatureClass = pOutputGPValue
                    ' The shape type is forced to polyline regardless of what the output
                    ' previously carried.
                    pOutputFeatureClass.ShapeType = esriGeometryType.esriGeometryPolyline
                    pOutTable = pOutputFeatureClass
                    pOutTable.Fields = fieldsEdit

                    pOutputGPValue = pOutTable

                    ' Packing writes the updated schema back into the caller's output parameter.
                    m_gpUtilities.PackGPValue(pOutputGPValue, pGPParam2)


                ElseIf i = 2 Then

                ElseIf i = 3 Then


                ElseIf i = 4 Then

                End If

            Next

            Return gpMessages
        Catch ex As Exception
            ' A thrown exception adds an error of severity 2. The messages gathered before the
            ' exception are still returned.
            gpMessages.AddError(2, ETWZ_Messages_Error & ex.Message)
            Return gpMessages
        End Try
    End Function

    Private Sub IGPFunction_Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute

        Try
            ' A fresh core object is created for each run.
            m_coreTools = New ETGW_CoreClass
            Dim outputfeature As ESRI.ArcGIS.Geodatabase.IFeatureClass = Nothing

            m_paramvalues = paramvalues

            Dim pGPParam As IGPParameter
            pGPParam = m_paramvalues.Element(0)
            m_pInputValue = pGPParam.Value
            ' Each value is unpacked when it is a model variable, so the later GetAsText and
            ' decode calls see the concrete value.
            If TypeOf (m_pInputValue) Is IGPVariable Then m_pInputValue = m_gpUtilities.UnpackGPValue(m_pInputValue)
            Dim inputLayer As IFeatureClass = Nothing
            Dim pQueryFilter As IQueryFilter = Nothing
            ' The input parameter is decoded into its feature class and query filter. Only the
            ' feature class is passed on.
            m_gpUtilities.DecodeFeatureLayer(m_pInputValue, inputLayer, pQueryFilter)
            pGPParam = m_paramvalues.Element(1)
            m_pInputValue = pGPParam.Value
            If TypeOf (m_pInputValue) Is IGPVariable Then m_pInputValue = m_gpUtilities.UnpackGPValue(m_pInputValue)
            Dim sInputLayer As String = m_pInputValue.GetAsText
            Dim gpSet As IGeoProcessorSettings = envMgr

            ' An existing output is deleted with a warning when the overwrite setting is on.
            ' Otherwise the run stops with an error, still passing through Finally.
            If m_gpUtilities.Exists(m_pInputValue) Then
                If gpSet.OverwriteOutput Then
                    message.AddWarning(sInputLayer & ETWZ_Messages_ExistsRecreate)
                    m_gpUtilities.Delete(m_pInputValue)
                Else
                    message.AddError(2, sInputLayer & ETWZ_Messages_Exists)
                    Exit Sub
                End If
            End If
            pGPParam = m_paramvalues.Element(2)
            m_pInputValue = pGPParam.Value
            If TypeOf (m_pInputValue) Is IGPVariable Then m_pInputValue = m_gpUtilities.UnpackGPValue(m_pInputValue)
            ' CShort throws on non-numeric text, and the outer Catch turns that into an error
            ' message. The domain limits keep valid values within Short range.
            Dim degreeOfPol As Short = CShort(m_pInputValue.GetAsText)

            pGPParam = m_paramvalues.Element(3)
            m_pInputValue = pGPParam.Value
            If TypeOf (m_pInputValue) Is IGPVariable Then m_pInputValue = m_gpUtilities.UnpackGPValue(m_pInputValue)
            Dim nbrofOutpuVert As Short = CShort(m_pInputValue.GetAsText)

            pGPParam = m_paramvalues.Element(4)
            m_pInputValue = pGPParam.Value
            If TypeOf (m_pInputValue) Is IGPVariable Then m_pInputValue = m_gpUtilities.UnpackGPValue(m_pInputValue)

            Dim sAdditionalFields As String = m_pInputValue.GetAsText

            Dim bAdditionalFields As Boolean
            ' Only the exact YES constant enables the extra fields. Any other text, including NO,
            ' gives False.
            If sAdditionalFields = ETWZ_Parameter_YES Then
                bAdditionalFields = True
            Else
                bAdditionalFields = False
            End If

            Dim sResult As String = System.String.Empty

            ' The output is written to the path given by the output parameter's text, and the
            ' integer line field is named by ET_ET_SSSR_Line.
            outputfeature = m_coreTools.SmoothPolylines3(inputLayer, sInputLayer, ET_ET_SSSR_Line, degreeOfPol, nbrofOutpuVert, bAdditionalFields, 0, 0, sResult)

            ' A Nothing return is the only failure signal checked. The text in sResult is appended
            ' to the error message.
            If outputfeature Is Nothing Then
                message.AddError(2, ETWZ_Messages_Failure & sResult)
                Exit Sub
            End If

        Catch ex As Exception
            message.AddError(2, ETWZ_Messages_Error & Err.Description)
        Finally
            ' Clearing the array on every exit path, including both Exit Sub branches, makes the
            ' next Validate rebuild its template from ParameterInfo.
            m_paramvalues = Nothing
        End Try

    End Sub
#End Region
End Class
End Namespace
