' Wraps an operation over a point layer and a polyline layer as an ArcGIS geoprocessing tool by
' implementing IGPFunction. ParameterInfo defines four parameters by position: point layer,
' polyline layer, output feature class and a double. Validate and Execute both read paramvalues by
' those same indices. Validate runs the framework's standard checks, then compares the two inputs'
' spatial references, builds the output schema with extra fields and rejects a negative double.
' Execute decodes the inputs, handles an existing output according to OverwriteOutput, and passes
' everything to ET's Perpendiculars_PointsToPolylines call, reporting failure through the message
' list.
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports System.ComponentModel
Imports System.Runtime.InteropServices

Namespace RaldeLia
<CLSCompliant(False)> _
Public Class LORBEVANPerpendicularsToPolylines

  Implements IGPFunction

  ''' <summary>
  ''' Scratch holder for the value currently being read; Execute and Validate both overwrite it for
  ''' each parameter, so its contents mean nothing between calls.
  ''' </summary>
  Dim m_Value As IGPValue
  ''' <summary>
  ''' Parameter definitions cached by Validate on first use; Execute works through its own local of
  ''' the same name instead.
  ''' </summary>
  Dim m_ParameterInfo As IArray
  ''' <summary>
  ''' Created once in the constructor and reused for unpacking, decoding, existence checks, deletion
  ''' and packing of values.
  ''' </summary>
  Dim m_GPUtilities As IGPUtilities
  ''' <summary>
  ''' Assigned a new instance in IsLicensed and again in Execute, so no instance is carried from the
  ''' licensing check into a run.
  ''' </summary>
  Dim ET As etgw_100_92.ETGW_Core

  Public Sub New()

    m_GPUtilities = New GPUtilities

  End Sub

