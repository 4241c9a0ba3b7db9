' Implements an ArcGIS geoprocessing tool that writes a feature layer out to a new feature class
' with a chosen set and order of attribute fields. ParameterInfo defines three parameters in a
' fixed order: the input layer, the output feature class, and a value table of field names tied to
' the input layer. Validate and Execute both address them by position 0, 1 and 2. Validate
' rebuilds the output parameter's schema from the chosen fields whenever the dialog is checked.
' Execute reads the same three values, handles an existing output, and passes the layer's feature
' class, the output path and the distinct field names to m_ETGW.OrderFields.
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Geodatabase

Namespace RaldeLia

    ''' <summary>
    ''' Reorders the attribute fields in a feature class dataset. To be used as geoprocessing function in ModelBuilder.
    ''' </summary>
    Public Class LORBEVANOrderFields
        Implements ESRI.ArcGIS.Geoprocessing.IGPFunction

        ''' <summary>
        ''' Scratch holder for the parameter value being processed; Validate and Execute overwrite
        ''' it on every parameter they visit, so its content only has meaning inside the current
        ''' call.
        ''' </summary>
        Private m_value As ESRI.ArcGIS.Geodatabase.IGPValue
        ''' <summary>
        ''' Parameter definitions taken from ParameterInfo on the first Validate and reused
        ''' afterwards; Execute declares a local of the same name that hides this field.
        ''' </summary>
        Private m_paramarray As ESRI.ArcGIS.esriSystem.IArray

        ' Member variables
        Private m_GPUtilities As GPUtilities = New GPUtilities

        ''' <summary>
        ''' Core object that supplies the licence check and the OrderFields operation; IsLicensed
        ''' and Execute each assign a new instance before using it.
        ''' </summary>
        Private m_ETGW As etgw_100_92.ETGW_Core

        Private ReadOnly Property IGPFunction_DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
            Get
                Return ET.LanguageFile.GetString(20740)
            End Get
        End Property

        Private ReadOnly Property IGPFunction_FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
            'The FullName is the identifier within the Geoprocessing environment. It contains the toolbox name and function name.
            Get
                Return ET.GetName(50)
            End Get
        End Property

        Private ReadOnly Property IGPFunction_HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
            Get
                Return 4030
            End Get
        End Property

        Private ReadOnly Property IGPFunction_HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
            Get
                ' The help file is looked up next to the running application's assembly, so it
                ' must be deployed in the same folder.
                Return My.Application.Info.DirectoryPath & "\VelriVan.chm"
            End Get
        End Property

        Private ReadOnly Property IGPFunction_MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
            Get
                Return "OrderFields.xml"
            End Get
        End Property

        Private ReadOnly Property IGPFunction_Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
            Get
                Return "OrderFields"
            End Get
        End Property

        Private ReadOnly Property IGPFunction_DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
            Get
                Return Nothing
            End Get
        End Property

        Private Function IGPFunction_GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
            Return Nothing
        End Function

        Private Function IGPFunction_IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
            ' Every licence query replaces any earlier core object with a new one, so no state
            ' carries over from a previous check.
            m_ETGW = New etgw_100_92.ETGW_CoreClass()
            With m_ETGW
                Dim lic As Integer = .ET_Torbi(552988) 'lic = 101 valid license
                Return lic = 101
            End With
        End Function

        Private ReadOnly Property IGPFunction_ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
            Get
                'Setup the UID that is used to reference the dialog in ArcGIS
                Dim dialogCLSID As UID = New UIDClass
                ' Any exception while building the definitions makes the property return Nothing
                ' instead of a partial array.
                Try
                    ' The field order parameter below uses this class as its control, so the value
                    ' table is edited through that UI rather than the default grid.
                    dialogCLSID.Value = "LORBEVANOrderFieldsUI.LORBEVANOrderFieldsUIDialog"

                    'Setup the Function parameters
                    Dim [paramArray] As IArray = New ESRI.ArcGIS.esriSystem.ArrayClass

                    'LayerDataset
                    Dim layerDataset As IGPParameterEdit = New GPParameterClass
                    With layerDataset
                        .DataType = New GPFeatureLayerTypeClass
                        .Value = New GPFeatureLayerClass
                        .Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                        .DisplayName = ET.LanguageFile.GetString(67215)
                        ' This name also serves as the dependency key of the field order
                        ' parameter, so the two string lookups must stay in step.
                        .Name = ET.LanguageFile.GetString(67242)
                        .Enabled = True
                        .ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                    End With
                    ' Position 0; Validate and Execute read the input layer from this index.
                    [paramArray].Add(layerDataset)

                    'Output Dataset
                    Dim outputDS As IGPParameterEdit = New GPParameterClass
                    With outputDS
                        .DataType = New DEFeatureClassType
                        .Value = New DEFeatureClass
                        .Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                        .DisplayName = ET.LanguageFile.GetString(67611)
                        .Enabled = True
                        .Name = ET.LanguageFile.GetString(67652)
                        .ParameterType = esriGPParameterType.esriGPParameterTypeRequired

                    End With
                    ' Position 1; the output schema that Validate builds is packed back into this
                    ' slot.
                    [paramArray].Add(outputDS)

                    'Field Order
                    Dim FieldOrder As IGPParameterEdit = New GPParameterClass
                    With FieldOrder
                        Dim enumEnvGraphicsDisplayName As UID = New UIDClass
                        ' The value table column is bound to this UID, which is handed to
                        ' AddDataType together with the column caption.
                        enumEnvGraphicsDisplayName.Value = "RaldeLia.ValueTableFields"

                        ' The value table has a single column of field type; both the declared
                        ' type and the empty starting value are built from the same FieldType
                        ' instance.
                        Dim vtDataType As IGPValueTableType = New GPValueTableType
                        Dim fieldDataType As IGPDataType = New FieldType
                        vtDataType.AddDataType(fieldDataType, _
                                               ET.LanguageFile.GetString(43085), _
                                               10, _
                                               enumEnvGraphicsDisplayName)
                        .DataType = vtDataType
                        Dim fiDataType As IGPValueTable = New GPValueTable
                        fiDataType.AddDataType(fieldDataType)
                        .Value = fiDataType
                        .Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                        .DisplayName = ET.LanguageFile.GetString(77318)
                        .Enabled = True
                        ' The dependency on the input layer parameter lets the dialog offer that
                        ' layer's fields for this table.
                        .AddDependency(ET.LanguageFile.GetString(67242))
                        .Name = ET.LanguageFile.GetString(77345)
                        .ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                        .ControlCLSID = dialogCLSID
                    End With
                    ' Position 2; each record's first column holds one field name.
                    [paramArray].Add(FieldOrder)

                    Return [paramArray]
                Catch
                    Return Nothing
                End Try
            End Get
        End Property

        Private Function IGPFunction_Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate
            Dim message As IGPMessages = New GPMessagesClass
            'If not initialized, set member variable value to all parameters
            Try
                ' The parameter definitions are built once and reused on later calls.
                If (m_paramarray Is Nothing) Then m_paramarray = Me.IGPFunction_ParameterInfo
                ' InternalValidate runs the standard checks first; the returned messages hold one
                ' entry per parameter, so message index i matches parameter i in the loop below.
                message = m_GPUtilities.InternalValidate(m_paramarray, paramvalues, updateValues, True, envMgr)

                For i As Integer = 0 To m_paramarray.Count - 1

                    Dim parameter As IGPParameter = m_paramarray.Element(i)
                    Dim gpParameter As IGPParameter = paramvalues.Element(i)
                    m_value = m_GPUtilities.UnpackGPValue(gpParameter)
                    Dim gpMessage As IGPMessage = message.GetMessage(i)
                    ' Empty values are skipped, so an unset input leaves the output schema
                    ' untouched.
                    If m_value.IsEmpty Then Continue For
                    If i = 0 Then
                        ' The input path is only rewritten when the dataset exists; when its text
                        ' contains the string from GetString(41678), StripParameterPrefix removes
                        ' it and the result is written back into the value.
                        If Not m_GPUtilities.Exists(m_value) Then Continue For
                        Dim sFile As String = m_value.GetAsText
                        If sFile.Contains(ET.LanguageFile.GetString(41678)) Then
                            sFile = StripParameterPrefix(sFile)
                            m_value.SetAsText(sFile)
                        End If
                    End If

                    If i = 1 Then
                        Dim sPath As String = m_value.GetAsText
                        If sPath.Contains(ET.LanguageFile.GetString(41678)) Then
                            sPath = StripParameterPrefix(sPath)
                        End If
                        Dim sDSParent As String = DatasetPaths.GeodatabaseOf(sPath)
                    End If
                    'Field Order
                    If i = 2 Then
                        ' The field order step reads the input and output parameters directly from
                        ' paramvalues instead of from m_value, which now holds the field order
                        ' table.
                        Dim layerDataset As IGPParameter = paramvalues.Element(0)
                        Dim gpOutDataset As IGPParameter = paramvalues.Element(1)
                        ' Open the input Layer_Dataset
                        Dim iDataset As IGPValue = m_GPUtilities.UnpackGPValue(layerDataset)
                        Dim oDataset As IGPValue = m_GPUtilities.UnpackGPValue(gpOutDataset)
                        Dim sOutputDataset As String = oDataset.GetAsText
                        If sOutputDataset.Contains(ET.LanguageFile.GetString(41678)) Then
                            sOutputDataset = StripParameterPrefix(sOutputDataset)
                        End If

                        ' The geodatabase kind returned for the output path decides, further down,
                        ' which field conversion is applied.
                        Dim sOutDSName As String = DatasetPaths.GeodatabaseOf(sOutputDataset)

                        Dim inFc As IDETable = m_GPUtilities.DecodeDETable(iDataset)
                        ' If the input cannot be decoded as a data element table, the whole
                        ' parameter loop ends and the messages gathered so far are returned.
                        If inFc Is Nothing Then Exit For
                        'Get the fields of the selected Layer_Dataset
                        Dim pDeDataset As IDEFeatureClass = CType(inFc, IDEFeatureClass)
                        Dim pOutFields As IFieldsEdit = CType(inFc.Fields, IFieldsEdit)
                        Dim origOutFields As IClone = CType(pOutFields, IClone)
                        ' The fields are read from a clone, so nothing done to newFields reaches
                        ' the input's own field collection.
                        Dim newFields As ESRI.ArcGIS.Geodatabase.IFieldsEdit = CType(origOutFields.Clone, ESRI.ArcGIS.Geodatabase.IFieldsEdit)
                        'Now make sure that the field order values are the same as the ones in the dataset, if not correct them
                        Dim vtFieldOrder As IGPValueTable = m_value
                        Dim fld As IField
                        Dim giFieldIndex As Integer
                        Dim gsFieldName As String
                        Dim dictFieldOrder As New Dictionary(Of String, String)
                        ' Each record's field name is checked against the cloned input fields. The
                        ' first record that is missing, geometry, not editable or already listed
                        ' is removed and the scan stops at once, so later records are only checked
                        ' on the next Validate. Example: records NAME, Shape, NAME give a
                        ' dictionary with NAME; Shape is removed and the second NAME stays for
                        ' now.
                        For i1 As Integer = 0 To vtFieldOrder.RecordCount - 1
                            Dim vFValue As IGPValue = vtFieldOrder.GetValue(i1, 0)
                            If vFValue.IsEmpty() Then Continue For
                            gsFieldName = vFValue.GetAsText
                            giFieldIndex = newFields.FindField(gsFieldName)
                            If giFieldIndex <> -1 Then
                                fld = newFields.Field(giFieldIndex)
                                With fld
                                    Select Case .Type
                                        Case esriFieldType.esriFieldTypeGeometry
                                            vtFieldOrder.RemoveRecord(i1) 'prevent to select these fields
                                            Exit For
                                        Case Else
                                            If .Editable Then
                                                If dictFieldOrder.ContainsKey(gsFieldName) Then
                                                    vtFieldOrder.RemoveRecord(i1) 'field is already added
                                                    Exit For
                                                Else
                                                    ' The dictionary is used only as a set of accepted
                                                    ' names; its values are never read.
                                                    dictFieldOrder.Add(gsFieldName, "")
                                                End If
                                            Else
                                                vtFieldOrder.RemoveRecord(i1) 'prevent to select non editable fields
                                                Exit For
                                            End If

                                    End Select
                                End With
                            Else
                                vtFieldOrder.RemoveRecord(i1) 'remove non existing fields
                                Exit For
                            End If
                        Next

                        ' The output field collection is filled by walking the input fields in
                        ' their own order and keeping the editable, non-geometry ones whose names
                        ' were accepted. If the input holds A then B and the table lists B then A,
                        ' the collection still gets A then B.
                        Dim cNewFieldEdits As IFieldsEdit = New ESRI.ArcGIS.Geodatabase.FieldsClass()
                        If Not newFields Is Nothing Then
                            Dim jj As Integer = 0
                            ' A field collection with zero fields ends the loop at once and leaves
                            ' cNewFieldEdits empty.
                            Do Until jj = newFields.FieldCount
                                fld = newFields.Field(jj)
                                If fld.Type <> ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeGeometry Then
                                    If fld.Editable Then
                                        gsFieldName = fld.Name
                                        If dictFieldOrder.ContainsKey(gsFieldName) Then
                                            cNewFieldEdits.AddField(fld)
                                        End If
                                    End If
                                End If
                                jj += 1
                            Loop
                        End If
                        Dim savedFields As IFields = Nothing
                        ' The geodatabase kind is compared with two looked-up strings to pick the
                        ' shapefile or the geodatabase conversion; any other value puts an error
                        ' on the field order parameter and ends the loop without touching the
                        ' output.
                        Select Case sOutDSName
                            Case ET.LanguageFile.GetString(41110)
                                savedFields = DatasetPaths.ShapefileFields(cNewFieldEdits)
                            Case ET.LanguageFile.GetString(41129)
                                savedFields = DatasetPaths.GeodatabaseFields(cNewFieldEdits)
                            Case Else
                                message.ReplaceError(i, 2, parameter.DisplayName & ET.LanguageFile.GetString(68409))
                                Exit For
                        End Select
                        If Not savedFields Is Nothing Then
                            ' When the chosen conversion returns Nothing, newFields keeps the full
                            ' clone of the input fields instead of the filtered set.
                            newFields = savedFields
                        End If
                        'Need to set the fields after re-arranging the fields.
                        Dim tempVar As IClone = oDataset
                        ' The output value is cloned, given the input's shape type and the new
                        ' fields, and then packed back into the output parameter, so the dialog
                        ' shows the planned schema.
                        Dim newdataset As IDEDataset = CType(tempVar.Clone(), IDEDataset)
                        Dim newFC As IDEFeatureClass = CType(newdataset, IDEFeatureClass)
                        newFC.ShapeType = pDeDataset.ShapeType
                        Dim newDE As IDETable = CType(newFC, IDETable)
                        newDE.Fields = newFields
                        oDataset = CType(newDE, IGPValue)

                        m_GPUtilities.PackGPValue(oDataset, gpOutDataset)

                    End If

                Next
                Return message
            Catch
                ' Any exception during validation becomes a single error that includes
                ' Err.Description, and the messages built so far are still returned.
                message.AddError(2, ET.LanguageFile.GetString(67432) & Err.Description & ET.LanguageFile.GetString(67439))
                Return message

            End Try

        End Function

        Private Sub IGPFunction_Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute
            ' Filled by DecodeFeatureLayer from the input layer value and then handed to
            ' OrderFields.
            Dim pFeatClass As IFeatureClass = Nothing

            Try
                ' A fresh core object is created for each run, independent of the one made during
                ' the licence check.
                m_ETGW = New etgw_100_92.ETGW_CoreClass()

                ' Get the parameters and put them in appropriate variables
                Dim m_paramarray As ESRI.ArcGIS.esriSystem.IArray = paramvalues

                ' Retrieve Layer_Dataset parameter
                Dim parameter As IGPParameter = m_paramarray.Element(0)
                ' Each parameter value may arrive wrapped in a variable, such as a ModelBuilder
                ' variable, so it is unpacked before it is read.
                m_value = parameter.Value

                ' Extract the value from the variable if necessary
                Dim gpVariable As IGPVariable = TryCast(m_value, IGPVariable)
                If Not gpVariable Is Nothing Then
                    m_value = m_GPUtilities.UnpackGPValue(m_value)
                End If

                Dim pQueryFilter As IQueryFilter = Nothing
                m_GPUtilities.DecodeFeatureLayer(m_value, pFeatClass, pQueryFilter)

                ' Retrieve the output features name
                parameter = m_paramarray.Element(1)
                m_value = parameter.Value

                ' Extract the value from the variable if necessary
                gpVariable = TryCast(m_value, IGPVariable)
                If Not gpVariable Is Nothing Then
                    m_value = m_GPUtilities.UnpackGPValue(m_value)
                End If

                ' The output path text is used both in the overwrite messages and as the target
                ' passed to OrderFields.
                Dim outputFeatures As String = m_value.GetAsText

                ' Check if parameters should be overwritten
                Dim gp As IGeoProcessorSettings = CType(envMgr, IGeoProcessorSettings)

                ' An existing output is deleted only when Overwrite Output is on; otherwise an
                ' error is added and the tool stops.
                If m_GPUtilities.Exists(m_value) Then
                    If gp.OverwriteOutput Then
                        message.AddWarning(outputFeatures & ET.LanguageFile.GetString(68571))
                        ' The existing output is deleted before OrderFields runs, so a failure
                        ' later in the run leaves no output at all.
                        m_GPUtilities.Delete(m_value)
                    Else
                        message.AddError(2, outputFeatures & ET.LanguageFile.GetString(68634))
                        Exit Sub
                    End If
                End If

                'Field Order
                parameter = m_paramarray.Element(2)
                m_value = parameter.Value
                Dim gpvTableFieldOrder As IGPVariable = TryCast(m_value, IGPVariable)
                If Not gpvTableFieldOrder Is Nothing Then
                    m_value = m_GPUtilities.UnpackGPValue(m_value)
                End If
                ' Late-bound object created from a ProgID string; it must support Exists and Add,
                ' which collect each distinct field name once with the value 1, in the order the
                ' table lists them.
                Dim oFields As Object = CreateObject(ET.LanguageFile.GetString(77370))
                Dim vtFieldOrder As IGPValueTable = m_value
                Dim svFieldOrder As IGPValue
                ' Empty records are ignored and duplicate names are kept only once. Example:
                ' records B, empty, A, B give the collection B then A.
                For i As Integer = 0 To vtFieldOrder.RecordCount - 1
                    svFieldOrder = vtFieldOrder.GetValue(i, 0)
                    If Not svFieldOrder.IsEmpty Then
                        Dim sFieldOrder As String = svFieldOrder.GetAsText
                        If Not oFields.Exists(sFieldOrder) Then oFields.Add(sFieldOrder, 1)
                    End If
                Next
                'Execute Order fields
                Dim sMessage As String = String.Empty
                ' OrderFields returns the new feature class; Nothing is reported as an error, with
                ' the text in sMessage appended.
                Dim pOutputFC As IFeatureClass = m_ETGW.OrderFields(pFeatClass, outputFeatures, oFields, sMessage)
                If pOutputFC Is Nothing Then
                    message.AddError(2, ET.LanguageFile.GetString(77431) & sMessage)
                    Exit Sub
                End If
            Catch
                ' Any exception during the run becomes one error that includes Err.Description; no
                ' partial output is removed here.
                message.AddError(2, ET.LanguageFile.GetString(77508) & Err.Description)

            End Try

        End Sub

    End Class
End Namespace
