' Registers a geoprocessing tool that builds Thiessen polygons from an input feature layer and
' hands the geometry work to the core library's BuildThiessen call. ParameterInfo defines five
' parameters in a fixed order: input layer, output feature class, a flag for using a buffer
' distance, the distance, and an add-ID flag. Validate and Execute both read these values by
' position, so reordering the array breaks both. Validate runs the standard internal checks, then
' walks the parameters to strip quotes, shape the output schema as a polygon feature class and
' check the distance. Execute unpacks the same values, handles an existing output according to the
' overwrite setting, and reports failures through the message object instead of throwing.
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing

Namespace RaldeLia
Public Class LORBEVANBuildThiessen
    Implements IGPFunction


    ''' <summary>
    ''' Scratch holder for the parameter value being processed, shared by Validate and Execute and
    ''' overwritten for each parameter.
    ''' </summary>
    Private pGPval As IGPValue
    ''' <summary>
    ''' Holds the parameter definitions taken from ParameterInfo on the first Validate call, so
    ''' later validations reuse the same array.
    ''' </summary>
    Private pGPparameterArr As IArray
    ''' <summary>
    ''' Helper that unpacks and packs values, checks existence, decodes data elements and deletes
    ''' existing outputs for both Validate and Execute.
    ''' </summary>
    Private m_gpUtilities As GPUtilities = New GPUtilities
    ' Core library instance
    Dim pETGW_Core As etgw_100_92.ETGW_Core


    ' The name of the function as it appears in the Geoprocessing Wizard and Return string of the function
