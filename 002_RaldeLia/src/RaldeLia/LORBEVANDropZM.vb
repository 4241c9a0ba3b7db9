' Geoprocessing tool, exposed to ArcGIS through IGPFunction, that takes an input feature layer and
' an output feature class and passes them to the DropZM method of the core object held in
' m_pVelriVan. The framework reads ParameterInfo for the two parameter definitions, calls Validate
' as the user edits values, and then calls Execute with the chosen values. Validate caches the
' definitions in m_pParameters, rejects input classes that have neither Z nor M, and derives the
' output schema from the input's fields. Execute replaces m_pParameters with the run's values and
' clears it when done. m_pInputValue is scratch state that both methods reuse for whichever value
' they are unpacking.
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.esriSystem

Namespace RaldeLia

    Public Class LORBEVANDropZM
        Implements IGPFunction
        ''' <summary>
        ''' Scratch holder for the GP value being examined; Validate and Execute each overwrite it
        ''' in turn, so its content only means something within one step.
        ''' </summary>
        Private m_pInputValue As IGPValue
        ''' <summary>
        ''' Holds the parameter definitions during Validate and the run's parameter values during
        ''' Execute; it is Nothing between runs, so Validate rebuilds it from ParameterInfo on
        ''' demand.
        ''' </summary>
        Private m_pParameters As IArray
        ''' <summary>
        ''' Shared helper used to unpack, decode, test for existence, delete and pack geoprocessing
        ''' values.
        ''' </summary>
        Private m_pGPUtilities As GPUtilities = New GPUtilitiesClass
        ''' <summary>
        ''' Core object, created anew in both IsLicensed and Execute; Execute relies on its DropZM
        ''' call to produce the output.
        ''' </summary>
        Private m_pVelriVan As etgw_100_92.ETGW_Core

        Private ReadOnly Property DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
            Get
                Return ChrW(28166) & ChrW(26479) & ChrW(20960) & ChrW(20309) & ChrW(28040) & ChrW(38500)
            End Get
        End Property

        Private ReadOnly Property FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
            Get
                Return LORBEVAN.TaskName(100)
            End Get
        End Property

        Private ReadOnly Property HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
            Get
                Return 6000
            End Get
        End Property

        Private ReadOnly Property HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
            Get
                ' Resolved from My.Application.Info.DirectoryPath each time it is read, so the
                ' help file must sit in that directory.
                Return My.Application.Info.DirectoryPath & "\VelriVan.chm"
            End Get
        End Property

        Private ReadOnly Property MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
            Get
                Return "EajhDbsaho.xml"
            End Get
        End Property

        Private ReadOnly Property Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
            Get
                Return "DropZM"
            End Get
        End Property

        Private ReadOnly Property DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
            Get
                Return Nothing
            End Get
        End Property

        Private Function GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
            Return Nothing
        End Function

        Private Function IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
            ' A new core object is created on every license check and replaces any earlier one;
            ' the tool counts as licensed only when ET_Torbi returns 101, and any other result
            ' disables it.
            Me.m_pVelriVan = New etgw_100_92.ETGW_CoreClass
            With Me.m_pVelriVan
                Select Case .ET_Torbi(552988)
                    Case 101
                        Return True
                    Case Else : Return False
                End Select
            End With
        End Function


        Private ReadOnly Property ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
            Get
                Try
                    ' Definitions are built fresh on every read, and Validate caches the result.
                    ' Order matters: index 0 is the input layer and index 1 is the output class,
                    ' and Validate and Execute address them by these indexes.
                    Dim pArr As IArray = New ArrayClass
                    Dim pParam As IGPParameterEdit

                    '0 Input Feature Layer.
                    pParam = New GPParameterClass()
                    With pParam
                        .DataType = New GPFeatureLayerTypeClass
                        .Value = New GPFeatureLayerClass
                        .Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                        .DisplayName = ChrW(36755) & ChrW(20837) & ChrW(22270) & ChrW(23618)
                        .Name = "In_Features"
                        .Enabled = True
                        .ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                    End With
                    pArr.Add(pParam)


                    '1 Output Feature Class.
                    pParam = New GPParameterClass()
                    With pParam
                        ' The output is a data-element feature class, so Validate can later set
                        ' its shape type and fields to describe the schema before the class
                        ' exists.
                        .DataType = New DEFeatureClassTypeClass
                        .Value = New DEFeatureClassClass
                        .Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                        .DisplayName = ChrW(36755) & ChrW(20986) & ChrW(22270) & ChrW(23618)
                        .Enabled = True
                        .Name = "Out_Features"
                        .ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                    End With
                    pArr.Add(pParam)

                    ParameterInfo = pArr
                Catch
                    ' On any failure the property yields Nothing; Validate would then fail on
                    ' m_pParameters.Count and report the problem through its own Catch.
                    ParameterInfo = Nothing
                End Try
            End Get
        End Property

        Private Function Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate
            Dim pTempFeaClass As IFeatureClass = Nothing
            Dim pOutFeaClass As IFeatureClass = Nothing

            Dim pMessages As IGPMessages = New GPMessagesClass
            Dim pGPMessage As IGPMessage
            Dim pParameter As IGPParameter
            Dim pInputParameter As IGPParameter
            Dim i As Integer
            Dim sOutName As String = String.Empty

            Try
                ' Definitions are loaded lazily because Execute clears m_pParameters after each
                ' run.
                If m_pParameters Is Nothing Then m_pParameters = Me.ParameterInfo
                ' InternalValidate runs the standard checks first and returns one message per
                ' parameter. The loop below overrides those messages through ReplaceError, using
                ' the same index.
                pMessages = Me.m_pGPUtilities.InternalValidate(m_pParameters, paramvalues, updateValues, True, envMgr)

                For i = 0 To m_pParameters.Count - 1
                    pParameter = m_pParameters.Element(i)
                    ' paramvalues is index-aligned with the definitions, so element i of each
                    ' collection describes the same parameter.
                    pInputParameter = paramvalues.Element(i)
                    m_pInputValue = m_pGPUtilities.UnpackGPValue(pInputParameter)
                    pGPMessage = pMessages.GetMessage(i)

                    ' Empty values keep InternalValidate's result; the custom checks run only once
                    ' the user has supplied something.
                    If Not m_pInputValue.IsEmpty Then
                        Select Case i
                            Case 0
                                ' The Z/M check runs only when the input exists, because decoding
                                ' a missing layer yields no feature class to inspect.
                                If m_pGPUtilities.Exists(m_pInputValue) Then
                                    Dim SaveName As String = m_pInputValue.GetAsText
                                    ' Text containing "file:" is passed through
                                    ' ET.Pub.FunUrlToPath and written back into the value before
                                    ' decoding.
                                    If SaveName.Contains("file:") Then
                                        SaveName = ET.Pub.FunUrlToPath(SaveName)
                                        Dim ebw = m_pInputValue.SetAsText(SaveName)
                                    End If
                                    m_pGPUtilities.DecodeFeatureLayer(m_pInputValue, pTempFeaClass, Nothing)
                                    ' If the input has neither Z nor M, parameter 0's message
                                    ' becomes an error. Exit For then skips the output checks, so
                                    ' no output schema is built from an unsuitable input.
                                    If Not (ET.FeaClsApp.IsHasZ(pTempFeaClass) Or ET.FeaClsApp.IsHasM(pTempFeaClass)) Then
                                        pMessages.ReplaceError(i, 2, pParameter.DisplayName & ChrW(28518) & ChrW(26080) & ChrW(21547) & ChrW(26377) & "M" & ChrW(20540))
                                        Exit For
                                    End If
                                End If
                            Case 1
                                Dim SaveName As String = m_pInputValue.GetAsText
                                If SaveName.Contains("file:") Then
                                    SaveName = ET.Pub.FunUrlToPath(SaveName)
                                End If

                                ' The result of ET.Pub.GetName decides the schema work below; an
                                ' empty result skips that work entirely.
                                Dim nSaveName As String = ET.Pub.GetName(SaveName)
                                If Not nSaveName = String.Empty Then

                                    Dim pFlayerParameter As IGPParameter = paramvalues.Element(0)

                                    Dim m_pFlayerGPValue = m_pGPUtilities.UnpackGPValue(pFlayerParameter)
                                    ' The output schema is derived from the input parameter's
                                    ' table. If the table cannot be decoded, the loop ends and the
                                    ' messages gathered so far are returned.
                                    Dim pInDETable As IDETable = DirectCast(Me.m_pGPUtilities.DecodeDETable(m_pFlayerGPValue), IDETable)
                                    If pInDETable Is Nothing Then
                                        Exit For
                                    End If
                                    Dim pInDEFeaClass As IDEFeatureClass = pInDETable
                                    Dim pInFieldsEdit As IFieldsEdit = pInDETable.Fields
                                    Dim pClone As IClone = pInFieldsEdit
                                    ' Fields are cloned so the removals and additions below change
                                    ' a copy, leaving the input's own field set untouched.
                                    Dim pOutfieldsEdit As IFieldsEdit = pClone.Clone
                                    Dim fields As IFields = Nothing
                                    ' Only two output names are accepted, each paired with its own
                                    ' field-removal helper; any other name becomes an error on
                                    ' parameter 1 and ends the loop.
                                    Select Case nSaveName
                                        Case ChrW(40644) & ChrW(20214) & ChrW(21517)
                                            fields = ET.Pub.RemoveFILE_NAME(pOutfieldsEdit)
                                        Case ChrW(22270) & ChrW(23618) & ChrW(21517)
                                            fields = ET.Pub.RemoveLayerName(pOutfieldsEdit)
                                        Case Else
                                            pMessages.ReplaceError(i, 2, pParameter.DisplayName & ChrW(28518) & ChrW(21482) & ChrW(33021) & ChrW(36755) & ChrW(20986) & ChrW(25991) & ChrW(20214) & ChrW(21517) & ChrW(25110) & ChrW(38754) & ChrW(22270) & ChrW(23618) & ChrW(21517))
                                            Exit For
                                    End Select
                                    ' If a helper returns Nothing, the cloned fields are kept as
                                    ' they were.
                                    If Not fields Is Nothing Then
                                        pOutfieldsEdit = fields
                                    End If
                                    ' FindField returns -1 for an absent field, and only then is
                                    ' an integer ClsNamebig field added. This means the output
                                    ' schema on this path always carries the field, and never
                                    ' carries it twice.
                                    Dim findex As Long = pOutfieldsEdit.FindField("ClsNamebig")
                                    '输出字段
                                    If findex = -1 Then
                                        Dim pField As IFieldEdit = New ESRI.ArcGIS.Geodatabase.FieldClass()
                                        pField.Name = "ClsNamebig"
                                        pField.Type = esriFieldType.esriFieldTypeInteger
                                        pOutfieldsEdit.AddField(pField)
                                    End If

                                    ' The output value is cloned and given the input's shape type
                                    ' and the edited fields. It is then packed back into
                                    ' paramvalues element 1, so the parameter carries the derived
                                    ' schema.
                                    Dim pOutVal As IGPValue = CType(m_pInputValue, IClone).Clone()
                                    Dim pOutDEFeaClass As IDEFeatureClass = pOutVal
                                    pOutDEFeaClass.ShapeType = pInDEFeaClass.ShapeType
                                    Dim pOutDETabClass As IDETable = pOutDEFeaClass
                                    pOutDETabClass.Fields = pOutfieldsEdit
                                    pOutVal = pOutDETabClass
                                    Me.m_pGPUtilities.PackGPValue(pOutVal, pInputParameter)
                                End If
                        End Select
                    End If
                Next

                Return pMessages
            Catch
                ' Any exception during the checks is appended as an extra error with
                ' Err.Description, and the messages gathered so far are still returned.
                pMessages.AddError(2, ChrW(21442) & ChrW(25968) & ChrW(26816) & ChrW(26597) & ChrW(25171) & ChrW(24320) & ChrW(38169) & ChrW(35823) & ": " & Err.Description & ChrW(9784))
                Return pMessages
            End Try

        End Function

        Private Sub Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute
            Dim m_pInFeaClass As IFeatureClass = Nothing
            Try
                ' The core object is recreated here, so Execute works even if IsLicensed has not
                ' run on this instance.
                Me.m_pVelriVan = New etgw_100_92.ETGW_CoreClass

                ' From this point m_pParameters holds the run's values rather than the
                ' definitions.
                Me.m_pParameters = paramvalues

                '获取参数
                Dim pFeaLayerPara As IGPParameter = Me.m_pParameters.Element(0)
                Me.m_pInputValue = pFeaLayerPara.Value
                ' A parameter may hold a variable rather than a direct value. Unpacking it yields
                ' the value behind it, so DecodeFeatureLayer and GetAsText see real data.
                Dim pVariable As IGPVariable = TryCast(Me.m_pInputValue, IGPVariable)
                If pVariable IsNot Nothing Then
                    Me.m_pInputValue = Me.m_pGPUtilities.UnpackGPValue(Me.m_pInputValue)
                End If
                Me.m_pGPUtilities.DecodeFeatureLayer(Me.m_pInputValue, m_pInFeaClass, Nothing)


                Dim pOutFeaParameter As IGPParameter = Me.m_pParameters.Element(1)
                Me.m_pInputValue = pOutFeaParameter.Value
                Dim pVariable00 As IGPVariable = TryCast(Me.m_pInputValue, IGPVariable)
                If pVariable00 IsNot Nothing Then
                    Me.m_pInputValue = Me.m_pGPUtilities.UnpackGPValue(Me.m_pInputValue)
                End If
                ' The output value's text becomes the path handed to DropZM.
                Dim sSaveFeaClassPath As String = Me.m_pInputValue.GetAsText
                Dim geoProc As IGeoProcessorSettings = DirectCast(envMgr, IGeoProcessorSettings)

                ' An existing output is deleted, after a warning, only when the environment allows
                ' overwriting. Otherwise the run stops with an error before any work is done.
                If (Me.m_pGPUtilities.Exists(Me.m_pInputValue)) Then
                    If geoProc.OverwriteOutput = True Then
                        message.AddWarning(sSaveFeaClassPath & ChrW(21095) & ChrW(38500) & ChrW(26159) & ChrW(65311))
                        Me.m_pGPUtilities.Delete(Me.m_pInputValue)
                    Else
                        message.AddError(2, sSaveFeaClassPath & ChrW(24050) & ChrW(23384) & ChrW(22312))
                        Return
                    End If
                End If

                '获取参数完毕
                Dim sErrInfo As String = String.Empty
                '执行参数

                Dim pOutFeaClass As IFeatureClass = Me.m_pVelriVan.DropZM(m_pInFeaClass, sSaveFeaClassPath, sErrInfo)

                ' DropZM signals failure by returning Nothing and filling sErrInfo, which is
                ' appended to the error; a successful run adds no message.
                If pOutFeaClass Is Nothing Then
                    message.AddError(2, ChrW(20462) & ChrW(25913) & ChrW(31354) & ChrW(38388) & ChrW(23646) & ChrW(24615) & ChrW(22833) & ChrW(36133) & ChrW(65306) & sErrInfo)
                    Return
                End If
            Catch
                ' Exceptions from any step, including decoding or deleting, end up here as a
                ' single error carrying Err.Description.
                message.AddError(2, ChrW(20462) & ChrW(25913) & ChrW(31354) & ChrW(38388) & ChrW(23646) & ChrW(24615) & ChrW(36816) & ChrW(34892) & ChrW(38169) & ChrW(35823) & ": " & Err.Description)
            Finally
                ' The run's values are dropped, so the next Validate builds the definitions again.
                Me.m_pParameters = Nothing
            End Try
        End Sub

    End Class

End Namespace
