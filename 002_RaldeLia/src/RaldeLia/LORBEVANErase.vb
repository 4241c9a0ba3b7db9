' Provides a geoprocessing tool that removes the areas of a polygon erase layer from an input
' layer and writes the result to a new feature class. ParameterInfo defines four positional
' parameters: input layer, polygon erase layer, output feature class and tolerance. Validate and
' Execute both read them by those indices. Validate runs the framework's base checks and then, per
' parameter, pre-fills the tolerance from the input layer's area, compares spatial references,
' shapes the output schema and warns on risky tolerances. Execute decodes the same values, handles
' an existing output according to the overwrite setting and passes the geometry work to
' ETGW_Core's EraseIt.
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

Namespace RaldeLia
Public Class LORBEVANErase
    Implements IGPFunction

    ''' <summary>
    ''' Scratch holder for the parameter value being inspected; it is overwritten on every loop pass
    ''' in Validate and for each parameter in Execute, so it carries nothing meaningful between
    ''' calls.
    ''' </summary>
    Private m_pGPValue As IGPValue
    ''' <summary>
    ''' Parameter definitions cached on the first Validate call; element n must line up with element
    ''' n of the paramvalues passed to Validate.
    ''' </summary>
    Private m_pArguments As IArray
    Private m_pGPUtilities As GPUtilities
    ''' <summary>
    ''' Created in IsLicensed and again at the start of Execute, so Execute does not depend on
    ''' IsLicensed having run first.
    ''' </summary>
    Private m_pWizardTool As etgw_100_92.ETGW_Core

    Public Sub New()
        ' This single utilities instance serves every unpack, pack, decode, existence check and
        ' delete in the class.
        m_pGPUtilities = New GPUtilitiesClass
    End Sub

    Private ReadOnly Property IGPFunction_DisplayName() As String Implements IGPFunction.DisplayName
        Get
            Return "ET_Erase"
        End Get
    End Property

    Private ReadOnly Property IGPFunction_FullName() As IName Implements IGPFunction.FullName
        Get
            Return CType(basFunctions.GPFunctions.GetFunctionName(13), IName)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_HelpContext() As Integer Implements IGPFunction.HelpContext
        Get
            Return 2180
        End Get
    End Property

    Private ReadOnly Property IGPFunction_HelpFile() As String Implements IGPFunction.HelpFile
        Get
            ' The help path is resolved against the folder of the running application.
            Return My.Application.Info.DirectoryPath & "\help\dummy.chm"
        End Get
    End Property

    Private ReadOnly Property IGPFunction_MetadataFile() As String Implements IGPFunction.MetadataFile
        Get
            Return "ET_Erase.xml"
        End Get
    End Property

    Private ReadOnly Property IGPFunction_Name() As String Implements IGPFunction.Name
        Get
            Return "ET_Erase"
        End Get
    End Property

    Private ReadOnly Property IGPFunction_DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements IGPFunction.DialogCLSID
        Get
            Return Nothing
        End Get
    End Property

    Private Function IGPFunction_GetRenderer(ByVal pParam As IGPParameter) As Object Implements IGPFunction.GetRenderer
        Return Nothing
    End Function

    Private Function IGPFunction_IsLicensed() As Boolean Implements IGPFunction.IsLicensed
        m_pWizardTool = New etgw_100_92.ETGW_Core
        ' Licensed only when ET_Torbi, called with the fixed argument, returns exactly 101; any
        ' other result reports the tool as unlicensed.
        If m_pWizardTool.ET_Torbi(552988) = 101 Then Return True Else Return False
    End Function

    Private ReadOnly Property IGPFunction_ParameterInfo() As IArray Implements IGPFunction.ParameterInfo
        Get
            Try
                ' A new array is built on each call, and the order of the Add calls fixes indices
                ' 0 to 3. Reordering them would break the Select Case in Validate and the Element
                ' lookups in Execute.
                Dim array As IArray = New ESRI.ArcGIS.esriSystem.ArrayClass
                Dim featureLayerParam As IGPParameterEdit = New GPParameterClass
                featureLayerParam.DataType = New GPFeatureLayerTypeClass
                featureLayerParam.Value = New GPFeatureLayerClass
                featureLayerParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                featureLayerParam.DisplayName = "Input Features"
                featureLayerParam.Name = "inFeatures"
                featureLayerParam.Enabled = True
                featureLayerParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                array.Add(featureLayerParam)
                featureLayerParam = New GPParameterClass
                Dim featureClassDomain As IGPFeatureClassDomain = New GPFeatureClassDomainClass
                ' The domain restricts the erase parameter to polygon feature layers, while the
                ' input layer accepts any geometry.
                featureClassDomain.AddType(ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPolygon)
                featureLayerParam.DataType = New GPFeatureLayerTypeClass
                featureLayerParam.Domain = featureClassDomain
                featureLayerParam.Value = New GPFeatureLayerClass
                featureLayerParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                featureLayerParam.DisplayName = "Erase Features"
                featureLayerParam.Enabled = True
                featureLayerParam.Name = "eraseFeatures"
                featureLayerParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                array.Add(featureLayerParam)
                featureLayerParam = New GPParameterClass
                ' The output is a DE feature class value, which lets Validate attach a shape type
                ' and field set to it before the tool runs.
                featureLayerParam.DataType = New DEFeatureClassTypeClass
                featureLayerParam.Value = New DEFeatureClassClass
                featureLayerParam.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                featureLayerParam.DisplayName = "Erased Feature"
                featureLayerParam.Name = "outFeatureclass"
                featureLayerParam.Enabled = True
                featureLayerParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                array.Add(featureLayerParam)
                featureLayerParam = New GPParameterClass
                featureLayerParam.DataType = New GPDoubleTypeClass
                featureLayerParam.Value = New GPDoubleClass
                featureLayerParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                featureLayerParam.DisplayName = "Tolerance"
                featureLayerParam.Enabled = True
                featureLayerParam.Name = "inTolerance"
                ' Although required, the tolerance is filled in by Validate from the input layer's
                ' area until the user edits it.
                featureLayerParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                array.Add(featureLayerParam)
                Return array
            Catch
                ' If building the parameters fails, Nothing is returned. Validate then fails on
                ' m_pArguments.Count and reports the problem through its own Catch.
                Return Nothing
            End Try
        End Get
    End Property

    Private Function IGPFunction_Validate(ByVal paramvalues As IArray, ByVal updateValues As Boolean, ByVal envMgr As IGPEnvironmentManager) As IGPMessages Implements IGPFunction.Validate
        Dim pSPref As ISpatialReference
        Dim pSPref2 As ISpatialReference

        Dim pInFC As IFeatureClass = Nothing
        Dim pInFC2 As IFeatureClass = Nothing
        Dim pInParam As IGPParameter
        Dim pValueIn As IGPParameter
        Dim pGP_Value As IGPValue
        Dim pGPMessage As IGPMessage
        Dim nStr As String
        Dim nStr2 As String
        Dim nStr3 As String
        Dim nTable As IDETable
        Dim nDEFClass As IDEFeatureClass
        Dim nfields As IFields
        Dim nfieldsEdit As IFieldsEdit
        Dim nfieldsClone As IClone
        Dim nfieldsEdit2 As IFieldsEdit
        Dim nField As IFieldEdit
        Dim nFieldIndex As Long
        Dim n As Integer
        Dim dGpValue As IGPValue
        Dim dGeodataset As IGeoDataset
        Dim nVarStr As String
        Dim pParam As IGPParameter
        Dim AreaAOI As Double


        Dim pGPMessages As IGPMessages = New GPMessagesClass
        Try
            ' Set the initial member variables for the parameter array and GP utilities
            If m_pArguments Is Nothing Then m_pArguments = Me.IGPFunction_ParameterInfo
            ' Base validation returns one message per parameter index. The checks below overwrite
            ' individual entries with ReplaceError or ReplaceWarning.
            pGPMessages = m_pGPUtilities.InternalValidate(m_pArguments, paramvalues, updateValues, True, envMgr)

            ' Get all the parameters in a clean format for validating
            For n = 0 To m_pArguments.Count - 1
                pInParam = DirectCast(m_pArguments.Element(n), IGPParameter)
                pValueIn = DirectCast(paramvalues.Element(n), IGPParameter)
                ' Values held in model variables are unpacked here, so each case works with the
                ' underlying value.
                m_pGPValue = m_pGPUtilities.UnpackGPValue(pValueIn)
                pGPMessage = pGPMessages.GetMessage(n)

                ' Empty parameters get no custom checks, which also leaves AreaAOI at zero when
                ' the input layer is empty.
                If m_pGPValue.IsEmpty = False Then
                    Select Case n
                        Case 0
                            If m_pGPUtilities.Exists(m_pGPValue) Then
                                nStr = m_pGPValue.GetAsText
                                ' Text containing a pipe is reduced by SubString and written back,
                                ' so DecodeFeatureLayer receives the reduced text.
                                If nStr.Contains("|") Then
                                    nStr = basFunctions.ET_Functions.SubString(nStr)
                                    m_pGPValue.SetAsText(nStr)
                                End If
                                m_pGPUtilities.DecodeFeatureLayer(m_pGPValue, pInFC, Nothing)
                                ' AreaAOI keeps this value for the rest of the pass, and Case 3
                                ' reads it later in the same loop because index 0 is visited
                                ' first.
                                AreaAOI = basFunctions.EditingFunctions.ET_AreaOfLayer(pInFC)

                                pParam = paramvalues.Element(3)
                                ' Altered stays False until the user sets the tolerance. Only then
                                ' is the area written in, formatted with the current culture's
                                ' separators, for example 1234567.891 becomes 1,234,567.89 in a
                                ' comma-grouping culture.
                                If pParam.Altered = False Then
                                    dGpValue = m_pGPUtilities.UnpackGPValue(pParam)
                                    pGPMessage = dGpValue.SetAsText(AreaAOI.ToString("###,###,###,###,###,##0.00"))
                                    m_pGPUtilities.PackGPValue(dGpValue, pParam)
                                    ' Validation runs again so the returned messages reflect the
                                    ' tolerance value that was just packed.
                                    pGPMessages = m_pGPUtilities.InternalValidate(m_pArguments, paramvalues, updateValues, True, envMgr)
                                End If
                            End If

                        Case 1
                            If m_pGPUtilities.Exists(m_pGPValue) Then
                                nStr2 = m_pGPValue.GetAsText
                                If nStr2.Contains("|") Then
                                    nStr2 = basFunctions.ET_Functions.SubString(nStr2)
                                    pGPMessage = m_pGPValue.SetAsText(nStr2)
                                End If
                                m_pGPUtilities.DecodeFeatureLayer(m_pGPValue, pInFC2, Nothing)

                                ' The comparison happens only when Case 0 decoded the input in
                                ' this same pass; with a missing input layer, no spatial reference
                                ' check is made.
                                If Not pInFC Is Nothing Then
                                    dGeodataset = pInFC
                                    pSPref = dGeodataset.SpatialReference
                                    dGeodataset = pInFC2
                                    pSPref2 = dGeodataset.SpatialReference
                                    If basFunctions.EditingFunctions.ET_CompareSR(pSPref, pSPref2) = False Then
                                        pGPMessages.ReplaceError(n, 2, "Spatial references must be the same.")
                                    End If
                                End If
                            End If
                        Case 2
                            nVarStr = m_pGPValue.GetAsText
                            If nVarStr.Contains("|") Then nVarStr = basFunctions.ET_Functions.SubString(nVarStr)
                            ' CheckStr's result selects the output format; an empty result skips
                            ' all schema work for the output.
                            nStr3 = basFunctions.ET_Functions.CheckStr(nVarStr)
                            If nStr3 <> String.Empty Then
                                pParam = paramvalues.Element(0)
                                pGP_Value = m_pGPUtilities.UnpackGPValue(pParam)
                                nTable = m_pGPUtilities.DecodeDETable(pGP_Value)
                                ' Exit For ends the whole loop, so the tolerance at index 3 goes
                                ' unchecked on this pass.
                                If nTable Is Nothing Then Exit For
                                nDEFClass = nTable
                                nfieldsEdit = nTable.Fields
                                nfieldsClone = nfieldsEdit
                                ' The input's fields are cloned so that editing the output schema
                                ' leaves the input's field set untouched.
                                nfieldsEdit2 = nfieldsClone.Clone

                                nfields = Nothing

                                Select Case nStr3
                                    Case "Shapefile"
                                        nfields = basFunctions.ET_Functions.GetShapefileF(nfieldsEdit2)
                                    Case "Personal Geodatabase"
                                        nfields = basFunctions.ET_Functions.GetPersonal(nfieldsEdit2)
                                    Case Else
                                        pGPMessages.ReplaceError(n, 2, pInParam.DisplayName & " Not recognized.")
                                        Exit For
                                End Select
                                ' The format-specific helper's result replaces the clone only when
                                ' it is not Nothing; otherwise the cloned fields are used as they
                                ' are.
                                If nfields Is Nothing = False Then nfieldsEdit2 = nfields
                                ' FindField returns -1 when the field is absent. In that case a
                                ' Shape_Area field of integer type is appended to the output
                                ' schema.
                                nFieldIndex = nfieldsEdit2.FindField("Shape_Area")
                                If nFieldIndex = -1 Then
                                    nField = New FieldClass
                                    nField.Name_2 = "Shape_Area"
                                    nField.Type_2 = esriFieldType.esriFieldTypeInteger
                                    nfieldsEdit2.AddField(nField)
                                End If

                                ' The output value is cloned, given the input's shape type and the
                                ' prepared fields, then packed back into the parameter so the
                                ' output reports this schema before execution.
                                nfieldsClone = m_pGPValue
                                Dim newGPValue As IGPValue
                                newGPValue = nfieldsClone.Clone
                                Dim newDE As IDEFeatureClass
                                newDE = newGPValue
                                newDE.ShapeType = nDEFClass.ShapeType
                                nTable = newDE
                                nTable.Fields = nfieldsEdit2
                                newGPValue = nTable

                                m_pGPUtilities.PackGPValue(newGPValue, pValueIn)

                            End If

                        Case 3
                            ' The first matching branch wins. With AreaAOI = 50: a tolerance of
                            ' 6,000,000 (over 5,000,000) gets the first warning, 0.3 (under 0.5)
                            ' the second, 60,000 (over 50,000) the third, and 10 gets none. When
                            ' AreaAOI is 0, only the negative and zero checks apply. Non-numeric
                            ' text makes CDbl throw, which the Catch reports.
                            If CDbl(m_pGPValue.GetAsText) < 0.0 Then
                                pGPMessages.ReplaceError(n, 2, pInParam.DisplayName & " must not be negative.")
                            ElseIf CDbl(m_pGPValue.GetAsText) = 0.0 Then
                                pGPMessages.ReplaceWarning(n, "Tolerance should not be set to zero otherwise the erase will take forever to compute.")
                            ElseIf CDbl(m_pGPValue.GetAsText) > AreaAOI * 100000.0 And AreaAOI <> 0 Then
                                pGPMessages.ReplaceWarning(n, "Using a tolerance greater than 100,000 times smaller than area of AOI could result in bad performance.")
                            ElseIf CDbl(m_pGPValue.GetAsText) < AreaAOI / 100.0 And AreaAOI <> 0 Then
                                pGPMessages.ReplaceWarning(n, "Using a tolerance smaller than 100 times smaller than area of AOI could result in bad performance.")
                            ElseIf CDbl(m_pGPValue.GetAsText) > AreaAOI * 1000.0 And AreaAOI <> 0 Then
                                pGPMessages.ReplaceWarning(n, "Using a tolerance greater than thousand times smaller than area of AOI could result in bad performance.")
                            End If
                    End Select
                End If
            Next
        Catch ex As Exception
            ' Any exception in the loop ends validation for the remaining parameters, but the
            ' messages gathered so far are still returned with this error added.
            pGPMessages.AddError(2, "Error in UpdateParameters: " & Err.Description & ".")
        End Try
        Return pGPMessages
    End Function
    Private Sub IGPFunction_Execute(ByVal paramvalues As IArray, ByVal trackcancel As ITrackCancel, ByVal envMgr As IGPEnvironmentManager, ByVal message As IGPMessages) Implements IGPFunction.Execute
        Dim pInFC As IFeatureClass = Nothing
        Dim pDiffFC As IFeatureClass = Nothing
        Dim pOutFC As IFeatureClass

        Try

            m_pWizardTool = New etgw_100_92.ETGW_Core

            ' The local shadows the field of the same name, so Execute reads the runtime values
            ' and leaves the cached definitions alone.
            Dim m_pArguments As IArray = paramvalues
            Dim pParam As IGPParameter

            '***getting inFeat
            pParam = DirectCast(m_pArguments.Element(0), IGPParameter)
            m_pGPValue = pParam.Value
            ' Each parameter is unpacked only when it holds a model variable; otherwise its value
            ' is decoded directly.
            Dim pVar As IGPVariable = TryCast(m_pGPValue, IGPVariable)
            If pVar IsNot Nothing Then m_pGPValue = m_pGPUtilities.UnpackGPValue(m_pGPValue)
            m_pGPUtilities.DecodeFeatureLayer(m_pGPValue, pInFC, Nothing)

            '***getting erase feature
            pParam = DirectCast(m_pArguments.Element(1), IGPParameter)
            m_pGPValue = pParam.Value
            Dim pVar1 As IGPVariable = TryCast(m_pGPValue, IGPVariable)
            If pVar1 IsNot Nothing Then m_pGPValue = m_pGPUtilities.UnpackGPValue(m_pGPValue)
            m_pGPUtilities.DecodeFeatureLayer(m_pGPValue, pDiffFC, Nothing)

            '*** getting outName
            pParam = DirectCast(m_pArguments.Element(2), IGPParameter)
            m_pGPValue = pParam.Value
            Dim pVar2 As IGPVariable = TryCast(m_pGPValue, IGPVariable)
            If pVar2 IsNot Nothing Then m_pGPValue = m_pGPUtilities.UnpackGPValue(m_pGPValue)
            Dim pOutName As String = m_pGPValue.GetAsText
            ' The environment manager is read through its settings interface to find out whether
            ' existing outputs may be overwritten.
            Dim pGPSetting As IGeoProcessorSettings = envMgr

            ' An existing output is deleted only when overwriting is enabled; otherwise the tool
            ' stops with an error before any erase is attempted.
            If m_pGPUtilities.Exists(m_pGPValue) Then
                If pGPSetting.OverwriteOutput = True Then
                    message.AddWarning(pOutName & " already exists. It is going to be automatically be deleted.")
                    m_pGPUtilities.[Delete](m_pGPValue)
                Else
                    message.AddError(2, pOutName & " already exists. Unable to continue.")
                    Exit Sub
                End If
            End If

            '*** getting tolerance
            pParam = DirectCast(m_pArguments.Element(3), IGPParameter)
            m_pGPValue = pParam.Value
            Dim pVar3 As IGPVariable = TryCast(m_pGPValue, IGPVariable)
            If pVar3 IsNot Nothing Then m_pGPValue = m_pGPUtilities.UnpackGPValue(m_pGPValue)
            Dim pToler As Double
            ' Tolerance text that is not numeric falls back to 0.000000001 instead of failing.
            If IsNumeric(m_pGPValue.GetAsText) Then
                pToler = CDbl(m_pGPValue.GetAsText)
            Else
                pToler = 0.000000001
            End If

            Dim nMessage As String = String.Empty
            ' EraseIt receives both decoded feature classes, the output name and the tolerance;
            ' nMessage is passed along so its text can be included in the error below.
            pOutFC = m_pWizardTool.EraseIt(pInFC, pDiffFC, pOutName, pToler, nMessage)

            ' A Nothing result counts as failure, and the error text combines a fixed prefix with
            ' whatever nMessage holds.
            If pOutFC Is Nothing Then
                message.AddError(2, "Unable to Erase: " & nMessage)
                Exit Sub
            End If

        Catch ex As Exception
            ' Exceptions from decoding, deletion or EraseIt are reported as a single error instead
            ' of propagating to the caller.
            message.AddError(2, "Error in Execute: " & Err.Description)
        End Try


    End Sub
End Class
End Namespace
