' Defines a geoprocessing tool that generalizes the polygons of an input feature layer into a new
' output feature class, using a simplification distance. ParameterInfo defines three parameters at
' fixed positions: 0 is the input layer, 1 the output feature class and 2 the distance. Validate
' and Execute both rely on those indices. Validate cleans the input path, derives the output's
' schema from the input's fields and rejects a negative distance. Execute unpacks the same three
' values, handles an existing output according to the overwrite setting and hands the work to the
' core object's GeneralizePolygons.
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.esriSystem
Imports etgw_100_92


Namespace RaldeLia
    ''' <summary>
    ''' Summary description for LORBEVANGeneralizePolygons.
    ''' </summary>
    Public Class LORBEVANGeneralizePolygons
        Implements IGPFunction
#Region "Class Variables"
        ''' <summary>
        ''' m_value is scratch for whichever parameter is being handled. m_paramvalues holds the
        ''' definitions that Validate caches; Execute reads a local of the same name.
        ''' </summary>
        Private m_value As IGPValue
        Private m_paramvalues As IArray
        ''' <summary>
        ''' Shared by Validate and Execute to unpack, pack, decode and check the existence of
        ''' parameter values.
        ''' </summary>
        Private m_gpUtilities As IGPUtilities = New GPUtilitiesClass
        ''' <summary>
        ''' Core object that is created anew in IsLicensed and again at the start of Execute;
        ''' Execute calls GeneralizePolygons on it.
        ''' </summary>
        Private GPSDE As ETGW_Core
#End Region

        Private ReadOnly Property DisplayName1() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
            Get
                ' Like the other text properties, the display name is a Translate lookup by number
                ' rather than a literal.
                Return Translate(28987)
            End Get
        End Property

        Private ReadOnly Property FullName() As IName Implements IGPFunction.FullName
            Get
                Return CType(GPS_SystemTools.ET_SystemTools_FullName(77), IName)
            End Get
        End Property

        Private ReadOnly Property HelpContext() As Integer Implements IGPFunction.HelpContext
            Get
                Return 6040
            End Get
        End Property

        Private ReadOnly Property HelpFile() As String Implements IGPFunction.HelpFile
            Get
                ' The help file path is the toolbox directory joined directly to a translated file
                ' name, so the translated part must carry any separator it needs.
                Return LORBEVAN.ToolboxObj.Info.DirectoryPath & Translate(46447)
            End Get
        End Property

        Private ReadOnly Property MetadataFile() As String Implements IGPFunction.MetadataFile
            Get
                Return Translate(100238)
            End Get
        End Property

        Private ReadOnly Property Name() As String Implements IGPFunction.Name
            Get
                Return Translate(4714)
            End Get
        End Property

        Private ReadOnly Property DialogCLSID() As UID Implements IGPFunction.DialogCLSID
            Get
                ' Returning Nothing lets the geoprocessing framework use its default dialog for
                ' the tool.
                Return Nothing
            End Get
        End Property

        Private Function GetRenderer(ByVal pParam As IGPParameter) As Object Implements IGPFunction.GetRenderer
            ' Nothing leaves the rendering of every parameter to the framework's default.
            Return Nothing
        End Function

        Private Function IsLicensed() As Boolean Implements IGPFunction.IsLicensed
            ' A fresh core object replaces any earlier one in the shared field each time licensing
            ' is checked.
            GPSDE = New ETGW_CoreClass
            With GPSDE
                ' The tool counts as licensed only when the check returns exactly 101; any other
                ' result disables it.
                If .ET_Torbi(552988) = 101 Then
                    Return True
                Else
                    Return False
                End If
            End With
        End Function

        Private ReadOnly Property ParameterInfo() As IArray Implements IGPFunction.ParameterInfo
            Get
                ' Any failure while building the parameters makes the property return Nothing
                ' rather than a partial array.
                Try
                    '---------------------------------------------------
                    Dim parameterArray As IArray = New ESRI.ArcGIS.esriSystem.Array
                    Dim parameter As IGPParameterEdit = New GPParameter
                    '---------------------------------------------------
                    ' 0 Input Feature Layer
                    Dim fcDomain1 As IGPFeatureClassDomain = New GPFeatureClassDomain
                    ' Restricting the domain to polygon geometry means only polygon layers are
                    ' accepted as input.
                    fcDomain1.AddType(esriGeometryType.esriGeometryPolygon)
                    parameter.DataType = New GPFeatureLayerType
                    parameter.Domain = CType(fcDomain1, IGPDomain)
                    parameter.Value = New GPFeatureLayer
                    parameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    parameter.DisplayName = Translate(67215)
                    parameter.Name = Translate(67242)
                    parameter.Enabled = True
                    parameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                    ' The order of the Add calls fixes each parameter's index; Validate and
                    ' Execute read them as 0, 1 and 2, so reordering here breaks both.
                    parameterArray.Add(parameter)


                    ' 1 Output Polygon Dataset
                    parameter = New GPParameter
                    ' Output Feature Class
                    parameter.DataType = New DEFeatureClassType
                    ' This DEFeatureClass value is the slot that Validate later replaces with a
                    ' clone carrying the derived schema.
                    parameter.Value = New DEFeatureClass
                    parameter.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                    parameter.DisplayName = Translate(67611)
                    parameter.Name = Translate(67652)
                    parameter.Enabled = True
                    parameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                    parameterArray.Add(parameter)

                    ' 2 Simplificiation Distance
                    parameter = New GPParameter
                    parameter.DataType = New GPDoubleType
                    ' The distance is held as a double; Validate rejects values below zero, so
                    ' zero passes.
                    parameter.Value = New GPDouble
                    parameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    parameter.DisplayName = Translate(100293)
                    parameter.Name = Translate(100334)
                    parameter.Enabled = True
                    parameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                    parameterArray.Add(parameter)

                    Return parameterArray
                Catch
                    Return Nothing
                End Try
            End Get
        End Property

        Private Function Validate(ByVal paramvalues As IArray, ByVal updateValues As Boolean, ByVal envMgr As IGPEnvironmentManager) As IGPMessages Implements IGPFunction.Validate
            '----------------------
            Dim dt As IGPDataType
            Dim ClName As IGPDomain
            Dim gpMsg As IGPMessage
            Dim outFC As IFeatureClass = Nothing
            Dim gpMessages As IGPMessages = New GPMessages
            '----------------------------
            Dim inPoly, outPoly As IGPParameter
            Try
                '----------------------
                Dim pValueTableTemp As IDETable
                Dim field As IFieldEdit
                Dim fldIndex As Long
                Dim pClone As IClone
                Dim shapename As IGPValue
                '-----------------------------
                If m_paramvalues Is Nothing Then
                    ' The definitions are built on the first call and kept, so later calls give
                    ' InternalValidate the same reference parameters.
                    m_paramvalues = ParameterInfo
                End If
                ' InternalValidate checks the user's values against the definitions and yields one
                ' message per parameter index; the loop below may replace those messages with its
                ' own errors.
                gpMessages = m_gpUtilities.InternalValidate(m_paramvalues, paramvalues, updateValues, True, envMgr)

                For pIndex As Integer = 0 To m_paramvalues.Count - 1
                    inPoly = CType(m_paramvalues.Element(pIndex), IGPParameter)
                    dt = inPoly.DataType
                    ClName = inPoly.Domain
                    outPoly = CType(paramvalues.Element(pIndex), IGPParameter)
                    m_value = m_gpUtilities.UnpackGPValue(outPoly)
                    gpMsg = gpMessages.GetMessage(pIndex)
                    ' Empty values are skipped, so the custom checks run only after the user has
                    ' supplied something.
                    If Not m_value.IsEmpty Then
                        Select Case pIndex
                            Case 0 'Input Polygon:
                                If m_gpUtilities.Exists(m_value) Then
                                    Dim layerstr As String = m_value.GetAsText
                                    ' When the layer text contains the translated marker, it is
                                    ' reduced to a plain feature class path and written back into
                                    ' the unpacked value.
                                    If layerstr.Contains(Translate(41678)) Then
                                        layerstr = GPS_SystemTools.ET_SystemTools_GetCleanFeatureClassPath(layerstr)
                                        Dim GPVALUESTr As ESRI.ArcGIS.Geodatabase.IGPMessage = m_value.SetAsText(layerstr)
                                    End If
                                End If
                            Case 1 'Output Polygon:
                                '---------------------------------
                                Dim PolyOP As String = m_value.GetAsText
                                If PolyOP.Contains(Translate(41678)) Then
                                    PolyOP = GPS_SystemTools.ET_SystemTools_GetCleanFeatureClassPath(PolyOP)
                                End If
                                '--------------------------------------
                                Dim fName As String = GPS_SystemTools.ET_SystemTools_GetBaseName_File(PolyOP)
                                ' Without a base name there is nothing to build a schema for, so
                                ' the jump skips the rest of this case.
                                If fName = String.Empty Then
                                    GoTo FunctionNameContinue
                                End If
                                Dim IpvdGeo As IGPParameter = CType(paramvalues.Element(0), IGPParameter)
                                shapename = m_gpUtilities.UnpackGPValue(IpvdGeo)
                                ' The output schema comes from the input's data element; if the
                                ' input cannot be decoded as a table, Exit For ends the loop and
                                ' the distance is not checked in this pass.
                                pValueTableTemp = m_gpUtilities.DecodeDETable(shapename)
                                If pValueTableTemp Is Nothing Then
                                    Exit For
                                End If
                                Dim pDeFC As IDEFeatureClass = CType(pValueTableTemp, IDEFeatureClass)
                                Dim inPolyFs As IFieldsEdit = CType(pValueTableTemp.Fields, IFieldsEdit)
                                pClone = CType(inPolyFs, IClone)
                                ' The fields are cloned so that adding a field for the output
                                ' leaves the input's field set untouched.
                                Dim InpClone As IFieldsEdit = CType(pClone.Clone, IFieldsEdit)

                                Dim InpClonef As IFields = Nothing
                                ' The output base name selects which helper reshapes the cloned
                                ' fields: one translated name maps to the polygon helper and the
                                ' other to the polyline helper. Any other name is an error that
                                ' also ends the loop.
                                Select Case fName
                                    Case Translate(41110)
                                        InpClonef = InpClone
                                        InpClonef = GPS_SystemTools.ET_SystemTools_IFieldsFromPolygon(InpClonef)

                                    Case Translate(41129)
                                        InpClonef = InpClone
                                        InpClonef = GPS_SystemTools.ET_SystemTools_IFieldsFromPolyline(InpClonef)
                                    Case Else
                                        gpMessages.ReplaceError(pIndex, 2, inPoly.DisplayName & Translate(68409))
                                        Exit For
                                End Select
                                ' If the helper returns Nothing, the plain clone of the input
                                ' fields is kept.
                                If Not InpClonef Is Nothing Then
                                    InpClone = CType(InpClonef, IFieldsEdit)
                                End If

                                ' FindField returns -1 when the field is absent, and only then is
                                ' an integer field with the translated name appended, so the
                                ' output schema holds it once.
                                fldIndex = InpClone.FindField(Translate(69028))
                                If fldIndex = -1 Then
                                    field = New Field
                                    field.Name = Translate(69028)
                                    field.Type = esriFieldType.esriFieldTypeInteger
                                    InpClone.AddField(field)
                                End If

                                pClone = CType(m_value, IClone)
                                ' The user's output value is cloned, given the input's shape type
                                ' and the new fields, then packed back into the output parameter
                                ' so the framework sees the expected schema before execution.
                                Dim CloneGPVaArray As IGPValue = CType(pClone.Clone, IGPValue)
                                Dim InpDeFC As IDEFeatureClass = CType(CloneGPVaArray, IDEFeatureClass)
                                InpDeFC.ShapeType = pDeFC.ShapeType
                                pValueTableTemp = CType(InpDeFC, IDETable)
                                pValueTableTemp.Fields = InpClone

                                CloneGPVaArray = CType(pValueTableTemp, IGPValue)
                                m_gpUtilities.PackGPValue(CloneGPVaArray, outPoly)
FunctionNameContinue:
                            Case 2 'Simplificiation Distance:
                                ' CType converts the text to a Double; text that is not a number
                                ' throws and lands in the Catch, which reports the error
                                ' description.
                                Dim OGLSN As Double = CType(m_value.GetAsText, Double)
                                If OGLSN < 0 Then
                                    gpMessages.ReplaceError(pIndex, 2, inPoly.DisplayName & Translate(72892))
                                End If
                        End Select
                    End If
                Next
                Return gpMessages
            Catch
                ' Any exception during validation becomes one error message that wraps its
                ' description between two translated strings.
                gpMessages.AddError(2, Translate(67432) & Err.Description & Translate(67439))

                Return gpMessages
            End Try
        End Function

        Private Sub Execute(ByVal paramvalues As IArray, ByVal trackcancel As ITrackCancel, ByVal envMgr As IGPEnvironmentManager, ByVal message As IGPMessages) Implements IGPFunction.Execute
            Dim outFC As IFeatureClass = Nothing
            Try
                GPSDE = New ETGW_CoreClass
                ' This local shadows the field, so Execute works on the values passed in and not
                ' on the cached definitions.
                Dim m_paramvalues As IArray = paramvalues
                ' Holds the value of the current parameter 
                ' Get the input polygon
                Dim ipvd As IGPParameter = CType(m_paramvalues.Element(0), IGPParameter)
                m_value = ipvd.Value

                ' Check if the incoming parameter value is a variable.  If so, then get the underlying GPValue
                Dim gpVariable As IGPVariable = TryCast(m_value, IGPVariable)

                If gpVariable IsNot Nothing Then
                    ' A model variable wraps the real value, and unpacking yields the layer or
                    ' path underneath; the same step repeats for the output and the distance.
                    m_value = m_gpUtilities.UnpackGPValue(m_value)
                End If

                Dim pQueryFilter As IQueryFilter = Nothing
                ' DecodeFeatureLayer fills outFC with the input layer's feature class and
                ' pQueryFilter with its filter; despite its name, outFC is the input passed to
                ' GeneralizePolygons.
                m_gpUtilities.DecodeFeatureLayer(m_value, outFC, pQueryFilter)

                ipvd = CType(m_paramvalues.Element(1), IGPParameter)
                m_value = ipvd.Value
                '''Output Polygon 
                Dim pCloneGpVariable As IGPVariable = TryCast(m_value, IGPVariable)
                If pCloneGpVariable IsNot Nothing Then
                    m_value = m_gpUtilities.UnpackGPValue(m_value)
                End If
                Dim FCName As String
                ' FCName holds the output path text, which is used in messages and as the target
                ' name for GeneralizePolygons.
                FCName = m_value.GetAsText

                ' Output Polygon dataset
                Dim pGeoProcessorsettings As IGeoProcessorSettings = CType(envMgr, IGeoProcessorSettings)
                ' An existing output is deleted with a warning when the environment allows
                ' overwriting; otherwise the tool reports an error and stops before any work.
                If m_gpUtilities.Exists(m_value) Then
                    If pGeoProcessorsettings.OverwriteOutput Then
                        message.AddWarning(FCName & Translate(68571))
                        m_gpUtilities.Delete(m_value)
                    Else
                        message.AddError(2, FCName & Translate(68634))
                        Exit Sub
                    End If
                End If


                ipvd = CType(m_paramvalues.Element(2), IGPParameter)
                m_value = ipvd.Value
                '''Simplificiation Distance
                Dim pCloneGpVariable1 As IGPVariable = TryCast(m_value, IGPVariable)
                If pCloneGpVariable1 IsNot Nothing Then
                    m_value = m_gpUtilities.UnpackGPValue(m_value)

                End If
                ' Unlike Validate, this step applies no range check; text that is not numeric
                ' throws into the Catch.
                Dim Simplificiation As Double = CType(m_value.GetAsText, Double)
                Dim inpf As String = String.Empty
                ' inpf starts empty, and its contents are appended to the error when
                ' GeneralizePolygons returns Nothing, so a null result is the failure signal.
                Dim ret As IFeatureClass = GPSDE.GeneralizePolygons(outFC, FCName, Simplificiation, inpf)
                If ret Is Nothing Then
                    message.AddError(2, Translate(96503) & inpf)
                    Exit Sub
                End If

            Catch
                ' Any exception during execution is reported as a single error carrying its
                ' description.
                message.AddError(2, Translate(96586) & Err.Description)
            End Try
        End Sub
    End Class
End Namespace
