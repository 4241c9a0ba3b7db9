' Wraps a geoprocessing tool in the ArcGIS IGPFunction interface. It declares four parameters,
' checks them and derives the output schema while the user edits, and then passes the decoded
' input and two angles to ETGW_Core.AnalyzeTIN. The framework reads ParameterInfo to build the
' tool, calls Validate during editing and calls Execute to run it. All three depend on the same
' parameter order: input layer, output feature class, first angle, second angle. Validate caches
' the definitions in ipArrayPV, and Validate and Execute both overwrite the ipGPValue field as
' scratch space, so it holds only the last parameter value read.
Imports ESRI.ArcGIS.esriSystem

Namespace RaldeLia
Public Class LORBEVANAnalyzeTIN
    Implements ESRI.ArcGIS.Geoprocessing.IGPFunction

    ''' <summary>
    ''' Scratch slot reused for whichever parameter value is being read at the moment; nothing
    ''' should rely on its contents between calls.
    ''' </summary>
    Private ipGPValue As ESRI.ArcGIS.Geodatabase.IGPValue
    ''' <summary>
    ''' Holds the parameter definitions cached by Validate.
    ''' </summary>
    Private ipArrayPV As ESRI.ArcGIS.esriSystem.IArray
    ''' <summary>
    ''' One utilities instance serves every step: internal validation, unpacking and packing values,
    ''' decoding layers and tables, and checking for and deleting existing outputs.
    ''' </summary>
    Private ipGPUtilities As ESRI.ArcGIS.Geoprocessing.GPUtilities = New ESRI.ArcGIS.Geoprocessing.GPUtilities
    ''' <summary>
    ''' Replaced by a new instance in both IsLicensed and Execute, so no call depends on an instance
    ''' created by an earlier one.
    ''' </summary>
    Private ipLORBEVANCore As etgw_100_92.ETGW_Core

#Region "IGPFunction Members"

    Private ReadOnly Property DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get

            Return ObfusString.CreateString(25606)

        End Get
    End Property
    Private ReadOnly Property FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get

            Return GetLocalFullName(67)

        End Get
    End Property
    Private ReadOnly Property HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get

            ' Topic number looked up inside the file returned by HelpFile.
            Return 5020

        End Get
    End Property
    Private ReadOnly Property HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get

            ' The path is built from the folder of the running application, so the help file has
            ' to sit beside the installed assembly.
            Return My.Application.Info.DirectoryPath & ObfusString.CreateString(46447)

        End Get
    End Property
    Private ReadOnly Property MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get

            Return ObfusString.CreateString(105526)

        End Get
    End Property
    Private ReadOnly Property Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get

            Return ObfusString.CreateString(4270)

        End Get
    End Property
    Private ReadOnly Property DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get

            ' Returning Nothing leaves the framework's standard tool dialog in place.
            Return Nothing

        End Get
    End Property
    Private Function GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer

        ' No parameter gets a custom renderer.
        Return Nothing

    End Function
    Private Function IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed

        ' There is no Try in this method, so an exception from the core or from CInt passes
        ' straight to the caller.
        Dim pProtocol As Integer
        ipLORBEVANCore = New etgw_100_92.ETGW_Core
        pProtocol = CInt(ipLORBEVANCore.ET_Torbi(552988))
        ' The tool counts as licensed only when ET_Torbi(552988) converts to exactly 101; every
        ' other value gives False.
        If pProtocol = 101 Then
            Return True
        End If

        Return False

    End Function
    Private ReadOnly Property ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            'Build parameter array
            Try
                ' A new array is built on every read. Its element order fixes the indexes that
                ' Validate and Execute use for input (0), output (1), first angle (2) and second
                ' angle (3).
                Dim ipParamsArray As ESRI.ArcGIS.esriSystem.IArray = New ESRI.ArcGIS.esriSystem.Array
                'Input feature layer
                Dim pGPFeatureClassDomain As ESRI.ArcGIS.Geoprocessing.IGPFeatureClassDomain
                Dim pParam As ESRI.ArcGIS.Geoprocessing.IGPParameterEdit = New ESRI.ArcGIS.Geoprocessing.GPParameter
                pGPFeatureClassDomain = New ESRI.ArcGIS.Geoprocessing.GPFeatureClassDomain
                'Only polygons
                pGPFeatureClassDomain.AddType(ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPolygon)
                pParam.DataType = New ESRI.ArcGIS.Geoprocessing.GPFeatureLayerType()
                pParam.Domain = pGPFeatureClassDomain
                pParam.Value = New ESRI.ArcGIS.Geoprocessing.GPFeatureLayer
                pParam.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                pParam.DisplayName = ObfusString.CreateString(67215)
                pParam.Name = ObfusString.CreateString(67242)
                pParam.Enabled = True
                pParam.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeRequired
                ipParamsArray.Add(pParam)
                'Output feature class
                pParam = New ESRI.ArcGIS.Geoprocessing.GPParameter()
                ' The output starts as an empty DEFeatureClass, and Validate later fills in its
                ' shape type and fields.
                pParam.DataType = New ESRI.ArcGIS.Geodatabase.DEFeatureClassType
                pParam.Value = New ESRI.ArcGIS.Geodatabase.DEFeatureClass
                pParam.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionOutput
                pParam.DisplayName = ObfusString.CreateString(67611)
                pParam.Enabled = True
                pParam.Name = ObfusString.CreateString(67652)
                pParam.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeRequired
                ipParamsArray.Add(pParam)
                'First angle, default 315
                pParam = New ESRI.ArcGIS.Geoprocessing.GPParameter()
                pParam.DataType = New ESRI.ArcGIS.Geoprocessing.GPDoubleType()
                pParam.Value = New ESRI.ArcGIS.Geoprocessing.GPDouble()
                pParam.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                pParam.DisplayName = ObfusString.CreateString(105565)
                pParam.Enabled = True
                pParam.Name = ObfusString.CreateString(105610)
                pParam.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeOptional
                Dim pGPNumDomain As ESRI.ArcGIS.Geoprocessing.IGPNumericDomain = New ESRI.ArcGIS.Geoprocessing.GPNumericDomain
                ' AllowEmpty lets the optional value stay blank, and Execute then substitutes 315.
                ' Otherwise the domain bounds the value to 0 through 360.
                pGPNumDomain.AllowEmpty = True
                pGPNumDomain.LowLimit = 0
                pGPNumDomain.LowLimitInclusive = True
                pGPNumDomain.SetHighLimit(True, 360)
                pParam.Domain = pGPNumDomain
                ipParamsArray.Add(pParam)
                'Second angle, default 45
                pParam = New ESRI.ArcGIS.Geoprocessing.GPParameter()
                pParam.DataType = New ESRI.ArcGIS.Geoprocessing.GPDoubleType()
                pParam.Value = New ESRI.ArcGIS.Geoprocessing.GPDouble()
                pParam.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                pParam.DisplayName = ObfusString.CreateString(105637)
                pParam.Enabled = True
                pParam.Name = ObfusString.CreateString(105682)
                pParam.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeOptional
                pGPNumDomain = New ESRI.ArcGIS.Geoprocessing.GPNumericDomain
                ' Same pattern as the first angle, but bounded to 0 through 90, and Execute
                ' substitutes 45 when the value is blank.
                pGPNumDomain.AllowEmpty = True
                pGPNumDomain.LowLimit = 0
                pGPNumDomain.LowLimitInclusive = True
                pGPNumDomain.SetHighLimit(True, 90)
                pParam.Domain = pGPNumDomain
                ipParamsArray.Add(pParam)
                Return ipParamsArray
            Catch
                ' Any failure while building the definitions yields Nothing. Validate's own Catch
                ' then turns the failure that follows into an error message.
                Return Nothing
            End Try
        End Get
    End Property
    Private Function Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate

        Dim ipFeatureClass As ESRI.ArcGIS.Geodatabase.IFeatureClass = Nothing
        Dim ipIndex As Integer
        Dim ipGPMessage As ESRI.ArcGIS.Geodatabase.IGPMessage
        Dim ipGPMessages As ESRI.ArcGIS.Geodatabase.IGPMessages = New ESRI.ArcGIS.Geodatabase.GPMessages
        Dim ipGPParam As ESRI.ArcGIS.Geoprocessing.IGPParameter
        Dim ipParam As ESRI.ArcGIS.Geoprocessing.IGPParameter
        Dim pFilename As String = String.Empty

        Try

            'Only check out what is needed
            If ipArrayPV Is Nothing Then ipArrayPV = Me.ParameterInfo
            ipGPMessages = ipGPUtilities.InternalValidate(ipArrayPV, paramvalues, updateValues, True, envMgr)

            'Derive an output name
            For ipIndex = 0 To ipArrayPV.Count - 1
                ipGPParam = ipArrayPV.Element(ipIndex)
                ipParam = paramvalues.Element(ipIndex)
                ipGPValue = ipGPUtilities.UnpackGPValue(ipParam)
                ipGPMessage = ipGPMessages.GetMessage(ipIndex)

                'If an input exists and output then continue
                If Not ipGPValue.IsEmpty Then
                    Select Case ipIndex
                            'Check input file
                        Case 0
                            ' An input that does not exist yet is skipped rather than decoded, so
                            ' the loop moves on to the output.
                            If Not (ipGPUtilities.Exists(ipGPValue)) Then Continue For
                            pFilename = ipGPValue.GetAsText
                            ' When the path contains the string from CreateString(41678),
                            ' ShortToLongPath rewrites it. The value is updated in place so that
                            ' later decoding sees the rewritten path.
                            If pFilename.Contains(ObfusString.CreateString(41678)) Then
                                pFilename = ET_GPstring.ShortToLongPath(pFilename)
                                ipGPValue.SetAsText(pFilename)
                            End If
                            Dim ipQueryFilter As ESRI.ArcGIS.Geodatabase.IQueryFilter = Nothing
                            ' DecodeFeatureLayer fills ipFeatureClass and ipQueryFilter through
                            ' its reference arguments. Only the feature class is used afterwards.
                            ipGPUtilities.DecodeFeatureLayer(ipGPValue, ipFeatureClass, ipQueryFilter)
                            ' When IsMultiPatchFeatureClass returns False, the input's message is
                            ' replaced with error code 2. Exit For then stops the loop so that no
                            ' output schema is derived from a rejected input.
                            If Not LORBEVANFeatureClass.IsMultiPatchFeatureClass(ipFeatureClass) Then
                                ipGPMessages.ReplaceError(ipIndex, 2, ipGPParam.DisplayName & ObfusString.CreateString(105711))
                                Exit For
                            End If

                            'Check output
                        Case 1
                            pFilename = ipGPValue.GetAsText
                            If pFilename.Contains(ObfusString.CreateString(41678)) Then pFilename = ET_GPstring.ShortToLongPath(pFilename)
                            ' The string ParseFolderName returns chooses the field template below.
                            ' An empty result means no workspace can be recognised yet, so the
                            ' output is left alone.
                            Dim pWrksp As String = ET_GPstring.ParseFolderName(pFilename)
                            If pWrksp = String.Empty Then Continue For

                            'Check the input for shapefile or geodatabase
                            Dim ipParamVal As ESRI.ArcGIS.Geoprocessing.IGPParameter = paramvalues.Element(0)
                            Dim ipGPVal As ESRI.ArcGIS.Geodatabase.IGPValue = ipGPUtilities.UnpackGPValue(ipParamVal)
                            ' If the input cannot be decoded as a table, validation stops without
                            ' touching the output.
                            Dim ipUnkn As ESRI.ArcGIS.Geodatabase.IDETable = ipGPUtilities.DecodeDETable(ipGPVal)
                            If ipUnkn Is Nothing Then Exit For
                            Dim ipInputFDS As ESRI.ArcGIS.Geodatabase.IDEFeatureClass = ipUnkn
                            Dim ipInputFields As ESRI.ArcGIS.Geodatabase.IFieldsEdit = ipUnkn.Fields
                            ' The input's field set is cloned so that the additions below change
                            ' only the output schema, not the input's description.
                            Dim ipClone As ESRI.ArcGIS.esriSystem.IClone = ipInputFields
                            Dim ipFieldsEdit As ESRI.ArcGIS.Geodatabase.IFieldsEdit = ipClone.Clone
                            Dim ipFields As ESRI.ArcGIS.Geodatabase.IFields = Nothing
                            Dim ipNewID As ESRI.ArcGIS.Geodatabase.IDETable = Nothing
                            ' The workspace string is compared with two template strings, and each
                            ' match builds fields through a different ET_GPstring function. Any
                            ' other workspace puts error code 2 on the output parameter and ends
                            ' the loop.
                            Select Case pWrksp
                                Case ObfusString.CreateString(41110)
                                    ipFields = ET_GPstring.GDB_Polygon_Fields(ipFieldsEdit)
                                Case ObfusString.CreateString(41129)
                                    ipFields = ET_GPstring.PGDB_Polygon_Fields(ipFieldsEdit)
                                Case Else
                                    ipGPMessages.ReplaceError(ipIndex, 2, ipGPParam.DisplayName & ObfusString.CreateString(68409))
                                    Exit For
                            End Select

                            ' If the template function returns Nothing, the plain clone of the
                            ' input fields is kept.
                            If Not ipFields Is Nothing Then ipFieldsEdit = ipFields

                            'Add needed fields
                            Dim index As Long = ipFieldsEdit.FindField(ObfusString.CreateString(69028))
                            If index = -1 Then
                                Dim pFldEdit As ESRI.ArcGIS.Geodatabase.IFieldEdit = New ESRI.ArcGIS.Geodatabase.Field
                                pFldEdit.Name = ObfusString.CreateString(69028)
                                pFldEdit.Type = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeInteger
                                ipFieldsEdit.AddField(pFldEdit)
                            End If
                            index = ipFieldsEdit.FindField(ObfusString.CreateString(105750))
                            If index = -1 Then
                                Dim pFldEdit As ESRI.ArcGIS.Geodatabase.IFieldEdit = New ESRI.ArcGIS.Geodatabase.Field
                                pFldEdit.Name = ObfusString.CreateString(105750)
                                pFldEdit.Type = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeDouble
                                ipFieldsEdit.AddField(pFldEdit)
                            End If
                            index = ipFieldsEdit.FindField(ObfusString.CreateString(105767))
                            If index = -1 Then
                                Dim pFldEdit As ESRI.ArcGIS.Geodatabase.IFieldEdit = New ESRI.ArcGIS.Geodatabase.Field
                                pFldEdit.Name = ObfusString.CreateString(105767)
                                pFldEdit.Type = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeDouble
                                ipFieldsEdit.AddField(pFldEdit)
                            End If
                            index = ipFieldsEdit.FindField(ObfusString.CreateString(105784))
                            If index = -1 Then
                                Dim pFldEdit As ESRI.ArcGIS.Geodatabase.IFieldEdit = New ESRI.ArcGIS.Geodatabase.Field
                                pFldEdit.Name = ObfusString.CreateString(105784)
                                pFldEdit.Type = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeDouble
                                ipFieldsEdit.AddField(pFldEdit)
                            End If
                            index = ipFieldsEdit.FindField(ObfusString.CreateString(105803))
                            If index = -1 Then
                                Dim pFldEdit As ESRI.ArcGIS.Geodatabase.IFieldEdit = New ESRI.ArcGIS.Geodatabase.Field
                                pFldEdit.Name = ObfusString.CreateString(105803)
                                pFldEdit.Type = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeDouble
                                ipFieldsEdit.AddField(pFldEdit)
                            End If
                            index = ipFieldsEdit.FindField(ObfusString.CreateString(105820))
                            If index = -1 Then
                                Dim pFldEdit As ESRI.ArcGIS.Geodatabase.IFieldEdit = New ESRI.ArcGIS.Geodatabase.Field
                                pFldEdit.Name = ObfusString.CreateString(105820)
                                pFldEdit.Type = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeDouble
                                ipFieldsEdit.AddField(pFldEdit)
                            End If
                            index = ipFieldsEdit.FindField(ObfusString.CreateString(105839))
                            If index = -1 Then
                                Dim pFldEdit As ESRI.ArcGIS.Geodatabase.IFieldEdit = New ESRI.ArcGIS.Geodatabase.Field
                                pFldEdit.Name = ObfusString.CreateString(105839)
                                pFldEdit.Type = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeDouble
                                ipFieldsEdit.AddField(pFldEdit)
                            End If
                            index = ipFieldsEdit.FindField(ObfusString.CreateString(105854))
                            If index = -1 Then
                                Dim pFldEdit As ESRI.ArcGIS.Geodatabase.IFieldEdit = New ESRI.ArcGIS.Geodatabase.Field
                                pFldEdit.Name = ObfusString.CreateString(105854)
                                pFldEdit.Type = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeDouble
                                ipFieldsEdit.AddField(pFldEdit)
                            End If

                            ' A clone of the output value is modified rather than the value
                            ' itself. Its shape type is forced to polygon and it receives the
                            ' combined fields.
                            ipClone = ipGPValue
                            Dim gpVarFDS As ESRI.ArcGIS.Geodatabase.IGPValue = ipClone.Clone
                            Dim igpFDSCopy As ESRI.ArcGIS.Geodatabase.IDEFeatureClass = gpVarFDS
                            igpFDSCopy.ShapeType = ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPolygon
                            ipNewID = igpFDSCopy
                            ipNewID.Fields = ipFieldsEdit
                            'Pack to local side
                            gpVarFDS = ipNewID
                            ' Packing writes the derived schema back into the output parameter,
                            ' where the framework can read it.
                            ipGPUtilities.PackGPValue(gpVarFDS, ipParam)
                        ' The angle parameters get no checks beyond their numeric domains.
                        Case 2

                        Case 3

                    End Select
                End If
            Next ipIndex
            Return ipGPMessages

        Catch
            ' Any exception becomes one error with code 2 that wraps Err.Description between two
            ' fixed strings. If the failure came before InternalValidate returned, this is added
            ' to the empty list created at declaration.
            ipGPMessages.AddError(2, ObfusString.CreateString(67432) & Err.Description & ObfusString.CreateString(67439))
            Return ipGPMessages
        End Try

    End Function
    Private Sub Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute

        Dim ipFCInput As ESRI.ArcGIS.Geodatabase.IFeatureClass = Nothing
        Dim ipReflectA As Double
        Dim ipReflectZA As Double
        Dim ipFC As ESRI.ArcGIS.Geodatabase.IFeatureClass = Nothing
        Dim ipParam As ESRI.ArcGIS.Geoprocessing.IGPParameter
        Dim pVariable As ESRI.ArcGIS.Geodatabase.IGPVariable

        Try
            ' A fresh core is created for each run, independent of the instance made in
            ' IsLicensed.
            ipLORBEVANCore = New etgw_100_92.ETGW_Core
            'Get the values from the paramater array
            Dim ipArrayPV As ESRI.ArcGIS.esriSystem.IArray = paramvalues
            'input name
            ipParam = ipArrayPV.Element(0)
            ipGPValue = ipParam.Value
            ' Values can arrive wrapped in IGPVariable, and unpacking reaches the underlying value
            ' before decoding.
            If TypeOf ipGPValue Is ESRI.ArcGIS.Geodatabase.IGPVariable Then ipGPValue = ipGPUtilities.UnpackGPValue(ipGPValue)
            Dim ipQueryFilter As ESRI.ArcGIS.Geodatabase.IQueryFilter = Nothing
            ' The query filter filled here is not passed on. Only the decoded feature class
            ' reaches AnalyzeTIN.
            ipGPUtilities.DecodeFeatureLayer(ipGPValue, ipFCInput, ipQueryFilter)
            '-----------------------------------------------------------------------------
            'output name
            ipParam = ipArrayPV.Element(1)
            ipGPValue = ipParam.Value
            pVariable = TryCast(ipGPValue, ESRI.ArcGIS.Geodatabase.IGPVariable)
            If Not pVariable Is Nothing Then ipGPValue = ipGPUtilities.UnpackGPValue(ipGPValue)
            ' The output's text form serves as the output name passed to AnalyzeTIN and as the
            ' prefix of the messages below.
            Dim pFldName As String = ipGPValue.GetAsText
            'environments
            Dim ipGPSet As ESRI.ArcGIS.Geoprocessing.IGeoProcessorSettings = envMgr
            ' For an existing output, overwrite permission deletes it after adding a warning.
            ' Without permission, an error is added and the run ends before the core is called.
            If ipGPUtilities.Exists(ipGPValue) Then
                If ipGPSet.OverwriteOutput = True Then
                    message.AddWarning(pFldName & ObfusString.CreateString(68571))
                    ipGPUtilities.Delete(ipGPValue)
                Else
                    message.AddError(2, pFldName & ObfusString.CreateString(68634))
                    Exit Sub
                End If
            End If
            '-----------------------------------------------------------------------------
            'first angle
            Dim pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter = ipArrayPV.Element(2)
            ipGPValue = pParam.Value
            pVariable = TryCast(ipGPValue, ESRI.ArcGIS.Geodatabase.IGPVariable)
            If Not pVariable Is Nothing Then ipGPValue = ipGPUtilities.UnpackGPValue(ipGPValue)
            ' A blank first angle falls back to 315. Otherwise the text is converted to Double, so
            ' a value of "120" gives 120.0.
            If ipGPValue.IsEmpty = True Then
                ipReflectA = 315
            Else
                If IsNumeric(CDbl(ipGPValue.GetAsText)) = True Then
                    ipReflectA = ipGPValue.GetAsText
                Else
                    ipReflectA = 315
                End If
            End If

            '-----------------------------------------------------------------------------
            'second angle
            pParam = ipArrayPV.Element(3)
            ipGPValue = pParam.Value
            pVariable = TryCast(ipGPValue, ESRI.ArcGIS.Geodatabase.IGPVariable)
            If Not pVariable Is Nothing Then ipGPValue = ipGPUtilities.UnpackGPValue(ipGPValue)
            ' Same fallback for the second angle with 45. For example, leaving both angles blank
            ' runs AnalyzeTIN with 315 and 45.
            If ipGPValue.IsEmpty = True Then
                ipReflectZA = 45
            Else
                If IsNumeric(CDbl(ipGPValue.GetAsText)) = True Then
                    ipReflectZA = ipGPValue.GetAsText
                Else
                    ipReflectZA = 45
                End If
            End If

            Dim ipMessage As String = String.Empty
            ' ipMessage starts empty. Whatever text it holds after the call is appended to the
            ' error when no feature class comes back.
            ipFC = ipLORBEVANCore.AnalyzeTIN(ipFCInput, pFldName, ipReflectA, ipReflectZA, ipMessage)
            ' A Nothing result is the only failure signal checked here. A non-Nothing result ends
            ' the run without adding a message.
            If ipFC Is Nothing Then
                message.AddError(2, ObfusString.CreateString(105871) & ipMessage)
                Exit Sub
            End If
        Catch
            ' Exceptions are not rethrown, so the framework sees the failure only as this error
            ' with code 2 and Err.Description.
            message.AddError(2, ObfusString.CreateString(105948) & Err.Description)
        End Try

    End Sub

#End Region

End Class
End Namespace
