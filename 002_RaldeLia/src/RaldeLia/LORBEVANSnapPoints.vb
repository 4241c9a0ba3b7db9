' Exposes a geoprocessing tool that takes a point feature layer, a second feature layer, an output
' feature class path, a number and two flags, and passes them to the SnapPoints method of an
' external core object, which builds the output feature class. The host reads ParameterInfo to
' build the parameter list, calls Validate as values change, and then calls Execute. Both of those
' methods read each parameter by its position in that list. Validate gives the output parameter a
' schema derived from the input layer's fields. The pArg and pVar fields are shared by Validate
' and Execute.
Imports System.Configuration.Install
Imports System.Data.OleDb

Imports System.Runtime.InteropServices
Imports System.Runtime.InteropServices.Marshal
Imports System.Math

Imports ESRI.ArcGIS
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.Geoprocessing

Namespace RaldeLia

''' <summary>
''' Implements IGPFunction, so the geoprocessing framework drives every member here. No state
''' survives a run except the fields below.
''' </summary>
Public Class LORBEVANSnapPoints
    Implements ESRI.ArcGIS.Geoprocessing.IGPFunction


    ''' <summary>
    ''' Scratch slot for the value currently being unpacked. It is overwritten on every loop pass in
    ''' Validate and for every parameter in Execute.
    ''' </summary>
    Private pVar As ESRI.ArcGIS.Geodatabase.IGPValue
    ''' <summary>
    ''' Holds the parameter definitions during validation and the actual values during execution.
    ''' Execute resets it to Nothing, so the next Validate rebuilds it from ParameterInfo.
    ''' </summary>
    Private pArg As IArray
    Private pGPUtilities As ESRI.ArcGIS.Geoprocessing.GPUtilities
    ''' <summary>
    ''' Created anew in IsLicensed and again in Execute, so each run uses a fresh core object.
    ''' </summary>
    Private gpShowPoints As etgw_100_92.ETGW_Core

    ''' <summary>
    ''' GPUtilities is created once per tool instance and reused for unpacking, decoding, existence
    ''' checks and deletion.
    ''' </summary>
    Public Sub New()
        pGPUtilities = New ESRI.ArcGIS.Geoprocessing.GPUtilities
    End Sub

    Public ReadOnly Property DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            Return S1
        End Get
    End Property

    Public ReadOnly Property FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            ' The name object comes from GetFunctionName, called with a fixed number.
            Return CType(GetFunctionName(58), ESRI.ArcGIS.esriSystem.IName)
        End Get
    End Property

    Public ReadOnly Property HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            Return 4090
        End Get
    End Property

    ''' <summary>
    ''' Built on each call from the application's install directory, so the help file is expected
    ''' beside the assembly.
    ''' </summary>
    Public ReadOnly Property HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            Dim pFile As String
            pFile = My.Application.Info.DirectoryPath & S2
            Return pFile
        End Get
    End Property

    Public ReadOnly Property MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            Return S3
        End Get
    End Property

    Public ReadOnly Property Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            Return S4
        End Get
    End Property

    Public ReadOnly Property DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            Return Nothing
        End Get
    End Property

    Public Function GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
        'No renderer
        Return Nothing
    End Function

    ''' <summary>
    ''' Creates the core object and asks it for a status code. Only a return value of 101 counts as
    ''' licensed; any other value hides or disables the tool.
    ''' </summary>
    Public Function IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        gpShowPoints = New etgw_100_92.ETGW_CoreClass
        Dim pVal As Short = gpShowPoints.ET_Torbi(552988)
        If pVal = 101 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Builds six parameters in a fixed order: input points, second layer, output feature class, a
    ''' number, and two flags. Validate and Execute address them by index 0 to 5, so reordering or
    ''' inserting a parameter breaks both methods. A fresh array is built on every read.
    ''' </summary>
    Public ReadOnly Property ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            Try
                Dim pArr As IArray = New Esri.ArcGIS.esriSystem.Array
                Dim pDomain As IGPFeatureClassDomain
                Dim pParam As IGPParameterEdit


                ' Index 0 is the required input layer. Its domain admits only point geometry, so
                ' the dialog rejects line or polygon layers.
                pParam = New Esri.ArcGIS.Geoprocessing.GPParameter
                pDomain = New ESRI.ArcGIS.Geoprocessing.GPFeatureClassDomain
                pDomain.AddType(esriGeometryType.esriGeometryPoint)
                With pParam
                    .DataType = New ESRI.ArcGIS.Geoprocessing.GPFeatureLayerType
                    .Domain = pDomain
                    .Value = New ESRI.ArcGIS.Geoprocessing.GPFeatureLayer
                    .Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                    .DisplayName = S5
                    .Name = S6
                    .Enabled = True
                    .ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                    pArr.Add(pParam)
                End With


                ' Index 1 is a required layer with no geometry domain, so any feature type is
                ' accepted. Validate later requires it to share the spatial reference of index 0.
                pParam = New Esri.ArcGIS.Geoprocessing.GPParameter
                With pParam
                    .DataType = New ESRI.ArcGIS.Geoprocessing.GPFeatureLayerType
                    .Value = New ESRI.ArcGIS.Geoprocessing.GPFeatureLayer
                    .Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                    .DisplayName = S7
                    .Name = S8
                    .Enabled = True
                    .ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                    pArr.Add(pParam)
                End With

                ' Index 2 is the output feature class. Validate fills in its fields and shape type
                ' before Execute runs.
                pParam = New Esri.ArcGIS.Geoprocessing.GPParameter
                With pParam
                    .DataType = New ESRI.ArcGIS.Geodatabase.DEFeatureClassType
                    .Value = New ESRI.ArcGIS.Geodatabase.DEFeatureClass
                    .Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionOutput
                    .DisplayName = S9 'output
                    .Name = S10
                    .Enabled = True
                    .ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                    pArr.Add(pParam)
                End With

                ' Index 3 is a required double. Execute converts its text form to a Double and
                ' passes it on as the fourth SnapPoints argument.
                pParam = New Esri.ArcGIS.Geoprocessing.GPParameter
                With pParam
                    .DataType = New Esri.ArcGIS.Geoprocessing.GPDoubleType
                    .Value = New Esri.ArcGIS.Geoprocessing.GPDouble
                    .Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    .DisplayName = S11
                    .Enabled = True
                    .Name = S12
                    .ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                    pArr.Add(pParam)
                End With

                ' Indexes 4 and 5 are optional booleans. Their GPBoolean values default to False
                ' when the user leaves them unset.
                pParam = New Esri.ArcGIS.Geoprocessing.GPParameter
                With pParam
                    .DataType = New Esri.ArcGIS.Geoprocessing.GPBooleanType
                    .Value = New Esri.ArcGIS.Geoprocessing.GPBoolean
                    .Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    .DisplayName = S13
                    .Enabled = True
                    .Name = S14
                    .ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                    pArr.Add(pParam)
                End With

                pParam = New Esri.ArcGIS.Geoprocessing.GPParameter
                With pParam
                    .DataType = New Esri.ArcGIS.Geoprocessing.GPBooleanType
                    .Value = New Esri.ArcGIS.Geoprocessing.GPBoolean
                    .Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    .DisplayName = S35 'by circular arcs?
                    .Enabled = True
                    .Name = S48
                    .ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                    pArr.Add(pParam)
                End With

                Return pArr
            Catch
                Return Nothing
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Runs the framework's standard checks, then adds tool-specific rules for the first three
    ''' parameters. It returns the message set, with at most one message per parameter index.
    ''' </summary>
    Public Function Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate
        Dim i As Integer

        Dim pGPMessages As IGPMessages = New GPMessages
        Dim pGPMessage As IGPMessage

        Dim pGPParam As IGPParameter
        Dim pMxParam As IGPParameter

        Dim pFC As IFeatureClass = Nothing
        Dim pDSFC As IFeatureClass = Nothing

        Dim pDS As IGeoDataset
        Dim pSR As ISpatialReference
        Dim pDSSR As ISpatialReference
        Try
            ' On first use, or after Execute has cleared pArg, the definitions are rebuilt here so
            ' that InternalValidate compares values against them.
            If pArg Is Nothing Then pArg = ParameterInfo
            ' InternalValidate produces one message per parameter. The custom checks below
            ' overwrite a specific index with ReplaceError instead of adding new entries.
            pGPMessages = pGPUtilities.InternalValidate(pArg, paramvalues, updateValues, True, envMgr)

            ' The loop runs in index order, so pFC from case 0 is already decoded when case 1
            ' compares spatial references.
            For i = 0 To pArg.Count - 1
                pGPParam = pArg.Element(i)
                pMxParam = paramvalues.Element(i)
                pVar = pGPUtilities.UnpackGPValue(pMxParam)
                pGPMessage = pGPMessages.GetMessage(i)

                ' Unset parameters are skipped. If index 0 is empty, pFC stays Nothing and the
                ' spatial reference check in case 1 is skipped as well.
                If pVar.IsEmpty Then Continue For

                Select Case i
                    Case 0
                        If Not pGPUtilities.Exists(pVar) Then Continue For
                        Dim sValAsText As String
                        sValAsText = pVar.GetAsText

                        ' When the layer text contains S37, the last two characters are dropped
                        ' and the value is rewritten. Decoding then uses the shortened text.
                        If sValAsText.Contains(S37) Then
                            sValAsText = Left(sValAsText, sValAsText.Length - 2)
                            pVar.SetAsText(sValAsText)
                        End If
                        pGPUtilities.DecodeFeatureLayer(pVar, pFC, Nothing)
                    Case 1
                        If Not pGPUtilities.Exists(pVar) Then Continue For
                        Dim sValAsText As String
                        sValAsText = pVar.GetAsText
                        If sValAsText.Contains(S37) Then
                            sValAsText = Left(sValAsText, sValAsText.Length - 2)
                            pVar.SetAsText(sValAsText)
                        End If
                        pGPUtilities.DecodeFeatureLayer(pVar, pDSFC, Nothing)
                        'Check Spatial Reference
                        If pFC Is Nothing Then Continue For
                        ' Both layers are compared through IGeoDataset. When the references
                        ' differ, message 1 becomes an error and the run is blocked.
                        pDS = CType(pFC, IGeoDataset)
                        pSR = pDS.SpatialReference
                        pDS = CType(pDSFC, IGeoDataset)
                        pDSSR = pDS.SpatialReference
                        If Not IsEqual(pSR, pDSSR) Then
                            pGPMessages.ReplaceError(i, 2, S38)
                            Continue For
                        End If
                    Case 2
                        ' The output path gets the same two-character trim as the inputs. Its base
                        ' name then decides which field set the output receives.
                        Dim sPath As String = pVar.GetAsText
                        If sPath.Contains(S37) Then sPath = Left(sPath, sPath.Length - 2)
                        Dim sName As String = PathDBandBasename(sPath)
                        If sName = String.Empty Then Continue For
                        ' The output schema is derived from the input point layer at index 0, not
                        ' from the second layer.
                        Dim pGPInDTParam As IGPParameter = paramvalues.Element(0) ' must be same DataType as input !!
                        Dim pGPInDataTypeVal As ESRI.ArcGIS.Geodatabase.IGPValue = pGPUtilities.UnpackGPValue(pGPInDTParam)
                        Dim pInputDatatable As IDETable = pGPUtilities.DecodeDETable(pGPInDataTypeVal)
                        ' If the input cannot be decoded as a table, the whole loop ends, and any
                        ' later parameters get no custom checks.
                        If pInputDatatable Is Nothing Then Exit For
                        Dim pInputFC As IDEFeatureClass = pInputDatatable

                        ' Fields are cloned so that adding output fields never alters the input
                        ' layer's own schema.
                        Dim pflsDB As IFieldsEdit = pInputDatatable.Fields
                        Dim cln As IClone = pflsDB
                        Dim pFieldsClone As IFieldsEdit = cln.Clone
                        Dim flders As IFields = Nothing
                        ' The base name S39 selects AddFieldsReturnNewFieldCollection and S40
                        ' selects the Z-aware variant. Any other name turns message 2 into an
                        ' error, but the cloned fields still go on to receive the two extra
                        ' fields.
                        If sName = S39 Then ' "HeightPlan"
                            flders = AddFieldsReturnNewFieldCollection(pFieldsClone)
                        ElseIf sName = S40 Then '"HeightAll"
                            flders = AddZAwareFieldsReturnNewFieldCollection(pFieldsClone)
                        Else
                            pGPMessages.ReplaceError(2, 2, pGPParam.DisplayName & S41) ' must be HeightPlan or HeightAll
                        End If
                        ' A helper that returns Nothing leaves the plain clone in use.
                        If Not flders Is Nothing Then pFieldsClone = flders

                        ' FindField returns -1 when the field is absent, so each extra field is
                        ' added only once, even if the input already has it or Validate runs
                        ' repeatedly.
                        Dim fldIdx As Long = pFieldsClone.FindField(S42) ' Distance
                        If fldIdx = -1 Then
                            Dim fld As IFieldEdit = New ESRI.ArcGIS.Geodatabase.Field
                            fld.Name = S42
                            fld.Type = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeInteger
                            pFieldsClone.AddField(fld)
                        End If

                        fldIdx = pFieldsClone.FindField(S43) '"ET_Serial"
                        If fldIdx = -1 Then
                            Dim fld As IFieldEdit = New ESRI.ArcGIS.Geodatabase.Field
                            fld.Name = S43
                            fld.Type = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeString
                            pFieldsClone.AddField(fld)
                        End If

                        ' Clone GPValue
                        cln = pVar
                        ' The output value is cloned, given the input's shape type and the new
                        ' fields, and then packed back into the parameter. The host therefore sees
                        ' the output schema before Execute.
                        Dim pGPVal As ESRI.ArcGIS.Geodatabase.IGPValue = cln.Clone
                        Dim pInputFCNEWNAME As IDEFeatureClass = pGPVal
                        ' Next Set it as FC
                        pInputFCNEWNAME.ShapeType = pInputFC.ShapeType
                        ' Next
                        pInputDatatable = pInputFCNEWNAME
                        ' Set updated fields collection
                        pInputDatatable.Fields = pFieldsClone
                        ' Pack GPValue
                        pGPVal = pInputDatatable
                        pGPUtilities.PackGPValue(pGPVal, pMxParam)
                End Select
            Next
            Return pGPMessages
        Catch
            ' Any unexpected exception becomes a single error on index 2, wrapped between S17 and
            ' S18.
            pGPMessages.AddError(2, S17 & Err.Description & S18)
            Return pGPMessages
        End Try
    End Function

    ''' <summary>
    ''' Reads the six values in ParameterInfo's order, clears or refuses an existing output, and
    ''' passes everything to SnapPoints. Errors are reported through the message parameter and never
    ''' thrown.
    ''' </summary>
    Public Sub Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute
        Dim pFL As ESRI.ArcGIS.Geodatabase.IFeatureClass = Nothing
        Dim pFilterLayer As ESRI.ArcGIS.Geodatabase.IFeatureClass = Nothing
        Dim pOutputPointFC As ESRI.ArcGIS.Geodatabase.IFeatureClass
        Dim pGPParam As ESRI.ArcGIS.Geoprocessing.IGPParameter
        Dim sOutputPointfc As String
        Dim dPUnits As Double
        Dim pGPBool As IGPBoolean
        Dim bPlanar, bCurves As Boolean

        Try
            ' A fresh core object is created per run instead of reusing the one from IsLicensed.
            gpShowPoints = New etgw_100_92.ETGW_CoreClass
            ' pArg now holds actual values rather than definitions. The Finally block clears it
            ' again.
            pArg = paramvalues

            ' Get Input Feature 
            pGPParam = pArg.Element(0)
            pVar = pGPParam.Value
            ' Model variables wrap the real value, so each parameter is unpacked before it is
            ' decoded. The same step is repeated for every index.
            If TypeOf pVar Is ESRI.ArcGIS.Geodatabase.IGPVariable Then
                pVar = pGPUtilities.UnpackGPValue(pVar)
            End If
            pGPUtilities.DecodeFeatureLayer(pVar, pFL, Nothing)

            ' Get Input Guide Feature Layer
            pGPParam = pArg.Element(1)
            pVar = pGPParam.Value
            If TypeOf pVar Is ESRI.ArcGIS.Geodatabase.IGPVariable Then
                pVar = pGPUtilities.UnpackGPValue(pVar)
            End If
            pGPUtilities.DecodeFeatureLayer(pVar, pFilterLayer, Nothing)

            'Get Output DataSet
            pGPParam = pArg.Element(2)
            pVar = pGPParam.Value
            If TypeOf pVar Is ESRI.ArcGIS.Geodatabase.IGPVariable Then
                pVar = pGPUtilities.UnpackGPValue(pVar)
            End If
            ' The output path is captured as text before any deletion, because SnapPoints receives
            ' the path rather than a dataset.
            sOutputPointfc = pVar.GetAsText
            Dim pGPEnvMgr As IGeoProcessorSettings = envMgr
            ' An existing output is deleted only when the environment allows overwriting, with a
            ' warning. Otherwise the run stops with an error before any processing.
            If pGPUtilities.Exists(pVar) Then
                If pGPEnvMgr.OverwriteOutput = True Then ' is it in local workspace??
                    message.AddWarning(sOutputPointfc & S44)
                    pGPUtilities.Delete(pVar)
                Else
                    message.AddError(2, sOutputPointfc & S45)
                    Exit Sub
                End If
            End If

            pGPParam = pArg.Element(3)
            pVar = pGPParam.Value
            If TypeOf pVar Is ESRI.ArcGIS.Geodatabase.IGPVariable Then
                pVar = pGPUtilities.UnpackGPValue(pVar)
            End If
            ' Implicit conversion from text. Text that cannot be converted throws and ends in the
            ' Catch block.
            dPUnits = pVar.GetAsText

            pGPParam = pArg.Element(4)
            pVar = pGPParam.Value
            If TypeOf pVar Is ESRI.ArcGIS.Geodatabase.IGPVariable Then
                pVar = pGPUtilities.UnpackGPValue(pVar)
            End If
            ' A cast to IGPBoolean. An unset optional flag yields False.
            pGPBool = pVar
            bPlanar = pGPBool.Value

            pGPParam = pArg.Element(5)
            pVar = pGPParam.Value
            If TypeOf pVar Is ESRI.ArcGIS.Geodatabase.IGPVariable Then
                pVar = pGPUtilities.UnpackGPValue(pVar)
            End If
            pGPBool = pVar
            bCurves = pGPBool.Value
            Dim sErrField As String = String.Empty
            ' sErrField is passed by reference and receives the core's error detail. It is empty
            ' when the call succeeds.
            pOutputPointFC = gpShowPoints.SnapPoints(pFL, pFilterLayer, sOutputPointfc, dPUnits, bPlanar, bCurves, sErrField)
            ' Nothing signals failure, and the returned detail is appended to S19 in the error
            ' message.
            If pOutputPointFC Is Nothing Then
                message.AddError(2, S19 & sErrField)
                Exit Sub
            End If

        Catch
            message.AddError(2, S20 & Err.Description)
        Finally
            ' Runs on success, failure and early exit alike, so the next Validate call always
            ' starts by rebuilding the parameter definitions.
            pArg = Nothing
        End Try
    End Sub


End Class
End Namespace