#Region "IGPFunction Members"
    Public ReadOnly Property DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            Return ET._ETBM.ET_GS_Build_ThiessenPolygons
        End Get
    End Property

    Public ReadOnly Property FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            Dim pGPFunctionName As IGPFunctionName
            Dim intDummy As Integer = 19
            ' The number in intDummy is passed to the core helper unchanged, and the returned
            ' function name object is handed back as IName.
            pGPFunctionName = ET.Core.ET_PR_CreateGPFunction(intDummy)

            Return CType(pGPFunctionName, IName)
        End Get
    End Property

    Public ReadOnly Property HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            Return 2070
        End Get
    End Property

    Public ReadOnly Property HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            ' The help path is the application directory joined directly to ET_GS_HelpFile with no
            ' separator added here, so any separator must come from that string.
            Return My.Application.Info.DirectoryPath & ET._ETBM.ET_GS_HelpFile
        End Get
    End Property

    Public ReadOnly Property MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            Return ET._ETBM.ET_GS_MetaDataFile
        End Get
    End Property

    ' Name of the tool in the toolbox. 
    Public ReadOnly Property Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            Return ET._ETBM.ET_GS_BuildThiessen
        End Get
    End Property

    ' No custom dialog; the default geoprocessing dialog is used.
  Public ReadOnly Property DialogCLSID() As ESRI.ArcGIS.esriSystem.UID  Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
    Get
        Return Nothing
    End Get
  End Property


    Public Function GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
        ' No custom renderer is supplied, so outputs are drawn with the default renderer.
        Return Nothing
    End Function
    '******Function for the Setting of the Licence*******
    Public Function IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        ' A new core instance is created on every license check and stored in the shared field;
        ' Execute replaces it with another new instance.
        pETGW_Core = New etgw_100_92.ETGW_Core
        ' The tool counts as licensed only when ET_Torbi returns exactly 101 for this argument;
        ' any other result reports it as unlicensed.
        If pETGW_Core.ET_Torbi(552988) = 101 Then
            Return True
        Else
            Return False
        End If
    End Function


  Public ReadOnly Property ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray  Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
    Get
      ' Any failure while building the definitions returns Nothing instead of raising, so callers
      ' receive a null array.
      Try
        'define the parameter array
        Dim pOutputArray As IArray = New ESRI.ArcGIS.esriSystem.Array
        ' Index 0 is the required input feature layer; Execute decodes it into the source feature
        ' class.
        Dim pFeatureclassPar As IGPParameterEdit = New GPParameter

        'Feature Class
        With pFeatureclassPar
          .DataType = New GPFeatureLayerType
          .Value = New GPFeatureLayer
          .Direction = esriGPParameterDirection.esriGPParameterDirectionInput
          .DisplayName = ET._ETBM.ET_GS_Layer
          .Name = ET._ETBM.ET_GS_Layer
          .Enabled = True
          .ParameterType = esriGPParameterType.esriGPParameterTypeRequired
        End With

        pOutputArray.Add(pFeatureclassPar)

        'Output Feature Class
        pFeatureclassPar = New GPParameter

        With pFeatureclassPar
          ' Index 1 is the output feature class element; Validate later replaces its shape type
          ' and fields on a clone.
          .DataType = New DEFeatureClassType
          .Value = New DEFeatureClass
          .Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
          .DisplayName = ET._ETBM.ET_GS_Output_Layer
          .Enabled = True
          .Name = ET._ETBM.ET_GS_Output_Layer
          .ParameterType = esriGPParameterType.esriGPParameterTypeRequired
        End With

        pOutputArray.Add(pFeatureclassPar)

        'Specify Buffer Distance
        Dim pBoolValPar As IGPParameterEdit = New GPParameter

        ' Index 2 is the flag that decides whether index 3 is read; its display name reuses the
        ' buffer distance text while its Name differs.
        With pBoolValPar
          .DataType = New GPBooleanType
          .Value = New GPBoolean
          .Direction = esriGPParameterDirection.esriGPParameterDirectionInput
          .DisplayName = ET._ETBM.ET_GS_Buffer_Distance
          .Enabled = True
          .Name = ET._ETBM.ET_GS_Specify_Buffer_Distance
          .ParameterType = esriGPParameterType.esriGPParameterTypeOptional
        End With

        pOutputArray.Add(pBoolValPar)

        'Buffer Distance
        Dim pDistanceParam As IGPParameterEdit = New GPParameter
        ' Index 3 is optional by type, but Validate reports it as missing when the index 2 flag is
        ' true.
        With pDistanceParam
          .DataType = New GPDoubleType
          .Value = New GPDouble
          .Direction = esriGPParameterDirection.esriGPParameterDirectionInput
          .DisplayName = ET._ETBM.ET_GS_Buffer_Distance
          .Enabled = True
          .Name = ET._ETBM.ET_GS_Buffer_Distance
          .ParameterType = esriGPParameterType.esriGPParameterTypeOptional
        End With

        pOutputArray.Add(pDistanceParam)

        'Add ID field
        Dim pBoolParam As IGPParameterEdit = New GPParameter
        ' Index 4 chooses the output schema in Validate and is passed to BuildThiessen in Execute.
        With pBoolParam
          .DataType = New GPBooleanType
          .Value = New GPBoolean
          .Direction = esriGPParameterDirection.esriGPParameterDirectionInput
          .DisplayName = ET._ETBM.ET_GS_Add_ID_Field
          .Enabled = True
          .Name = ET._ETBM.ET_GS_Add_ID_Field
          .ParameterType = esriGPParameterType.esriGPParameterTypeOptional
        End With

        pOutputArray.Add(pBoolParam)

        ' Assigning to the property name sets the value returned by the getter.
        ParameterInfo = pOutputArray

      Catch
        ParameterInfo = Nothing
      End Try
    End Get
  End Property

  '*** Validation of the input values ***
  Public Function Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate
    Dim paramCount As Integer

    'paramvalues: all the parameters, with values, obtained from the UI.
    '   these are the updated IGeoProcessorParameter objects

    Dim pGPParamMistakes As IGPMessages = New GPMessages
    Dim gpParam As IGPParameter
    Dim gpParam_input As IGPParameter
    Dim pGPMess As IGPMessage
    Dim pstr As String
    Dim pstr2 As String
    Dim CheckFile As IGPMessage
    Dim pGPBool As IGPBoolean
    Dim o_BoolVal As Boolean

    Try
      ' The definitions are built once and then checked with InternalValidate against the values
      ' from the dialog before the custom per-parameter checks.
      If pGPparameterArr Is Nothing Then pGPparameterArr = ParameterInfo
      'Checking Parameters and Settings of Error (defined in the Validate Subs!)
      pGPParamMistakes = m_gpUtilities.InternalValidate(pGPparameterArr, paramvalues, updateValues, True, envMgr)

      ' The loop assumes paramvalues has the same count and order as the definitions.
      For paramCount = 0 To pGPparameterArr.Count - 1 Step 1
        gpParam = CType(pGPparameterArr.Element(paramCount), IGPParameter)
        gpParam_input = CType(paramvalues.Element(paramCount), IGPParameter)
        pGPval = m_gpUtilities.UnpackGPValue(gpParam_input)
        pGPMess = pGPParamMistakes.GetMessage(paramCount)

        ' Among empty values, only the distance at index 3 can produce an error.
        If pGPval.IsEmpty Then
          If paramCount = 3 Then 'Buffer Distance
            ' o_BoolVal is set when index 2 is processed earlier in the same loop; if index 2 is
            ' empty that branch is skipped, the flag stays False, and an empty distance is
            ' accepted.
            If o_BoolVal = True Then
              pGPParamMistakes.ReplaceError(paramCount, 2, ET._ETBM.ET_RM_SpecifyBuffer)
            End If
          End If
        Else
          'First Field: Check the Input

          If paramCount = 0 Then 'Input Feature Class
            ' Quotes are stripped only from an input that exists, and the cleaned text is written
            ' back with SetAsText so later steps see the unquoted path.
            If m_gpUtilities.Exists(pGPval) = True Then
              pstr = pGPval.GetAsText
              If pstr.Contains("""") Then
                pstr = ET.Core.ET_TX_RemoveQuotes(pstr)
                CheckFile = pGPval.SetAsText(pstr)
                GoTo NextParam
              End If
            End If

                    ElseIf paramCount = 1 Then 'Output Feature Class
                        ' For the output, quotes are removed only from the local string used to
                        ' get the feature name; the parameter text itself is unchanged.
                        pstr = pGPval.GetAsText
                        If pstr.Contains("""") Then
                            pstr = ET.Core.ET_TX_RemoveQuotes(pstr)
                        End If
                        pstr2 = ET.Core.ET_TX_GetFeatureName(pstr)
                        If pstr2 <> String.Empty Then 'String of File Path without Filename 

                            ' Index 4 is read directly here, out of loop order, because the output
                            ' schema depends on it while index 1 is being processed.
                            Dim gpParam_ID As IGPParameter = CType(paramvalues.Element(4), IGPParameter)
                            Dim pGPval_ID As IGPValue = m_gpUtilities.UnpackGPValue(gpParam_ID)
                            pGPBool = CType(pGPval_ID, IGPBoolean)
                            Dim o_AddID As Boolean = pGPBool.Value

                            Dim pDETable As IDETable
                            Dim pDEFeatureClass As IDEFeatureClass
                            Dim pFields As IFieldsEdit
                            Dim pClone As IClone
                            Dim pFieldsEdit As IFieldsEdit

                            ' When the flag is set, the input layer's field collection is cloned,
                            ' so editing it cannot alter the input's fields. Otherwise a new,
                            ' empty collection is used: FindField returns -1, so a single integer
                            ' ID field is always added.
                            If o_AddID Then
                                Dim gpParam_Layer As IGPParameter = CType(paramvalues.Element(0), IGPParameter)
                                Dim pGPval_Layer As IGPValue = m_gpUtilities.UnpackGPValue(gpParam_Layer)
                                pDETable = m_gpUtilities.DecodeDETable(pGPval_Layer)
                                pDEFeatureClass = CType(pDETable, IDEFeatureClass)
                                pFields = CType(pDETable.Fields, IFieldsEdit)
                                pClone = CType(pFields, IClone)
                                pFieldsEdit = CType(pClone.Clone, IFieldsEdit)
                            Else
                                pFieldsEdit = New Fields
                                Dim lngIndex As Long = pFieldsEdit.FindField(ET._ETBM.ET_GS_ID_Field)
                                If lngIndex = -1 Then
                                    Dim pFieldEdit As IFieldEdit = New Field
                                    pFieldEdit.Name = ET._ETBM.ET_GS_ID_Field
                                    pFieldEdit.Type = esriFieldType.esriFieldTypeInteger
                                    pFieldsEdit.AddField(pFieldEdit)
                                End If
                            End If

                            ' The output value is cloned before its shape type and fields are
                            ' changed, and the clone is packed back into the parameter so the
                            ' dialog shows the new schema.
                            pClone = CType(pGPval, IClone)
                            Dim pGP_Value As IGPValue = CType(pClone.Clone, IGPValue)

                            Dim pdetablface As IDEFeatureClass = CType(pGP_Value, IDEFeatureClass)
                            ' The output is always declared as polygons, whatever the input's
                            ' geometry type.
                            pdetablface.ShapeType = esriGeometryType.esriGeometryPolygon

                            pDETable = CType(pdetablface, IDETable)
                            pDETable.Fields = pFieldsEdit

                            pGP_Value = CType(pDETable, IGPValue)
                            m_gpUtilities.PackGPValue(pGP_Value, gpParam_input)
                        End If
                        ' Jumping to NextParam skips the rest of the branch chain once the output
                        ' parameter is handled.
                        GoTo NextParam
                    ElseIf paramCount = 2 Then 'Specify Buffer Distance
                        ' The flag is kept for the index 3 check, which runs in the next
                        ' iteration.
                        pGPBool = CType(pGPval, IGPBoolean)
                        o_BoolVal = pGPBool.Value
                    ElseIf paramCount = 3 Then 'Buffer Distance
                        ' CDbl converts the text, for example "-5" becomes -5, which is below zero
                        ' and replaces the error with the display name plus the no-negative text;
                        ' "0" passes. Non-numeric text throws and falls to the Catch.
                        If CDbl(pGPval.GetAsText) < 0 Then
                            pGPParamMistakes.ReplaceError(paramCount, 2, gpParam.DisplayName & ET._ETBM.ET_RM_NoNegativ)
                            GoTo NextParam
                        End If
                    ElseIf paramCount = 4 Then 'Add ID Field
                    End If
                End If
NextParam:
            Next
            ' The messages are returned only after every parameter has been visited; an exception
            ' stops the loop and returns the messages collected so far plus one general error.
            Validate = pGPParamMistakes

        Catch e As Exception
            ' Err.Description holds the text of the exception just caught, which is appended
            ' between the two message parts.
            pGPParamMistakes.AddError(2, ET._ETBM.ET_RM_Validate1 & Err.Description & ET._ETBM.ET_RM_Control)
            Validate = pGPParamMistakes
        End Try

    End Function

    ' Execute the function given the array of the parameters
    Public Sub Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute
        Dim pSourceFc As IFeatureClass = Nothing
        Dim pQueryFilter As IQueryFilter = Nothing
        Dim pOutPut As IFeatureClass = Nothing
        Dim pOutName As String
        Dim pOut_Workspace As String
        Dim gpParam As IGPParameter
        Dim mo_BuffDist As IGPBoolean
        Dim pGPBool As IGPBoolean
        Dim o_BuffDist As Double
        Dim o_CreateGroup As Boolean
        Dim o_Field As Boolean
        Dim mo_FeaturePath As IGeoProcessorSettings

        Try
            ' Create the core library instance.
            pETGW_Core = New etgw_100_92.ETGW_Core


            ' This local array shadows the cached field, so Execute reads the values it was given
            ' rather than the stored definitions.
            Dim pGPparameterArr As IArray = paramvalues
            'Assign the Input Feature Class
            gpParam = CType(pGPparameterArr.Element(0), IGPParameter)
            pGPval = gpParam.Value
            ' Model variables are unpacked to their underlying value before decoding; the same
            ' step repeats for each parameter.
            If TypeOf pGPval Is IGPVariable Then pGPval = m_gpUtilities.UnpackGPValue(pGPval)
            ' DecodeFeatureLayer fills both the source feature class and the query filter through
            ' its ByRef arguments.
            m_gpUtilities.DecodeFeatureLayer(pGPval, pSourceFc, pQueryFilter)

            'Output Feature Class
            gpParam = CType(pGPparameterArr.Element(1), IGPParameter)
            pGPval = gpParam.Value
            If TypeOf pGPval Is IGPVariable Then pGPval = m_gpUtilities.UnpackGPValue(pGPval)

            ' The full output path text is used in the messages below and as the destination
            ' passed to BuildThiessen.
            pOut_Workspace = pGPval.GetAsText

            ' The environment manager is cast to read the overwrite setting.
            mo_FeaturePath = CType(envMgr, IGeoProcessorSettings)
            If m_gpUtilities.Exists(pGPval) Then
                ' An existing output is deleted with a warning when overwrite is on; otherwise an
                ' error is added and the tool stops before any work.
                If mo_FeaturePath.OverwriteOutput Then
                    message.AddWarning(pOut_Workspace & ET._ETBM.ET_RM_Warning)
                    m_gpUtilities.Delete(pGPval)
                Else
                    message.AddError(2, pOut_Workspace & ET._ETBM.ET_RM_DeleteFirst)
                    Exit Sub
                End If
            End If

            'Specify_Buffer_distance
            gpParam = CType(pGPparameterArr.Element(2), IGPParameter)
            pGPval = gpParam.Value
            If TypeOf pGPval Is IGPVariable Then pGPval = m_gpUtilities.UnpackGPValue(pGPval)

            mo_BuffDist = CType(pGPval, IGPBoolean)
            o_CreateGroup = mo_BuffDist.Value

            ' Buffer Distance
            gpParam = CType(pGPparameterArr.Element(3), IGPParameter)
            pGPval = gpParam.Value
            If TypeOf pGPval Is IGPVariable Then pGPval = m_gpUtilities.UnpackGPValue(pGPval)
            ' The distance is read only when the flag is true; otherwise o_BuffDist keeps its
            ' default of 0.
            If o_CreateGroup = True Then
                ' IsNumeric accepts text such as "12.5", which CDbl then turns into 12.5.
                If Not IsNumeric(pGPval.GetAsText) Then
                    message.AddError(2, ET._ETBM.ET_RM_NoDistance)
                    ' For non-numeric text an error is added and the jump skips the conversion,
                    ' leaving o_BuffDist at 0 while execution continues.
                    GoTo NoDistance
                End If
                o_BuffDist = CDbl(pGPval.GetAsText)
            End If
NoDistance:

            'Add ID Field
            gpParam = CType(pGPparameterArr.Element(4), IGPParameter)
            pGPval = gpParam.Value
            If TypeOf pGPval Is IGPVariable Then pGPval = m_gpUtilities.UnpackGPValue(pGPval)

            pGPBool = CType(pGPval, IGPBoolean)
            o_Field = pGPBool.Value

            ' pOutName is passed in empty, and whatever text it holds after the call is appended
            ' to the failure message.
            pOutName = ""

            pOutPut = pETGW_Core.BuildThiessen(pSourceFc, pOut_Workspace, o_CreateGroup, o_BuffDist, o_Field, pOutName)

            ' A Nothing result from BuildThiessen is treated as failure and reported with the
            ' returned reason text.
            If pOutPut Is Nothing Then
                message.AddError(2, ET._ETBM.ET_RM_ThiessenReason & pOutName)
                Exit Sub
            End If

        Catch e As Exception
            ' Any exception during execution becomes an error message instead of propagating to
            ' the caller.
            message.AddError(2, ET._ETBM.ET_RM_BuildThiessen & Err.Description)
        End Try

    End Sub

#End Region
End Class
End Namespace
