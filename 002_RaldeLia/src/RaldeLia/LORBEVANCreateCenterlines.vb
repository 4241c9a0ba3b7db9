' Defines a geoprocessing tool that reads polygon features and produces a polyline output through
' pTBX.CreateCenterlines. It takes a distance between perpendiculars, a minimum distance, an OPEN
' or CLOSE corner setting and an optional orientation flag. The framework calls ParameterInfo for
' the six definitions, Validate as the user edits values, and Execute to run, while IsLicensed
' gates the tool through pTBX.ET_Torbi. Validate caches the definitions in the paramvalues field
' and builds a polyline schema for the output from the input's fields. Execute borrows that field
' for the run's values and clears it afterwards, and both methods reuse inValue as scratch.
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.Geoprocessing
Imports System.Reflection


Namespace RaldeLia
  Public Class LORBEVANCreateCenterlines
    Implements IGPFunction


    ''' <summary>
    ''' Scratch holder for the value being examined; Validate and Execute overwrite it at each step,
    ''' so it carries no meaning between calls.
    ''' </summary>
    Private inValue As IGPValue
    ''' <summary>
    ''' Holds the parameter definitions between Validate calls and the run's values during Execute;
    ''' Nothing means Validate must rebuild them from ParameterInfo.
    ''' </summary>
    Private paramvalues As IArray
    Private pGPUtilities As IGPUtilities
    ''' <summary>
    ''' Created anew in IsLicensed and in Execute, so each licence check and each run works on a
    ''' fresh instance.
    ''' </summary>
    Private pTBX As etgw_100_92.ETGW_Core


    Public Sub New()


      ' One GPUtilities per tool instance is shared by Validate and Execute for unpacking,
      ' existence checks, deletion and packing values.
      pGPUtilities = New GPUtilities
    End Sub


    Private ReadOnly Property IGPFunction_DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
      Get
        Return ResourceManager.GetString("LORBEVANCreateCenterlines_DisplayName")
      End Get
    End Property

    Private ReadOnly Property IGPFunction_DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
      Get
        ' Returning Nothing leaves the framework to show its default tool dialog.
        Return Nothing
      End Get
    End Property

    Private ReadOnly Property IGPFunction_FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
      Get
        Return GPToolNames.GetToolName(81)
      End Get
    End Property

    Private ReadOnly Property IGPFunction_HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
      Get
        Return 6050
      End Get
    End Property

    Private ReadOnly Property IGPFunction_HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
      Get
        ' The application directory and the resource string are joined with no separator added, so
        ' the resource text must supply the leading separator.
        Return My.Application.Info.DirectoryPath & ResourceManager.GetString("LORBEVANCreateCenterlines_HelpFile")
      End Get
    End Property

    Private ReadOnly Property IGPFunction_MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
      Get
        Return ResourceManager.GetString("LORBEVANCreateCenterlines_MetadataFile")
      End Get
    End Property

    Private ReadOnly Property IGPFunction_Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
      Get
        Return ResourceManager.GetString("LORBEVANCreateCenterlines_Name")
      End Get
    End Property

    Private Function IGPFunction_GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
      ' No custom renderer is supplied, so outputs are drawn the framework's default way.
      Return Nothing
    End Function

    Private Function IGPFunction_IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
      pTBX = New etgw_100_92.ETGW_Core
      ' Only a result of 101 counts as licensed; every other return value reports the tool as
      ' unlicensed.
      Select Case pTBX.ET_Torbi(552988)
        Case 101
          Return True
        Case Else
          Return False
      End Select
    End Function
    Private ReadOnly Property IGPFunction_ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
      Get
        Try
          ' Parameters are added in a fixed order and Validate and Execute address them by index 0
          ' to 5, so reordering here means changing both methods.
          Dim parameters As IArray = New Array
          Dim parameter As IGPParameterEdit
          'Param 1
          parameter = New GPParameter
          Dim pFeatureClassDomain As IGPFeatureClassDomain
          pFeatureClassDomain = New GPFeatureClassDomain
          ' Only polygon feature classes pass the input domain.
          pFeatureClassDomain.AddType(ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPolygon)

          parameter.DataType = New GPFeatureLayerType
          parameter.Domain = pFeatureClassDomain
          parameter.Value = New GPFeatureLayer

          parameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
          parameter.DisplayName = ResourceManager.GetString("in_feature")
          parameter.Name = ResourceManager.GetString("in_feature")
          parameter.Enabled = True
          parameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
          parameters.Add(parameter)

          'Param 2 output line
          parameter = New GPParameter
          ' The output starts as an empty feature class description; Validate fills in its shape
          ' type and fields later.
          parameter.DataType = New DEFeatureClassType
          parameter.Value = New DEFeatureClass
          parameter.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
          parameter.DisplayName = ResourceManager.GetString("out_feature")
          parameter.Name = ResourceManager.GetString("out_feature")
          parameter.Enabled = True
          parameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
          parameters.Add(parameter)

          'Param 3 Distance 
          parameter = New GPParameter
          parameter.DataType = New GPDoubleType
          parameter.Value = New GPDouble
          parameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
          parameter.DisplayName = ResourceManager.GetString("Distance_between_perpendiculars")
          parameter.Enabled = True
          parameter.Name = "Distance"
          parameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
          parameters.Add(parameter)

          'Param 4 Minimum perpendicular distance
          parameter = New GPParameter
          parameter.DataType = New GPDoubleType
          parameter.Value = New GPDouble
          parameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
          parameter.DisplayName = ResourceManager.GetString("Minimum_distance")
          parameter.Enabled = True
          parameter.Name = "Minimum_distance"
          parameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
          parameters.Add(parameter)

          'Param 5 Create perpendicular for corners
          parameter = New GPParameter
          parameter.DataType = New GPStringType
          parameter.Value = New GPString
          parameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
          parameter.DisplayName = ResourceManager.GetString("Create_perpendicular_for_corners")
          parameter.Enabled = True
          parameter.Name = "Create_perpendicular_for_corners"
          parameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
          Dim pCodedDomain As IGPCodedValueDomain
          pCodedDomain = New GPCodedValueDomain
          ' The coded domain limits the corner setting to OPEN or CLOSE, and Execute passes the
          ' chosen text unchanged to CreateCenterlines.
          pCodedDomain.AddStringCode("OPEN", "OPEN")
          pCodedDomain.AddStringCode("CLOSE", "CLOSE")
          parameter.Domain = pCodedDomain
          parameters.Add(parameter)


          'Param 6
          parameter = New GPParameter
          parameter.DataType = New GPBooleanType
          parameter.Value = New GPBoolean
          parameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
          parameter.DisplayName = ResourceManager.GetString("preserve_orientation")
          parameter.Enabled = True
          parameter.Name = "preserve_orientation"
          ' Optional, so it may be left empty, yet Execute still casts its value to IGPBoolean and
          ' reads it.
          parameter.ParameterType = esriGPParameterType.esriGPParameterTypeOptional

          parameters.Add(parameter)

          Return parameters
        Catch ex As Exception
          ' Any failure while building yields Nothing instead of a partial list.
          Return Nothing
        End Try
      End Get
    End Property

    Private Function IGPFunction_Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate
      Dim pMessages As IGPMessages
      pMessages = New GPMessages
      Dim i As Integer

      Dim pGPParam As IGPParameter

      Dim contourParam As IGPParameter
      Dim contourGPValue As IGPValue
      Dim inTable As IDETable


      Dim message As IGPMessage
      Dim inFullPath As String
      Dim gpParameter As IGPParameter
      Try
        ' The definitions are built once and kept, so InternalValidate checks the user's values
        ' against the same objects on each call until Execute clears them.
        If Me.paramvalues Is Nothing Then
          Me.paramvalues = IGPFunction_ParameterInfo
        End If
        ' InternalValidate does the standard type and domain checks and returns one message per
        ' parameter; the loop below may replace a message with a tool-specific error.
        pMessages = pGPUtilities.InternalValidate(Me.paramvalues, paramvalues, updateValues, True, envMgr)

        For i = 0 To Me.paramvalues.Count - 1
          pGPParam = Me.paramvalues.Element(i)

          gpParameter = paramvalues.Element(i)
          ' The value is unpacked from the user's parameter, not the definition, so variables and
          ' layers resolve to their underlying data.
          inValue = pGPUtilities.UnpackGPValue(gpParameter)

          message = pMessages.GetMessage(i)

          If inValue.IsEmpty = True Then
            Continue For
          End If

          ' Input Features parameter
          If i = 0 Then
            ' A path that does not resolve is left to the messages InternalValidate produced.
            If pGPUtilities.Exists(inValue) = False Then
              Continue For
            End If

            inFullPath = inValue.GetAsText

            ' An input path containing a backslash followed by a colon is rewritten by
            ' Functions.ReplacePathSlash and written back into the value, and the remaining checks
            ' for this parameter are skipped.
            If inFullPath.Contains("\:") Then
              inFullPath = Functions.ReplacePathSlash(inFullPath)
              inValue.SetAsText(inFullPath)
              Continue For
            End If
          End If
          ' end input features parameter 

          ' output centerline parameter
          If i = 1 Then

            Dim outputCenterlineName As String = inValue.GetAsText()

            ' The rewritten name is used only to work out the location below; the output value
            ' itself keeps the text as typed.
            If outputCenterlineName.Contains("\:") Then
              outputCenterlineName = Functions.ReplacePathSlash(outputCenterlineName)
            End If


            ' The text after the separator is treated as a workspace code; an empty result means
            ' the location is not known yet, so no schema is built.
            Dim outTableLocation As String = Functions.GetValueAfterSeparator(outputCenterlineName)
            If outTableLocation = String.Empty Then
              Continue For
            End If

            contourParam = paramvalues.Element(0)
            contourGPValue = pGPUtilities.UnpackGPValue(contourParam)
            ' The output schema comes from the input parameter, so the input is decoded here while
            ' validating the output.
            inTable = pGPUtilities.DecodeDETable(contourGPValue)
            'Get the input table

            Dim iTable As IDETable

            If inTable Is Nothing Then
              ' Exit Function still runs the Finally block, so the messages gathered so far are
              ' returned and later parameters go unchecked.
              Exit Function
            End If

            Dim pInFC As IDEFeatureClass
            pInFC = inTable

            'need to take fields from input and apend it to your output table
            ' and pass back validated output values
            Dim clonedTable As IClone
            Dim pFieldsEdit As IFieldsEdit
            pFieldsEdit = inTable.Fields
            Dim pEClone2 As IClone
            ' The input fields are cloned before editing so the input table's own field set is
            ' left as it is.
            pEClone2 = pFieldsEdit
            Dim pTEClone As IFieldsEdit
            pTEClone = pEClone2.Clone
            'need to use getworkspacetype to decide whether to use CreateFieldsMemory function or CreateFields gp function
            Dim afields As IFields = Nothing
            ' The location code picks which helper reshapes the cloned fields; any other code
            ' marks the output with an error and stops validating.
            If outTableLocation = "9034" Then 'memory
              afields = Functions.CreateFieldsMemory(pTEClone)
            ElseIf outTableLocation = "9041" Then 'geodb 
              afields = Functions.CreateFields(pTEClone)
            Else
              pMessages.ReplaceError(i, 2, pGPParam.DisplayName & "Output location not supported")
              Exit Function
            End If

            ' If the chosen helper returns Nothing, the plain clone of the input fields is used
            ' instead.
            If Not afields Is Nothing Then
              pTEClone = afields
            End If

            Dim pFC As IDEFeatureClass
            Dim pOutDEFC As IGPValue
            ' The output value is cloned, given polyline shape and the derived fields, so the tool
            ' advertises a line output carrying fields taken from the input.
            clonedTable = inValue
            pOutDEFC = clonedTable.Clone
            pFC = pOutDEFC
            pFC.ShapeType = esriGeometryType.esriGeometryPolyline
            iTable = pFC
            iTable.Fields = pTEClone

            ' PackGPValue then stores this described feature class back into the user's parameter,
            ' which is how the derived schema reaches the dialog and any model.
            pOutDEFC = iTable

            'now finally do the IGPUtilities 'PackGPValue with the cloned and updated Design Explorer table as dataset
            pGPUtilities.PackGPValue(pOutDEFC, gpParameter)


            Continue For
          End If

          If i = 2 Then
            ' Only a negative distance is flagged, so zero passes; text CDbl cannot read throws,
            ' and the Catch turns it into one general error.
            If CDbl(inValue.GetAsText) < 0 Then
              pMessages.ReplaceError(i, 2, pGPParam.DisplayName & ": " & ResourceManager.GetString("Value_must_be_above_zero"))
            End If
          End If

          If i = 3 Then
            ' The minimum distance follows the same rule, flagging only negatives.
            If CDbl(inValue.GetAsText) < 0 Then
              pMessages.ReplaceError(i, 2, pGPParam.DisplayName & ": " & ResourceManager.GetString("Value_must_be_above_zero"))
            End If
          End If

          'Delimit string 
          If i = 4 Then

          End If

          If i = 5 Then

          End If
        Next
      Catch ex As Exception
        ' An exception ends the loop, so parameters after the failing one get no tool-specific
        ' checks.
        pMessages.AddError(2, (ResourceManager.GetString("LORBEVAN_tool_validate_exception") & ex.Message & ResourceManager.GetString("LORBEVANCreateCenterlines_Tool_Name")))
      Finally
        ' Assigned in Finally so the messages are returned on every exit, including the early Exit
        ' Function paths.
        IGPFunction_Validate = pMessages
      End Try
    End Function

    Private Sub IGPFunction_Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute

      Dim pParameter As IGPParameter

      'input Centerline parameters
      Dim pFClass As IFeatureClass = Nothing
      Dim pQueryFilter As IQueryFilter = Nothing
      Dim inputLanelineFCName As String = String.Empty
      Dim distance As Double
      Dim jointSetting As String
      Dim points As Double
      Dim preserveInfo As IGPBoolean
      Dim preserveInfoValue As Boolean

      Dim outFeatures As IFeatureClass


      Try
        ' Each run creates its own pTBX instance before reading parameters.
        pTBX = New etgw_100_92.ETGW_Core
        'Check on input parameters 

        Me.paramvalues = paramvalues
        'Get inputted value
        pParameter = Me.paramvalues.Element(0)
        ' Execute reads each Value directly and unpacks only variables; DecodeFeatureLayer then
        ' fills pFClass and pQueryFilter, and only pFClass is passed on.
        inValue = pParameter.Value

        'Check if the value is a variable
        If TypeOf inValue Is IGPVariable Then inValue = pGPUtilities.UnpackGPValue(inValue)

        'Decode the feature layer
        pGPUtilities.DecodeFeatureLayer(inValue, pFClass, pQueryFilter)


        'Get inputted value
        pParameter = Me.paramvalues.Element(1)
        inValue = pParameter.Value
        'Check if the value is a variable
        If TypeOf inValue Is IGPVariable Then inValue = pGPUtilities.UnpackGPValue(inValue)

        ' This text serves both as the name in overwrite messages and as the name handed to
        ' CreateCenterlines.
        inputLanelineFCName = inValue.GetAsText()

        'Check on Output option
        Dim gpSettings As IGeoProcessorSettings
        ' The environment manager is cast to IGeoProcessorSettings to read the overwrite setting.
        gpSettings = _
              envMgr

        ' An existing output is deleted only when overwriting is on; otherwise the run stops with
        ' an error before any work is done.
        If pGPUtilities.Exists(inValue) = True Then
          If gpSettings.OverwriteOutput = True Then
            message.AddWarning(inputLanelineFCName & ResourceManager.GetString("datasetexists_overwritingdataset"))
            pGPUtilities.Delete(inValue)
          Else
            message.AddError(2, inputLanelineFCName & ResourceManager.GetString("datasetexists_not_overwriting"))
            Exit Sub
          End If
        End If

        pParameter = Me.paramvalues.Element(2)
        inValue = pParameter.Value
        'Check if the value is a variable
        If TypeOf inValue Is IGPVariable Then inValue = pGPUtilities.UnpackGPValue(inValue)
        ' CDbl throws on unreadable text, which the Catch reports as an execute error.
        distance = CDbl(inValue.GetAsText)

        pParameter = Me.paramvalues.Element(3)
        inValue = pParameter.Value
        'Check if the value is a variable
        If TypeOf inValue Is IGPVariable Then inValue = pGPUtilities.UnpackGPValue(inValue)
        ' The variable named points holds the minimum distance from the fourth parameter.
        points = CDbl(inValue.GetAsText)

        pParameter = Me.paramvalues.Element(4)
        inValue = pParameter.Value
        'Check if the value is a variable
        If TypeOf inValue Is IGPVariable Then inValue = pGPUtilities.UnpackGPValue(inValue)
        ' Either OPEN or CLOSE, as limited by the coded domain in ParameterInfo.
        jointSetting = inValue.GetAsText

        pParameter = Me.paramvalues.Element(5)
        inValue = pParameter.Value
        'Check if the value is a variable
        If TypeOf inValue Is IGPVariable Then inValue = pGPUtilities.UnpackGPValue(inValue)
        ' The value is cast to IGPBoolean, so a value of any other type throws and is reported by
        ' the Catch.
        preserveInfo = inValue
        preserveInfoValue = preserveInfo.Value

        Dim sErrorMsg As String = String.Empty
        ' All the work is done by pTBX.CreateCenterlines, which signals failure by returning
        ' Nothing and filling sErrorMsg, and that text becomes the tool error.
        outFeatures = pTBX.CreateCenterlines(pFClass, inputLanelineFCName, distance, points, jointSetting, preserveInfoValue, sErrorMsg)
        If outFeatures Is Nothing Then
          message.AddError(2, "Error creating centerlines: " & sErrorMsg)
          Exit Sub
        End If


      Catch ex As Exception
        ' An exception from any step becomes a single error message, and Finally still clears the
        ' cached values.
        message.AddError(2, ResourceManager.GetString("LORBEVAN_tool_execute_exception") & ex.Message)
      Finally
        ' The run's values are dropped, so the next Validate builds the definitions again.
        Me.paramvalues = Nothing
      End Try
    End Sub


  End Class
End Namespace