#Region "IGPFunction Member"

  Public ReadOnly Property Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
    Get
      Return "Perpendiculars_PointsToPolylines"
    End Get
  End Property

  Public ReadOnly Property DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
    Get
      ' Looked up by entry number in the localized display-name table, so the caption follows the
      ' UI language.
      Return ET_Languages.LORBEVAN.GetString(ET_Languages.ETGPUI.UIDisplayNames, 10003)
    End Get
  End Property

  Public ReadOnly Property FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
    Get
      Return CType(LORBEVANFunctionFactory.GetFunctionName(90), ESRI.ArcGIS.esriSystem.IName)
    End Get
  End Property

  Public ReadOnly Property MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
    Get
      Return "PerpendicularsToPolylines_ET.XML"
    End Get
  End Property

  Public ReadOnly Property DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
    Get
      ' Nothing lets the framework build its default dialog from ParameterInfo.
      Return Nothing
    End Get
  End Property

  Public ReadOnly Property HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
    Get
      Return My.Application.Info.DirectoryPath & "\msdn.chm"
    End Get
  End Property

  Public ReadOnly Property HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
    Get
      Return 6190
    End Get
  End Property

  Public Function GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
    ' No custom renderer, so outputs are drawn with the framework's defaults.
    Return Nothing
  End Function

  Public Function IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed

    ET = New etgw_100_92.ETGW_CoreClass

    ' Only the exact return value 101 counts as licensed; any other result makes the tool
    ' unavailable.
    If ET.ET_Torbi(552988) <> 101 Then
      Return False
    End If

    Return True

  End Function

  Public Sub Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute

    Try

      ET = New etgw_100_92.ETGW_CoreClass

      ' Working through this local leaves the m_ParameterInfo field, which holds Validate's cached
      ' definitions, untouched.
      Dim m_ParameterInfo As IArray = paramvalues

      Dim pStInFeatClass As IFeatureClass = Nothing
      Dim pParam As IGPParameter
      ' Index 0 is the point layer defined first in ParameterInfo; a GP variable is unpacked to
      ' its value before DecodeFeatureLayer fills the feature class variable.
      pParam = m_ParameterInfo.Element(0)
      m_Value = pParam.Value
      If TypeOf m_Value Is IGPVariable Then m_Value = m_GPUtilities.UnpackGPValue(m_Value)
      m_GPUtilities.DecodeFeatureLayer(m_Value, pStInFeatClass, Nothing)

      Dim pStPolylinesFeatClass As IFeatureClass = Nothing
      ' Index 1 is the polyline layer, decoded the same way.
      pParam = m_ParameterInfo.Element(1)
      m_Value = pParam.Value
      If TypeOf m_Value Is IGPVariable Then m_Value = m_GPUtilities.UnpackGPValue(m_Value)
      m_GPUtilities.DecodeFeatureLayer(m_Value, pStPolylinesFeatClass, Nothing)


      Dim strOutDataSetName As String
      pParam = m_ParameterInfo.Element(2)
      m_Value = pParam.Value
      If TypeOf m_Value Is IGPVariable Then m_Value = m_GPUtilities.UnpackGPValue(m_Value)
      ' The output is carried only as its text path and is passed on as text.
      strOutDataSetName = CType(m_Value.GetAsText(), String)

      Dim pEnvMGr As IGeoProcessorSettings
      pEnvMGr = envMgr

      'basierend auf Overwriteoutput
      If m_GPUtilities.Exists(m_Value) = True Then
        ' With OverwriteOutput on, the existing dataset is deleted after a warning; with it off,
        ' the tool stops with an error and nothing is computed.
        If pEnvMGr.OverwriteOutput = True Then
          message.AddWarning(strOutDataSetName & " existiert bereits und wird überschrieben.")
          m_GPUtilities.Delete(m_Value)
        Else
          message.AddError(2, strOutDataSetName & " existiert bereits.")
          Exit Sub
        End If
      End If



      ' Index 3 is the distance value that Validate has already rejected when negative.
      pParam = m_ParameterInfo.Element(3)
      m_Value = pParam.Value

      If TypeOf m_Value Is IGPVariable Then m_Value = m_GPUtilities.UnpackGPValue(m_Value)
      Dim dblBuffer As Double
      ' CType from String follows the current culture's number format, so a decimal separator that
      ' doesn't match it throws into the Catch below.
      dblBuffer = CType(m_Value.GetAsText(), Double)


      Dim strReport As String = String.Empty
      ' A Nothing result counts as failure, and strReport is appended to the localized error text.
      Dim pStOutFeatClass As IFeatureClass = ET.Perpendiculars_PointsToPolylines(pStInFeatClass, pStPolylinesFeatClass, strOutDataSetName, dblBuffer, strReport)
      If pStOutFeatClass Is Nothing Then
        message.AddError(2, ET_Languages.ET_Languages.ETGFL.GetString(ET_Languages.ETGFL.Etgfl_04) & strReport)
        Exit Sub
      End If

    Catch ex As Exception
      ' Any exception, including a failed number conversion, becomes a single error message built
      ' from Err.Description; Execute never rethrows.
      message.AddError(2, ET_Languages.ET_Languages.ETGFL.GetString(ET_Languages.ETGFL.Etgfl_05) & Err.Description)
    End Try

  End Sub

  Public ReadOnly Property ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
    Get
      Try
        ' A new array and new parameter objects are built on every read, which is why Validate
        ' keeps the first result.
        Dim pParamArray As IArray = New ESRI.ArcGIS.esriSystem.Array
        Dim pParam As IGPParameterEdit

        Dim pGPFeatureClassDomain As IGPFeatureClassDomain

        'Input Points
        '-------------
        pParam = New GPParameter
        ' The domain limits this layer to point geometry, so the framework's validation rejects
        ' other geometry types.
        pGPFeatureClassDomain = New GPFeatureClassDomain
        pGPFeatureClassDomain.AddType(ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPoint)
        pParam.DataType = New GPFeatureLayerType
        pParam.Domain = pGPFeatureClassDomain
        pParam.Value = New GPFeatureLayer
        pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
        pParam.DisplayName = "Input Points"
        pParam.Name = "InpuPoints"
        pParam.Enabled = True
        pParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
        pParamArray.Add(pParam)


        'Input Polylines
        '-------------
        pParam = New GPParameter
        pGPFeatureClassDomain = New GPFeatureClassDomain
        ' The same restriction as above, here to polylines.
        pGPFeatureClassDomain.AddType(ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPolyline)
        pParam.DataType = New GPFeatureLayerType
        pParam.Domain = pGPFeatureClassDomain
        pParam.Value = New GPFeatureLayer
        pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
        pParam.DisplayName = "Input Polylines"
        pParam.Name = "InputPolylines"
        pParam.Enabled = True
        pParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
        pParamArray.Add(pParam)


        ' Output class
        '---------
        pParam = New GPParameter
        ' Validate later fills in this output's shape type and fields so the schema is known
        ' before Execute runs.
        pParam.DataType = New DEFeatureClassType
        pParam.Value = New DEFeatureClass()
        pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
        ' The same localized entry 10023 is what Validate compares against to choose the polyline
        ' field set.
        pParam.DisplayName = ET_Languages.LORBEVAN.GetString(ET_Languages.ETGPUI.UIDisplayNames, 10023)
        pParam.Enabled = True
        pParam.Name = "OutputPerpFeatureClass"
        pParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
        pParamArray.Add(pParam)

        pParam = New GPParameter
        ' A required double with no domain; the check for negative values lives in Validate.
        pParam.DataType = New GPDoubleType
        pParam.Value = New GPDouble()
        pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
        pParam.DisplayName = ET_Languages.ET_Languages.ETGFL.GetString(ET_Languages.ETGFL.Etgfl_06)
        pParam.Enabled = True
        pParam.Name = ET_Languages.ET_Languages.ETGFL.GetString(ET_Languages.ETGFL.Etgfl_07)
        pParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
        pParamArray.Add(pParam)

        Return pParamArray

      Catch
        ' Any failure while building returns Nothing rather than a partial array.
        Return Nothing
      End Try
    End Get
  End Property

  Public Function Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate

    Dim pInPoints As IFeatureClass = Nothing
    Dim iPos As Integer
    Dim msg As IGPMessage
    Dim gpMessages As IGPMessages
    Dim pInPolylines As IFeatureClass = Nothing
    ' Replaced by InternalValidate's result below; this instance is used only if that call throws.
    gpMessages = New GPMessages

    Try
      ' ParameterInfo is built on the first call and kept as the definitions.
      If m_ParameterInfo Is Nothing Then m_ParameterInfo = ParameterInfo
      ' The standard checks come first and yield one message per parameter, which the loop reads
      ' by index and may overwrite with ReplaceError.
      gpMessages = m_GPUtilities.InternalValidate(m_ParameterInfo, paramvalues, updateValues, True, envMgr)

      ''''''''''''''''''''''''''''''
      'now do the extra validation
      ''''''''''''''''''''''''''''''
      Dim pParam As IGPParameter
      Dim paramvar As IGPParameter
      For iPos = 0 To (m_ParameterInfo.Count - 1)
        pParam = m_ParameterInfo.Element(iPos)
        paramvar = paramvalues.Element(iPos)
        m_Value = m_GPUtilities.UnpackGPValue(paramvar)
        msg = gpMessages.GetMessage(iPos)
        ' Empty values skip the extra checks and keep whatever InternalValidate reported.
        If (m_Value.IsEmpty()) Then GoTo NextParameter

        Select Case iPos
          Case 0 '--------------check the Inputpoints
            ' Only an existing dataset is decoded; otherwise pInPoints stays Nothing and the
            ' spatial-reference comparison at index 1 is skipped.
            If (m_GPUtilities.Exists(m_Value)) Then

              Dim strPath As String = m_Value.GetAsText()
              ' Text containing "<" is normalized by CleanGPvalue and written back into the value
              ' before decoding.
              If strPath.Contains("<") Then
                'code for layer eg. <points>
                strPath = LORBEVANTools.CleanGPvalue(strPath)
                m_Value.SetAsText(strPath)
              End If

              m_GPUtilities.DecodeFeatureLayer(m_Value, pInPoints, Nothing)
            End If

          Case 1 '--------------check the Inputpolylines
            If (m_GPUtilities.Exists(m_Value)) Then

              Dim strPath As String = m_Value.GetAsText()
              If strPath.Contains("<") Then
                'code for layer eg. <points>
                strPath = LORBEVANTools.CleanGPvalue(strPath)
                m_Value.SetAsText(strPath)
              End If


              m_GPUtilities.DecodeFeatureLayer(m_Value, pInPolylines, Nothing)

              ' This relies on index 0 being visited before index 1 in the same loop, since
              ' pInPoints is set only there.
              If Not pInPoints Is Nothing Then
                Dim zSpatialRef1 As ISpatialReference = CType(pInPoints, IGeoDataset).SpatialReference
                Dim zSpatialRef2 As ISpatialReference = CType(pInPolylines, IGeoDataset).SpatialReference

                ' A mismatch turns the polyline parameter's message into an error, which blocks
                ' the run.
                If Not ET_SpatialReferences.CheckSpatialReferences(zSpatialRef1, zSpatialRef2) Then
                  gpMessages.ReplaceError(iPos, 2, ET_Languages.ET_Languages.ETGFL.GetString(ET_Languages.ETGFL.Etgfl_08))
                End If
              End If
            End If

          Case 2 '-------------output featureclass
            Dim sFCoutName As String = m_Value.GetAsText()

            If sFCoutName.Contains("<") Then
              'code for layer eg. <points>
              sFCoutName = LORBEVANTools.CleanGPvalue(sFCoutName)
            End If


            Dim sTempFCname As String = LORBEVANTools.GetNewFeatureClassName(sFCoutName)
            ' An empty derived name means no schema is prepared and the loop moves on to the
            ' distance check.
            If sTempFCname = String.Empty Then GoTo NextParameter

            ' The field template comes from the table decoded from the first parameter's value; if
            ' it doesn't decode, the loop ends and the distance at index 3 is never checked.
            Dim sOutputFeatureClassParamValue As IGPParameter = CType(paramvalues.Element(0), IGPParameter)

            Dim paramOutputFCvalue As IGPValue = m_GPUtilities.UnpackGPValue(sOutputFeatureClassParamValue)
            Dim sOutputFeatureClass As IGPDETable = m_GPUtilities.DecodeDETable(paramOutputFCvalue)
            If sOutputFeatureClass Is Nothing Then
              Exit For
            End If

            Dim sOutputFeatureClassDEF As IDEFeatureClass = CType(sOutputFeatureClass, IDEFeatureClass)
            Dim fieldsEdit As ESRI.ArcGIS.Geodatabase.IFieldsEdit = CType(sOutputFeatureClass.Fields, IFieldsEdit)
            ' The fields are cloned so the additions below don't touch the source table's own
            ' field collection.
            Dim fieldsClone As IFieldsEdit = CType((CType(fieldsEdit, IClone)).Clone, IFieldsEdit)
            Dim fields As ESRI.ArcGIS.Geodatabase.IFields = Nothing

            ' The derived name is matched against two localized captions: entry 10021 selects the
            ' point field set and 10023 the polyline set; any other name gets an error and ends
            ' the loop.
            Select Case sTempFCname
              Case ET_Languages.LORBEVAN.GetString(ET_Languages.ETGPUI.UIDisplayNames, 10021)
                fields = LORBEVANTools.GetPointFields(CType(fieldsClone, IFields))
              Case ET_Languages.LORBEVAN.GetString(ET_Languages.ETGPUI.UIDisplayNames, 10023)
                fields = LORBEVANTools.GetPolylineFields(CType(fieldsClone, IFields))
              Case Else
                gpMessages.ReplaceError(iPos, 2, pParam.DisplayName & ET_Languages.ETGPC.GetString(ET_Languages.ETGPC.Etgpc_11))
                Exit For
            End Select


            ' If the helper returns Nothing, the plain clone is kept.
            If Not (fields Is Nothing) Then fieldsClone = CType(fields, IFieldsEdit)

            'check for special fields
            Dim fieldEdit As IFieldEdit
            Dim fieldPos As Long

            ' FindField returns -1 when a name is absent, so each of the five fields is added only
            ' if missing; a template that already has DIST keeps its own and receives only the
            ' other four.
            fieldPos = fieldsClone.FindField("MEAS")
            If fieldPos = -1 Then
              fieldEdit = New ESRI.ArcGIS.Geodatabase.FieldClass
              fieldEdit.Name = "MEAS"
              fieldEdit.Type = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeInteger
              fieldsClone.AddField(CType(fieldEdit, IField))
            End If

            fieldPos = fieldsClone.FindField("BRG")
            If fieldPos = -1 Then
              fieldEdit = New ESRI.ArcGIS.Geodatabase.FieldClass
              fieldEdit.Name = "BRG"
              fieldEdit.Type = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeDouble
              fieldsClone.AddField(CType(fieldEdit, IField))
            End If

            fieldPos = fieldsClone.FindField("PROX")
            If fieldPos = -1 Then
              fieldEdit = New ESRI.ArcGIS.Geodatabase.FieldClass
              fieldEdit.Name = "PROX"
              fieldEdit.Type = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeDouble
              fieldsClone.AddField(CType(fieldEdit, IField))
            End If

            fieldPos = fieldsClone.FindField("DIST")
            If fieldPos = -1 Then
              fieldEdit = New ESRI.ArcGIS.Geodatabase.FieldClass
              fieldEdit.Name = "DIST"
              fieldEdit.Type = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeDouble
              fieldsClone.AddField(CType(fieldEdit, IField))
            End If


            fieldPos = fieldsClone.FindField("DISTPEKT")
            If fieldPos = -1 Then
              fieldEdit = New ESRI.ArcGIS.Geodatabase.FieldClass
              fieldEdit.Name = "DISTPEKT"
              fieldEdit.Type = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeDouble
              fieldsClone.AddField(CType(fieldEdit, IField))
            End If

            ' The parameter's own value is cloned, given polyline shape and the new fields, then
            ' packed back into paramvar so the dialog and downstream tools see the output schema.
            Dim pPoint As IClone = CType(m_Value, IClone)
            Dim pValueClone As IGPValue = CType(pPoint.Clone, IGPValue)

            Dim outDEFeatureClass As IDEFeatureClass = CType(pValueClone, IDEFeatureClass)
            outDEFeatureClass.ShapeType = ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPolyline

            Dim outDETable As IDETable = CType(outDEFeatureClass, IDETable)
            outDETable.Fields = CType(fieldsClone, IFields)
            pValueClone = CType(outDETable, IGPValue)


            m_GPUtilities.PackGPValue(pValueClone, paramvar)

          Case 3 '-------------buffer
            ' Zero is accepted: -1 gets an error while 0 or 2.5 don't. CDbl also follows the
            ' current culture's number format.
            Dim d As Double = CDbl(m_Value.GetAsText)
            If d < 0 Then
              gpMessages.ReplaceError(iPos, 2, pParam.DisplayName & ET_Languages.ET_Languages.ETGFL.GetString(ET_Languages.ETGFL.Etgfl_09))
            End If
        End Select

NextParameter:
      Next
      Return gpMessages
    Catch
      ' Any exception becomes one error between two localized texts, and the message list is still
      ' returned rather than thrown.
      gpMessages.AddError(2, ET_Languages.ET_Languages.ETGFL.GetString(ET_Languages.ETGFL.Etgfl_10) & Err.Description & ET_Languages.ET_Languages.ETGFL.GetString(ET_Languages.ETGFL.Etgfl_11))
      Return gpMessages
    End Try


  End Function


#End Region

End Class
End Namespace
