' Registers an ArcGIS geoprocessing tool that takes an input feature layer, an output feature
' class path and a table of field/sort pairs, and hands them to the external ETGW core component's
' SortShapes routine. The framework reads ParameterInfo to build the dialog, calls Validate
' repeatedly while the user edits, and finally calls Execute. Validate lazily caches ParameterInfo
' in m_paramInfo, cleans the field table and pushes an output schema into the output parameter.
' Execute overwrites m_paramInfo with the runtime values and resets it to Nothing afterwards, so
' the next Validate rebuilds the definitions.
Namespace RaldeLia
Public Class LORBEVANSortShapes
    Implements ESRI.ArcGIS.Geoprocessing.IGPFunction
    ''' <summary>
    ''' Scratch slot that both Validate and Execute reuse for the most recently unpacked parameter
    ''' value; it carries no meaning between calls.
    ''' </summary>
    Private parameters As ESRI.ArcGIS.Geodatabase.IGPValue
    ''' <summary>
    ''' Cached parameter definitions for Validate; Execute temporarily stores the runtime value
    ''' array here and clears it in its Finally block.
    ''' </summary>
    Private m_paramInfo As ESRI.ArcGIS.esriSystem.IArray
    Private gpUtilities As ESRI.ArcGIS.Geoprocessing.GPUtilities = New ESRI.ArcGIS.Geoprocessing.GPUtilitiesClass
    ''' <summary>
    ''' Core component instance, created fresh in IsLicensed and again in Execute, so Execute never
    ''' relies on a prior license check having created it.
    ''' </summary>
    Dim corecls As etgw_100_92.ETGW_Core


