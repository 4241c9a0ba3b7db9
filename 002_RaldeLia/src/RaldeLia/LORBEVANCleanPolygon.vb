' Geoprocessing tool that cleans a polygon feature layer with a tolerance and hands the work to
' ETGW_Core.CleanPolygon2. The framework builds four parameters from ParameterInfo at fixed
' positions 0 to 3. It calls Validate as the user edits them, then calls Execute. Validate caches
' the parameter definitions, fills in a default tolerance taken from the input layer, and writes
' the shape type and fields onto the output descriptions. Execute reads the same four positions,
' deletes or refuses existing outputs according to the overwrite setting, and reports every
' failure through the message object.
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geometry
Imports etgw_100_92
Namespace RaldeLia
    Public Class LORBEVANCleanPolygon
        Implements ESRI.ArcGIS.Geoprocessing.IGPFunction
        ''' <summary>
        ''' Scratch value shared by Validate and Execute; each step overwrites it with the parameter
        ''' being handled, so it only ever holds the last parameter read.
        ''' </summary>
        Private m_pGPValue As IGPValue
        ''' <summary>
        ''' Parameter definitions from ParameterInfo, built on the first Validate call and reused
        ''' afterwards; Validate pairs them with the incoming values by index.
        ''' </summary>
        Private m_paramvalues As IArray
        ''' <summary>
        ''' Created once in the constructor; every unpack, decode, pack, existence check and delete
        ''' in this class goes through it.
        ''' </summary>
        Private m_pGPUtilities As ESRI.ArcGIS.Geoprocessing.GPUtilities
        ''' <summary>
        ''' Replaced with a new instance in IsLicensed and again at the start of Execute, so Execute
        ''' does not depend on IsLicensed having run first.
        ''' </summary>
        Private m_pCore As ETGW_Core

        Public Sub New()
            m_pGPUtilities = New ESRI.ArcGIS.Geoprocessing.GPUtilities
        End Sub

        ReadOnly Property DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
            Get
                DisplayName = ET_Arabic.LoadResString(7528)
            End Get
        End Property

        ReadOnly Property FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
            Get
                ' The tool's identity is the factory's function name at index 0.
                Return CType(LORBEVANFactory.GetFunctionName(0), ESRI.ArcGIS.esriSystem.IName)
            End Get
        End Property

        ReadOnly Property HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
            Get
                Return 2130
            End Get
        End Property

        ReadOnly Property HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
            Get
                ' The help path is the application's install directory joined to a file part
                ' loaded from resources.
                Return My.Application.Info.DirectoryPath & ET_Arabic.LoadResString(46447)
            End Get
        End Property

        ReadOnly Property MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
            Get
                Return ET_Arabic.LoadResString(98142)
            End Get
        End Property

        ReadOnly Property Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
            Get
                Return ET_Arabic.LoadResString(1779)
            End Get
        End Property

        ReadOnly Property DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
            Get
                Return Nothing
            End Get
        End Property

        Public Function GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
            Return Nothing
        End Function

        Public Function IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
            m_pCore = New ETGW_Core
            With m_pCore
                ' The tool is licensed only when ET_Torbi returns exactly 101 for this argument;
                ' any other result disables it.
                Select Case .ET_Torbi(552988)
                    Case 101
                        Return True
                    Case Else
                        Return False
                End Select
            End With
        End Function

        ReadOnly Property ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
            Get
                Try
                    ' The order of Add calls below fixes the indices 0 to 3 that Validate and
                    ' Execute read by position, so reordering or inserting entries breaks both.
                    Dim [paramarray] As IArray = New ESRI.ArcGIS.esriSystem.Array
                    Dim parameter As IGPParameterEdit
                    Dim domain As ESRI.ArcGIS.Geoprocessing.IGPFeatureClassDomain
                    'input feature class
                    parameter = New ESRI.ArcGIS.Geoprocessing.GPParameter
                    domain = New ESRI.ArcGIS.Geoprocessing.GPFeatureClassDomain
                    ' The domain limits the input to polygon layers.
                    domain.AddType(esriGeometryType.esriGeometryPolygon)

                    parameter.DataType = New ESRI.ArcGIS.Geoprocessing.GPFeatureLayerType
                    parameter.Domain = domain
                    parameter.Value = New ESRI.ArcGIS.Geoprocessing.GPFeatureLayer
                    parameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    parameter.DisplayName = ET_Arabic.LoadResString(67215)
                    parameter.Name = ET_Arabic.LoadResString(67242)
                    parameter.Enabled = True
                    parameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                    [paramarray].Add(parameter)
                    'output feature class
                    parameter = New ESRI.ArcGIS.Geoprocessing.GPParameter
                    parameter.DataType = New ESRI.ArcGIS.Geodatabase.DEFeatureClassType
                    ' Left as an empty feature class description; Validate later writes the
                    ' input's shape type and fields into it.
                    parameter.Value = New ESRI.ArcGIS.Geodatabase.DEFeatureClass
                    parameter.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                    parameter.DisplayName = ET_Arabic.LoadResString(67611)
                    parameter.Name = ET_Arabic.LoadResString(67652)
                    parameter.Enabled = True
                    parameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                    [paramarray].Add(parameter)
                    'tolerance 

                    parameter = New ESRI.ArcGIS.Geoprocessing.GPParameter
                    parameter.DataType = New ESRI.ArcGIS.Geoprocessing.GPDoubleType
                    ' Left blank here; Validate fills it from the input layer until the user edits
                    ' it.
                    parameter.Value = New ESRI.ArcGIS.Geoprocessing.GPDouble
                    parameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    parameter.DisplayName = ET_Arabic.LoadResString(79446)
                    parameter.Enabled = True
                    parameter.Name = ET_Arabic.LoadResString(79477)
                    parameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                    [paramarray].Add(parameter)


                    'holes feature class  
                    parameter = New ESRI.ArcGIS.Geoprocessing.GPParameter
                    parameter.DataType = New ESRI.ArcGIS.Geodatabase.DEFeatureClassType
                    parameter.Value = New ESRI.ArcGIS.Geodatabase.DEFeatureClass
                    parameter.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                    parameter.DisplayName = ET_Arabic.LoadResString(98187)
                    parameter.Enabled = True
                    parameter.Name = ET_Arabic.LoadResString(98230)
                    ' Optional; a blank value makes Execute run without a holes output.
                    parameter.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                    [paramarray].Add(parameter)
                    Return [paramarray]
                Catch
                    ' Any failure while building the list returns Nothing instead of a partial
                    ' array.
                    Return Nothing
                End Try
            End Get
        End Property


        Public Function Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate


            Dim valMessages As IGPMessages = New GPMessages
            Try
                ' ParameterInfo builds new objects on every call, so caching keeps one definition
                ' set for InternalValidate to compare against.
                If m_paramvalues Is Nothing Then m_paramvalues = Me.ParameterInfo
                ' The standard type and required checks run first; the index-specific checks below
                ' then replace messages at the same index.
                valMessages = m_pGPUtilities.InternalValidate(m_paramvalues, paramvalues, updateValues, True, envMgr)

                Dim i As Integer
                Dim p_GpOutVal As IGPParameter
                Dim FeatClass As IFeatureClass = Nothing
                Dim pParam As IGPParameter
                Dim gpParam As IGPParameter
                Dim gpMsg As IGPMessage
                Dim area_tolerance_inFeet As Double
                'check each input parameter
                For i = 0 To m_paramvalues.Count - 1
                    pParam = m_paramvalues.Element(i)
                    gpParam = paramvalues.Element(i)
                    m_pGPValue = m_pGPUtilities.UnpackGPValue(gpParam)
                    gpMsg = valMessages.GetMessage(i)
                    ' Empty parameters get none of the checks below.
                    If m_pGPValue.IsEmpty Then Continue For
                    'check each parameter type
                    Select Case i
                        'input feature layer
                        Case 0
                            If Not m_pGPUtilities.Exists(m_pGPValue) Then Continue For
                            Dim InFeat As String = m_pGPValue.GetAsText
                            ' When the text contains a marker string from resources, only the part
                            ' inside the brackets is kept and written back.
                            If InFeat.Contains(ET_Arabic.LoadResString(41678)) Then
                                InFeat = ET_Core.InsideBrackets(InFeat)
                                gpMsg = m_pGPValue.SetAsText(InFeat)
                            End If
                            m_pGPUtilities.DecodeFeatureLayer(m_pGPValue, FeatClass, Nothing)
                            ' The default tolerance is derived from the input feature class.
                            area_tolerance_inFeet = ET.GetAreaTolerance(FeatClass)
                            p_GpOutVal = paramvalues.Element(2)
                            ' Once the user has edited the tolerance it is left alone; until then
                            ' it is refreshed from the current input on every validation.
                            If p_GpOutVal.Altered = True Then Continue For
                            Dim GpOutVal As IGPValue = m_pGPUtilities.UnpackGPValue(p_GpOutVal)
                            ' The value is formatted with a format string from resources and
                            ' packed back into parameter 2.
                            gpMsg = GpOutVal.SetAsText(area_tolerance_inFeet.ToString(ET_Arabic.LoadResString(79784)))
                            m_pGPUtilities.PackGPValue(GpOutVal, p_GpOutVal)
                            ' Validation runs again so the messages reflect the tolerance that was
                            ' just written.
                            valMessages = m_pGPUtilities.InternalValidate(m_paramvalues, paramvalues, updateValues, True, envMgr)
                            'output feature class
                        Case 1
                            Dim InFeat As String = m_pGPValue.GetAsText
                            If InFeat.Contains(ET_Arabic.LoadResString(41678)) Then
                                InFeat = ET_Core.InsideBrackets(InFeat)
                            End If
                            Dim strChk As String = ET_Core.GetExtension(InFeat)
                            ' A path without an extension gets no schema; the loop moves on.
                            If strChk = String.Empty Then Continue For
                            Dim p_GpInVal0 As IGPParameter = paramvalues.Element(0)
                            Dim InVal0 As IGPValue = m_pGPUtilities.UnpackGPValue(p_GpInVal0)
                            Dim dataset0 As IDETable = m_pGPUtilities.DecodeDETable(InVal0)
                            ' Exit For also skips the remaining parameters, including the
                            ' tolerance range checks.
                            If dataset0 Is Nothing Then Exit For
                            Dim pDEFeatClass0 As IDEFeatureClass = CType(dataset0, IDEFeatureClass)
                            Dim pDEFeatFields0 As IFieldsEdit = dataset0.Fields
                            Dim pClone As IClone = pDEFeatFields0
                            ' The field set is cloned so that changing it leaves the input's own
                            ' fields untouched.
                            Dim pNewFields0 As IFieldsEdit = pClone.Clone
                            Dim pFields0 As IFields = Nothing

                            ' The extension selects the helper that adjusts the fields; any other
                            ' extension records an error on this parameter and ends the loop.
                            Select Case strChk
                                Case ET_Arabic.LoadResString(41110) 'shp
                                    pFields0 = ET_Core.NecessaryFields_outFetSHP(pNewFields0)
                                Case ET_Arabic.LoadResString(41129) ' .mdb
                                    pFields0 = ET_Core.NecessaryFields_outFetPGDB(pNewFields0)
                                Case Else
                                    valMessages.ReplaceError(i, 2, pParam.DisplayName & ET_Arabic.LoadResString(68409))
                                    Exit For
                            End Select
                            ' When the helper returns Nothing, the plain clone of the input fields
                            ' is used.
                            If pFields0 IsNot Nothing Then
                                pNewFields0 = pFields0
                            End If
                            ' The output value is cloned, given the input's shape type and fields,
                            ' and packed back, so later tools see the output schema before Execute
                            ' runs.
                            pClone = m_pGPValue
                            Dim pFeatLayer0 As IGPValue = pClone.Clone
                            Dim pFeatClass As IDEFeatureClass = pFeatLayer0
                            pFeatClass.ShapeType = pDEFeatClass0.ShapeType
                            dataset0 = pFeatClass
                            dataset0.Fields = pNewFields0
                            pFeatLayer0 = dataset0
                            m_pGPUtilities.PackGPValue(pFeatLayer0, gpParam)

                        Case 2 ' tolerance
                            ' The text is converted implicitly to Double; non-numeric text throws
                            ' and is reported by the Catch below.
                            Dim Tolerance As Double = m_pGPValue.GetAsText
                            ' The branches are tested in order, so only the first match is
                            ' reported. The 100000-times check comes before the 1000-times one so
                            ' a huge value gets its own message. With a default of 0.5: 60000
                            ' exceeds 50000 and hits the first warning; 600 lies between 500 and
                            ' 50000 and hits the last one; 0.004 is below 0.005 and gets the
                            ' too-small warning. A value of 0 gets its warning whatever the
                            ' default.
                            If Tolerance < 0 Then
                                valMessages.ReplaceError(i, 2, pParam.DisplayName & ET_Arabic.LoadResString(72892))
                            ElseIf Tolerance = 0 Then
                                valMessages.ReplaceWarning(i, ET_Arabic.LoadResString(79964))
                            ElseIf Tolerance > area_tolerance_inFeet * 100000 And area_tolerance_inFeet <> 0 Then
                                valMessages.ReplaceWarning(i, ET_Arabic.LoadResString(80091))
                            ElseIf Tolerance < area_tolerance_inFeet / 100 And area_tolerance_inFeet <> 0 Then
                                valMessages.ReplaceWarning(i, ET_Arabic.LoadResString(80253))
                            ElseIf Tolerance > area_tolerance_inFeet * 1000 And area_tolerance_inFeet <> 0 Then
                                valMessages.ReplaceWarning(i, ET_Arabic.LoadResString(80411))
                            End If
                        Case 3 ' holes output
                            Dim OutFeat As String = m_pGPValue.GetAsText
                            If OutFeat.Contains(ET_Arabic.LoadResString(41678)) Then
                                OutFeat = ET_Core.InsideBrackets(OutFeat)
                            End If
                            Dim strChk As String = ET_Core.GetExtension(OutFeat)

                            ' The holes output is always described as point geometry, whatever its
                            ' path.
                            Dim pCloneOut As IClone = m_pGPValue
                            Dim pFeatLayerOut As IGPValue = pCloneOut.Clone
                            Dim pFeatClassOut As IDEFeatureClass = pFeatLayerOut
                            pFeatClassOut.ShapeType = ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPoint
                            pFeatLayerOut = pFeatClassOut
                            m_pGPUtilities.PackGPValue(pFeatLayerOut, gpParam)
                    End Select
                Next
                Validate = valMessages
            Catch
                ' Any exception, including a failed tolerance conversion, becomes one error
                ' carrying the exception text, and whatever messages were already gathered are
                ' returned.
                valMessages.AddError(2, ET_Arabic.LoadResString(67432) & Err.Description & ET_Arabic.LoadResString(67439))
                Return valMessages
            End Try

        End Function


        Public Sub Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute
            Dim FeatClass As IFeatureClass = Nothing
            Dim bMulit As Boolean
            Dim Tol As Double
            Try
                ' A fresh core instance, independent of the one IsLicensed created.
                m_pCore = New ETGW_Core
                ' A local: the field of this name keeps the definitions that Validate caches.
                Dim m_paramvalues As IArray = paramvalues
                Dim pParam As IGPParameter
                pParam = m_paramvalues.Element(0)
                m_pGPValue = pParam.Value
                ' In a model the value can arrive as a variable, so it is unpacked to the real
                ' value; the same pattern repeats for each parameter below.
                If TypeOf m_pGPValue Is IGPVariable Then
                    m_pGPValue = m_pGPUtilities.UnpackGPValue(m_pGPValue)
                End If
                ' FeatClass is filled in by the decode call and later handed to CleanPolygon2.
                m_pGPUtilities.DecodeFeatureLayer(m_pGPValue, FeatClass, Nothing)
                'output layer
                pParam = m_paramvalues.Element(1)
                m_pGPValue = pParam.Value
                If TypeOf m_pGPValue Is IGPVariable Then
                    m_pGPValue = m_pGPUtilities.UnpackGPValue(m_pGPValue)
                End If
                Dim OutFeatureClass As String = m_pGPValue.GetAsText
                ' The environment manager is read as processor settings to get the overwrite flag.
                Dim geoProcessorSettings As IGeoProcessorSettings = envMgr
                ' An existing output is deleted with a warning when overwriting is allowed;
                ' otherwise an error is added and nothing is processed.
                If m_pGPUtilities.Exists(m_pGPValue) Then ' If the outFeatureClass file exists
                    If geoProcessorSettings.OverwriteOutput Then
                        message.AddWarning(OutFeatureClass & ET_Arabic.LoadResString(68571))
                        m_pGPUtilities.Delete(m_pGPValue)
                    Else
                        message.AddError(2, OutFeatureClass & ET_Arabic.LoadResString(68634))
                        Return
                    End If
                End If
                'tolerance
                pParam = m_paramvalues.Element(2)
                m_pGPValue = pParam.Value
                If TypeOf m_pGPValue Is IGPVariable Then
                    m_pGPValue = m_pGPUtilities.UnpackGPValue(m_pGPValue)
                End If
                ' The same implicit Double conversion as in Validate; a failure here reaches the
                ' Catch.
                Tol = m_pGPValue.GetAsText


                'holes output layer
                pParam = m_paramvalues.Element(3)
                m_pGPValue = pParam.Value

                If TypeOf m_pGPValue Is IGPVariable Then
                    m_pGPValue = m_pGPUtilities.UnpackGPValue(m_pGPValue)
                End If
                'holes feature class
                Dim OutHoles As String = m_pGPValue.GetAsText
                ' The holes output follows the same overwrite rule as the main output.
                If m_pGPUtilities.Exists(m_pGPValue) Then ' If the holes file exists
                    If geoProcessorSettings.OverwriteOutput Then
                        message.AddWarning(OutHoles & ET_Arabic.LoadResString(68571))
                        m_pGPUtilities.Delete(m_pGPValue)
                    Else
                        message.AddError(2, OutHoles & ET_Arabic.LoadResString(68634))
                        Return
                    End If
                End If
                ' A blank or whitespace-only holes path sets bMulit to False; CleanPolygon2
                ' receives both the flag and the path.
                If Len(Trim(OutHoles)) = 0 Then
                    bMulit = False
                Else
                    bMulit = True
                End If
                Dim Messag As String = String.Empty
                ' Messag starts empty and is appended to the error text when no feature class
                ' comes back.
                Dim pFeature As IFeatureClass = m_pCore.CleanPolygon2(FeatClass, OutFeatureClass, Tol, bMulit, OutHoles, Nothing, Messag)
                ' A Nothing result is the only failure signal from CleanPolygon2; on success
                ' nothing further is reported.
                If pFeature Is Nothing Then
                    message.AddError(2, ET_Arabic.LoadResString(97875) & Messag)
                    Return
                End If
            Catch
                ' Any exception in the run becomes one error carrying its description, so Execute
                ' never throws to the framework.
                message.AddError(2, ET_Arabic.LoadResString(97964) & Err.Description)
            End Try
        End Sub

    End Class
End Namespace
