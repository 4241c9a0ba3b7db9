' Runs a geoprocessing tool that takes a point, polyline or polygon feature layer plus a named
' calculation, and hands both to ETGW_Core.Calculate to do the work. During validation it checks
' that the chosen calculation is allowed for the layer's geometry. It then adds the calculation's
' double result fields to a cloned description of the input and publishes that clone as the
' derived output, so the new schema is visible before the tool runs. The order of parameters (0
' input layer, 1 operation, 2 derived output) is shared by ParameterInfo, Validate and Execute,
' which all index by position. m_InputWorkspace is reused to hold whichever parameter value is
' being unpacked at the moment.
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing

Namespace RaldeLia


''' <summary>
''' Geoprocessing function object; the framework reads its properties and calls Validate repeatedly
''' while the dialog is edited, then calls Execute once to run.
''' </summary>
Public Class LORBEVANCalculate : Implements IGPFunction
   ''' <summary>
   ''' Holds the unpacked value of the parameter currently being handled, not only workspaces;
   ''' Validate and Execute both overwrite it as they move from one parameter to the next.
   ''' </summary>
   Private m_InputWorkspace As IGPValue
   ''' <summary>
   ''' Parameter definitions built by ParameterInfo, created on the first Validate call and reused
   ''' after that for the standard checks.
   ''' </summary>
   Private m_paramvalues As IArray
   Private m_gpUtilities As GPUtilities = New GPUtilitiesClass
   ''' <summary>
   ''' Calculation engine; Execute creates a new instance on every run.
   ''' </summary>
   Private m_ETGeowizCore As etgw_100_92.ETGW_Core

#Region "IGPFunction Members"

   Private ReadOnly Property DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
      Get
         Return Mod_Constants.MSG_GP_CALCULATE
      End Get
   End Property

   Private ReadOnly Property FullName() As IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
      Get
         ' The function name is looked up by the index passed to GetFunctionName, so that index
         ' decides which registered tool name this class reports.
         Return CType(Mod_GPFunctions.GetFunctionName(2), IName)
      End Get
   End Property

   Private ReadOnly Property HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
      Get
         ' Fixed help topic id, used together with HelpFile.
         Return 2090
      End Get
   End Property

   Private ReadOnly Property HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
      Get
         ' Plain string concatenation with no separator added, so APP_HELP_FILE_NAME must supply
         ' any leading path separator itself.
         Return My.Application.Info.DirectoryPath & Mod_Constants.APP_HELP_FILE_NAME
      End Get
   End Property

   Private ReadOnly Property MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
      Get
         ' Relative file name, so it is resolved against the tool's location, not against the
         ' application directory as HelpFile is.
         Return "LORBEVANCalculate.xml"
      End Get
   End Property

   Private ReadOnly Property Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
      Get
         Return Mod_Constants.FUN_GP_CALCULATE
      End Get
   End Property
   Private ReadOnly Property DialogCLSID() As UID Implements IGPFunction.DialogCLSID
      Get
         ' Returning Nothing makes the framework use its standard tool dialog.
         Return Nothing
      End Get
   End Property

   Private Function GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
      ' No custom renderer is supplied for any parameter.
      Return Nothing
   End Function

   Private Function IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
      ' Reports the tool as licensed without checking anything.
      Return True
   End Function

   Private ReadOnly Property ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
      Get
         ' Any exception while building the definitions makes the property return Nothing instead
         ' of an array.
         Try

            Dim [paramArray] As IArray = New ArrayClass

            '[0]: ===================================================
            'Feature Layer In
            Dim paramLayerIn As IGPParameterEdit = New GPParameterClass
            ' Only these three geometry types pass the standard validation for the input layer;
            ' multipoint, multipatch and other types are rejected before the extra checks run.
            Dim layerTypeIn As IGPFeatureClassDomain = New GPFeatureClassDomainClass
            layerTypeIn.AddType(esriGeometryType.esriGeometryPolyline)
            layerTypeIn.AddType(esriGeometryType.esriGeometryPolygon)
            layerTypeIn.AddType(esriGeometryType.esriGeometryPoint)

            paramLayerIn.DataType = New GPFeatureLayerTypeClass
            paramLayerIn.Domain = layerTypeIn
            ' Starts with an empty layer value so the dialog opens blank.
            paramLayerIn.Value = New GPFeatureLayerClass
            paramLayerIn.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
            paramLayerIn.DisplayName = "Input Feature Layer"
            ' This name is the key used by the operation parameter's AddDependency, so the two
            ' must stay identical.
            paramLayerIn.Name = Mod_Constants.MSG_FeatureLayer
            paramLayerIn.Enabled = True
            paramLayerIn.ParameterType = esriGPParameterType.esriGPParameterTypeRequired

            [paramArray].Add(paramLayerIn)

            '[1]: ===================================================
            'Operation Type
            Dim paramOperationType As IGPParameterEdit = New GPParameterClass
            paramOperationType.DataType = New GPStringTypeClass
            paramOperationType.Value = New GPString
            paramOperationType.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
            paramOperationType.DisplayName = "Operation Type"
            paramOperationType.Enabled = True
            paramOperationType.Name = Mod_Constants.MSG_OperationType
            paramOperationType.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
            'Dependency
            paramOperationType.AddDependency(Mod_Constants.MSG_FeatureLayer)
            'Fill Domain
            Dim Domain_OperationType As IGPCodedValueDomain = New GPCodedValueDomainClass
            ' Each code uses the same constant as both name and value. The text that Validate and
            ' Execute read back with GetAsText is therefore exactly the constant they compare
            ' against.
            Domain_OperationType.AddStringCode(Mod_Constants.MSG_OP_NameToCode, Mod_Constants.MSG_OP_NameToCode)
            Domain_OperationType.AddStringCode(Mod_Constants.MSG_OP_CalAngle, Mod_Constants.MSG_OP_CalAngle)
            Domain_OperationType.AddStringCode(Mod_Constants.MSG_OP_CalXY, Mod_Constants.MSG_OP_CalXY)
            Domain_OperationType.AddStringCode(Mod_Constants.MSG_OP_CalLength, Mod_Constants.MSG_OP_CalLength)
            Domain_OperationType.AddStringCode(Mod_Constants.MSG_OP_CalArea, Mod_Constants.MSG_OP_CalArea)
            Domain_OperationType.AddStringCode(Mod_Constants.MSG_OP_CalPerimeter, Mod_Constants.MSG_OP_CalPerimeter)
            Domain_OperationType.AddStringCode(Mod_Constants.MSG_OP_CalCentroid, Mod_Constants.MSG_OP_CalCentroid)
            Domain_OperationType.AddStringCode(Mod_Constants.MSG_OP_CalVertex, Mod_Constants.MSG_OP_CalVertex)
            Domain_OperationType.AddStringCode(Mod_Constants.MSG_OP_CalLinePoint, Mod_Constants.MSG_OP_CalLinePoint)
            Domain_OperationType.AddStringCode(Mod_Constants.MSG_OP_CalAssA, Mod_Constants.MSG_OP_CalAssA)
            ' The domain allows ten operations; Validate narrows this further according to the
            ' input geometry.
            paramOperationType.Domain = Domain_OperationType

            [paramArray].Add(paramOperationType)

            '[2]: ===================================================
            'Output Feature Class
            Dim paramFeatureOut As IGPParameterEdit = New GPParameterClass

            ' Derived output: the user never enters it. Validate fills it with a clone of the
            ' input description that carries the extra fields.
            paramFeatureOut.DataType = New DEFeatureClassTypeClass
            paramFeatureOut.Value = New DEFeatureClass
            paramFeatureOut.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
            paramFeatureOut.DisplayName = "Output Feature Class"
            paramFeatureOut.Enabled = True
            paramFeatureOut.Name = Mod_Constants.MSG_FeatureClassOut
            paramFeatureOut.ParameterType = esriGPParameterType.esriGPParameterTypeDerived

            [paramArray].Add(paramFeatureOut)

            Return [paramArray]

         Catch ex As Exception
            ' On failure the framework receives Nothing in place of the parameter list.
            Return Nothing
         End Try
      End Get
   End Property

   ''' <summary>
   ''' Runs the framework's standard checks first, then walks the parameters in order. Parameter 0
   ''' records the geometry label and the input value; parameter 1 checks the operation against that
   ''' label and derives the output schema. Exceptions become an error message rather than escaping.
   ''' </summary>
   Private Function Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate
      Dim i As Integer

      Dim pFeatureIn As IFeatureClass = Nothing
      Dim pInputClass As IDEFeatureClass
      Dim pGPMsgs As IGPMessages = New GPMessagesClass
      Dim pGPMsg As IGPMessage
      Dim pGPParameter As IGPParameter
      Dim paramvalue As IGPParameter
      Dim gpValue As IGPValue = Nothing
      Dim pStrVar As String = String.Empty
      Dim pNewField As IFieldEdit
      ' Holds the FindField result; -1 means the field name is not yet in the field list.
      Dim lIndex As Long


      Try
         ' Builds the definitions only once per instance; later calls reuse the cached array.
         If m_paramvalues Is Nothing Then m_paramvalues = Me.ParameterInfo
         ' Returns one message per parameter. The checks below replace the message at the same
         ' index, so message positions must match parameter positions.
         pGPMsgs = m_gpUtilities.InternalValidate(m_paramvalues, paramvalues, updateValues, True, envMgr)

         'Additional checks
         For i = 0 To m_paramvalues.Count - 1
            ' Definitions and values are paired by position, so both arrays must keep the same
            ' order.
            pGPParameter = m_paramvalues.Element(i)
            paramvalue = paramvalues.Element(i)


            'Get the input workspace
            m_InputWorkspace = m_gpUtilities.UnpackGPValue(paramvalue)
            'Get the geometry message
            pGPMsg = pGPMsgs.GetMessage(i)

            ' An empty parameter is skipped. If the input layer is empty, pStrVar stays empty and
            ' gpValue stays Nothing, so parameter 1 gets neither the geometry check nor the field
            ' additions.
            If m_InputWorkspace.IsEmpty() = True Then
               Continue For
            End If

            ' Case 1 relies on pStrVar and gpValue set in case 0 of an earlier pass of the loop,
            ' so the input layer must stay before the operation.
            Select Case i
               Case 0
                  ' Kept so case 1 can clone the input's description and add fields to it.
                  gpValue = m_InputWorkspace

                  ' Existing data is decoded into a feature class. Otherwise the value is cast
                  ' straight to IDEFeatureClass; a value that does not support that interface
                  ' throws, and the catch turns that into an error message.
                  If m_gpUtilities.Exists(m_InputWorkspace) Then
                     Dim pFilter As String = m_InputWorkspace.GetAsText()

                     ' Text containing "=" is passed through CFunctions.GetExpWithoutAmp and
                     ' written back to the value, so the decode below works on the rewritten text.
                     If pFilter.Contains("=") Then
                        pFilter = CFunctions.GetExpWithoutAmp(pFilter)
                        m_InputWorkspace.SetAsText(pFilter)
                     End If

                     ' Fills pFeatureIn with the feature class behind the layer.
                     m_gpUtilities.DecodeFeatureLayer(m_InputWorkspace, pFeatureIn, Nothing)

                     ' Any other shape type leaves pStrVar empty, so the Select in case 1 matches
                     ' no branch and no operation is rejected.
                     If pFeatureIn.ShapeType = esriGeometryType.esriGeometryPolyline Then
                        pStrVar = "Polyline"
                     ElseIf pFeatureIn.ShapeType = esriGeometryType.esriGeometryPolygon Then
                        pStrVar = "Polygon"
                     ElseIf pFeatureIn.ShapeType = esriGeometryType.esriGeometryPoint Then
                        pStrVar = "Point"
                     End If
                  Else
                     pInputClass = m_InputWorkspace
                     If pInputClass.ShapeType = esriGeometryType.esriGeometryPolyline Then
                        pStrVar = "Polyline"
                     ElseIf pInputClass.ShapeType = esriGeometryType.esriGeometryPolygon Then
                        pStrVar = "Polygon"
                     ElseIf pInputClass.ShapeType = esriGeometryType.esriGeometryPoint Then
                        pStrVar = "Point"
                     End If
                  End If

               Case 1
                  ' This is the coded value string, equal to one of the MSG_OP constants.
                  Dim pOPtext As String = m_InputWorkspace.GetAsText

                  ' Allowed operations per geometry. Point: vertex, line point, AssA. Polyline:
                  ' XY, length, area, angle. Polygon: XY, length, area, perimeter, centroid,
                  ' angle, name-to-code. For example, a polygon layer with CalVertex gets an error
                  ' on parameter 1.
                  Select Case pStrVar
                     Case "Point"
                        If pOPtext = Mod_Constants.MSG_OP_CalVertex Or pOPtext = Mod_Constants.MSG_OP_CalLinePoint _
                           Or pOPtext = Mod_Constants.MSG_OP_CalAssA Then
                           'do nothing
                        Else
                           ' Replaces the standard message for parameter 1 with an error, which
                           ' stops the tool from being run.
                           pGPMsgs.ReplaceError(i, 2, pGPParameter.Name & " must be modified.")
                        End If

                     Case "Polyline"
                        If pOPtext = Mod_Constants.MSG_OP_CalXY Or pOPtext = Mod_Constants.MSG_OP_CalLength _
                           Or pOPtext = Mod_Constants.MSG_OP_CalArea Or pOPtext = Mod_Constants.MSG_OP_CalAngle Then
                           'do nothing
                        Else
                           pGPMsgs.ReplaceError(i, 2, pGPParameter.Name & " must be modified.")
                        End If

                     Case "Polygon"
                        If pOPtext = Mod_Constants.MSG_OP_CalXY Or pOPtext = Mod_Constants.MSG_OP_CalLength _
                           Or pOPtext = Mod_Constants.MSG_OP_CalArea Or pOPtext = Mod_Constants.MSG_OP_CalPerimeter _
                           Or pOPtext = Mod_Constants.MSG_OP_CalCentroid Or pOPtext = Mod_Constants.MSG_OP_CalAngle _
                           Or pOPtext = Mod_Constants.MSG_OP_NameToCode Then
                           'do nothing
                        Else
                           pGPMsgs.ReplaceError(i, 2, pGPParameter.Name & " must be modified.")
                        End If
                  End Select

                  ' gpValue is set only when parameter 0 was non-empty. Fields are still added
                  ' even if the geometry check above raised an error.
                  If Not gpValue Is Nothing Then
                     ' IClone.Clone makes a copy, so the added fields change only the derived
                     ' output description and not the input value.
                     Dim pClone As IClone = gpValue
                     Dim newGPValue As IGPValue = pClone.Clone
                     ' Decodes the cloned value as a described table so its field list can be
                     ' edited.
                     Dim pTable As IDETable = m_gpUtilities.DecodeDETable(newGPValue)
                     Dim pTableFields As IFieldsEdit = pTable.Fields

                     If Not pTable Is Nothing Then
                        ' Each operation adds its own double result fields. For example, CalArea
                        ' adds ETGWarein and ETGWareout, while CalXY adds ETGWx and ETGWy. Every
                        ' name is checked with FindField first, so repeated validation passes, or
                        ' inputs that already have the field, never get a duplicate.
                        Select Case pOPtext
                           Case Mod_Constants.MSG_OP_CalArea
                              lIndex = pTableFields.FindField("ETGWarein")
                              If lIndex = -1 Then
                                 pNewField = New Field
                                 pNewField.Name = "ETGWarein"
                                 pNewField.Type = esriFieldType.esriFieldTypeDouble
                                 pTableFields.AddField(pNewField)
                              End If
                              lIndex = pTableFields.FindField("ETGWareout")
                              If lIndex = -1 Then
                                 pNewField = New Field
                                 pNewField.Name = "ETGWareout"
                                 pNewField.Type = esriFieldType.esriFieldTypeDouble
                                 pTableFields.AddField(pNewField)
                              End If

                           Case Mod_Constants.MSG_OP_CalXY
                              lIndex = pTableFields.FindField("ETGWx")
                              If lIndex = -1 Then
                                 pNewField = New Field
                                 pNewField.Name = "ETGWx"
                                 pNewField.Type = esriFieldType.esriFieldTypeDouble
                                 pTableFields.AddField(pNewField)
                              End If
                              lIndex = pTableFields.FindField("ETGWy")
                              If lIndex = -1 Then
                                 pNewField = New Field
                                 pNewField.Name = "ETGWy"
                                 pNewField.Type = esriFieldType.esriFieldTypeDouble
                                 pTableFields.AddField(pNewField)
                              End If

                           Case Mod_Constants.MSG_OP_CalLength
                              lIndex = pTableFields.FindField("ETGWlength")
                              If lIndex = -1 Then
                                 pNewField = New Field
                                 pNewField.Name = "ETGWlength"
                                 pNewField.Type = esriFieldType.esriFieldTypeDouble
                                 pTableFields.AddField(pNewField)
                              End If
                              lIndex = pTableFields.FindField("ETGWlenout")
                              If lIndex = -1 Then
                                 pNewField = New Field
                                 pNewField.Name = "ETGWlenout"
                                 pNewField.Type = esriFieldType.esriFieldTypeDouble
                                 pTableFields.AddField(pNewField)
                              End If

                           Case Mod_Constants.MSG_OP_CalAngle
                              lIndex = pTableFields.FindField("ETGWangle")
                              If lIndex = -1 Then
                                 pNewField = New Field
                                 pNewField.Name = "ETGWangle"
                                 pNewField.Type = esriFieldType.esriFieldTypeDouble
                                 pTableFields.AddField(pNewField)
                              End If

                           Case Mod_Constants.MSG_OP_CalPerimeter
                              lIndex = pTableFields.FindField("ETGWperin")
                              If lIndex = -1 Then
                                 pNewField = New Field
                                 pNewField.Name = "ETGWperin"
                                 pNewField.Type = esriFieldType.esriFieldTypeDouble
                                 pTableFields.AddField(pNewField)
                              End If
                              lIndex = pTableFields.FindField("ETGWperout")
                              If lIndex = -1 Then
                                 pNewField = New Field
                                 pNewField.Name = "ETGWperout"
                                 pNewField.Type = esriFieldType.esriFieldTypeDouble
                                 pTableFields.AddField(pNewField)
                              End If

                           Case Mod_Constants.MSG_OP_CalCentroid
                              lIndex = pTableFields.FindField("ETGWcx")
                              If lIndex = -1 Then
                                 pNewField = New Field
                                 pNewField.Name = "ETGWcx"
                                 pNewField.Type = esriFieldType.esriFieldTypeDouble
                                 pTableFields.AddField(pNewField)
                              End If
                              lIndex = pTableFields.FindField("ETGWcy")
                              If lIndex = -1 Then
                                 pNewField = New Field
                                 pNewField.Name = "ETGWcy"
                                 pNewField.Type = esriFieldType.esriFieldTypeDouble
                                 pTableFields.AddField(pNewField)
                              End If

                           Case Mod_Constants.MSG_OP_NameToCode
                              lIndex = pTableFields.FindField("ETGWcode")
                              If lIndex = -1 Then
                                 pNewField = New Field
                                 pNewField.Name = "ETGWcode"
                                 pNewField.Type = esriFieldType.esriFieldTypeDouble
                                 pTableFields.AddField(pNewField)
                              End If

                           Case Mod_Constants.MSG_OP_CalVertex
                              lIndex = pTableFields.FindField("ETGWxout")
                              If lIndex = -1 Then
                                 pNewField = New Field
                                 pNewField.Name = "ETGWxout"
                                 pNewField.Type = esriFieldType.esriFieldTypeDouble
                                 pTableFields.AddField(pNewField)
                              End If
                              lIndex = pTableFields.FindField("ETGWYout")
                              If lIndex = -1 Then
                                 pNewField = New Field
                                 pNewField.Name = "ETGWYout"
                                 pNewField.Type = esriFieldType.esriFieldTypeDouble
                                 pTableFields.AddField(pNewField)
                              End If

                           Case Mod_Constants.MSG_OP_CalLinePoint
                              lIndex = pTableFields.FindField("ETGWouPoint")
                              If lIndex = -1 Then
                                 pNewField = New Field
                                 pNewField.Name = "ETGWouPoint"
                                 pNewField.Type = esriFieldType.esriFieldTypeDouble
                                 pTableFields.AddField(pNewField)
                              End If

                           Case Mod_Constants.MSG_OP_CalAssA
                              lIndex = pTableFields.FindField("ETGWAssA")
                              If lIndex = -1 Then
                                 pNewField = New Field
                                 pNewField.Name = "ETGWAssA"
                                 pNewField.Type = esriFieldType.esriFieldTypeDouble
                                 pTableFields.AddField(pNewField)
                              End If

                        End Select
                        ' Writes the edited field list back to the cloned description before it is
                        ' packed.
                        pTable.Fields = pTableFields
                        ' Index 2 is the derived output. PackGPValue stores the clone there, so
                        ' the output schema shows the new fields.
                        Dim pOutParameter As IGPParameter = paramvalues.Element(2)
                        m_gpUtilities.PackGPValue(newGPValue, pOutParameter)
                     End If
                  End If

            End Select
         Next


         ' Returns the standard messages together with any errors that replaced them above.
         Return pGPMsgs

      Catch e As Exception
         ' Every exception in validation ends here as error code 2 and is returned, not thrown.
         ' Err.Description is the legacy Visual Basic error text for the same failure.
         pGPMsgs.AddError(2, "Geoprocessing Error!!!" & Err.Description & " - Error checking dependencies. LORBEVANCalculate.Validate")
         Return pGPMsgs
      End Try
   End Function

   ''' <summary>
   ''' Reads the input layer and operation text by position, then passes the feature class and the
   ''' text to ETGW_Core.Calculate. Failures are reported through the message object, never by
   ''' throwing.
   ''' </summary>
   Private Sub Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute
      Dim ParBol As Boolean
      Dim pFeatureIn As IFeatureClass = Nothing
      Dim strOP As String
      Dim pEMessageGDB As String

      Try
         ' A new engine for each run, so nothing is carried over between executions.
         m_ETGeowizCore = New etgw_100_92.ETGW_Core

         ' This local shadows the field of the same name, so Execute reads only the values passed
         ' in and never the cached definitions.
         Dim m_paramvalues As IArray = paramvalues

         ' Get the input feature class
         Dim param As IGPParameter = m_paramvalues.Element(0)
         m_InputWorkspace = param.Value

         ' In a model the value can be a variable; it is unpacked to the underlying layer before
         ' decoding.
         If TypeOf (m_InputWorkspace) Is IGPVariable Then
            m_InputWorkspace = m_gpUtilities.UnpackGPValue(m_InputWorkspace)
         End If

         ' Fills pFeatureIn with the feature class behind the input layer.
         m_gpUtilities.DecodeFeatureLayer(m_InputWorkspace, pFeatureIn, Nothing)

         ' Get the operation type
         param = m_paramvalues.Element(1)
         m_InputWorkspace = param.Value

         ' Same unpacking for the operation parameter, which may also arrive as a variable.
         If TypeOf (m_InputWorkspace) Is IGPVariable Then m_InputWorkspace = m_gpUtilities.UnpackGPValue(m_InputWorkspace)

         ' Operation text, compared by the engine against the same constants used in the coded
         ' domain.
         strOP = m_InputWorkspace.GetAsText


         ' Starts empty; after Calculate its contents are appended to the failure message.
         pEMessageGDB = String.Empty
         ParBol = m_ETGeowizCore.Calculate(pFeatureIn, strOP, pEMessageGDB)
         ' Success adds no message; only the False result is reported.
         If ParBol = True Then
         Else

            ' Error code 2 marks the run as failed and carries the engine's text.
            message.AddError(2, "The operation failed. " & pEMessageGDB)
            Exit Sub
         End If

      Catch ex As Exception
         ' Any exception, including one from decoding the input, is reported as a failed run
         ' instead of being rethrown.
         message.AddError(2, "The operation failed with an error: " & Err.Description)
      End Try
   End Sub

#End Region

End Class
End Namespace
