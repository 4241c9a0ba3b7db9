' Registers a geoprocessing tool that passes a polygon feature layer, an output feature class path
' and a hole-area limit to ETGW_Core's FillPolygonHoles routine. ParameterInfo defines three
' parameters: input layer, output feature class and optional maximum hole area. Validate and
' Execute read these by index 0, 1 and 2, so their order must stay fixed. Validate caches the
' definitions, runs the framework's internal checks, then prepares the output's schema from the
' input's fields. IsLicensed and Execute each create a fresh ETGW_Core instance in pETWLZ, and
' Execute unpacks the values, resolves an existing output by the overwrite setting, clamps the
' area and calls the core routine.
Imports System.Configuration.Install
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.esriSystem

Namespace RaldeLia
Public Class LORBEVANFillPolygonHoles
    Implements IGPFunction

    ''' <summary>
    ''' Scratch holder for whichever parameter value is being handled; Validate and Execute
    ''' overwrite it for each parameter, so it carries no meaning between calls.
    ''' </summary>
    Private source2 As IGPValue
    ''' <summary>
    ''' Parameter definitions cached on the first Validate call. The loop walks this array in step
    ''' with paramvalues, so both are taken to have the same length and order.
    ''' </summary>
    Private pEnumEnvvar As IArray
    Private pGPUtil As IGPUtilities
    ''' <summary>
    ''' Core library instance, replaced by a new one in IsLicensed and in Execute rather than
    ''' reused.
    ''' </summary>
    Dim pETWLZ As etgw_100_92.ETGW_Core


    Public Sub New()
        ' Created once and shared by Validate and Execute for unpacking, packing, existence checks
        ' and deletion.
        pGPUtil = New GPUtilities
    End Sub
#Region "*************** Property *************"
    Private ReadOnly Property IGPFunction_DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            Return " Fill Polygon Holes"
        End Get
    End Property
    Private ReadOnly Property IGPFunction_FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            Dim name As IName = CType(GPFunctionNames.GetFunctionName(104), IName)
            Return name
        End Get
    End Property
    Private ReadOnly Property IGPFunction_HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            Return 6330
        End Get
    End Property
    Private ReadOnly Property IGPFunction_HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            ' The help file is resolved in the running application's directory, so it must be
            ' deployed alongside the assembly.
            Return System.IO.Path.Combine(My.Application.Info.DirectoryPath, "VelriVan.chm")
        End Get
    End Property
    Private ReadOnly Property IGPFunction_MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            Return "FillPolygonHoles.xml"
        End Get
    End Property
    Private ReadOnly Property IGPFunction_Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            Return "FillPolygonHoles"
        End Get
    End Property
    Private ReadOnly Property IGPFunction_DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            Return Nothing
        End Get
    End Property
    Private Function IGPFunction_GetRenderer(ByVal pParam As IGPParameter) As Object Implements IGPFunction.GetRenderer
        Return Nothing
    End Function
