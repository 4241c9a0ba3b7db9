' Defines an ArcGIS geoprocessing tool that reads Z characteristics from a Z-enabled polyline or
' polygon layer and writes them to a new feature class. ParameterInfo declares five parameters: an
' input layer, an output feature class, two optional whole numbers from 0 to 8, and an optional
' double. Validate checks the input and builds a polyline schema for the output from the input
' fields plus a fixed set of double fields, so the output is described before the tool runs.
' Execute reads the same five values, handles an existing output, fills in defaults and passes the
' work to ETGW_Core.PolylineGetZCharacteristics2.
Imports System.Runtime.InteropServices
Imports etgw_100_92

Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Geometry


Namespace RaldeLia
Public Class LORBEVANGetZChars
  Implements IGPFunction

  ''' <summary>
  ''' Scratch holder for whichever parameter value is being handled; Validate and Execute both
  ''' overwrite it for each index in turn, so it holds nothing meaningful between calls.
  ''' </summary>
  Dim m_Parameters As IGPValue
  ''' <summary>
  ''' Parameter definitions cached by the first Validate call, so later validations reuse one array
  ''' instead of building a new one from ParameterInfo each time.
  ''' </summary>
  Dim m_ParameterInfo As IArray
  ''' <summary>
  ''' Created with the instance and shared by Validate and Execute for unpacking, decoding, packing,
  ''' existence checks and deletion of geoprocessing values.
  ''' </summary>
  Dim m_GPUtilities As GPUtilities = New GPUtilitiesClass
  ''' <summary>
  ''' Replaced by a new instance in both IsLicensed and Execute, so the two calls never share one
  ''' core object.
  ''' </summary>
  Dim m_ETGW_Core As ETGW_Core
#Region "IGPFunction Members"

  Public ReadOnly Property DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
    Get
      ' Display texts and parameter names in this class all come from the shared string table by
      ' numeric id.
      Return Common.StringTable.GetText(23505)
    End Get
  End Property

  Public ReadOnly Property FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
    Get
      Return CType(Common.GPNames.GetFunctionName(61), IName)
    End Get
  End Property

  Public ReadOnly Property HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
    Get
      Return 2160
    End Get
  End Property

  Public ReadOnly Property HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
    Get
      Return Common.AppInfo.Install.Info.DirectoryPath & Common.StringTable.GetText(46447)
    End Get
  End Property

  Public ReadOnly Property MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
    Get
      Return Common.StringTable.GetText(103478)
    End Get
  End Property

  Public ReadOnly Property Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
    Get
      Return Common.StringTable.GetText(4026)
    End Get
  End Property

  Public ReadOnly Property DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
    Get
      ' Returning Nothing leaves the framework to build its default dialog from ParameterInfo.
      Return Nothing
    End Get
  End Property

  Public Function GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
    ' No custom renderer is supplied for any parameter.
    Return Nothing
  End Function

#End Region


  Public Function IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
    m_ETGW_Core = New ETGW_Core
    ' The tool reports itself licensed only when the core check returns exactly 101; any other
    ' result disables it.
    If m_ETGW_Core.ET_Torbi(552988) <> 101 Then Return False
    Return True
  End Function

