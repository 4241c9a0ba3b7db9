' Implements a geoprocessing tool that takes a polygon feature layer, an output feature class path
' and an ID field, and hands the actual work to ETGW_Core.PolygonAdjacency. ParameterInfo defines
' the three parameters in a fixed order (input layer, output feature class, ID field), and
' Validate and Execute address them by those indices. Validate runs the standard internal
' validation. For the output parameter, it then builds a schema from the input's fields plus a
' PolygonID text field and packs it back into the parameter. Execute unpacks the three values,
' applies the overwrite setting to an existing output, and reports a failed core call as an error
' message.
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.esriSystem
Imports etgw_100_92
Namespace RaldeLia
''' <summary>
''' Adjacent polygons are determined based on common line segments.
''' </summary>
Public Class LORBEVANPolygonAdjacency : Implements IGPFunction
    ''' <summary>
    ''' Scratch holder shared by Validate and Execute for whichever parameter value is being
    ''' unpacked; each use assigns it before reading it, so nothing left from an earlier call is
    ''' read.
    ''' </summary>
    Private pGPInValuepolygon As IGPValue
    ''' <summary>
    ''' Parameter schema cached by Validate; it stays Nothing until the first validation.
    ''' </summary>
    Private pGPParameters As IArray
    Private pGPUtilities As GPUtilities
    ''' <summary>
    ''' Created anew in IsLicensed and again in Execute, each time replacing any earlier instance.
    ''' </summary>
    Private pCore As ETGW_Core

    Public Sub New()
        pGPUtilities = New GPUtilities
    End Sub

