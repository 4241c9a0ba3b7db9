' Defines a geoprocessing tool that takes a polyline layer, an output feature class, a
' text-removal choice and an optional break length, and hands them to a core object's
' SplitPolylineBasic to produce the output. ParameterInfo fixes the four parameters at indexes 0
' to 3, and Validate and Execute read values by those same indexes. Validate runs the framework's
' internal checks, cleans up the input name, builds the output schema from the input's fields and
' checks the length. Execute unpacks the values in order, deals with an existing output and works
' out the length before calling the core. Both methods share m_pGPParameter_Array, which Validate
' fills on demand and Execute clears when it finishes.
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.esriSystem
Namespace RaldeLia
''' <summary>
''' The geoprocessing framework reads the IGPFunction properties, then calls Validate while
''' parameters are edited and Execute when the tool runs.
''' </summary>
Public Class LORBEVANSplitPolylinesBasic
    Implements IGPFunction

    ''' <summary>
    ''' Scratch slot that each loop pass or step overwrites with whichever parameter value it is
    ''' handling, so it holds nothing useful between calls.
    ''' </summary>
    Private m_gpValue As IGPValue
    ''' <summary>
    ''' Holds either the parameter definitions from ParameterInfo or, during Execute, the runtime
    ''' values; Nothing makes Validate rebuild the definitions.
    ''' </summary>
    Private m_pGPParameter_Array As IArray
    Private m_pGPUtilities As GPUtilities
    ''' <summary>
    ''' Created again in both IsLicensed and Execute, so Execute does not depend on IsLicensed
    ''' having run first.
    ''' </summary>
    Private Cor As etgw_100_92.ETGW_Core
    Public Sub New()
        m_pGPUtilities = New GPUtilities
    End Sub
    Private ReadOnly Property DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            Return st1070.ini1070(36015)
        End Get
    End Property
    Private ReadOnly Property FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            Dim iCount As Integer = 94
            ' The function name is built from the fixed index 94 through GPFunctionNames.
            Return GPFunctionNames.CreateFunctionName(iCount)
        End Get
    End Property
    Private ReadOnly Property HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            Return 6280
        End Get
    End Property
    Private ReadOnly Property HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            ' The looked-up text is joined straight onto the application folder, so any path
            ' separator must come from that text.
            Return My.Application.Info.DirectoryPath & st1070.ini1070(46447)
        End Get
    End Property
    Private ReadOnly Property MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            Return st1070.ini1070(105088)
        End Get
    End Property
    Private ReadOnly Property Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            Return st1070.ini1070(5493)
        End Get
    End Property
    Private ReadOnly Property DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            ' Returning Nothing supplies no custom dialog class for the tool.
            Return Nothing
        End Get
    End Property
    Private Function IGPFunction_GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
        Return Nothing
    End Function
    Private Function IGPFunction_IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        ' A new core object is created on every license query.
        Cor = New etgw_100_92.ETGW_Core
        ' Only a return value of exactly 101 counts as licensed; any other result gives False.
        If Cor.ET_Torbi(552988) = 101 Then Return True
        Return False
    End Function
    Private ReadOnly Property ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            Try
                ' The order of Add calls below sets indexes 0 to 3, which Validate and Execute use
                ' directly, so reordering these blocks would break both methods.
                Dim parameterArray As IArray = New Array
                Dim parameter As IGPParameterEdit

                ' 0 input FeatureClass
                Dim featureClassType As IGPFeatureClassDomain
                parameter = New GPParameter
                featureClassType = New GPFeatureClassDomain
                ' The domain only accepts feature classes with polyline geometry.
                featureClassType.AddType(esriGeometryType.esriGeometryPolyline)
                parameter.DataType = New GPFeatureLayerType
                parameter.Domain = featureClassType
                parameter.Value = New GPFeatureLayer
                parameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                parameter.DisplayName = st1070.ini1070(67215)
                parameter.Name = st1070.ini1070(67242)
                parameter.Enabled = True
                parameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                parameterArray.Add(parameter)

                ' 1 DEFeatureClass (output)
                parameter = New GPParameter
                parameter.DataType = New DEFeatureClassType
                parameter.Value = New DEFeatureClass
                parameter.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                parameter.DisplayName = st1070.ini1070(67611)
                parameter.Name = st1070.ini1070(67652)
                parameter.Enabled = True
                parameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                parameterArray.Add(parameter)

                ' 2 Remove text attribute
                parameter = New GPParameter
                parameter.DataType = New GPStringType
                parameter.Value = New GPString
                parameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                parameter.DisplayName = st1070.ini1070(105145)
                parameter.Enabled = True
                parameter.Name = st1070.ini1070(105170)
                parameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                Dim pDominio_Text As IGPCodedValueDomain
                pDominio_Text = New GPCodedValueDomain
                ' Each code matches its display text; the first choice added here is the one that
                ' Validate and Execute allow to run without a break length.
                pDominio_Text.AddStringCode(st1070.ini1070(71693), st1070.ini1070(71693))
                pDominio_Text.AddStringCode(st1070.ini1070(105195), st1070.ini1070(105195))
                pDominio_Text.AddStringCode(st1070.ini1070(105226), st1070.ini1070(105226))
                pDominio_Text.AddStringCode(st1070.ini1070(105253), st1070.ini1070(105253))
                parameter.Domain = pDominio_Text
                parameterArray.Add(parameter)

                ' 3 Line Break Length
                parameter = New GPParameter
                parameter.DataType = New GPDoubleType
                parameter.Value = New GPDouble
                parameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                parameter.DisplayName = st1070.ini1070(105282)
                parameter.Enabled = True
                parameter.Name = st1070.ini1070(105313)
                ' The length is optional to the framework, but Validate and Execute still require
                ' it for every removal choice except the first one.
                parameter.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                parameterArray.Add(parameter)

                Return parameterArray

            Catch
                Return Nothing
            End Try
        End Get
    End Property
    Private Function IGPFunction_Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate
        Dim pFLayer As IFeatureClass = Nothing
        Dim pGPMessages As IGPMessages = New GPMessages
        Dim pParam As IGPParameter
        Dim pParamvalue As IGPParameter
        Try
            ' The definitions are built only when no array is cached, such as on the first call or
            ' after Execute has cleared it.
            If m_pGPParameter_Array Is Nothing Then m_pGPParameter_Array = Me.ParameterInfo
            ' InternalValidate returns one message per parameter, in parameter order, which is why
            ' GetMessage and ReplaceError below use the parameter index.
            pGPMessages = Me.m_pGPUtilities.InternalValidate(m_pGPParameter_Array, paramvalues, updateValues, True, envMgr)
            Dim pDEFeatureClass, pDEFeatureClass_In As IDEFeatureClass
            Dim pFieldsEdit, pFieldsEdit2 As IFieldsEdit
            Dim pDETable As IDETable
            Dim pClone As IClone
            Dim idx As Integer
            ' The loop is bounded by the definition count, and paramvalues is read at the same
            ' indexes.
            For idx = 0 To m_pGPParameter_Array.Count - 1
                pParam = m_pGPParameter_Array.Element(idx)
                pParamvalue = paramvalues.Element(idx)
                m_gpValue = Me.m_pGPUtilities.UnpackGPValue(pParamvalue)
                Dim msg As IGPMessage
                msg = pGPMessages.GetMessage(idx)
                If Me.m_gpValue.IsEmpty Then
                    Select Case idx
                        ' An empty length is flagged only when a removal choice is set and it is
                        ' not the first choice; if the choice is also empty, no error is added
                        ' here.
                        Case 3
                            Dim pParamRemove As IGPParameter = paramvalues.Element(2)
                            Dim gpVa As IGPValue = Me.m_pGPUtilities.UnpackGPValue(pParamRemove)
                            Dim sVal As String = gpVa.GetAsText
                            If sVal <> String.Empty And sVal <> st1070.ini1070(71693) Then
                                pGPMessages.ReplaceError(idx, esriGPMessageType.esriGPMessageTypeError, pParam.DisplayName & st1070.ini1070(105344))
                            End If
                    End Select
                Else
                    Select Case idx
                        Case 0
                            ' A missing input is left to the framework's own message, and no
                            ' renaming is attempted.
                            If Not m_pGPUtilities.Exists(Me.m_gpValue) Then Exit Select
                            Dim sName As String = Me.m_gpValue.GetAsText
                            ' When the name contains the table character, the text from
                            ' TES_CambiarCaracter is written back into the unpacked input value.
                            If sName.Contains(st1070.ini1070(41678)) Then
                                sName = gp_core10.Mod_Tablas.TES_CambiarCaracter(sName)
                                Me.m_gpValue.SetAsText(sName)
                            End If
                        Case 1
                            Dim sName As String = Me.m_gpValue.GetAsText
                            ' For the output, the changed name is used only to find its folder and
                            ' is not written back.
                            If sName.Contains(st1070.ini1070(41678)) Then
                                sName = gp_core10.Mod_Tablas.TES_CambiarCaracter(sName)
                            End If
                            Dim sCarpeta As String = gp_core10.Mod_Tablas.TES_Carpeta(sName)
                            ' If no folder can be found, the output schema is not built on this
                            ' pass.
                            If sCarpeta = String.Empty Then Exit Select

                            Dim pParamInput As IGPParameter = paramvalues.Element(0)
                            Dim gvInput As IGPValue = Me.m_pGPUtilities.UnpackGPValue(pParamInput)
                            pDETable = m_pGPUtilities.DecodeDETable(gvInput)
                            ' If the input cannot be decoded as a table, the whole loop ends, so
                            ' the length at index 3 is not checked on this pass.
                            If pDETable Is Nothing Then Exit For
                            pDEFeatureClass_In = pDETable
                            pFieldsEdit = pDETable.Fields
                            pClone = pFieldsEdit
                            ' The input's fields are cloned so the later field edits never change
                            ' the input's own description.
                            pFieldsEdit2 = pClone.Clone

                            Dim pFields_Salida As IFields = Nothing
                            ' The folder kind decides which field conversion runs; any other
                            ' folder marks the output as an error and ends the loop.
                            Select Case sCarpeta
                                Case st1070.ini1070(41110)
                                    pFields_Salida = gp_core10.Mod_Tablas.TES_Campos(pFieldsEdit2)
                                Case st1070.ini1070(41129)
                                    pFields_Salida = gp_core10.Mod_Tablas.ETG_Campos(pFieldsEdit2)
                                Case Else
                                    pGPMessages.ReplaceError(idx, esriGPMessageType.esriGPMessageTypeError, pParam.DisplayName & st1070.ini1070(68409))
                                    Exit For
                            End Select
                            ' If the chosen conversion returns Nothing, the unconverted clone is
                            ' kept as the output fields.
                            If pFields_Salida IsNot Nothing Then
                                pFieldsEdit2 = pFields_Salida
                            End If

                            Dim iNum As Long
                            ' The integer field is added only when FindField reports -1, so an
                            ' existing field of that name is left as it is, whatever its type.
                            iNum = pFieldsEdit2.FindField(st1070.ini1070(69028))
                            Select Case iNum
                                Case -1
                                    Dim pField As IFieldEdit
                                    pField = New ESRI.ArcGIS.Geodatabase.Field
                                    pField.Name = st1070.ini1070(69028)
                                    pField.Type = esriFieldType.esriFieldTypeInteger
                                    pFieldsEdit2.AddField(pField)
                            End Select

                            pClone = Me.m_gpValue
                            Dim gvDataElement2 As IGPValue
                            ' The output value is cloned, given the input's shape type and the new
                            ' fields, and then packed back into paramvalues so the tool reports
                            ' the output schema before running.
                            gvDataElement2 = pClone.Clone()
                            pDEFeatureClass = gvDataElement2
                            pDEFeatureClass.ShapeType = pDEFeatureClass_In.ShapeType

                            pDETable = pDEFeatureClass
                            pDETable.Fields = pFieldsEdit2
                            gvDataElement2 = pDETable
                            Me.m_pGPUtilities.PackGPValue(gvDataElement2, pParamvalue)
                        Case 2
                            Exit Select
                        Case 3
                            ' Zero passes and only values below zero are flagged; text that CDbl
                            ' cannot read ends up in the Catch.
                            If CDbl(Me.m_gpValue.GetAsText) < 0 Then
                                pGPMessages.ReplaceError(idx, esriGPMessageType.esriGPMessageTypeError, pParam.DisplayName & st1070.ini1070(72892))
                            End If
                    End Select
                End If
            Next
            Return pGPMessages
        Catch
            ' Messages already gathered are kept, and this error with code 2 is added after them.
            pGPMessages.AddError(2, st1070.ini1070(67432) & Err.Description & st1070.ini1070(67439))
            IGPFunction_Validate = pGPMessages
        End Try
    End Function
    Private Sub IGPFunction_Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, _
                                   ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute
        Dim pFLayer As IFeatureClass = Nothing
        Try
            Cor = New etgw_100_92.ETGW_CoreClass
            ' Until Execute finishes the cached array holds these values; then it is cleared, so
            ' Validate rebuilds ParameterInfo.
            m_pGPParameter_Array = paramvalues
            Dim m_GPParameter As IGPParameter
            m_GPParameter = m_pGPParameter_Array.Element(0)
            Me.m_gpValue = m_GPParameter.Value

            Dim Var As IGPVariable
            ' Model variables wrap the real value, so each parameter is unpacked before use; the
            ' same step is repeated for every index below.
            Var = TryCast(Me.m_gpValue, IGPVariable)
            If Var IsNot Nothing Then
                Me.m_gpValue = Me.m_pGPUtilities.UnpackGPValue(Me.m_gpValue)
            End If

            Dim pGPUtilities As ESRI.ArcGIS.Geoprocessing.GPUtilities = m_pGPUtilities
            Dim pDataElement As ESRI.ArcGIS.Geodatabase.IGPValue = m_gpValue
            Dim qfFilter As ESRI.ArcGIS.Geodatabase.IQueryFilter = Nothing
            ' DecodeFeatureLayer fills pFLayer, the feature class that is passed to the core.
            Call pGPUtilities.DecodeFeatureLayer(pDataElement, pFLayer, qfFilter)

            m_GPParameter = m_pGPParameter_Array.Element(1)
            Me.m_gpValue = m_GPParameter.Value
            Var = TryCast(Me.m_gpValue, IGPVariable)
            If Var IsNot Nothing Then
                Me.m_gpValue = Me.m_pGPUtilities.UnpackGPValue(Me.m_gpValue)
            End If
            Dim sOutput As String
            sOutput = Me.m_gpValue.GetAsText
            Dim en_gp As IGeoProcessorSettings
            en_gp = envMgr
            ' An existing output is deleted with a warning when overwriting is allowed; otherwise
            ' the tool stops with an error before any work is done.
            If Me.m_pGPUtilities.Exists(Me.m_gpValue) Then

                If en_gp.OverwriteOutput Then
                    message.AddWarning(sOutput & st1070.ini1070(68571))
                    Me.m_pGPUtilities.Delete(Me.m_gpValue)
                Else
                    message.AddError(2, sOutput & st1070.ini1070(68634))
                    Return
                End If
            End If

            m_GPParameter = m_pGPParameter_Array.Element(2)
            Me.m_gpValue = m_GPParameter.Value

            Var = TryCast(Me.m_gpValue, IGPVariable)
            If Var IsNot Nothing Then
                Me.m_gpValue = Me.m_pGPUtilities.UnpackGPValue(Me.m_gpValue)
            End If
            Dim sRemove As String
            sRemove = Me.m_gpValue.GetAsText

            m_GPParameter = m_pGPParameter_Array.Element(3)
            Me.m_gpValue = m_GPParameter.Value

            Var = TryCast(Me.m_gpValue, IGPVariable)
            If Var IsNot Nothing Then
                Me.m_gpValue = Me.m_pGPUtilities.UnpackGPValue(Me.m_gpValue)
            End If

            Dim dLength As Double
            ' For example, with the first removal choice, an empty length or text such as "abc"
            ' becomes 0; with any other choice the same input stops with an error; "12.5" gives
            ' 12.5 for every choice, and the sign is not checked again here.
            If Me.m_gpValue.IsEmpty = True Then
                If sRemove <> st1070.ini1070(71693) Then
                    message.AddError(2, st1070.ini1070(105433))
                    Return
                Else
                    dLength = 0
                End If
            Else
                If IsNumeric(Me.m_gpValue.GetAsText) = True Then
                    dLength = CDbl(Me.m_gpValue.GetAsText)
                Else
                    If sRemove <> st1070.ini1070(71693) Then
                        message.AddError(2, st1070.ini1070(105433))
                        Return
                    Else
                        dLength = 0
                    End If
                End If
            End If

            Dim sError As String = String.Empty
            ' The core builds the output at sOutput; when it returns Nothing, the text left in
            ' sError is added to the reported error.
            Dim fcOutput As ESRI.ArcGIS.Geodatabase.IFeatureClass = Cor.SplitPolylineBasic(pFLayer, sOutput, sRemove, dLength, sError)
            If fcOutput Is Nothing Then message.AddError(2, st1070.ini1070(94161) & sError)
        Catch
            ' Any exception here is reported as one error with code 2, using the runtime's error
            ' description.
            message.AddError(2, st1070.ini1070(94252) & Err.Description)
        Finally
            ' This also runs after the early Returns, so the next Validate always rebuilds the
            ' definitions instead of reusing runtime values.
            m_pGPParameter_Array = Nothing
        End Try
    End Sub

End Class
End Namespace
