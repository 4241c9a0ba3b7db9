' Exposes an ArcGIS geoprocessing tool that takes a polyline layer, an output feature class, a
' numeric max angle and an optional error feature class, and passes them to CleanPolyline2 on an
' ETGW_Core object. The IGPFunction members describe the four parameters in a fixed order.
' Validate fills in and checks those parameters as the dialog changes. Execute reads them back by
' the same indexes and runs the work. Validate derives a default angle from the input feature
' class and reuses it when it later checks the range of the angle. Validate and Execute both use
' the class-level pVariableValue field as scratch.
Imports System.Windows.Forms
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.DataSourcesFile
Imports System.Configuration.Install

Imports norlatro.ETModule
Imports etgw_100_92
Imports norlatro.ET_Basic


Namespace RaldeLia
Public Class LORBEVANCleanPolyline : Implements IGPFunction

    ''' <summary>
    ''' Scratch value shared by Validate and Execute. Each use overwrites it before reading, so it
    ''' carries nothing useful between calls.
    ''' </summary>
    Dim pVariableValue As IGPValue
    ''' <summary>
    ''' Cached copy of ParameterInfo, built on the first Validate call and reused by later
    ''' validations of this instance.
    ''' </summary>
    Dim inputParameters As IArray
    Dim GPUtilities As IGPUtilities = New GPUtilities
    ''' <summary>
    ''' Created both in IsLicensed and in Execute. Execute makes its own instance and does not
    ''' depend on IsLicensed having run.
    ''' </summary>
    Dim GeoETTools As ETGW_Core

    Private ReadOnly Property IGPFunction_DisplayName() As String Implements IGPFunction.DisplayName
        Get
            IGPFunction_DisplayName = ET_FunctionNames(31)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_FullName() As ESRI.ArcGIS.esriSystem.IName Implements IGPFunction.FullName
        Get
            Dim index As Integer = 1
            IGPFunction_FullName = ET_FunctionIName(index)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_HelpContext() As Integer Implements IGPFunction.HelpContext
        Get
            IGPFunction_HelpContext = 2140
        End Get
    End Property

    Private ReadOnly Property IGPFunction_HelpFile() As String Implements IGPFunction.HelpFile
        Get
            IGPFunction_HelpFile = My.Application.Info.DirectoryPath & ET_ApplicationPath
        End Get
    End Property

    Private ReadOnly Property IGPFunction_MetadataFile() As String Implements IGPFunction.MetadataFile
        Get
            IGPFunction_MetadataFile = ET_ApplicationPath2
        End Get
    End Property

    Private ReadOnly Property IGPFunction_Name() As String Implements IGPFunction.Name
        Get
            IGPFunction_Name = ET_Name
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
        GeoETTools = New etgw_100_92.ETGW_Core
        Dim licErr As Short
        ' The tool reports itself licensed only when ET_Torbi returns exactly 101. Any other
        ' return code gives False.
        licErr = GeoETTools.ET_Torbi(552988)
        If licErr = 101 Then Return True Else Return False
    End Function

    ''' <summary>
    ''' Builds the parameter definitions in the order 0 input layer, 1 output feature class, 2 max
    ''' angle, 3 error feature class. Validate and Execute read paramvalues by these indexes, so any
    ''' reordering or insertion must be mirrored there. An exception while building returns Nothing
    ''' rather than a partial array.
    ''' </summary>
    Private ReadOnly Property IGPFunction_ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements IGPFunction.ParameterInfo

        Get
            Try

                Dim psParamArray As IArray = New ESRI.ArcGIS.esriSystem.Array
                Dim pFCDom As IGPFeatureClassDomain
                Dim psParam As IGPParameterEdit

                'input Layer
                psParam = New GPParameter
                pFCDom = New GPFeatureClassDomain
                ' Limiting the domain to polyline geometry means only polyline layers are accepted
                ' as input.
                pFCDom.AddType(esriGeometryType.esriGeometryPolyline)
                psParam.DataType = New GPFeatureLayerType
                psParam.Domain = pFCDom
                psParam.Value = New GPFeatureLayer
                psParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                psParam.DisplayName = LORBEVANParameterNames(396)
                psParam.Name = LORBEVANParameterNames(397)
                psParam.Enabled = True
                psParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                psParamArray.Add(psParam)

                'output FeatureClass
                psParam = New GPParameter
                psParam.DataType = New DEFeatureClassType
                psParam.Value = New DEFeatureClass
                psParam.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                psParam.DisplayName = LORBEVANParameterNames(1101)
                psParam.Name = LORBEVANParameterNames(1102)
                psParam.Enabled = True
                psParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                psParamArray.Add(psParam)

                'Max Angle
                psParam = New GPParameter
                psParam.DataType = New GPDoubleType
                psParam.Value = New GPDouble
                psParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                psParam.DisplayName = LORBEVANParameterNames(1277)
                psParam.Enabled = True
                psParam.Name = LORBEVANParameterNames(1278)
                psParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                psParamArray.Add(psParam)

                'Error Layer
                psParam = New GPParameter
                psParam.DataType = New DEFeatureClassType
                psParam.Value = New DEFeatureClass
                psParam.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                psParam.DisplayName = LORBEVANParameterNames(1280)
                psParam.Enabled = True
                psParam.Name = LORBEVANParameterNames(1281)
                ' This is the only optional parameter. Execute treats a blank value as a request
                ' for no error layer.
                psParam.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                psParamArray.Add(psParam)

                Return psParamArray
            Catch ex As Exception
                Return Nothing
            End Try
        End Get
    End Property

    Private Function IGPFunction_Validate(ByVal paramvalues As IArray, _
                                          ByVal updateValues As Boolean, _
                                          ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements IGPFunction.Validate

        Dim inputFC As IFeatureClass = Nothing
        Dim inputLayer As IGPParameter, inputValue As IGPParameter
        Dim inPutPath As IGPValue
        Dim InProzent As Double
        Dim errfound As IGPMessage
        Dim returnErrorArray As IGPMessages
        Dim errorFC As IFeatureClass = Nothing
        Dim inTable As IDETable
        Dim outFieldsEdit As IFieldsEdit, pfieldsedit As IFieldsEdit
        Dim outClone As IClone, pClone As IClone
        Dim fields As IFields
        Dim pDefClass As IDEFeatureClass
        Dim pOutVal As IGPValue

        returnErrorArray = New GPMessages

        Try

            ' Built lazily on first validation.
            If inputParameters Is Nothing Then inputParameters = IGPFunction_ParameterInfo
            ' The framework's standard checks run first. The loop below then replaces messages by
            ' parameter index, so message i always belongs to parameter i.
            returnErrorArray = GPUtilities.InternalValidate(inputParameters, _
                                                 paramvalues, _
                                                 updateValues, _
                                                 True, _
                                                 envMgr)

            For i As Integer = 0 To inputParameters.Count - 1
                inputLayer = inputParameters.Element(i) 'get the input parameter 

                inputValue = paramvalues.Element(i)    'get the specific gp input value
                pVariableValue = GPUtilities.UnpackGPValue(inputValue)
                errfound = returnErrorArray.GetMessage(i)
               
                ' Empty values are skipped and keep whatever InternalValidate reported. InProzent
                ' stays 0 when parameter 0 is empty or doesn't exist, and every angle warning
                ' below requires InProzent <> 0.
                If pVariableValue.IsEmpty() Then
                ElseIf i = 0 Then    'check input feature

                    If GPUtilities.Exists(pVariableValue) Then
                        Dim InLayer As String
                        InLayer = pVariableValue.GetAsText
                        If InLayer.Contains("\") Then       ' in case of a path in the input field
                            InLayer = GetFileName(InLayer) ' deletes the path from inputcombo
                            pVariableValue.SetAsText(InLayer)
                        End If

                        'get the pathname of the layer and create a FeatureClass
                        GPUtilities.DecodeFeatureLayer(pVariableValue, inputFC, Nothing)
                        ' InProzent is a local, so it restarts at 0 on each Validate call. It is
                        ' set here at i = 0 and read again when the loop reaches i = 2 in the same
                        ' call.
                        InProzent = GetShapeLengthDegree(inputFC)

                        Dim angleParam As IGPParameter
                        angleParam = paramvalues.Element(2)
                        ' Once the user has altered the angle it is left as entered. Otherwise it
                        ' is overwritten with the derived value on every validation.
                        If angleParam.Altered = True Then
                            Continue For
                        End If
                        inPutPath = GPUtilities.UnpackGPValue(angleParam)               'get max angle 
                        ' Fixed 16-decimal text keeps the full precision of the derived value,
                        ' e.g. 0.25 is written as "0.2500000000000000".
                        errfound = inPutPath.SetAsText(InProzent.ToString("0.0000000000000000"))
                        GPUtilities.PackGPValue(inPutPath, angleParam)
                        ' Validation is rerun after the default is written, so the returned
                        ' messages reflect the new angle and not the value seen by the first
                        ' InternalValidate.
                        returnErrorArray = GPUtilities.InternalValidate(inputParameters, _
                                                 paramvalues, _
                                                 updateValues, _
                                                 True, _
                                                 envMgr)
                        Continue For
                    End If


                ElseIf i = 1 Then  'check output feature
                    Dim InStr As String
                    InStr = pVariableValue.GetAsText
                    If InStr.Contains("\") Then       ' in case of a path in the input field
                        InStr = GetFileName(InStr) ' deletes the path from inputcombo
                    End If
                    Dim ausgabe As String
                    ' The bare file name decides which field set is built. Only the literals
                    ' polyline and polygon are accepted below, and an empty name is skipped
                    ' without error.
                    ausgabe = GetFileNameWithoutExtension(InStr)

                    If ausgabe = String.Empty Then Continue For

                    Dim inParam As IGPParameter
                    Dim inValue As IGPValue
                    inParam = paramvalues.Element(0)             'check the fields
                    inValue = GPUtilities.UnpackGPValue(inParam)
                    inTable = GPUtilities.DecodeDETable(inValue)
                    ' Without a decodable input table there are no fields to copy, so validation
                    ' of all remaining parameters stops here.
                    If inTable Is Nothing Then Exit For
                    Dim inDefClass As IDEFeatureClass
                    inDefClass = CType(inTable, IDEFeatureClass)
                    outFieldsEdit = inTable.Fields
                    outClone = CType(outFieldsEdit, IClone)
                    ' Fields are edited on a clone, so building the output schema leaves the input
                    ' table's own field collection untouched.
                    pfieldsedit = CType(outClone.Clone, IFieldsEdit)

                    fields = Nothing
                    Select Case ausgabe
                        Case "polyline"                         'creates new fields or returns an error
                            fields = ET_DE_FieldsPolyline(CType(pfieldsedit, IFields))
                        Case "polygon"
                            fields = ET_DE_FieldsPolygon(CType(pfieldsedit, IFields))
                        Case Else
                            ' Any other non-empty name is flagged as an error on this parameter
                            ' and ends the loop. Later parameters then keep only
                            ' InternalValidate's messages.
                            returnErrorArray.ReplaceError(i, 2, inputLayer.DisplayName & LORBEVANMessages(130))
                            Exit For
                    End Select

                    ' If the field helper returns Nothing, the cloned input fields are used
                    ' unchanged.
                    If (Not fields Is Nothing) Then pfieldsedit = CType(fields, IFieldsEdit)

                    ' The output value is cloned and given the input's shape type and the prepared
                    ' fields. It is then packed back into the parameter so the declared output
                    ' schema matches the input.
                    outClone = CType(pVariableValue, IClone)            'outtable
                    pOutVal = CType(outClone.Clone, IGPValue)
                    pDefClass = CType(pOutVal, IDEFeatureClass)
                    pDefClass.ShapeType = inDefClass.ShapeType
                    inTable = CType(pDefClass, IDETable)
                    inTable.Fields = pfieldsedit
                    pOutVal = CType(inTable, IGPValue)
                    GPUtilities.PackGPValue(pOutVal, inputValue)

                ElseIf i = 2 Then   'check max angle
                    ' A negative angle is an error and skips the range warnings. CDbl throws on
                    ' non-numeric text, which lands in the Catch at the end.
                    If CDbl(pVariableValue.GetAsText) < 0.0 Then
                        returnErrorArray.ReplaceError(i, 2, inputLayer.DisplayName & LORBEVANMessages(137))
                        Continue For
                    End If
                    ' Only the first matching warning is used, in this order. With InProzent =
                    ' 0.5: 0 gives message 34, 60000 (above 50000) gives 35, 0.004 (below 0.005)
                    ' gives 36, and 600 (above 500 but not above 50000) gives 37. Because the
                    ' 100000 factor is tested before the 1000 factor, any value above both gets
                    ' 35.
                    If CDbl(pVariableValue.GetAsText) = 0.0 Then
                        returnErrorArray.ReplaceWarning(i, LORBEVANMessages(34))
                    ElseIf (CDbl(pVariableValue.GetAsText) > (InProzent * 100000.0)) And InProzent <> 0.0 Then
                        returnErrorArray.ReplaceWarning(i, LORBEVANMessages(35))
                    ElseIf (CDbl(pVariableValue.GetAsText) < (InProzent / 100.0)) And InProzent <> 0.0 Then
                        returnErrorArray.ReplaceWarning(i, LORBEVANMessages(36))
                    ElseIf (CDbl(pVariableValue.GetAsText) > (InProzent * 1000.0)) And InProzent <> 0.0 Then
                        returnErrorArray.ReplaceWarning(i, LORBEVANMessages(37))
                    End If

                ElseIf i = 3 Then  'check errorfeatureclass
                    Dim InErrStr As String
                    InErrStr = pVariableValue.GetAsText
                    If InErrStr.Contains("\") Then       ' in case of a path in the input field
                        InErrStr = GetFileName(InErrStr) ' deletes the path from inputcombo
                    End If
                    Dim ausgabeerr As String
                    ausgabeerr = GetFileNameWithoutExtension(InErrStr)
                    If ausgabeerr = String.Empty Then Continue For

                    Dim inParam As IGPParameter
                    Dim inValue As IGPValue
                    inParam = paramvalues.Element(0)             'check the fields
                    inValue = GPUtilities.UnpackGPValue(inParam)
                    inTable = GPUtilities.DecodeDETable(inValue)
                    If inTable Is Nothing Then Exit For
                    pfieldsedit = inTable.Fields
                    pClone = CType(pfieldsedit, IClone)
                    outFieldsEdit = CType(pClone.Clone, IFieldsEdit)

                    fields = Nothing
                    Select Case ausgabeerr
                        Case "polyline"                         'creates new fields or returns an error
                            fields = ET_DE_FieldsPolyline(CType(outFieldsEdit, IFields))
                        Case "polygon"
                            fields = ET_DE_FieldsPolygon(CType(outFieldsEdit, IFields))
                        Case Else
                            returnErrorArray.ReplaceError(i, 2, inputLayer.DisplayName & LORBEVANMessages(130))
                            Exit For
                    End Select

                    If (Not fields Is Nothing) Then outFieldsEdit = CType(fields, IFieldsEdit)
                    Dim errfind As Long
                    ' The error output must carry an integer field named by ET_DBStrings(38). It
                    ' is added only when the chosen field set lacks it, so repeated validations
                    ' don't add it twice.
                    errfind = outFieldsEdit.FindField(ET_DBStrings(38))
                    If errfind = -1 Then
                        Dim ErrorField As IFieldEdit = New Field
                        ErrorField.Name = ET_DBStrings(38)
                        ErrorField.Type = esriFieldType.esriFieldTypeInteger
                        outFieldsEdit.AddField(ErrorField)
                    End If

                    pClone = CType(pVariableValue, IClone)            'outtable
                    pOutVal = CType(pClone.Clone, IGPValue)
                    pDefClass = CType(pOutVal, IDEFeatureClass)
                    ' Unlike the main output, whose shape type is copied from the input, the error
                    ' feature class is always declared as polyline.
                    pDefClass.ShapeType = esriGeometryType.esriGeometryPolyline
                    inTable = CType(pDefClass, IDETable)
                    inTable.Fields = outFieldsEdit
                    pOutVal = CType(pDefClass, IGPValue)
                    GPUtilities.PackGPValue(pOutVal, inputValue)

                End If

           
            Next i
            Return returnErrorArray

        Catch ex As Exception
            ' Any exception becomes one added error that includes Err.Description. Messages
            ' already collected in returnErrorArray are kept.
            returnErrorArray.AddError(2, LORBEVANMessages(1) & Err.Description & LORBEVANMessages(5))
            Return returnErrorArray
        End Try

    End Function

    ''' <summary>
    ''' Reads the four parameters by index and deletes or rejects existing outputs according to the
    ''' overwrite setting. It then hands the work to CleanPolyline2 and reports a Nothing result as
    ''' an error.
    ''' </summary>
    Private Sub IGPFunction_Execute(ByVal paramvalues As IArray, _
                                    ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, _
                                    ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, _
                                    ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements IGPFunction.Execute

        Dim bolchecklayer As Boolean
        Dim InProz As Double
        Dim inputFC As IFeatureClass = Nothing   'FeatureClass 1
        Dim outputLayer As String
        Dim Err_Layer As String
        Dim Err_FC As IFeatureClass = Nothing
        Dim Return_FC As IFeatureClass
        Dim ReturnValue As String

        Try
            GeoETTools = New etgw_100_92.ETGW_CoreClass
            Dim inputParameters As IArray = paramvalues

            Dim gpParameter As IGPParameter

            'Input-Layer or -Feature
            gpParameter = inputParameters.Element(0)
            pVariableValue = gpParameter.Value
            ' A value may arrive as a geoprocessing variable. It is unpacked so that
            ' DecodeFeatureLayer and GetAsText work on the underlying value.
            Dim gvar As IGPVariable = TryCast(pVariableValue, IGPVariable)
            If Not gvar Is Nothing Then pVariableValue = GPUtilities.UnpackGPValue(pVariableValue)

            'get the pathname of the layer and create a inputFC
            GPUtilities.DecodeFeatureLayer(pVariableValue, inputFC, Nothing)

            gpParameter = inputParameters.Element(1) 'get outputlayer
            pVariableValue = gpParameter.Value
            Dim gvar4 As IGPVariable = TryCast(pVariableValue, IGPVariable)
            If Not gvar4 Is Nothing Then pVariableValue = GPUtilities.UnpackGPValue(pVariableValue)
            outputLayer = pVariableValue.GetAsText
            Dim sSettings As ESRI.ArcGIS.Geoprocessing.IGeoProcessorSettings
            ' The environment manager is read through IGeoProcessorSettings to get the overwrite
            ' setting.
            sSettings = envMgr


            'check existing output
            If (GPUtilities.Exists(pVariableValue)) Then
                If (sSettings.OverwriteOutput = True) Then
                    message.AddWarning(outputLayer & LORBEVANMessages(45))
                    GPUtilities.Delete(pVariableValue)
                Else
                    message.AddError(2, outputLayer & LORBEVANMessages(46))
                    Exit Sub
                End If
            End If


            gpParameter = inputParameters.Element(2) 'get max angle
            pVariableValue = gpParameter.Value
            Dim gvar5 As IGPVariable = TryCast(pVariableValue, IGPVariable)
            If Not gvar5 Is Nothing Then pVariableValue = GPUtilities.UnpackGPValue(pVariableValue)
            InProz = CDbl(pVariableValue.GetAsText)
           
            gpParameter = inputParameters.Element(3) 'get error layer
            pVariableValue = gpParameter.Value
            Dim gvar6 As IGPVariable = TryCast(pVariableValue, IGPVariable)
            If Not gvar6 Is Nothing Then pVariableValue = GPUtilities.UnpackGPValue(pVariableValue)
            Err_Layer = pVariableValue.GetAsText

            'check existing output
            If GPUtilities.Exists(pVariableValue) Then
                If (sSettings.OverwriteOutput = True) Then
                    message.AddWarning(Err_Layer & LORBEVANMessages(45))
                    GPUtilities.Delete(pVariableValue)
                Else
                    message.AddError(2, Err_Layer & LORBEVANMessages(46))
                    Exit Sub
                End If
            End If

            ' A blank or whitespace-only error layer path turns the error output off. Err_Layer is
            ' still passed along either way.
            If Len(Trim(Err_Layer)) = 0 Then
                bolchecklayer = False
            Else
                bolchecklayer = True
            End If

            ReturnValue = String.Empty

            ' When no feature class comes back, the text in ReturnValue is appended to the error
            ' message and Execute ends.
            Return_FC = GeoETTools.CleanPolyline2(inputFC, outputLayer, InProz, bolchecklayer, Err_Layer, Err_FC, ReturnValue)
            If Return_FC Is Nothing Then
                message.AddError(2, LORBEVANMessages(19) & ReturnValue)
                Exit Sub
            End If

        Catch ex As Exception
            ' Exceptions are reported as a tool error with Err.Description rather than propagated
            ' to the caller.
            message.AddError(2, LORBEVANMessages(23) & Err.Description)
        End Try
    End Sub

End Class
End Namespace