#End Region
#Region "************** General Function *************"
    Private Function IGPFunction_IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        pETWLZ = New etgw_100_92.ETGW_Core
        ' The tool reports itself licensed only when ET_Torbi returns 101 for this argument; any
        ' other return disables it.
        If pETWLZ.ET_Torbi(552988) <> 101 Then Return False
        Return True
    End Function
    Private ReadOnly Property IGPFunction_ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            ' Any failure while building the definitions returns Nothing instead of a partial
            ' array.
            Try
                Dim pArray As IArray = New ESRI.ArcGIS.esriSystem.Array
                '0
                Dim pInFC As IGPParameterEdit = New ESRI.ArcGIS.Geoprocessing.GPParameter
                Dim pFeatureClassDomain As IGPFeatureClassDomain = New GPFeatureClassDomain
                ' Only polygon geometry is accepted in the input layer's domain.
                pFeatureClassDomain.AddType(ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPolygon)
                pInFC.DataType = New ESRI.ArcGIS.Geoprocessing.GPFeatureLayerType
                pInFC.Domain = pFeatureClassDomain
                pInFC.Value = New ESRI.ArcGIS.Geoprocessing.GPFeatureLayer
                pInFC.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                pInFC.DisplayName = " Input Feature Class"
                pInFC.Name = "in_polygon_features"
                pInFC.Enabled = True
                pInFC.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeRequired
                pArray.Add(pInFC)
                '1
                pInFC = New ESRI.ArcGIS.Geoprocessing.GPParameter
                pInFC.DataType = New ESRI.ArcGIS.Geodatabase.DEFeatureClassType
                pInFC.Value = New ESRI.ArcGIS.Geodatabase.DEFeatureClass
                pInFC.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                pInFC.DisplayName = " Output Feature Class"
                pInFC.Name = "out_feature_class"
                pInFC.Enabled = True
                pInFC.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pArray.Add(pInFC)
                '2
                pInFC = New ESRI.ArcGIS.Geoprocessing.GPParameter
                pInFC.DataType = New ESRI.ArcGIS.Geoprocessing.GPDoubleType
                pInFC.Value = New ESRI.ArcGIS.Geoprocessing.GPDouble
                pInFC.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                pInFC.DisplayName = " Max. Hole Size (square meter)"
                pInFC.Enabled = True
                pInFC.Name = "maxarea"
                ' Optional: when left empty, Validate skips its check and Execute falls back to an
                ' area of 0.
                pInFC.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeOptional
                pArray.Add(pInFC)

                Return pArray
            Catch
                Return Nothing
            End Try
        End Get
    End Property
    Private Function IGPFunction_Validate(ByVal paramvalues As IArray, ByVal updateValues As Boolean, ByVal envMgr As IGPEnvironmentManager) As IGPMessages Implements IGPFunction.Validate
        Dim pMessages As IGPMessages = New GPMessages
        Try

            If pEnumEnvvar Is Nothing Then pEnumEnvvar = Me.IGPFunction_ParameterInfo
            ' InternalValidate yields one message per parameter, which is why later errors are
            ' replaced by the loop index i.
            pMessages = pGPUtil.InternalValidate(pEnumEnvvar, paramvalues, updateValues, True, envMgr)

            For i As Integer = 0 To pEnumEnvvar.Count - 1
                Dim pParam As IGPParameter = pEnumEnvvar.Element(i)
                Dim pGPParams As IGPParameter = paramvalues.Element(i)
                source2 = pGPUtil.UnpackGPValue(pGPParams)
                Dim pMsg As IGPMessage = pMessages.GetMessage(i)
                ' Empty values skip the custom checks, leaving required-parameter errors to
                ' InternalValidate.
                If source2.IsEmpty Then Continue For
                If i = 0 Then
                    If Not pGPUtil.Exists(source2) Then Continue For
                    Dim sourceTABLE As String = source2.GetAsText
                    ' A value containing a pipe is rewritten through DatasetPaths.DatasetName and set
                    ' back on the input.
                    If sourceTABLE.Contains("|") Then
                        sourceTABLE = DatasetPaths.DatasetName(sourceTABLE)
                        Dim pGPMSG As IGPMessage = source2.SetAsText(sourceTABLE)
                    End If
                ElseIf i = 1 Then
                    ' For the output, the workspace kind chooses the field conversion. An empty
                    ' kind means no schema is prepared on this pass.
                    Dim sourceTABLE As String = source2.GetAsText
                    If sourceTABLE.Contains("|") Then sourceTABLE = DatasetPaths.DatasetName(sourceTABLE)
                    Dim pParentFolder As String = DatasetPaths.WorkspaceKind(sourceTABLE)
                    If pParentFolder = String.Empty Then Continue For
                    Dim pGpParam As IGPParameter = paramvalues.Element(0)
                    Dim pGPSource As IGPValue = pGPUtil.UnpackGPValue(pGpParam)
                    Dim TabEr As IDETable = pGPUtil.DecodeDETable(pGPSource)
                    ' Exit For ends the whole loop, so the area parameter is not checked when the
                    ' input cannot be decoded as a table.
                    If TabEr Is Nothing Then Exit For
                    Dim pFeatCls As IDEFeatureClass = TabEr
                    Dim pFc As IFieldsEdit = TabEr.Fields
                    ' The input's fields are cloned so that edits made for the output do not alter
                    ' the input's schema.
                    Dim pclone As IClone = pFc
                    Dim FieldsEdited As IFieldsEdit = pclone.Clone
                    Dim tmpFC As IFields
                    Dim pFields As IFields = Nothing
                    If pParentFolder = "FileSystem" Then
                        tmpFC = FieldsEdited
                        pFields = DatasetPaths.ShapefileFields(tmpFC)
                    ElseIf pParentFolder = "SdeWorkspaceFactory" Then
                        tmpFC = FieldsEdited
                        pFields = DatasetPaths.GeodatabaseFields(tmpFC)
                    Else
                        pMessages.ReplaceError(i, 2, pParam.DisplayName & " The output geodatabase must be a file geodatabase or personal geodatabase.")
                        Exit For
                    End If
                    ' When the conversion returns Nothing, the cloned input fields are used
                    ' unchanged.
                    If Not pFields Is Nothing Then FieldsEdited = pFields
                    ' The ET_Exp integer field is added only when absent, so repeated validation
                    ' does not add it twice.
                    Dim addfield As Long = FieldsEdited.FindField("ET_Exp")
                    If addfield = -1 Then
                        Dim pfield As IFieldEdit = New Field
                        pfield.Name = "ET_Exp"
                        pfield.Type = esriFieldType.esriFieldTypeInteger
                        FieldsEdited.AddField(pfield)
                    End If

                    ' The output value is cloned, given the input's shape type and the edited
                    ' fields, then packed back into the parameter so the output's expected schema
                    ' is set before execution.
                    Dim pGPValue As IGPValue = CType(source2, ESRI.ArcGIS.esriSystem.IClone).Clone
                    Dim featureclass As IDEFeatureClass = pGPValue
                    featureclass.ShapeType = pFeatCls.ShapeType

                    TabEr = featureclass
                    TabEr.Fields = FieldsEdited
                    pGPValue = TabEr
                    pGPUtil.PackGPValue(pGPValue, pGPParams)
                ElseIf i = 2 Then
                    ' The text is converted implicitly to Double; a non-numeric value raises an
                    ' exception that the Catch turns into a general validation error.
                    Dim thearea As Double = source2.GetAsText
                    ' Zero passes; only a negative value is flagged.
                    If thearea < 0 Then pMessages.ReplaceError(i, 2, pParam.DisplayName & " The maximum hole area cannot negative.")
                End If

            Next
            Return pMessages
        Catch
            ' The framework's error description is appended so the cause remains visible to the
            ' user.
            pMessages.AddError(2, "An error occured during validation." + Err.Description + " (Hata kullanıcı parametreleri kontrol etmelidir.)")
            Return pMessages
        End Try
    End Function
    Private Sub IGPFunction_Execute(ByVal paramvalues As IArray, ByVal trackcancel As ITrackCancel, ByVal envMgr As IGPEnvironmentManager, ByVal message As IGPMessages) Implements IGPFunction.Execute
        Dim outFC As ESRI.ArcGIS.Geodatabase.IFeatureClass = Nothing
        Try
            pETWLZ = New etgw_100_92.ETGW_CoreClass
            Dim arealimit As Double
            ' A local: the field of this name keeps the definitions that Validate caches.
            Dim pEnumEnvvar As IArray = paramvalues
            'Featureclass
            Dim pParam As IGPParameter
            pParam = pEnumEnvvar.Element(0)
            source2 = pParam.Value
            If TypeOf source2 Is IGPVariable Then
                source2 = pGPUtil.UnpackGPValue(source2)
            End If
            Dim pQueryFilter As IQueryFilter = Nothing
            ' DecodeFeatureLayer fills outFC with the input layer's feature class; despite its
            ' name, outFC holds the input handed to the core routine.
            pGPUtil.DecodeFeatureLayer(source2, outFC, pQueryFilter)
            pParam = pEnumEnvvar.Element(1)
            source2 = pParam.Value
            If TypeOf source2 Is IGPVariable Then
                source2 = pGPUtil.UnpackGPValue(source2)
            End If
            ' The output path text is used in messages and is passed to the core routine as its
            ' target.
            Dim pgpstring As String = source2.GetAsText
            Dim gpMessages As IGeoProcessorSettings
            gpMessages = envMgr
            ' An existing output is deleted before processing only when overwriting is allowed.
            ' Otherwise an error is added and the method returns without calling the core routine.
            If pGPUtil.Exists(source2) Then
                If gpMessages.OverwriteOutput Then
                    message.AddWarning(pgpstring + " already exists. It will be overwritten.")
                    pGPUtil.Delete(source2)
                Else
                    message.AddError(2, pgpstring + " already exists. Operation failed. (Aynı isimde bir dosya olmaması gerekiyor.)")
                    Return
                End If
            End If
            pParam = pEnumEnvvar.Element(2)
            source2 = pParam.Value
            If TypeOf source2 Is IGPVariable Then
                source2 = pGPUtil.UnpackGPValue(source2)
            End If
            ' Non-numeric or negative text gives 0. For example, "-5" becomes 0, "abc" becomes 0,
            ' and "250.5" is used as 250.5.
            If IsNumeric(source2.GetAsText) Then
                arealimit = CDbl(source2.GetAsText)
                If arealimit < 0 Then arealimit = 0
            Else
                arealimit = 0
            End If
            Dim hatamesaji As String = String.Empty
            ' hatamesaji is handed to the core routine for its error text. A Nothing result counts
            ' as failure, and that text is appended to the reported error.
            Dim resultFC As ESRI.ArcGIS.Geodatabase.IFeatureClass = pETWLZ.FillPolygonHoles(outFC, pgpstring, arealimit, hatamesaji)
            If resultFC Is Nothing Then
                message.AddError(2, "Process failed. Maybe input dataset is unavailable. (Hata:" & hatamesaji)
                Return
            End If
        Catch
            ' Any exception in execution is reported as an error message rather than rethrown.
            message.AddError(2, "Failed to execute. Please check the input parameters. Error Description " & Err.Description)
        End Try
    End Sub
#End Region
End Class
End Namespace
