' Registers an ArcGIS geoprocessing tool that reads a polyline, polygon or multipoint feature
' layer and writes a new polygon feature class through ETGW_Core.FeaturesToEnvelopes.
' ParameterInfo defines the two parameters by position, and both Validate and Execute depend on
' that order: index 0 is the input layer and index 1 is the output. Validate normalizes paths and
' predicts the output schema. It clones the input fields, reshapes them for the output format,
' adds two double fields, and packs that schema back into the output parameter. Execute unpacks
' both values, applies the overwrite setting and hands the work to the core library.
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing
Imports etgw_100_92
Imports RaldeLia.ModVelriVan
Imports RaldeLia.ModUtilFunctions

Namespace RaldeLia

    Public Class LORBEVANFeaturesToEnvelopes
        Implements IGPFunction
        ''' <summary>
        ''' Scratch value shared by Validate and Execute; each overwrites it per parameter, so it
        ''' holds only the last value unpacked.
        ''' </summary>
        Private m_value As IGPValue
        ''' <summary>
        ''' Parameter template cached by the first Validate call and reused afterwards; Execute uses
        ''' its own local array instead.
        ''' </summary>
        Private m_paramvalues As IArray
        Private m_gputils As ESRI.ArcGIS.Geoprocessing.GPUtilities
        ''' <summary>
        ''' Recreated by IsLicensed and by each Execute call, so no core state carries over between
        ''' runs.
        ''' </summary>
        Private m_etgw_core As ETGW_Core

        Sub New()
            m_gputils = New GPUtilities
        End Sub

        Public ReadOnly Property DisplayName() As String Implements IGPFunction.DisplayName
            Get
                Return StringTable.GetString(27399)
            End Get
        End Property

        Public ReadOnly Property FullName() As IName Implements IGPFunction.FullName
            Get
                Return GetGPFunctionName(73)
            End Get
        End Property

        Public ReadOnly Property HelpContext() As Integer Implements IGPFunction.HelpContext
            Get
                Return 6080
            End Get
        End Property

        Public ReadOnly Property HelpFile() As String Implements IGPFunction.HelpFile
            Get
                ' The help file path is built relative to the directory the application runs from.
                Return My.Application.Info.DirectoryPath & StringTable.GetString(46447)
            End Get
        End Property

        Public ReadOnly Property MetadataFile() As String Implements IGPFunction.MetadataFile
            Get
                Return StringTable.GetString(89132)
            End Get
        End Property

        Public ReadOnly Property Name() As String Implements IGPFunction.Name
            Get
                Return StringTable.GetString(4510)
            End Get
        End Property

        Public ReadOnly Property DialogCLSID() As UID Implements IGPFunction.DialogCLSID
            Get
                Return Nothing
            End Get
        End Property

        Public Function GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements IGPFunction.GetRenderer
            Return Nothing
        End Function

        Public Function IsLicensed() As Boolean Implements IGPFunction.IsLicensed
            m_etgw_core = New ETGW_Core
            ' The tool reports itself licensed only when the core check returns exactly 101; every
            ' other return value disables it.
            If m_etgw_core.ET_Torbi(552988) <> 101 Then
                Return False
            End If
            Return True
        End Function


        ''' <summary>
        ''' Builds the parameter list fresh on each access; if any step throws, the property returns
        ''' Nothing instead of a partial array.
        ''' </summary>
        Public ReadOnly Property ParameterInfo() As IArray Implements IGPFunction.ParameterInfo
            Get
                Try
                    Dim _IArray As IArray = New ESRI.ArcGIS.esriSystem.Array
                    Dim _IGPParameterEdit As IGPParameterEdit
                    Dim _IGPFeatureClassDomain As IGPFeatureClassDomain
                    ' Data Type First
                    _IGPParameterEdit = New GPParameter
                    ' The domain limits the input to these three geometry types, so point layers
                    ' are rejected at validation.
                    _IGPFeatureClassDomain = New GPFeatureClassDomain
                    _IGPFeatureClassDomain.AddType(esriGeometryType.esriGeometryPolyline)
                    _IGPFeatureClassDomain.AddType(esriGeometryType.esriGeometryPolygon)
                    _IGPFeatureClassDomain.AddType(esriGeometryType.esriGeometryMultipoint)
                    _IGPParameterEdit.DataType = New GPFeatureLayerType
                    _IGPParameterEdit.Domain = _IGPFeatureClassDomain
                    _IGPParameterEdit.Value = New GPFeatureLayer
                    _IGPParameterEdit.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    _IGPParameterEdit.DisplayName = StringTable.GetString(67215)
                    _IGPParameterEdit.Name = StringTable.GetString(67242)
                    _IGPParameterEdit.Enabled = True
                    _IGPParameterEdit.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                    _IArray.Add(_IGPParameterEdit)

                    ' Second parameter: the required output feature class, given as a data element
                    ' whose schema Validate fills in.
                    _IGPParameterEdit = New GPParameter
                    _IGPParameterEdit.DataType = New DEFeatureClassType
                    _IGPParameterEdit.Value = New DEFeatureClass
                    _IGPParameterEdit.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                    _IGPParameterEdit.DisplayName = StringTable.GetString(67611)
                    _IGPParameterEdit.Name = StringTable.GetString(67652)
                    _IGPParameterEdit.Enabled = True
                    _IGPParameterEdit.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                    _IArray.Add(_IGPParameterEdit)

                    Return _IArray
                Catch ex As Exception
                    Return Nothing
                End Try
            End Get
        End Property

        ''' <summary>
        ''' Runs the framework's standard checks first, then walks the parameters in the same order
        ''' as ParameterInfo, so the message at index i belongs to parameter i.
        ''' </summary>
        Function Validate(ByVal paramvalues As IArray, ByVal updateValues As Boolean, ByVal envMgr As IGPEnvironmentManager) As IGPMessages Implements IGPFunction.Validate
            Dim i As Integer
            Dim _IGPMessage As IGPMessage
            Dim _IFeatureClass As IFeatureClass = Nothing
            Dim _IGPParameter As IGPParameter
            Dim _IGPParameter2 As IGPParameter
            Dim _IGPParameter3 As IGPParameter
            Dim _IDETable As IDETable
            Dim _IFieldsEdit As IFieldsEdit
            Dim _IClone As IClone
            Dim _IFieldsEdit2 As IFieldsEdit
            Dim _IFields As IFields
            Dim _IFields2 As IFields
            Dim _IField As IFieldEdit
            Dim _lngIndex As Long
            Dim _IDEFeatureClass As IDEFeatureClass
            Dim _IGPValue As IGPValue
            Dim _IGPValue2 As IGPValue
            Dim _IDEFeatureClass2 As IDEFeatureClass
            Dim _field As String
            Dim _strValue As String
            Dim _strFormat As String

            Dim _IGPMessages As IGPMessages = New GPMessages
            Try
                If m_paramvalues Is Nothing Then m_paramvalues = ParameterInfo
                ' InternalValidate returns one message per parameter; later steps replace or
                ' extend these rather than creating new ones.
                _IGPMessages = m_gputils.InternalValidate(m_paramvalues, paramvalues, updateValues, True, envMgr)

                For i = 0 To m_paramvalues.Count - 1
                    _IGPParameter = m_paramvalues.Element(i)
                    _IGPParameter2 = paramvalues.Element(i)
                    m_value = m_gputils.UnpackGPValue(_IGPParameter2)
                    _IGPMessage = _IGPMessages.GetMessage(i)
                    ' Empty parameters are left to the standard checks, so an unset output leaves
                    ' the schema untouched.
                    If m_value.IsEmpty() Then Continue For

                    If i = 0 Then
                        If m_gputils.Exists(m_value) Then
                            _strValue = m_value.GetAsText()
                            ' An existing input path containing the marker string is normalized
                            ' and written back, so later steps see the normalized form.
                            If _strValue.Contains(StringTable.GetString(41678)) Then
                                _strValue = NormalizePath(_strValue)
                                m_value.SetAsText(_strValue)
                            End If
                        End If
                    ElseIf i = 1 Then
                        ' The normalized output path is used only to choose the format; the
                        ' parameter text itself is not rewritten.
                        _field = m_value.GetAsText()
                        If _field.Contains(StringTable.GetString(41678)) Then
                            _field = NormalizePath(_field)
                        End If
                        _strFormat = GetOutputFormat(_field)
                        ' An empty format means no schema is derived, and the output parameter
                        ' keeps whatever value it had.
                        If _strFormat <> String.Empty Then
                            _IGPParameter3 = paramvalues.Element(0)
                            _IGPValue = m_gputils.UnpackGPValue(_IGPParameter3)
                            _IDETable = m_gputils.DecodeDETable(_IGPValue)
                            ' Without a decodable input table there is no schema to copy, so
                            ' validation stops with the messages gathered so far.
                            If _IDETable Is Nothing Then Return _IGPMessages

                            _IDEFeatureClass2 = _IDETable
                            _IFieldsEdit = _IDETable.Fields
                            _IClone = _IFieldsEdit
                            ' Works on a clone of the input fields so that edits made for the
                            ' output do not alter the input parameter's schema.
                            _IFieldsEdit2 = _IClone.Clone()
                            _IFields = Nothing
                            ' Each recognized format gets its own field adjustment; any other
                            ' non-empty format replaces this parameter's message with an error
                            ' built from its display name and ends validation.
                            If _strFormat = StringTable.GetString(41110) Then
                                _IFields2 = _IFieldsEdit2
                                _IFields = FieldsForFirstFormat(_IFields2)
                            ElseIf _strFormat = StringTable.GetString(41129) Then
                                _IFields2 = _IFieldsEdit2
                                _IFields = FieldsForSecondFormat(_IFields2)
                            Else
                                _IGPMessages.ReplaceError(i, 2, _IGPParameter.DisplayName & StringTable.GetString(68409))
                                Return _IGPMessages
                            End If
                            ' If the format helper returns Nothing, the unadjusted clone is kept.
                            If _IFields IsNot Nothing Then _IFieldsEdit2 = _IFields

                            ' FindField returns -1 when the name is absent, and only then is the
                            ' double field appended; a field already found at, say, index 3 is
                            ' kept as is and never duplicated.
                            _lngIndex = _IFieldsEdit2.FindField(StringTable.GetString(74555))
                            If _lngIndex = -1 Then
                                _IField = New Field
                                _IField.Name = StringTable.GetString(74555)
                                _IField.Type = esriFieldType.esriFieldTypeDouble
                                _IFieldsEdit2.AddField(_IField)
                            End If
                            _lngIndex = _IFieldsEdit2.FindField(StringTable.GetString(89189))
                            If _lngIndex = -1 Then
                                _IField = New Field
                                _IField.Name = StringTable.GetString(89189)
                                _IField.Type = esriFieldType.esriFieldTypeDouble
                                _IFieldsEdit2.AddField(_IField)
                            End If

                            ' The output value is cloned before editing, given polygon shape type
                            ' and the derived fields, then packed into the output parameter so the
                            ' framework shows the predicted schema.
                            _IClone = m_value
                            _IGPValue2 = _IClone.Clone()
                            _IDEFeatureClass = _IGPValue2
                            _IDEFeatureClass.ShapeType = esriGeometryType.esriGeometryPolygon
                            _IDETable = _IDEFeatureClass
                            _IDETable.Fields = _IFieldsEdit2
                            _IGPValue2 = _IDETable
                            m_gputils.PackGPValue(_IGPValue2, _IGPParameter2)
                        End If
                    End If
                Next

                Return _IGPMessages
            Catch ex As Exception
                ' Any exception becomes a single error message carrying the runtime error
                ' description between two table strings.
                _IGPMessages.AddError(2, StringTable.GetString(67432) & Err.Description & StringTable.GetString(67439))
                Return _IGPMessages
            End Try
        End Function

        ''' <summary>
        ''' Expects the two parameters in ParameterInfo order and reports every failure through
        ''' message rather than throwing.
        ''' </summary>
        Sub Execute(ByVal paramvalues As IArray, ByVal trackcancel As ITrackCancel, ByVal envMgr As IGPEnvironmentManager, ByVal message As IGPMessages) Implements IGPFunction.Execute
            Dim _IQueryFilter As IQueryFilter = Nothing
            Dim _IFeatureClass As IFeatureClass = Nothing
            Dim _IFeatureClassOut As IFeatureClass

            Dim _IGPParameter As IGPParameter
            Dim _sOutFC As String
            Dim _IGPGeoProcessorSettings As IGeoProcessorSettings


            Dim _strMessage As String




            Try
                m_etgw_core = New ETGW_Core
                Dim m_paramvalues As IArray = paramvalues

                _IGPParameter = m_paramvalues.Element(0)
                m_value = _IGPParameter.Value
                ' Model variables wrap the real value, so they are unpacked before the layer is
                ' decoded.
                Dim _IGPVariable As IGPVariable = TryCast(m_value, IGPVariable)
                If _IGPVariable IsNot Nothing Then
                    m_value = m_gputils.UnpackGPValue(m_value)
                End If
                ' Fills the feature class and query filter by reference from the layer value.
                m_gputils.DecodeFeatureLayer(m_value, _IFeatureClass, _IQueryFilter)


                _IGPParameter = m_paramvalues.Element(1)
                m_value = _IGPParameter.Value
                Dim _IGPVariable2 As IGPVariable = TryCast(m_value, IGPVariable)
                If _IGPVariable2 IsNot Nothing Then
                    m_value = m_gputils.UnpackGPValue(m_value)
                End If
                ' The output location is passed to the core as text.
                _sOutFC = m_value.GetAsText()

                _IGPGeoProcessorSettings = envMgr

                ' When the output already exists, the overwrite environment setting decides what
                ' happens. With it on, the tool warns and deletes the old output; with it off, it
                ' reports an error and stops before calling the core.
                If m_gputils.Exists(m_value) Then
                    If _IGPGeoProcessorSettings.OverwriteOutput Then
                        message.AddWarning(_sOutFC & StringTable.GetString(68571))
                        m_gputils.Delete(m_value)
                    Else
                        message.AddError(2, _sOutFC & StringTable.GetString(68634))
                        Exit Sub
                    End If
                End If

                _strMessage = String.Empty

                ' The core creates the output at _sOutFC; a Nothing result means failure, and
                ' whatever text is in _strMessage afterwards is added to the error.
                _IFeatureClassOut = m_etgw_core.FeaturesToEnvelopes(_IFeatureClass, _sOutFC, _strMessage)

                If _IFeatureClassOut Is Nothing Then
                    message.AddError(2, StringTable.GetString(89206) & _strMessage)
                    Exit Sub
                End If

            Catch ex As Exception
                ' Unexpected exceptions end the run with one error holding the runtime error
                ' description.
                message.AddError(2, StringTable.GetString(89303) & Err.Description)
            End Try
        End Sub

    End Class

End Namespace
