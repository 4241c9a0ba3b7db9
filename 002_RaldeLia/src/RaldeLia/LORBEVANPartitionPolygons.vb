' Defines a geoprocessing tool that takes a polygon layer and a polyline layer and creates a new
' output feature class through ETGW_Core.PartitionPolygonsWithPolylines. ParameterInfo fixes three
' parameters in order: polygon input at index 0, polyline input at index 1, output at index 2.
' Validate and Execute both find parameters by those indexes. Validate checks that the two inputs'
' projections match and builds the output schema from a clone of the polygon input's fields.
' Execute decodes the same three values, clears or rejects an existing output, then hands the work
' to the core object.
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.esriSystem
Imports etgw_100_92

Namespace RaldeLia

Public Class LORBEVANPartitionPolygons
    Implements IGPFunction

#Region "Members"

    ''' <summary>
    ''' Shared by Validate and Execute, which both overwrite it once per parameter, so it only ever
    ''' holds the most recently unpacked value.
    ''' </summary>
    Private pInValue As IGPValue
    ''' <summary>
    ''' The parameter definitions from ParameterInfo, built on the first Validate. Execute leaves
    ''' them as they are.
    ''' </summary>
    Private inArray As IArray
    ''' <summary>
    ''' Created once per tool instance and reused for validation, unpacking, decoding, existence
    ''' checks and deletion.
    ''' </summary>
    Private pGPUtilities As IGPUtilities = New GPUtilitiesClass
    ''' <summary>
    ''' Replaced with a new instance each time IsLicensed or Execute runs.
    ''' </summary>
    Private pEtgw As ETGW_Core

#End Region

#Region "IGPFunction Members"

    Public ReadOnly Property DisplayName() As String Implements IGPFunction.DisplayName
        Get
            Return LORBEVANLocalizedStrings.PartitionPolygons_Name
        End Get
    End Property

    Public ReadOnly Property FullName() As IName Implements IGPFunction.FullName
        Get
            Return CType(ETGW_Common.ET_Common.GetFunctionName(80), IName)
        End Get
    End Property

    Public ReadOnly Property HelpContext() As Integer Implements IGPFunction.HelpContext
        Get
            Return 6070
        End Get
    End Property

    Public ReadOnly Property HelpFile() As String Implements IGPFunction.HelpFile
        Get
            ' The localized file name is appended straight to the application folder; no separator
            ' is added here.
            Return My.Application.Info.DirectoryPath & LORBEVANLocalizedStrings.PartitionPolygons_HelpFile
        End Get
    End Property

    Public ReadOnly Property MetadataFile() As String Implements IGPFunction.MetadataFile
        Get
            Return LORBEVANLocalizedStrings.PartitionPolygons_MetaData
        End Get
    End Property

    Public ReadOnly Property Name() As String Implements IGPFunction.Name
        Get
            Return ET_Constants.cET_NameConstant_PartitionPolygons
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

    Public Function IsLicensed() As Boolean Implements IGPFunction.IsLicensed

        ' The tool reports itself licensed only when ET_Torbi returns exactly 101 for this
        ' argument; any other result returns False.
        pEtgw = New ETGW_Core

        If pEtgw.ET_Torbi(552988) = 101 Then Return True
        Return False

    End Function

    Public ReadOnly Property ParameterInfo() As IArray Implements IGPFunction.ParameterInfo
        Get
            ' A new array is built on every call, so callers that need a stable set must cache it,
            ' as Validate does. The order of the three Add calls defines the indexes used in
            ' Validate's Select Case and in Execute.
            Dim pArray As IArray
            Try
                pArray = New ArrayClass

                'Input Polygon Feature Class(es)
                Dim pPolygonFCs As IGPParameterEdit = New GPParameterClass
                With pPolygonFCs
                    Dim pFeatureClassDomain As IGPFeatureClassDomain = New GPFeatureClassDomainClass
                    ' Restricting the domain to polygon geometry lets the framework reject other
                    ' layer types before the custom checks run.
                    Call pFeatureClassDomain.AddType(esriGeometryType.esriGeometryPolygon)
                    .DataType = New GPFeatureLayerType
                    .Domain = pFeatureClassDomain
                    .Value = New GPFeatureLayer
                    .Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    .DisplayName = LORBEVANLocalizedStrings.InputPolygonFCs
                    .Name = ET_Constants.cET_InputPolygonFeatureClasses
                    .Enabled = True
                    .ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                End With
                pArray.Add(pPolygonFCs)

                'Input Polyline Feature Class(es)
                pPolygonFCs = New GPParameterClass
                With pPolygonFCs
                    Dim pFeatureClassDomain As IGPFeatureClassDomain = New GPFeatureClassDomainClass
                    Call pFeatureClassDomain.AddType(esriGeometryType.esriGeometryPolyline)
                    .DataType = New GPFeatureLayerType
                    .Domain = pFeatureClassDomain
                    .Value = New GPFeatureLayer
                    .Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    .DisplayName = LORBEVANLocalizedStrings.InputPolylineFC
                    .Enabled = True
                    .Name = ET_Constants.cET_InputPolylineFeatureClass
                    .ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                End With
                pArray.Add(pPolygonFCs)

                'Output Feature Class
                Dim pOutLine As IGPParameterEdit = New GPParameter
                With pOutLine
                    ' The output is typed as a DEFeatureClass so Validate can clone it, give it a
                    ' shape type and fields, and pack it back into the parameter.
                    .DataType = New DEFeatureClassType
                    .Value = New DEFeatureClass
                    .Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                    .DisplayName = LORBEVANLocalizedStrings.OutFeatureClass
                    .Name = ET_Constants.cET_OutFeatureClass
                    .Enabled = True
                    .ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                End With
                pArray.Add(pOutLine)

                Return pArray

            Catch
                Return Nothing
            End Try

        End Get
    End Property

    ''' <summary>
    ''' Runs the framework's internal validation first, then adds checks per parameter on top of the
    ''' returned messages. Any exception is reported as a single error rather than thrown.
    ''' </summary>
    Public Function Validate(ByVal paramvalues As IArray, ByVal updateValues As Boolean, ByVal envMgr As IGPEnvironmentManager) As IGPMessages Implements IGPFunction.Validate
        Dim inputPolygonFC As IFeatureClass = Nothing
        Dim inputPolylineFC As IFeatureClass = Nothing
        Dim valueTable As IGPMessages = New GPMessages
        Dim paramIndex As Integer
        Dim param As IGPParameter
        Try

            ' Parameter definitions are built once and reused on later Validate calls.
            If inArray Is Nothing Then
                inArray = Me.ParameterInfo
            End If

            ' Internal (default) validation
            valueTable = pGPUtilities.InternalValidate(inArray, paramvalues, updateValues, True, envMgr)

            'Check Default Geometry of Output is same as the input FC
            For paramIndex = 0 To inArray.Count - 1
                Dim pParameter, parameterValue As IGPParameter
                ' The definitions and the runtime values are read at the same index, so both
                ' arrays must keep the three-parameter order.
                param = CType(inArray.Element(paramIndex), IGPParameter)
                pParameter = CType(paramvalues.Element(paramIndex), IGPParameter)
                pInValue = pGPUtilities.UnpackGPValue(pParameter)
                ' Taking the message at the parameter's own index lets ReplaceError below attach
                ' the error to that parameter.
                Dim pGPMessage As IGPMessage = valueTable.GetMessage(paramIndex)

                ' Empty values are skipped, so no projection check or output schema is produced
                ' until the user fills the parameter.
                If (Not pInValue.IsEmpty) Then
                    Select Case paramIndex
                        Case 0
                            ' If the polygon layer does not exist, inputPolygonFC stays Nothing
                            ' and the projection check in Case 1 is skipped.
                            If pGPUtilities.Exists(pInValue) Then
                                Dim pDEName As String = pInValue.GetAsText
                                ' Text containing the double delimiter is passed through
                                ' ET.RemoveTextDelimeters and written back into the value before
                                ' decoding.
                                If (pDEName.Contains(ET.cET_TextDelimeterDouble)) Then
                                    pDEName = ET.RemoveTextDelimeters(pDEName)
                                    Dim setValue As IGPMessage = pInValue.SetAsText(pDEName)
                                End If
                                Dim pQueryFilter As IQueryFilter = Nothing
                                pGPUtilities.DecodeFeatureLayer(pInValue, inputPolygonFC, pQueryFilter)
                            End If
                        Case 1
                            If pGPUtilities.Exists(pInValue) Then
                                Dim pDEName As String = pInValue.GetAsText
                                If (pDEName.Contains(ET.cET_TextDelimeterDouble)) Then
                                    pDEName = ET.RemoveTextDelimeters(pDEName)
                                    Dim setValue As IGPMessage = pInValue.SetAsText(pDEName)
                                End If
                                Dim pQueryFilter As IQueryFilter = Nothing
                                pGPUtilities.DecodeFeatureLayer(pInValue, inputPolylineFC, pQueryFilter)
                                ' This relies on the loop reaching index 0 before index 1, so
                                ' inputPolygonFC is already decoded when the polyline is checked.
                                If inputPolygonFC IsNot Nothing Then
                                    Dim inputPolygonGD As IGeoDataset = inputPolygonFC
                                    Dim inputPolygonSR As ISpatialReference = inputPolygonGD.SpatialReference
                                    Dim inputPolylineGD As IGeoDataset = inputPolylineFC
                                    Dim inputPolylineSR As ISpatialReference = inputPolylineGD.SpatialReference
                                    If (Not ET_Geoprocessing_Helper.InitialDatasetsProjectionMatch(inputPolygonSR, inputPolylineSR)) Then
                                        ' The mismatch replaces the polyline parameter's message
                                        ' with an error of code 2.
                                        valueTable.ReplaceError(paramIndex, 2, LORBEVANLocalizedStrings.ProjectMismatchInputPolygonPolyline)
                                    End If
                                End If
                            End If
                        Case 2
                            Dim Expression As String = pInValue.GetAsText
                            If (Expression.Contains(ET.cET_TextDelimeterDouble)) Then
                                Expression = ET.RemoveTextDelimeters(Expression)
                            End If
                            ' The returned text chooses how the schema is built. An empty string
                            ' skips schema construction. The true and false constants each pick a
                            ' field set. Any other value is an error.
                            Dim outPreciseOrApprox As String = ET.ReturnDirectoryPathForFileGDB(Expression)
                            If outPreciseOrApprox <> String.Empty Then
                                ' The polygon input is unpacked again here because the schema
                                ' needs it as a data-element table, not as the decoded feature
                                ' class.
                                parameterValue = CType(paramvalues.Element(0), IGPParameter)
                                Dim inputPolyGValue As IGPValue = pGPUtilities.UnpackGPValue(parameterValue)
                                Dim inputPolyDETable As IDETable = pGPUtilities.DecodeDETable(inputPolyGValue)
                                ' Exit For leaves the whole loop. Because this is the last index,
                                ' no other parameter's check is lost, and the messages gathered so
                                ' far are returned.
                                If (inputPolyDETable Is Nothing) Then Exit For
                                Dim inputPolyFC As IDEFeatureClass = CType(inputPolyDETable, IDEFeatureClass)
                                Dim inputPolyEditFields As IFieldsEdit = CType(inputPolyDETable.Fields, IFieldsEdit)
                                Dim inputPolyClone As IClone = CType(inputPolyEditFields, IClone)
                                ' Working on a clone keeps the polygon input's own field set
                                ' unchanged when GUID or overlap-area fields are added.
                                Dim inputPolyEditFieldsClone As IFieldsEdit = CType(inputPolyClone.Clone, IFieldsEdit)
                                Dim retEditFields As IFields = Nothing
                                If outPreciseOrApprox = ET_Constants.cET_strTrue Then
                                    retEditFields = ET.AddIntersectGUIDFields(inputPolyEditFieldsClone)
                                ElseIf outPreciseOrApprox = ET_Constants.cET_strFalse Then
                                    retEditFields = ET.AddIntersectGUIDAndOverlapAreaFields(inputPolyEditFieldsClone)
                                Else
                                    valueTable.ReplaceError(paramIndex, 2, param.DisplayName & LORBEVANLocalizedStrings.CannotConstructField)
                                    Exit For
                                End If
                                ' When the helper returns Nothing, the cloned input fields are
                                ' used unchanged as the output schema.
                                If retEditFields IsNot Nothing Then inputPolyEditFieldsClone = CType(retEditFields, IFieldsEdit)
                                ' The output value is cloned and given the polygon input's shape
                                ' type and the prepared fields. It is then packed back into the
                                ' runtime parameter so downstream tools see the output schema.
                                Dim outputPolyClone As IClone = CType(pInValue, IClone)
                                Dim outputPolyGValue As IGPValue = CType(outputPolyClone.Clone, IGPValue)
                                Dim outputPolyFC As IDEFeatureClass = CType(outputPolyGValue, IDEFeatureClass)
                                outputPolyFC.ShapeType = inputPolyFC.ShapeType
                                inputPolyDETable = CType(outputPolyFC, IDETable)
                                inputPolyDETable.Fields = CType(inputPolyEditFieldsClone, IFields)
                                outputPolyGValue = CType(inputPolyDETable, IGPValue)
                                pGPUtilities.PackGPValue(outputPolyGValue, pParameter)
                            End If

                    End Select
                End If
            Next
            Return valueTable
        Catch
            ' Err.Description is placed between the two localized texts so the cause appears in
            ' the single error message.
            valueTable.AddError(2, LORBEVANLocalizedStrings.CannotCreateField & Err.Description & LORBEVANLocalizedStrings.CheckMetadata)
            Return valueTable
        End Try
    End Function

#End Region

    ''' <summary>
    ''' Decodes both input layers and resolves the output name. If the output exists, it is deleted
    ''' only when the environment allows overwriting; otherwise the tool stops with an error.
    ''' PartitionPolygonsWithPolylines then does the partitioning.
    ''' </summary>
    Public Sub Execute(ByVal paramvalues As IArray, ByVal trackcancel As ITrackCancel, ByVal envMgr As IGPEnvironmentManager, ByVal message As IGPMessages) Implements IGPFunction.Execute
        Dim InputPolygonFC As IFeatureClass = Nothing
        Dim inputPolylineFC As IFeatureClass = Nothing
        Try

            pEtgw = New ETGW_Core
            ' The runtime values are read here; the cached definitions are kept.
            Dim inArray As IArray = paramvalues

            'InputTable
            Dim pPolyPara As IGPParameter = CType(inArray.Element(0), IGPParameter)
            ' A model variable wraps the real value, so it is unpacked before decoding; a direct
            ' value is used as is.
            pInValue = pPolyPara.Value
            If TypeOf pInValue Is IGPVariable Then
                pInValue = pGPUtilities.UnpackGPValue(pInValue)
            End If
            Dim pQueryFilter As IQueryFilter = Nothing
            ' DecodeFeatureLayer fills InputPolygonFC from the layer value.
            pGPUtilities.DecodeFeatureLayer(pInValue, InputPolygonFC, pQueryFilter)

            'inputIntersect
            pPolyPara = CType(inArray.Element(1), IGPParameter)
            pInValue = pPolyPara.Value
            If TypeOf pInValue Is IGPVariable Then
                pInValue = pGPUtilities.UnpackGPValue(pInValue)
            End If
            pQueryFilter = Nothing
            pGPUtilities.DecodeFeatureLayer(pInValue, inputPolylineFC, pQueryFilter)

            ' output
            pPolyPara = CType(inArray.Element(2), IGPParameter)
            pInValue = pPolyPara.Value

            If TypeOf pInValue Is IGPVariable Then
                pInValue = pGPUtilities.UnpackGPValue(pInValue)
            End If
            ' The output's text form is used both in the messages and as the name passed to the
            ' core method.
            Dim outName As String = pInValue.GetAsText
            Dim pGeoProcessor As IGeoProcessorSettings = CType(envMgr, IGeoProcessorSettings)

            If pGPUtilities.Exists(pInValue) Then
                ' With overwriting enabled, an existing output is deleted after a warning.
                ' Otherwise the run ends before any partitioning is attempted.
                If pGeoProcessor.OverwriteOutput = True Then
                    message.AddWarning(outName & LORBEVANLocalizedStrings.FCAlreadyExist)
                    pGPUtilities.Delete(pInValue)
                Else
                    message.AddError(2, outName & LORBEVANLocalizedStrings.FCAlreadyExist)
                    Exit Sub
                End If
            End If

            ' Starts empty and is appended to the failure message if the core method returns no
            ' feature class.
            Dim outPreciseOrApprox As String = String.Empty
            Dim PartitionPolygonsFC As IFeatureClass = pEtgw.PartitionPolygonsWithPolylines(InputPolygonFC, inputPolylineFC, outName, outPreciseOrApprox)
            ' A Nothing result is the only failure signal checked here; a non-Nothing result ends
            ' the run with no further messages.
            If PartitionPolygonsFC Is Nothing Then
                message.AddError(2, LORBEVANLocalizedStrings.CalculateFailed & outPreciseOrApprox)
                Exit Sub
            End If

        Catch
            ' Any exception during decoding, deletion or partitioning becomes one error of code 2
            ' carrying Err.Description.
            message.AddError(2, LORBEVANLocalizedStrings.CalculateFailed & Err.Description)
        End Try
    End Sub

End Class
End Namespace