#Region "IGPFunction Members"

    Private ReadOnly Property DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            ' Text is looked up by numeric key through ReadDictionary rather than held inline; the
            ' other string properties below work the same way.
            Return ReadDictionary(20533)
        End Get
    End Property

    Private ReadOnly Property FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            ' The tool's name object comes from the shared GetFunctionName helper, using entry 49.
            Return CType(GetFunctionName(49), ESRI.ArcGIS.esriSystem.IName)
        End Get
    End Property

    Private ReadOnly Property HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            Return 4020
        End Get
    End Property

    Private ReadOnly Property HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            ' Combines the application's install directory with a relative path read from the
            ' dictionary, so the help file is located next to the assembly.
            Return My.Application.Info.DirectoryPath & ReadDictionary(46447)
        End Get
    End Property

    Private ReadOnly Property MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            Return ReadDictionary(81586)
        End Get
    End Property

    Private ReadOnly Property Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            Return ReadDictionary(3628)
        End Get
    End Property

    Private ReadOnly Property DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            ' Returning Nothing makes the geoprocessing framework use its default tool dialog.
            Return Nothing
        End Get
    End Property

    Private Function GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
        ' No custom renderer is supplied for any parameter.
        Return Nothing
    End Function

    ''' <summary>
    ''' The tool reports itself licensed only when the core component's status call returns exactly
    ''' 101; any other value, including failures reported as other codes, disables it.
    ''' </summary>
    Private Function IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        corecls = New etgw_100_92.ETGW_CoreClass
        Dim check As etgw_100_92.ETGW_Core = corecls
        Dim licensestatus As Short = check.ET_Torbi(552988)
        Select Case licensestatus
            Case 101
                Return True
            Case Else
                Return False
        End Select
    End Function

    ''' <summary>
    ''' Builds three required parameters in a fixed order: index 0 input feature layer, index 1
    ''' output feature class, index 2 field/sort value table. Validate and Execute address them by
    ''' these indices, so reordering here breaks both. Any exception yields Nothing instead of a
    ''' partial array.
    ''' </summary>
    Private ReadOnly Property ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            Dim cls As ESRI.ArcGIS.esriSystem.UID
            cls = New ESRI.ArcGIS.esriSystem.UIDClass
            Dim clsextName As String
            Dim parameterArray As ESRI.ArcGIS.esriSystem.IArray
            Dim parameter As ESRI.ArcGIS.Geoprocessing.IGPParameterEdit
            Dim controlstring As String
            Try
                clsextName = ReadDictionary(67127)
                ' UID of the custom control later assigned to the value table parameter's
                ' ControlCLSID.
                cls.Value = clsextName

                parameterArray = New ESRI.ArcGIS.esriSystem.ArrayClass
                parameter = New ESRI.ArcGIS.Geoprocessing.GPParameterClass

                ' Parameter 0: the input layer; its Name (key 67242) is also the dependency target
                ' of parameter 2.
                parameter.DataType = DirectCast(New ESRI.ArcGIS.Geoprocessing.GPFeatureLayerTypeClass, ESRI.ArcGIS.Geodatabase.IGPDataType)
                parameter.Value = New ESRI.ArcGIS.Geoprocessing.GPFeatureLayerClass
                parameter.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                parameter.DisplayName = ReadDictionary(67215)
                parameter.Name = ReadDictionary(67242)
                parameter.Enabled = True
                parameter.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeRequired

                parameterArray.Add(parameter)

                parameter = New ESRI.ArcGIS.Geoprocessing.GPParameterClass
                ' Parameter 1: output feature class; Validate later replaces its value with a
                ' clone that carries the input's shape type and fields.
                parameter.DataType = DirectCast(New ESRI.ArcGIS.Geodatabase.DEFeatureClassTypeClass, ESRI.ArcGIS.Geodatabase.IGPDataType)
                parameter.Value = New ESRI.ArcGIS.Geodatabase.DEFeatureClassClass
                parameter.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionOutput
                parameter.DisplayName = ReadDictionary(67611)
                parameter.Enabled = True
                parameter.Name = ReadDictionary(67652)
                parameter.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeRequired

                parameterArray.Add(parameter)

                parameter = New ESRI.ArcGIS.Geoprocessing.GPParameterClass

                Dim compositeDomain As ESRI.ArcGIS.Geoprocessing.IGPCompositeDomain
                Dim codeDomain As ESRI.ArcGIS.Geodatabase.IGPCodedValueDomain
                Dim fieldNameType As ESRI.ArcGIS.Geodatabase.IGPDataType
                Dim stringType As ESRI.ArcGIS.Geodatabase.IGPDataType
                Dim fieldDomain As ESRI.ArcGIS.Geoprocessing.IGPFieldDomain
                Dim valueTableType As ESRI.ArcGIS.Geoprocessing.IGPValueTableType
                Dim valueTable As ESRI.ArcGIS.Geoprocessing.IGPValueTable
                Dim paramUID As ESRI.ArcGIS.esriSystem.UID
                paramUID = New ESRI.ArcGIS.esriSystem.UIDClass

                ' Control UID shared by both value table columns.
                controlstring = ReadDictionary(69631)
                paramUID.Value = controlstring


                ' Two allowed sort values; each code's name and value are the same text. Key 73774
                ' is also the default Validate writes into empty sort cells.
                codeDomain = New ESRI.ArcGIS.Geoprocessing.GPCodedValueDomainClass
                codeDomain.AddStringCode(ReadDictionary(73774), ReadDictionary(73774))
                codeDomain.AddStringCode(ReadDictionary(81625), ReadDictionary(81625))

                ' Limits the field column to double, integer, single, string and small integer
                ' fields; other field types cannot be picked.
                fieldDomain = New ESRI.ArcGIS.Geoprocessing.GPFieldDomainClass
                fieldDomain.AddType(ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeDouble)
                fieldDomain.AddType(ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeInteger)
                fieldDomain.AddType(ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeSingle)
                fieldDomain.AddType(ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeString)
                fieldDomain.AddType(ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeSmallInteger)

                ' The composite domain combines the field-type filter with the coded sort values
                ' for the whole value table.
                compositeDomain = New ESRI.ArcGIS.Geoprocessing.GPCompositeDomainClass
                compositeDomain.AddDomain(CType(fieldDomain, ESRI.ArcGIS.Geodatabase.IGPDomain))
                compositeDomain.AddDomain(CType(codeDomain, ESRI.ArcGIS.Geodatabase.IGPDomain))

                valueTableType = New ESRI.ArcGIS.Geoprocessing.GPValueTableTypeClass
                fieldNameType = New ESRI.ArcGIS.Geodatabase.FieldTypeClass
                ' Column 0 holds a field name and column 1 a string; 10 is the column width passed
                ' to AddDataType.
                valueTableType.AddDataType(fieldNameType, ReadDictionary(43085), 10, paramUID)
                stringType = New ESRI.ArcGIS.Geoprocessing.GPStringTypeClass
                valueTableType.AddDataType(stringType, ReadDictionary(81646), 10, paramUID)

                parameter.DataType = CType(valueTableType, ESRI.ArcGIS.Geodatabase.IGPDataType)

                ' The default value is an empty value table with the same two column types as the
                ' data type.
                valueTable = New ESRI.ArcGIS.Geoprocessing.GPValueTableClass
                valueTable.AddDataType(fieldNameType)
                valueTable.AddDataType(stringType)
                parameter.Value = CType(valueTable, ESRI.ArcGIS.Geodatabase.IGPValue)

                parameter.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                parameter.DisplayName = ReadDictionary(81677)
                parameter.Enabled = True
                ' Depends on the input layer parameter so the field column can offer that layer's
                ' fields.
                parameter.AddDependency(ReadDictionary(67242))
                parameter.Name = ReadDictionary(81700)
                parameter.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeRequired
                parameter.ControlCLSID = cls
                parameter.Domain = CType(compositeDomain, ESRI.ArcGIS.Geodatabase.IGPDomain)

                parameterArray.Add(parameter)

                ParameterInfo = parameterArray

            Catch
                ParameterInfo = Nothing
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Runs InternalValidate first, then adjusts values per parameter index. For index 2 it prunes
    ''' the field table and writes a derived output schema into parameter 1, so the output shows the
    ''' input's shape type plus extra fields chosen by the output workspace type. Any exception
    ''' becomes a single error message instead of propagating.
    ''' </summary>
    Private Function Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate

        Dim ResultMessages As ESRI.ArcGIS.Geodatabase.IGPMessages = New ESRI.ArcGIS.Geodatabase.GPMessagesClass

        Try

            ' Lazy cache: only rebuilt when Nothing, which is why Execute resets it after running.
            If m_paramInfo Is Nothing Then
                m_paramInfo = ParameterInfo
            End If

            ' Messages come back with one entry per parameter, so message index i below lines up
            ' with parameter index i.
            ResultMessages = gpUtilities.InternalValidate(m_paramInfo, paramvalues, updateValues, True, envMgr)

            Dim returntest, inputpath, outputpath, transferparameter, transfertype As String

            For i As Integer = 0 To m_paramInfo.Count - 1
                Dim param As ESRI.ArcGIS.Geoprocessing.IGPParameter = m_paramInfo.Element(i)
                Dim paramvar As ESRI.ArcGIS.Geoprocessing.IGPParameter = paramvalues.Element(i)
                parameters = gpUtilities.UnpackGPValue(paramvar)
                Dim currentMessage As ESRI.ArcGIS.Geodatabase.IGPMessage = ResultMessages.GetMessage(i)

                ' Empty parameters get no extra handling; only InternalValidate's result applies
                ' to them.
                If parameters.IsEmpty Then
                    Continue For
                Else
                    Select Case i
                        Case 0
                            ' When the existing input's text contains the dictionary marker, it is
                            ' passed through StripDoubleQuotes and written back to the parameter.
                            If gpUtilities.Exists(parameters) Then
                                inputpath = parameters.GetAsText
                                If inputpath.Contains(ReadDictionary(41678)) Then
                                    inputpath = StripDoubleQuotes(inputpath)
                                    Dim setResult As ESRI.ArcGIS.Geodatabase.IGPMessage = parameters.SetAsText(inputpath)
                                End If
                            End If
                        Case 1
                            ' The output path is cleaned the same way before being classified by
                            ' GeodatabasePath.
                            outputpath = parameters.GetAsText
                            If outputpath.Contains(ReadDictionary(41678)) Then
                                outputpath = StripDoubleQuotes(outputpath)
                            End If
                            returntest = GeodatabasePath(outputpath)
                        Case 2
                            ' Parameters 0 and 1 are read straight from paramvalues so this branch
                            ' sees the current input layer and output path regardless of what
                            ' earlier loop iterations did.
                            Dim Obj1JPath As ESRI.ArcGIS.Geoprocessing.IGPParameter = paramvalues.Element(0)
                            Dim Obj2JPath As ESRI.ArcGIS.Geoprocessing.IGPParameter = paramvalues.Element(1)
                            Dim value1JPath As ESRI.ArcGIS.Geodatabase.IGPValue = gpUtilities.UnpackGPValue(Obj1JPath)
                            Dim value2JPath As ESRI.ArcGIS.Geodatabase.IGPValue = gpUtilities.UnpackGPValue(Obj2JPath)
                            Dim stFieldTest As String
                            Dim loopfieldmatch As ESRI.ArcGIS.Geodatabase.IGPValue

                            transferparameter = value2JPath.GetAsText
                            If transferparameter.Contains(ReadDictionary(41678)) Then
                                transferparameter = StripDoubleQuotes(transferparameter)
                            End If
                            ' Classifies the output location; the result picks which geo-field
                            ' helper runs below.
                            transfertype = GeodatabasePath(transferparameter)

                            ' If the input cannot be decoded as a table (for example, not yet
                            ' resolvable), the loop stops and the messages gathered so far are
                            ' returned.
                            Dim md As ESRI.ArcGIS.Geodatabase.IDETable = gpUtilities.DecodeDETable(value1JPath)
                            If md Is Nothing Then
                                Exit For
                            Else
                                Dim Feat As ESRI.ArcGIS.Geodatabase.IDEFeatureClass = md
                                Dim fields As ESRI.ArcGIS.Geodatabase.IFieldsEdit = md.Fields
                                Dim clo As ESRI.ArcGIS.esriSystem.IClone = fields
                                ' A clone of the input's fields is edited, so the input dataset's
                                ' own field collection is not modified.
                                Dim cfields As ESRI.ArcGIS.Geodatabase.IFieldsEdit = clo.Clone
                                Dim Table As ESRI.ArcGIS.Geoprocessing.IGPValueTable = parameters
                                Dim st As String = String.Empty

                                Dim Hashstore As New Dictionary(Of String, String)

                                Dim JO As Integer = 0
                                ' A While loop is used because records are removed in place: after
                                ' a removal JO is decremented so the following increment revisits
                                ' the same index. Example: records A, X, B with X missing from the
                                ' input; at JO=1 X is removed, JO becomes 0 then 1, and B (now at
                                ' index 1) is checked.
                                Do While JO < Table.RecordCount
                                    loopfieldmatch = Table.GetValue(JO, 0)
                                    If (loopfieldmatch.IsEmpty = False) Then
                                        stFieldTest = loopfieldmatch.GetAsText
                                        Dim fm As Integer = cfields.FindField(stFieldTest)
                                        Select Case fm
                                            Case -1
                                                ' Rows naming a field the input does not have are
                                                ' dropped without a message.
                                                Table.RemoveRecord(JO)
                                                JO -= 1
                                            Case Else
                                                Dim loopsort As ESRI.ArcGIS.Geodatabase.IGPValue = Table.GetValue(JO, 1)
                                                ' An empty sort cell defaults to the first coded
                                                ' sort value, and the message for this parameter is
                                                ' cleared so the missing value is not reported.
                                                If (loopsort.IsEmpty = True) Then
                                                    Dim gpst As ESRI.ArcGIS.Geoprocessing.IGPString = New ESRI.ArcGIS.Geoprocessing.GPStringClass
                                                    gpst.Value = ReadDictionary(73774)
                                                    Table.SetValue(JO, 1, gpst)
                                                    ResultMessages.ReplaceMessage(i, "")
                                                End If

                                                ' Only the first row per field name is kept; later
                                                ' duplicates are removed. Only the keys of Hashstore
                                                ' matter here.
                                                If Hashstore.ContainsKey(stFieldTest) = True Then
                                                    Table.RemoveRecord(JO)
                                                    JO -= 1
                                                Else
                                                    Hashstore.Add(stFieldTest, st)
                                                End If
                                        End Select
                                    End If
                                    JO += 1
                                Loop
                                Dim newfields As ESRI.ArcGIS.Geodatabase.IFields = Nothing
                                ' The output workspace type decides which helper appends
                                ' geometry-related fields; any other type reports an error on this
                                ' parameter and ends validation.
                                Select Case transfertype
                                    Case ReadDictionary(41110)
                                        newfields = AppendGeoFieldsPTGDB(CType(cfields, ESRI.ArcGIS.Geodatabase.IFields))
                                    Case ReadDictionary(41129)
                                        newfields = AppendGeoFieldsFGDB(CType(cfields, ESRI.ArcGIS.Geodatabase.IFields))
                                    Case Else
                                        ResultMessages.ReplaceError(i, 2, param.DisplayName & ReadDictionary(68409))
                                        Exit For
                                End Select

                                ' If the helper returns Nothing, the pruned input fields are used
                                ' unchanged.
                                If newfields Is Nothing Then
                                Else
                                    cfields = newfields
                                End If
                                ' The output value is cloned before editing so the object held by
                                ' the parameter is not changed in place; the clone is then packed
                                ' back.
                                clo = value2JPath
                                Dim value2Pathc As ESRI.ArcGIS.Geodatabase.IGPValue = clo.Clone
                                Dim JeFeat As ESRI.ArcGIS.Geodatabase.IDEFeatureClass = value2Pathc
                                ' The output takes the input's geometry type, so the schema
                                ' matches the features being sorted.
                                JeFeat.ShapeType = Feat.ShapeType

                                Dim JeTab As ESRI.ArcGIS.Geodatabase.IDETable = JeFeat
                                JeTab.Fields = cfields
                                value2Pathc = JeTab

                                ' Writes the derived schema back into parameter 1.
                                gpUtilities.PackGPValue(value2Pathc, Obj2JPath)

                            End If

                    End Select
                End If
            Next

            Return ResultMessages

        Catch

            ' Error text is wrapped between two dictionary strings around the exception's
            ' description.
            ResultMessages.AddError(2, ReadDictionary(67432) & Err.Description & ReadDictionary(67439))
            Return ResultMessages

        End Try
    End Function

    ''' <summary>
    ''' Resolves the input feature class and output path, handles an existing output according to
    ''' the overwrite setting, turns the value table into a late-bound field/sort object and calls
    ''' SortShapes on the core component. Failures are reported as error messages rather than
    ''' thrown.
    ''' </summary>
    Private Sub Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute
        Dim fc As ESRI.ArcGIS.Geodatabase.IFeatureClass = Nothing

        Try
            corecls = New etgw_100_92.ETGW_CoreClass
            Me.m_paramInfo = paramvalues
            Dim outputfc As ESRI.ArcGIS.Geodatabase.IFeatureClass
            Dim param As ESRI.ArcGIS.Geoprocessing.IGPParameter
            param = m_paramInfo.Element(0)
            parameters = param.Value
            ' Values may arrive as variables (for example, from a model); these are unpacked
            ' before use, here and for the other two parameters.
            Dim varFC As ESRI.ArcGIS.Geodatabase.IGPVariable = TryCast(parameters, ESRI.ArcGIS.Geodatabase.IGPVariable)
            If varFC Is Nothing = False Then
                parameters = gpUtilities.UnpackGPValue(parameters)
            End If

            ' Fills fc with the feature class behind the input layer.
            gpUtilities.DecodeFeatureLayer(parameters, fc, Nothing)

            param = m_paramInfo.Element(1)
            parameters = param.Value
            Dim pVar2 As ESRI.ArcGIS.Geodatabase.IGPVariable = TryCast(parameters, ESRI.ArcGIS.Geodatabase.IGPVariable)
            If pVar2 Is Nothing = False Then
                parameters = gpUtilities.UnpackGPValue(parameters)
            End If

            Dim outputpath As String = parameters.GetAsText

            Dim setenvur As ESRI.ArcGIS.Geoprocessing.IGeoProcessorSettings
            setenvur = DirectCast(envMgr, ESRI.ArcGIS.Geoprocessing.IGeoProcessorSettings)

            ' An existing output is deleted with a warning only when the environment allows
            ' overwriting; otherwise the tool stops with an error before any work is done.
            If gpUtilities.Exists(parameters) = True Then
                If setenvur.OverwriteOutput = True Then
                    message.AddWarning(outputpath & ReadDictionary(68571))
                    gpUtilities.Delete(parameters)
                Else
                    message.AddError(2, outputpath & ReadDictionary(68634))
                    Exit Sub
                End If
            End If

            param = m_paramInfo.Element(2)
            parameters = param.Value
            Dim pVar3 As ESRI.ArcGIS.Geodatabase.IGPVariable = TryCast(parameters, ESRI.ArcGIS.Geodatabase.IGPVariable)
            If pVar3 Is Nothing = False Then
                parameters = gpUtilities.UnpackGPValue(parameters)
            End If


            ' Late-bound COM object created from a dictionary-supplied program ID; it collects the
            ' field/sort pairs passed to SortShapes.
            Dim test As Object = CreateObject(ReadDictionary(77370))

            Dim Table As ESRI.ArcGIS.Geoprocessing.IGPValueTable = parameters
            Dim si As Integer = 0
            Dim loopfield As ESRI.ArcGIS.Geodatabase.IGPValue
            Dim loopsort As ESRI.ArcGIS.Geodatabase.IGPValue
            ' Rows with an empty field or an empty sort value are skipped, so only complete pairs
            ' reach the core call.
            For si = 0 To Table.RecordCount - 1
                loopfield = Table.GetValue(si, 0)
                If (loopfield.IsEmpty = False) Then
                    Dim st As String = loopfield.GetAsText
                    loopsort = Table.GetValue(si, 1)
                    If (loopsort.IsEmpty = True) Then
                        Continue For
                    Else
                        Dim stsort As String = loopsort.GetAsText
                        ' The named property is read with the field name, and the named method is
                        ' called only when that property returns False, so a field already present
                        ' is not added again.
                        If Not CallByName(test, ReadDictionary(77411), CallType.Get, st) Then
                            CallByName(test, ReadDictionary(77424), CallType.Method, st, stsort)
                        End If
                    End If
                End If
            Next

            Dim messagestring As String = String.Empty
            ' SortShapes reports failure by returning Nothing and describing the problem in
            ' messagestring, which is appended to the error.
            outputfc = corecls.SortShapes(fc, outputpath, test, messagestring)
            If outputfc Is Nothing = True Then
                message.AddError(2, ReadDictionary(77431) & messagestring)
                Exit Sub
            End If
        Catch
            message.AddError(2, ReadDictionary(77508) & Err.Description)
        Finally
            ' Clears the runtime values stored in m_paramInfo so the next Validate rebuilds the
            ' parameter definitions instead of reusing this value array.
            m_paramInfo = Nothing
        End Try

    End Sub
#End Region

End Class
End Namespace