#Region "IGPFunction Members"

  Public ReadOnly Property ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
    Get
      ' Builds a new array on every call, so callers that need a stable set should cache it, as
      ' Validate does; any failure while building returns Nothing.
      Try
        Dim paramInfo As IArray = New ArrayClass
        Dim param As IGPParameterEdit

        param = New GPParameterClass
        Dim geoClass As IGPFeatureClassDomain
        geoClass = New GPFeatureClassDomainClass
        ' The domain limits the required input to polyline and polygon layers; point and
        ' multipoint layers are rejected by the framework before Validate runs.
        geoClass.AddType(esriGeometryType.esriGeometryPolyline)
        geoClass.AddType(esriGeometryType.esriGeometryPolygon)
        param.DataType = New GPFeatureLayerType
        param.Domain = geoClass
        param.Value = New GPFeatureLayer
        param.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
        param.DisplayName = Common.StringTable.GetText(67215)
        param.Name = Common.StringTable.GetText(67242)
        param.Enabled = True
        param.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
        paramInfo.Add(param)

        ' Index 1 is the required output feature class; Validate rewrites its schema and Execute
        ' takes its text as the output path.
        param = New GPParameterClass
        param.DataType = New DEFeatureClassType
        param.Value = New DEFeatureClass
        param.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
        param.DisplayName = Common.StringTable.GetText(67611)
        param.Name = Common.StringTable.GetText(67652)
        param.Enabled = True
        param.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
        paramInfo.Add(param)

        ' Index 2 is optional; when left blank, Execute uses 2 in its place.
        param = New GPParameterClass
        param.DataType = New GPLongType
        param.Value = New GPLong
        param.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
        param.DisplayName = Common.StringTable.GetText(67941)
        param.Enabled = True
        param.Name = Common.StringTable.GetText(68054)
        param.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
        Dim numLngId As IGPNumericDomain = New GPNumericDomainClass
        numLngId.AllowEmpty = False
        numLngId.LowLimit = 0
        numLngId.LowLimitInclusive = True
        ' With both limits inclusive, values 0 through 8 are allowed; for example, 9 fails the
        ' framework's domain check before Execute is reached.
        numLngId.SetHighLimit(True, 8)
        param.Domain = numLngId
        paramInfo.Add(param)

        ' Index 3 has the same optional 0 to 8 range and the same blank default of 2 in Execute.
        param = New GPParameterClass
        param.DataType = New GPLongType
        param.Value = New GPLong
        param.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
        param.DisplayName = Common.StringTable.GetText(68087)
        param.Enabled = True
        param.Name = Common.StringTable.GetText(68202)
        param.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
        Dim numLngNo As IGPNumericDomain = New GPNumericDomainClass
        numLngNo.AllowEmpty = False
        numLngNo.LowLimit = 0
        numLngNo.LowLimitInclusive = True
        numLngNo.SetHighLimit(True, 8)
        param.Domain = numLngNo
        paramInfo.Add(param)

        ' Index 4 has no domain; Validate rejects negative values itself, and Execute uses
        ' -1000000000 when the text isn't numeric.
        param = New GPParameterClass
        param.DataType = New GPDoubleType
        param.Value = New GPDouble
        param.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
        param.DisplayName = Common.StringTable.GetText(103515)
        param.Enabled = True
        param.Name = Common.StringTable.GetText(103540)
        param.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
        paramInfo.Add(param)

        Return paramInfo
      Catch
        Return Nothing
      End Try
    End Get

  End Property

  ''' <summary>
  ''' Runs the framework's standard checks first, then walks the parameters by index and replaces
  ''' the message for a parameter with an error where a custom rule fails. Each error leaves the
  ''' loop, so parameters after the failing one get no custom checks in that pass.
  ''' </summary>
  Public Function Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate
    Dim i As Integer
    Dim inpFC As IFeatureClass = Nothing
    Dim m_GPMessage As IGPMessage
    Dim m_GPMessages As IGPMessages = New GPMessagesClass
    Try
      ' ParameterInfo is read only once and then reused from the field.
      If m_ParameterInfo Is Nothing Then m_ParameterInfo = ParameterInfo
      ' InternalValidate gives one message per parameter, in the same order as m_ParameterInfo,
      ' which the loop relies on when it calls GetMessage(i) and ReplaceError(i, ...).
      m_GPMessages = m_GPUtilities.InternalValidate(m_ParameterInfo, paramvalues, _
                                          updateValues, True, envMgr)
      For i = 0 To m_ParameterInfo.Count - 1
        '
        Dim theInputParam As IGPParameter = m_ParameterInfo.Element(i)
        Dim pGPParameter As IGPParameter = paramvalues.Element(i)
        ' Unpacking resolves model variables to their underlying values, so the checks below see
        ' the real layer or path.
        m_Parameters = m_GPUtilities.UnpackGPValue(pGPParameter)
        m_GPMessage = m_GPMessages.GetMessage(i)
        '
        If m_Parameters.IsEmpty Then
          '
        ElseIf i = 0 Then
          ' For an existing input, a name holding the marker text is cleaned and written back
          ' before the layer is decoded into a feature class.
          If m_GPUtilities.Exists(m_Parameters) Then
            Dim lyrNm As String = m_Parameters.GetAsText
            If lyrNm.Contains(Common.StringTable.GetText(41678)) Then
              lyrNm = Common.FieldTools.CleanName(lyrNm)
              Dim setMsg As IGPMessage = m_Parameters.SetAsText(lyrNm)
            End If
            Dim queryFilter As IQueryFilter = Nothing
            ' The query filter it returns isn't used; only the decoded feature class is checked.
            m_GPUtilities.DecodeFeatureLayer(m_Parameters, inpFC, queryFilter)
            '
            If Common.Checks.IsValidInput(inpFC) Then Continue For
            ' A decoded class that fails IsValidInput gets the same error text that the Z check
            ' below uses.
            m_GPMessages.ReplaceError(i, 2, _
                                      theInputParam.DisplayName & Common.StringTable.GetText(103553))
            Exit For
          End If
          '
          Dim l_Fc As IDEFeatureClass = m_Parameters
          ' An input that doesn't exist yet is read as a data element, and only its HasZ flag is
          ' checked; an element without Z values is rejected.
          If l_Fc.HasZ Then Continue For
          m_GPMessages.ReplaceError(i, 2, _
          theInputParam.DisplayName & Common.StringTable.GetText(103553))
          Exit For
          '
        ElseIf i = 1 Then
          '
          Dim sFnm As String = m_Parameters.GetAsText
          ' The output path is cleaned the same way as the input name, and only its base name is
          ' compared below.
          If sFnm.Contains(Common.StringTable.GetText(41678)) Then sFnm = Common.FieldTools.CleanName(sFnm)
          Dim newField As String = Common.FieldTools.GetBaseName(sFnm)
          ' A blank output name is left to the framework's required-parameter check.
          If newField = String.Empty Then Continue For
          Dim tmpFc As IGPParameter = paramvalues.Element(0)
          Dim v1 As IGPValue
          v1 = m_GPUtilities.UnpackGPValue(tmpFc)
          ' The output schema comes from the input at index 0; if that can't be decoded as a
          ' table, the loop stops without an error.
          Dim theTable As IDETable = m_GPUtilities.DecodeDETable(v1)
          If theTable Is Nothing Then Exit For
          Dim pFc As IDEFeatureClass = theTable
          Dim ip As IFieldsEdit = theTable.Fields
          Dim pClone As IClone = ip
          ' The input field set is cloned, so adding output fields never changes the input's own
          ' schema.
          Dim ds As IFieldsEdit = pClone.Clone()
          Dim tblFieldsNames As IFields = Nothing
          ' The output base name selects which extra field group goes into the schema; any base
          ' name other than the two recognised ones is reported as an error on this parameter.
          If newField = Common.StringTable.GetText(41110) Then
            tblFieldsNames = Common.FieldTools.AddChainageFields(CType(ds, IFields))
          ElseIf newField = Common.StringTable.GetText(41129) Then
            tblFieldsNames = Common.FieldTools.AddSideFields(CType(ds, IFields))
          Else
            m_GPMessages.ReplaceError(i, 2, _
                                            theInputParam.DisplayName & Common.StringTable.GetText(68409))
            Exit For
          End If
          ' A helper that returns Nothing leaves the cloned field set unchanged, and the double
          ' fields below are still added to it.
          If Not tblFieldsNames Is Nothing Then
            ds = tblFieldsNames
          End If
          ' Each of the following blocks adds a double field only when no field of that name
          ' exists yet, so rerunning Validate, or an input that already carries these names, never
          ' adds duplicates.
          Dim LOC_X As Long = ds.FindField(Common.StringTable.GetText(103600))
          If LOC_X = -1 Then
            Dim f31 As IFieldEdit = New Field
            f31.Name = Common.StringTable.GetText(103600)
            f31.Type = esriFieldType.esriFieldTypeDouble
            ds.AddField(f31)
          End If
          Dim LOC_Y As Long = ds.FindField(Common.StringTable.GetText(103619))
          If LOC_Y = -1 Then
            Dim f31 As IFieldEdit = New Field
            f31.Name = Common.StringTable.GetText(103619)
            f31.Type = esriFieldType.esriFieldTypeDouble
            ds.AddField(f31)
          End If
          Dim NODE_X As Long = ds.FindField(Common.StringTable.GetText(103638))
          If NODE_X = -1 Then
            Dim f31 As IFieldEdit = New Field
            f31.Name = Common.StringTable.GetText(103638)
            f31.Type = esriFieldType.esriFieldTypeDouble
            ds.AddField(f31)
          End If
          Dim NODE_Y As Long = ds.FindField(Common.StringTable.GetText(103649))
          If NODE_Y = -1 Then
            Dim f31 As IFieldEdit = New Field
            f31.Name = Common.StringTable.GetText(103649)
            f31.Type = esriFieldType.esriFieldTypeDouble
            ds.AddField(f31)
          End If
          Dim NODE_A As Long = ds.FindField(Common.StringTable.GetText(103660))
          If NODE_A = -1 Then
            Dim f31 As IFieldEdit = New Field
            f31.Name = Common.StringTable.GetText(103660)
            f31.Type = esriFieldType.esriFieldTypeDouble
            ds.AddField(f31)
          End If
          Dim NODE_L As Long = ds.FindField(Common.StringTable.GetText(103673))
          If NODE_L = -1 Then
            Dim f31 As IFieldEdit = New Field
            f31.Name = Common.StringTable.GetText(103673)
            f31.Type = esriFieldType.esriFieldTypeDouble
            ds.AddField(f31)
          End If
          Dim NODE_R As Long = ds.FindField(Common.StringTable.GetText(103690))
          If NODE_R = -1 Then
            Dim f31 As IFieldEdit = New Field
            f31.Name = Common.StringTable.GetText(103690)
            f31.Type = esriFieldType.esriFieldTypeDouble
            ds.AddField(f31)
          End If
          Dim RGHT_A As Long = ds.FindField(Common.StringTable.GetText(103699))
          If RGHT_A = -1 Then
            Dim f32 As IFieldEdit = New Field
            f32.Name = Common.StringTable.GetText(103699)
            f32.Type = esriFieldType.esriFieldTypeDouble
            ds.AddField(f32)
          End If
          Dim NODE_Z As Long = ds.FindField(Common.StringTable.GetText(103712))
          If NODE_Z = -1 Then
            Dim f32 As IFieldEdit = New Field
            f32.Name = Common.StringTable.GetText(103712)
            f32.Type = esriFieldType.esriFieldTypeDouble
            ds.AddField(f32)
          End If
          '
          Dim LEFT_AZ As Long = ds.FindField(Common.StringTable.GetText(103729))
          If LEFT_AZ = -1 Then
            Dim f32 As IFieldEdit = New Field
            f32.Name = Common.StringTable.GetText(103729)
            f32.Type = esriFieldType.esriFieldTypeDouble
            ds.AddField(f32)
          End If
          Dim RGHT_AZ As Long = ds.FindField(Common.StringTable.GetText(103750))
          If RGHT_AZ = -1 Then
            Dim f32 As IFieldEdit = New Field
            f32.Name = Common.StringTable.GetText(103750)
            f32.Type = esriFieldType.esriFieldTypeDouble
            ds.AddField(f32)
          End If
          Dim DIR_AZ As Long = ds.FindField(Common.StringTable.GetText(103765))
          If DIR_AZ = -1 Then
            Dim f32 As IFieldEdit = New Field
            f32.Name = Common.StringTable.GetText(103765)
            f32.Type = esriFieldType.esriFieldTypeDouble
            ds.AddField(f32)
          End If

          ' The output value is cloned, given the polyline shape type and the new field set, and
          ' packed back into its parameter. This is how the output schema reaches the framework
          ' and downstream tools before Execute runs.
          Dim pClone1 As IClone = m_Parameters
          Dim pOutputFC As IGPValue = pClone1.Clone()
          pFc = pOutputFC
          pFc.ShapeType = esriGeometryType.esriGeometryPolyline
          theTable = pFc
          theTable.Fields = ds
          pOutputFC = theTable
          Dim outputFC As IGPParameter = paramvalues.Element(i)
          m_GPUtilities.PackGPValue(pOutputFC, outputFC)
          '
        ElseIf i = 2 Then
          '
        ElseIf i = 3 Then
          '
        ElseIf i = 4 Then
          '
          If CDbl(m_Parameters.GetAsText) < 0 Then
            ' Negative values are rejected here; text that isn't numeric makes CDbl throw, and the
            ' Catch below reports that as a general validation error.
            m_GPMessages.ReplaceError(i, 2, _
                                      theInputParam.DisplayName & Common.StringTable.GetText(72892))
          End If
          '
        End If
        '
      Next
      Return m_GPMessages
    Catch
      ' Any unexpected failure during validation becomes a single error that wraps the runtime
      ' error description, added to the messages gathered so far.
      m_GPMessages.AddError(2, Common.StringTable.GetText(67432) & Err.Description & Common.StringTable.GetText(67439))
      Return m_GPMessages
    End Try
    '
  End Function

  Public Sub Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute
    Dim pFeatClass As IFeatureClass = Nothing
    Try
      ' A new core object is created for each run, separately from the one made by IsLicensed.
      m_ETGW_Core = New ETGW_Core
      ' A local: the field of this name keeps the definitions that Validate caches.
      Dim m_ParameterInfo As IArray = paramvalues
      Dim outFC1 As IFeatureClass
      Dim pGPParam As IGPParameter = m_ParameterInfo.Element(0)
      m_Parameters = pGPParam.Value
      ' Each parameter value is unpacked only when it is a model variable, so plain values are
      ' read directly.
      Dim pGPVar As IGPVariable = TryCast(m_Parameters, IGPVariable)
      If Not pGPVar Is Nothing Then
        m_Parameters = m_GPUtilities.UnpackGPValue(m_Parameters)
      End If
      Dim pFilt1 As IQueryFilter = Nothing
      ' The input layer is decoded to its feature class; the returned filter isn't passed on to
      ' the core call.
      m_GPUtilities.DecodeFeatureLayer(m_Parameters, pFeatClass, pFilt1)
      ' Check parameter 1
      pGPParam = m_ParameterInfo.Element(1)
      m_Parameters = pGPParam.Value
      If TypeOf m_Parameters Is IGPVariable Then
        m_Parameters = m_GPUtilities.UnpackGPValue(m_Parameters)
      End If
      'Get the derived output name and verify.
      Dim pFullPath As String = m_Parameters.GetAsText
      Dim pMxDocc As IGeoProcessorSettings = envMgr
      ' An existing output is deleted only when the environment allows overwriting; otherwise the
      ' run stops with an error before any work is done.
      If m_GPUtilities.Exists(m_Parameters) Then
        If pMxDocc.OverwriteOutput Then
          message.AddWarning(pFullPath & Common.StringTable.GetText(68571))
          m_GPUtilities.Delete(m_Parameters)
        Else
          message.AddError(2, pFullPath & Common.StringTable.GetText(68634))
          Return
        End If
      End If
      pGPParam = m_ParameterInfo.Element(2)
      m_Parameters = pGPParam.Value
      If TypeOf m_Parameters Is IGPVariable Then
        m_Parameters = m_GPUtilities.UnpackGPValue(m_Parameters)
      End If
      Dim idChars As Integer
      ' A blank value falls back to 2; any other text goes through CInt, so a value that isn't a
      ' number ends in the Catch.
      If Len(m_Parameters.GetAsText) = 0 Then
        idChars = 2
      Else
        idChars = CInt(m_Parameters.GetAsText)
      End If
      pGPParam = m_ParameterInfo.Element(3)
      m_Parameters = pGPParam.Value
      If TypeOf m_Parameters Is IGPVariable Then
        m_Parameters = m_GPUtilities.UnpackGPValue(m_Parameters)
      End If
      Dim NodeChars As Integer
      If Len(m_Parameters.GetAsText) = 0 Then
        NodeChars = 2
      Else
        NodeChars = CInt(m_Parameters.GetAsText)
      End If
      pGPParam = m_ParameterInfo.Element(4)
      m_Parameters = pGPParam.Value
      Dim pGPVar3 As IGPVariable = TryCast(m_Parameters, IGPVariable)
      If Not pGPVar3 Is Nothing Then
        m_Parameters = m_GPUtilities.UnpackGPValue(m_Parameters)
      End If
      Dim noDataZ As Double
      ' A blank or non-numeric value falls back to -1000000000, which is passed to the core call
      ' as the no-data Z value.
      If IsNumeric(m_Parameters.GetAsText) Then
        noDataZ = CDbl(m_Parameters.GetAsText)
      Else
        noDataZ = -1000000000
      End If
      Dim errorinfo As String = String.Empty
      ' The core call builds the output at pFullPath from the input feature class and the three
      ' settings; on failure it returns Nothing and fills errorinfo.
      outFC1 = m_ETGW_Core.PolylineGetZCharacteristics2(pFeatClass, pFullPath, idChars, NodeChars, noDataZ, errorinfo)

      ' A failed core call is reported with the core's own error text and ends the run.
      If outFC1 Is Nothing Then
        message.AddError(2, Common.StringTable.GetText(103784) & errorinfo)
        Return
      End If

    Catch
      ' Any exception during execution is turned into a single tool error carrying the runtime
      ' error description, instead of escaping to the framework.
      message.AddError(2, Common.StringTable.GetText(103889) & Err.Description)
    End Try

  End Sub

#End Region
End Class
End Namespace