#Region "IGPFunction Members"
    ''' <summary>
    ''' Display and tool names are looked up in the shared string resources by numeric key.
    ''' </summary>
    ReadOnly Property IGPFunction_DisplayName() As String Implements IGPFunction.DisplayName
        Get
            Return AO.Assistant.GetEtString(80601)
        End Get
    End Property


    ReadOnly Property IGPFunction_FullName() As IName Implements IGPFunction.FullName
        Get
            Dim tmpMessage As Integer = 106
            Return AO.Assistant.GetGPName(tmpMessage)
        End Get
    End Property


    ReadOnly Property IGPFunction_HelpContext() As Integer Implements IGPFunction.HelpContext
        Get
            Return 6010
        End Get
    End Property


    ReadOnly Property IGPFunction_HelpFile() As String Implements IGPFunction.HelpFile
        Get
            ' The help path is the application directory concatenated directly with GPSHELP_NAME,
            ' so any separator between them has to come from that constant.
            Return My.Application.Info.DirectoryPath & GPSHELP_NAME
        End Get
    End Property


    ReadOnly Property IGPFunction_MetadataFile() As String Implements IGPFunction.MetadataFile
        Get
            Return ET_METADATA2_NAME
        End Get
    End Property


    ReadOnly Property IGPFunction_Name() As String Implements IGPFunction.Name
        Get
            Return AO.Assistant.GetEtString(6021)
        End Get
    End Property


    ReadOnly Property IGPFunction_DialogCLSID() As UID Implements IGPFunction.DialogCLSID
        Get

            ' No custom dialog class is supplied.
            Return Nothing
        End Get
    End Property


    Function IGPFunction_GetRenderer(ByVal pParam As IGPParameter) As Object Implements IGPFunction.GetRenderer

        ' No custom renderer is supplied for any parameter.
        Return Nothing
    End Function


    Function IGPFunction_IsLicensed() As Boolean Implements IGPFunction.IsLicensed
        pCore = New ETGW_Core
        ' The tool counts as licensed only when the core reports the Platinum level for this key;
        ' any other level returns False.
        If pCore.ET_Torbi(552988) = SecurityLevels.Platinum Then
            Return True
        Else
            Return False
        End If
    End Function


    ReadOnly Property IGPFunction_ParameterInfo() As IArray Implements IGPFunction.ParameterInfo
        Get
            Dim pIGPUID As New UID
            Try

                ' Control class assigned to the ID field parameter further down.
                pIGPUID.Value = "{CE0DB991-6F52-4632-9835-B70FFC6A5DA6}"
                Dim tmpGPParams As IArray = New ESRI.ArcGIS.esriSystem.Array
                Dim tmpGPParam As IGPParameterEdit
                Dim tmpGPDomain As IGPFeatureClassDomain

                'parameter one -input feature class
                tmpGPParam = New GPParameter
                ' The domain limits the input layer to polygon geometry.
                tmpGPDomain = New GPFeatureClassDomain
                tmpGPDomain.AddType(esriGeometryType.esriGeometryPolygon)
                tmpGPParam.DataType = New GPFeatureLayerType()
                tmpGPParam.Domain = tmpGPDomain
                tmpGPParam.Value = New GPFeatureLayer()
                tmpGPParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                tmpGPParam.DisplayName = AO.Assistant.GetEtString(70000)
                tmpGPParam.Name = "in_features"
                tmpGPParam.Enabled = True
                tmpGPParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                tmpGPParams.Add(tmpGPParam)

                'parameter two -Output Table
                tmpGPParam = New GPParameter
                ' The output is a feature class data element whose schema Validate fills in later.
                tmpGPParam.DataType = New DEFeatureClassType()
                tmpGPParam.Value = New DEFeatureClass()
                tmpGPParam.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                tmpGPParam.DisplayName = AO.Assistant.GetEtString(70010)
                tmpGPParam.Enabled = True
                tmpGPParam.Name = "out_feature_class"
                tmpGPParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                tmpGPParams.Add(tmpGPParam)

                ' parameter 3
                tmpGPParam = New GPParameter
                tmpGPParam.DataType = New FieldType()
                tmpGPParam.Value = New Field()
                ' The ID field may be a short integer, long integer or text field.
                Dim pGPFieldDomain As IGPFieldDomain = New GPFieldDomain
                pGPFieldDomain.AddType(esriFieldType.esriFieldTypeSmallInteger)
                pGPFieldDomain.AddType(esriFieldType.esriFieldTypeInteger)
                pGPFieldDomain.AddType(esriFieldType.esriFieldTypeString)
                tmpGPParam.Domain = pGPFieldDomain
                tmpGPParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                tmpGPParam.DisplayName = AO.Assistant.GetEtString(81005)
                tmpGPParam.Enabled = True
                ' The dependency on in_features makes the ID field's choices come from the
                ' selected input layer.
                tmpGPParam.AddDependency("in_features")
                tmpGPParam.Name = "ID_field"
                tmpGPParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                tmpGPParam.ControlCLSID = pIGPUID
                tmpGPParams.Add(tmpGPParam)

                Return tmpGPParams

            Catch e As Exception
                ' Any failure while building the schema yields Nothing instead of a partially
                ' filled array.
                Return Nothing
            End Try


        End Get
    End Property


    Function IGPFunction_Validate(ByVal paramvalues As IArray, ByVal updateValues As Boolean, ByVal envMgr As IGPEnvironmentManager) As IGPMessages Implements IGPFunction.Validate
        'return messages
        Dim pGPMessages As IGPMessages = New GPMessages
        Try
            Dim _Param As IGPParameter
            ' The schema is built once and cached; Execute leaves it as it is.
            If pGPParameters Is Nothing Then pGPParameters = CType(IGPFunction_ParameterInfo, IArray)
            ' InternalValidate supplies the message set that the loop below reads by parameter
            ' index with GetMessage(i) and may replace.
            pGPMessages = pGPUtilities.InternalValidate(pGPParameters, paramvalues, updateValues, True, envMgr)

            For i As Integer = 0 To pGPParameters.Count - 1 Step 1
                _Param = CType(pGPParameters.Element(i), IGPParameter)
                Dim pGPParameterValue As IGPParameter = CType(paramvalues.Element(i), IGPParameter)
                pGPInValuepolygon = pGPUtilities.UnpackGPValue(pGPParameterValue)
                Dim pGPMessage As IGPMessage = pGPMessages.GetMessage(i)

                ' Empty values are left alone. Only the input (index 0) and output (index 1) get
                ' extra handling, and the ID field (index 2) falls through.
                If pGPInValuepolygon.IsEmpty = True Then
                ElseIf i = 0 Then
                    If pGPUtilities.Exists(pGPInValuepolygon) Then
                        Dim pQLoc As String = pGPInValuepolygon.GetAsText
                        ' A path that still contains /defaultOutputWorkspace is resolved through
                        ' ClsMain.ET_GetEnv and written back into the value.
                        If pQLoc.Contains("/defaultOutputWorkspace") Then
                            pQLoc = ClsMain.ET_GetEnv(pQLoc)
                            pGPInValuepolygon.SetAsText(pQLoc)
                        End If
                    End If
                ElseIf i = 1 Then
                    Dim Str As String = pGPInValuepolygon.GetAsText
                    If Str.Contains("/defaultOutputWorkspace") Then
                        Str = ClsMain.ET_GetEnv(Str)
                    End If
                    ' The output's name decides which field-name routine applies. An empty name
                    ' skips schema building for this parameter only.
                    Dim pFileName As String = ClsMain.ET_GetNameFromPath(Str)

                    If pFileName = String.Empty Then
                        Continue For
                    End If

                    Dim pID02 As IGPParameter = CType(paramvalues.Element(0), IGPParameter)
                    Dim pFeatPath As IGPValue = pGPUtilities.UnpackGPValue(pID02)
                    Dim pDeTable As IDETable = pGPUtilities.DecodeDETable(pFeatPath)

                    ' Without a decodable input table no schema can be built, so the rest of the
                    ' loop is abandoned.
                    If pDeTable Is Nothing Then Exit For

                    Dim pFeatureClass As IDEFeatureClass = CType(pDeTable, IDEFeatureClass)
                    Dim pfields2 As IFieldsEdit = CType(pDeTable.Fields, IFieldsEdit)
                    ' The schema is built on a clone of the input's fields rather than on the
                    ' input's own collection.
                    Dim pClone As IClone = pfields2
                    Dim pFields02 As IFieldsEdit = CType(pClone.Clone(), IFieldsEdit)

                    ' 3.2 write a empty field object
                    Dim DEFields As IFields = Nothing

                    'unterscheide in welchen Modus
                    Select Case pFileName
                        ' Only two output names, both read from string resources, are accepted,
                        ' and each selects its own field-name check.
                        Case AO.Assistant.GetEtString(20244)
                            DEFields = ClsMain.ET_clsGW_Core_IsValidLinkSearchFieldName(CType(pFields02, IFields))
                        Case AO.Assistant.GetEtString(20245)
                            DEFields = ClsMain.ET_clsGW_Core_IsValidLinkRelationFieldName(CType(pFields02, IFields))
                        Case Else
                            ' Any other output name replaces the output parameter's message with
                            ' an error and stops further validation.
                            pGPMessages.ReplaceError(i, 2, String.Concat(_Param.DisplayName, AO.Assistant.GetEtString(81005)))
                            Exit For
                    End Select

                    ' A routine that returns Nothing leaves the cloned fields unchanged.
                    If Not DEFields Is Nothing Then pFields02 = CType(DEFields, IFieldsEdit)
                    ' PolygonID is added as a text field only if no field of that name exists, so
                    ' a second copy is never appended.
                    Dim LongIndex As Long = pFields02.FindField("PolygonID")
                    If LongIndex = -1 Then
                        Dim pFieldEdit As IFieldEdit
                        pFieldEdit = New Field
                        pFieldEdit.Name = "PolygonID"
                        pFieldEdit.Type = esriFieldType.esriFieldTypeString

                        pFields02.AddField(pFieldEdit)
                    End If


                    ' The output value is cloned, given the input's shape type and the new field
                    ' set, then packed back into the output parameter so that the tool sees the
                    ' intended output schema.
                    Dim clone As IClone = pGPInValuepolygon
                    Dim pGPValue05 As IGPValue = CType(clone.Clone(), IGPValue)
                    Dim pFeatur05 As IDEFeatureClass = CType(pGPValue05, IDEFeatureClass)
                    'Typ zuweisen
                    pFeatur05.ShapeType = pFeatureClass.ShapeType()
                    pDeTable = CType(pFeatur05, IDETable)
                    pDeTable.Fields = pFields02
                    pGPValue05 = CType(pDeTable, IGPValue)
                    pGPUtilities.PackGPValue(pGPValue05, pGPParameterValue)

                End If
            Next
            Return pGPMessages

        Catch ex As Exception

            ' Any exception is turned into one error message instead of propagating, so Validate
            ' still returns a message set.
            pGPMessages.AddError(2, String.Concat(AO.Assistant.GetEtString(20275), Err.Description, AO.Assistant.GetEtString(20276)))
            Return pGPMessages
        End Try
    End Function


    Sub IGPFunction_Execute(ByVal paramvalues As IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As IGPEnvironmentManager, ByVal message As IGPMessages) Implements IGPFunction.Execute
        Dim pFeatureClass As IFeatureClass = Nothing


        Try
            ' A fresh core instance is used for each run, separate from the one made in
            ' IsLicensed.
            pCore = New ETGW_Core
            ' Runtime values are read through a local; the indices below follow the
            ' ParameterInfo order: 0 input, 1 output, 2 ID field.
            Dim pGPParameters As IArray = paramvalues
            '//1 in value
            Dim pGPParameter As IGPParameter = CType(pGPParameters.Element(0), IGPParameter)
            pGPInValuepolygon = pGPParameter.Value
            If TypeOf pGPInValuepolygon Is IGPVariable Then
                pGPInValuepolygon = pGPUtilities.UnpackGPValue(pGPInValuepolygon)
            End If

            ' DecodeFeatureLayer fills pFeatureClass from the input layer value. That feature
            ' class is what the core call receives.
            pGPUtilities.DecodeFeatureLayer(pGPInValuepolygon, pFeatureClass, Nothing)

            '//2 out value
            pGPParameter = CType(pGPParameters.Element(1), IGPParameter)
            pGPInValuepolygon = pGPParameter.Value
            If TypeOf pGPInValuepolygon Is IGPVariable Then
                pGPInValuepolygon = pGPUtilities.UnpackGPValue(pGPInValuepolygon)
            End If

            ' The text of the output value is the path handed to the core and shown in messages.
            Dim OutFC As String = pGPInValuepolygon.GetAsText()
            Dim pEnvMgr As IGeoProcessorSettings = CType(envMgr, IGeoProcessorSettings)

            ' An existing output is deleted with a warning when overwriting is enabled. Otherwise
            ' the tool reports an error and returns before any work is done.
            If pGPUtilities.Exists(pGPInValuepolygon) Then
                If pEnvMgr.OverwriteOutput Then
                    message.AddWarning(OutFC + AO.Assistant.GetEtString(20217))
                    pGPUtilities.Delete(pGPInValuepolygon)
                Else
                    message.AddError(2, OutFC + AO.Assistant.GetEtString(20278))
                    Return
                End If
            End If

            '//3 field id
            pGPParameter = CType(pGPParameters.Element(2), IGPParameter)
            pGPInValuepolygon = pGPParameter.Value
            Dim FieldID As String = String.Empty

            If TypeOf pGPInValuepolygon Is IGPVariable Then
                pGPInValuepolygon = pGPUtilities.UnpackGPValue(pGPInValuepolygon)
            End If

            ' An empty ID field value leaves FieldID as an empty string, which is passed to the
            ' core unchanged.
            If Not pGPInValuepolygon.IsEmpty Then
                FieldID = pGPInValuepolygon.GetAsText
            End If

            Dim outPut As String = String.Empty
            ' The core receives the input class, the output path and the ID field name. outPut
            ' starts empty and is appended to the error text when the call returns Nothing.
            Dim OutPoint As IFeatureClass = pCore.PolygonAdjacency(pFeatureClass, OutFC, FieldID, outPut)

            If OutPoint Is Nothing Then message.AddError(2, String.Concat(AO.Assistant.GetEtString(20223), outPut))

        Catch e As Exception
            ' Any exception becomes an error message carrying Err.Description instead of leaving
            ' Execute.
            message.AddError(2, String.Concat(AO.Assistant.GetEtString(96810), Err.Description))
        End Try
    End Sub

#End Region

End Class
End Namespace
