' Registers a geoprocessing tool that densifies polyline features and hands the actual work to an
' ETGW_Core object. ParameterInfo defines four parameters in a fixed order: input polyline layer,
' output feature class, maximum distance and maximum deviation. The geoprocessing framework calls
' Validate as these values change, and calls Execute to run the tool. Validate shortens dataset
' paths to bare names and builds the output schema from the input's fields. Execute reads the same
' four values by index and passes them to DensifyPolylines, with IsLicensed and Execute each
' putting a new core instance into the shared FCore field.
Imports System
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Framework
Imports etgw_100_92

Namespace RaldeLia
''' <summary>
''' Implements IGPFunction so the class can run as a tool; every member is Private and is reached
''' only through the interface.
''' </summary>
Public Class LORBEVANDensify
    Implements IGPFunction

    ''' <summary>
    ''' Unpacked value of the parameter currently being checked in Validate; it is overwritten on
    ''' each pass of the loop.
    ''' </summary>
    Private m_gpParameterValue As IGPValue
    ''' <summary>
    ''' Parameter definitions from ParameterInfo, used in Validate as the reference set to compare
    ''' user values against.
    ''' </summary>
    Private m_paramvalues As IArray
    Private m_pGPUtils As GPUtilities
    ''' <summary>
    ''' Replaced by a new instance in IsLicensed and again at the start of Execute.
    ''' </summary>
    Private FCore As ETGW_Core

    Public Sub New()
        m_pGPUtils = New GPUtilities
    End Sub

    Private ReadOnly Property Category() As String Implements IGPFunction.DisplayName
        Get
            Return GPToolsCategory
        End Get
    End Property

    ''' <summary>
    ''' Returns the GPTools entry at index 12 as this tool's name object.
    ''' </summary>
    Private ReadOnly Property FullName() As IName Implements IGPFunction.FullName
        Get
            Dim i As Integer = 12
            Return GPTools(i)
        End Get
    End Property
    Private ReadOnly Property HelpContext() As Integer Implements IGPFunction.HelpContext
        Get
            Return 2170
        End Get
    End Property
    Private ReadOnly Property HelpFile() As String Implements IGPFunction.HelpFile
        Get
            ' The help path is the application folder with ReadmeFileStr appended directly, so
            ' ReadmeFileStr must supply any path separator.
            Return My.Application.Info.DirectoryPath & ReadmeFileStr
        End Get
    End Property
    Private ReadOnly Property MetadataFile() As String Implements IGPFunction.MetadataFile
        Get
            Return "DensifyPolylines.xml"
        End Get
    End Property
    Private ReadOnly Property Name() As String Implements IGPFunction.Name
        Get
            Return "DensifyPolylines"
        End Get
    End Property

    Private ReadOnly Property DialogCLSID() As UID Implements IGPFunction.DialogCLSID
        Get
            Return Nothing
        End Get
    End Property

    Private Function IGPFunction_GetRenderer(ByVal pParam As IGPParameter) As Object Implements IGPFunction.GetRenderer
        Return Nothing
    End Function

    ''' <summary>
    ''' The tool counts as licensed only when ET_Torbi on a new core returns exactly 101 for this
    ''' fixed argument; any other result reports it as unlicensed.
    ''' </summary>
    Private Function IGPFunction_IsLicensed() As Boolean Implements IGPFunction.IsLicensed
        FCore = New ETGW_Core
        If FCore.ET_Torbi(552988) = 101 Then
            Return True
        End If
        Return False
    End Function

    Private ReadOnly Property ParameterInfo() As IArray Implements IGPFunction.ParameterInfo
        Get
            Try
                ' The order of parameters here sets the indices 0 to 3 used in Validate and
                ' Execute, so inserting or reordering one means changing both methods.
                Dim array As IArray = New ArrayClass()

                ' Input FeatureClass
                Dim parameter As IGPParameterEdit = New GPParameterClass()
                ' The domain limits the input layer to polyline geometry.
                Dim dom As IGPFeatureClassDomain = New GPFeatureClassDomainClass()
                dom.AddType(esriGeometryType.esriGeometryPolyline)
                parameter.DataType = New GPFeatureLayerType
                parameter.Domain = CType(dom, IGPDomain)
                parameter.Value = New GPFeatureLayer
                parameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                parameter.DisplayName = "Input Feature class"
                parameter.Name = "in_features"
                parameter.Enabled = True
                parameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                array.Add(parameter)

                ' Output FC
                parameter = New GPParameterClass
                ' The output is described by a DEFeatureClass, whose shape type and fields
                ' Validate fills in.
                parameter.DataType = New DEFeatureClassTypeClass
                parameter.Value = New DEFeatureClassClass
                parameter.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                parameter.DisplayName = DefaultOutputName
                parameter.Name = "out_feature_class"
                parameter.Enabled = True
                parameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                array.Add(parameter)

                ' Max distance
                parameter = New GPParameterClass
                ' Both tolerances are plain doubles; the only range rule, no negative values, is
                ' enforced in Validate.
                parameter.DataType = New GPDoubleType
                parameter.Value = New GPDouble
                parameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                parameter.DisplayName = DensifyPolylinesMaxDistance
                parameter.Enabled = True
                parameter.Name = "max_distance"
                parameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                array.Add(parameter)

                ' Max deviation
                parameter = New GPParameterClass
                parameter.DataType = New GPDoubleType
                parameter.Value = New GPDouble
                parameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                parameter.DisplayName = DensifyPolylinesMaxDeviation
                parameter.Enabled = True
                parameter.Name = "max_deviation"
                parameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                array.Add(parameter)

                Return array
            Catch
                ' Any failure while building the parameters returns Nothing rather than a partial
                ' array.
                Return Nothing
            End Try
        End Get
    End Property
    ''' <summary>
    ''' Runs the framework's standard checks first, then adds checks for each parameter; the message
    ''' at index i belongs to parameter i, so errors are written back at the same index with
    ''' ReplaceError.
    ''' </summary>
    Private Function IGPFunction_Validate(ByVal paramvalues As IArray, ByVal updateValues As Boolean, ByVal envMgr As IGPEnvironmentManager) As IGPMessages Implements IGPFunction.Validate
        Dim LORBEVANMessages As IGPMessages = New GPMessagesClass
        Try
            ' Only the first call builds the definitions; later calls reuse them.
            If m_paramvalues Is Nothing Then m_paramvalues = Me.ParameterInfo
            LORBEVANMessages = m_pGPUtils.InternalValidate(m_paramvalues, paramvalues, updateValues, True, envMgr)
            Dim i As Integer
            For i = 0 To m_paramvalues.Count - 1
                Dim gpParam As IGPParameter = CType(m_paramvalues.Element(i), IGPParameter)
                Dim inParam As IGPParameter = CType(paramvalues.Element(i), IGPParameter)
                m_gpParameterValue = m_pGPUtils.UnpackGPValue(inParam)
                Dim LORBEVANMessage As IGPMessage
                LORBEVANMessage = LORBEVANMessages.GetMessage(i)
                ' Empty parameters are skipped, so the messages InternalValidate produced for them
                ' stay as they are.
                If Not (m_gpParameterValue.IsEmpty()) Then
                    Select Case i
                        Case 0
                            If (m_pGPUtils.Exists(m_gpParameterValue)) Then
                                ' Keeps only the name after the last backslash; for example,
                                ' C:\data\roads.shp becomes roads.shp.
                                Dim FCName As String = m_gpParameterValue.GetAsText : If FCName.Contains("\") Then FCName = IO.Path.GetFileName(FCName)
                                m_gpParameterValue.SetAsText(FCName)
                            Else
                                ' When the input does not exist, the loop stops, so the output
                                ' schema and the tolerance checks are not run on this pass.
                                Exit For
                            End If
                        Case 1
                            Dim ClasName As String = m_gpParameterValue.GetAsText : If ClasName.Contains("\") Then ClasName = IO.Path.GetFileName(ClasName)
                            ' The geometry type is derived from the output name; an empty result
                            ' skips schema building for the output.
                            Dim fctype As String = LCase(functions.DefineGeometryTypeString(ClasName))
                            If Not fctype = String.Empty Then
                                ' Reads the input layer's data element so its fields can be copied
                                ' into the output schema.
                                Dim pInputFClassExt As IGPParameterEdit3 = paramvalues.Element(0)
                                Dim pInputExtArray As IGPValue = m_pGPUtils.UnpackGPValue(pInputFClassExt)
                                Dim pInputDET As IDETable = m_pGPUtils.DecodeDETable(pInputExtArray)
                                ' If the input cannot be decoded as a table, the loop ends and the
                                ' tolerance checks are skipped.
                                If pInputDET Is Nothing Then Exit For
                                Dim pInputDEFC As IDEFeatureClass = pInputDET
                                Dim pFields As IFields
                                ' Works on a clone so that adding fields does not change the
                                ' input's own field set.
                                Dim pFieldsE As IFieldsEdit = DirectCast(pInputDET.Fields, IClone).Clone
                                Dim pOutFields As IFields = Nothing
                                Select Case fctype
                                    Case qrGeometryPoint : pOutFields = functions.CreateNewFields(pFieldsE)
                                    Case qrGeometryLine : pOutFields = functions.CreateNewPolyLineFields(pFieldsE)
                                    ' Any type other than point or line records an error on the
                                    ' output parameter and ends validation.
                                    Case Else : LORBEVANMessages.ReplaceError(i, esriGPMessageType.esriGPMessageTypeError, gpParam.DisplayName & TheInputExtWrongGeometry) : Exit For
                                End Select
                                ' Keeps the cloned input fields when the helper returned Nothing.
                                If Not pOutFields Is Nothing Then pFieldsE = pOutFields
                                ' Adds a text field named InfoTxt only when none exists, so
                                ' repeated validation does not add it twice.
                                Dim nInfI As Long = pFieldsE.FindField("InfoTxt")
                                If nInfI = -1 Then
                                    Dim InfoTxtF As IFieldEdit = New Field()
                                    InfoTxtF.Name = "InfoTxt"
                                    InfoTxtF.Type = esriFieldType.esriFieldTypeString
                                    pFieldsE.AddField(InfoTxtF)
                                End If
                                ' The output data element is cloned, given the polyline shape type
                                ' and the prepared fields, and then packed back into the parameter
                                ' so the framework sees the output schema.
                                Dim pInfoFExt As IGPValue = DirectCast(m_gpParameterValue, IClone).Clone
                                Dim pInfoFC As IDEFeatureClass = pInfoFExt
                                pInfoFC.ShapeType = esriGeometryType.esriGeometryPolyline
                                Dim pInfoTable As IDETable = pInfoFC
                                pInfoTable.Fields = pFieldsE
                                pInfoFExt = pInfoTable
                                m_pGPUtils.PackGPValue(pInfoFExt, inParam)
                            End If
                        Case 2
                            ' A negative maximum distance is an error, while zero is accepted;
                            ' non-numeric text makes CDbl throw and falls through to the Catch
                            ' below.
                            If CDbl(m_gpParameterValue.GetAsText) < 0 Then
                                LORBEVANMessages.ReplaceError(i, esriGPMessageType.esriGPMessageTypeError, gpParam.DisplayName & TheParamEmpty)
                            End If
                        Case 3
                            ' The maximum deviation follows the same rule: it must not be
                            ' negative.
                            If CDbl(m_gpParameterValue.GetAsText) < 0 Then
                                LORBEVANMessages.ReplaceError(i, esriGPMessageType.esriGPMessageTypeError, gpParam.DisplayName & TheParamEmpty)
                            End If
                    End Select
                End If
            Next
            Return CType(LORBEVANMessages, IGPMessages)
        Catch ex As Exception
            ' Reports the exception text between two fixed message parts and still returns the
            ' messages collected so far.
            LORBEVANMessages.AddError(2, CommonMessage1 & Err.Description & CommonMessage2)
            Return CType(LORBEVANMessages, IGPMessages)
        End Try
    End Function

    ''' <summary>
    ''' Reads the four parameters by index, handles an existing output before any work is done, and
    ''' then calls DensifyPolylines; errors are reported through message rather than thrown.
    ''' </summary>
    Private Sub IGPFunction_Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute
        Dim InputFeatureClass As IFeatureClass = Nothing

        Try
            FCore = New ETGW_Core
            ' A local variable that shadows the field of the same name, so Execute uses only the
            ' values it is given.
            Dim m_paramvalues As IArray = paramvalues
            Dim gpParam As IGPParameter
            Dim GPParamValue As IGPValue
            Dim GPVariable As IGPVariable

            ' Get the Input FeatureClass 
            gpParam = CType(m_paramvalues.Element(0), IGPParameter)
            GPParamValue = gpParam.Value
            GPVariable = TryCast(GPParamValue, IGPVariable)
            ' A value that is a variable is unpacked to the value it holds; a direct value is used
            ' as it is.
            If Not GPVariable Is Nothing Then GPParamValue = m_pGPUtils.UnpackGPValue(GPParamValue)
            Dim InputQueryFilter As IQueryFilter = Nothing
            ' Fills InputFeatureClass and InputQueryFilter from the layer value.
            m_pGPUtils.DecodeFeatureLayer(GPParamValue, InputFeatureClass, InputQueryFilter)

            ' Output FeatureClass
            gpParam = CType(m_paramvalues.Element(1), IGPParameter)
            GPParamValue = gpParam.Value
            GPVariable = TryCast(GPParamValue, IGPVariable)
            If Not GPVariable Is Nothing Then GPParamValue = m_pGPUtils.UnpackGPValue(GPParamValue)
            Dim FClassOut As String = GPParamValue.GetAsText
            Dim pGPEnvM As IGeoProcessorSettings = TryCast(envMgr, IGeoProcessorSettings)
            ' An existing output is deleted with a warning only when the overwrite setting is on;
            ' otherwise the tool stops with an error before densifying.
            If m_pGPUtils.Exists(GPParamValue) Then
                If pGPEnvM.OverwriteOutput Then
                    message.AddWarning(FClassOut & OutputFCExists)
                    m_pGPUtils.Delete(GPParamValue)
                Else
                    message.AddError(2, FClassOut & CommonMessage3)
                    Exit Sub
                End If
            End If

            ' Get distance
            gpParam = CType(m_paramvalues.Element(2), IGPParameter)
            GPParamValue = gpParam.Value
            GPVariable = TryCast(GPParamValue, IGPVariable)
            If Not GPVariable Is Nothing Then GPParamValue = m_pGPUtils.UnpackGPValue(GPParamValue)
            ' The value's text is converted implicitly to Double.
            Dim MaxDistance As Double = GPParamValue.GetAsText

            ' Get deviation
            gpParam = CType(m_paramvalues.Element(3), IGPParameter)
            GPParamValue = gpParam.Value
            GPVariable = TryCast(GPParamValue, IGPVariable)
            If Not GPVariable Is Nothing Then GPParamValue = m_pGPUtils.UnpackGPValue(GPParamValue)
            Dim MaxDeviation As Double = GPParamValue.GetAsText

            ' Starts empty and is appended to the error text if densifying fails.
            Dim coordSystem As String = String.Empty
            Dim outputFClass As IFeatureClass = FCore.DensifyPolylines(InputFeatureClass, FClassOut, MaxDistance, MaxDeviation, coordSystem)
            ' A result of Nothing counts as failure and is reported; any other result ends the
            ' tool with no further messages.
            If outputFClass Is Nothing Then
                message.AddError(2, CommonMessage4 & coordSystem)
                Exit Sub
            End If


        Catch ex As Exception
            ' Any exception while reading parameters, deleting the output or densifying is
            ' reported as an error together with its description.
            message.AddError(2, CommonMessage5 & Err.Description)
        End Try
    End Sub

End Class
End Namespace
