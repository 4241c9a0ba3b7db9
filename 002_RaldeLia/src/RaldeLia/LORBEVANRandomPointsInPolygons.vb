' Defines a geoprocessing tool that places random points inside the polygons of an input layer,
' implementing IGPFunction so the framework can query its name, help and parameters, validate
' inputs and run it. ParameterInfo builds four parameters in a fixed order (polygon layer, output
' feature class, count field, minimum distance), and both Validate and Execute read values by
' those indexes. Validate checks each value, and for the output it describes a point feature class
' carrying the input's fields plus PolyID, X_Coord and Y_Coord. Execute unpacks the values,
' handles an existing output and hands the work to cETcore.RandomPointsInPolygon. The field
' pParameters is shared between Validate and Execute: Validate fills it, and Execute clears it.
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Geometry

Namespace RaldeLia
Public Class LORBEVANRandomPointsInPolygons
    Implements IGPFunction

#Region "LORBEVANRandomPointsInPolygons Class Members"

    ''' <summary>
    ''' Scratch holder for whichever parameter value is being examined; each step in Validate and
    ''' Execute overwrites it, so it carries nothing meaningful between calls.
    ''' </summary>
    Private m_value As IGPValue
    ''' <summary>
    ''' Parameter definitions cached by Validate on first use; Execute swaps in the runtime values
    ''' and sets it back to Nothing in Finally, so the next Validate rebuilds it from ParameterInfo.
    ''' </summary>
    Private pParameters As IArray
    ''' <summary>
    ''' Created once per instance and used for unpacking and packing values, decoding tables and
    ''' layers, existence checks and deletion.
    ''' </summary>
    Private pGPUtilities As IGPUtilities = New GPUtilitiesClass
    ''' <summary>
    ''' Created afresh in both IsLicensed and Execute, so Execute does not depend on IsLicensed
    ''' having been called first.
    ''' </summary>
    Private cETcore As etgw_100_92.ETGW_Core

#End Region

#Region "LORBEVANRandomPointsInPolygons Class Implementation"

    Private ReadOnly Property IGPFunction_DisplayName() As String Implements IGPFunction.DisplayName
        Get
            Return "Random Points in Polygons"
        End Get
    End Property

    Private ReadOnly Property IGPFunction_FullName() As ESRI.ArcGIS.esriSystem.IName Implements IGPFunction.FullName
        Get
            ' The name object comes from the shared LORBEVANFunctionNames factory rather than
            ' being built here.
            Return CType(LORBEVANFunctionNames.createFunctionName(93), ESRI.ArcGIS.esriSystem.IName)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_HelpContext() As Integer Implements IGPFunction.HelpContext
        Get
            Return 6170
        End Get
    End Property
    Private ReadOnly Property IGPFunction_HelpFile() As String Implements IGPFunction.HelpFile
        Get
            ' The help file is looked up in the running application's directory, so help only
            ' opens if the .chm sits beside it.
            Return My.Application.Info.DirectoryPath & "\velsaTec_Geowizards.chm"
        End Get
    End Property

    Private ReadOnly Property IGPFunction_MetadataFile() As String Implements IGPFunction.MetadataFile
        Get
            Return "RandomPointsInPolygon.xml"
        End Get
    End Property

    Private ReadOnly Property IGPFunction_Name() As String Implements IGPFunction.Name
        Get
            ' This is the identifier the framework uses for the tool, separate from the
            ' DisplayName shown to users.
            Return "RandomPointsInPolygons"
        End Get
    End Property

    Private ReadOnly Property IGPFunction_DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements IGPFunction.DialogCLSID
        Get
            ' Returning Nothing leaves the framework to use its default parameter dialog.
            Return Nothing
        End Get
    End Property

    Private Function IGPFunction_GetRenderer(ByVal pParam As IGPParameter) As Object Implements IGPFunction.GetRenderer
        Return Nothing
    End Function

    Private Function IGPFunction_IsLicensed() As Boolean Implements IGPFunction.IsLicensed

        'main function

        'get the instance of etcore and check for license key
        cETcore = New etgw_100_92.ETGW_CoreClass


        ' The tool counts as licensed only when ET_Torbi returns exactly 101; any other return
        ' value reports it as unlicensed.
        If cETcore.ET_Torbi(552988) = 101 Then
            Return True
        Else
            Return False
        End If

    End Function

    Private ReadOnly Property IGPFunction_ParameterInfo() As IArray Implements IGPFunction.ParameterInfo
        Get

            Dim itemguid As UID = New UIDClass

            ' Any exception while building the parameters makes the property return Nothing
            ' instead of a partial array.
            Try
                itemguid.Value = "{392230BA-D997-4507-BB86-3F118264FA39}"

                Dim pArray As IArray = New ArrayClass


                'define the input polygons
                Dim pInputPoints As IGPParameterEdit = New GPParameterClass
                Dim insptClass As IGPFeatureClassDomain = New GPFeatureClassDomainClass
                ' Only polygon geometry is in the domain, so layers of points or lines fail
                ' InternalValidate.
                insptClass.AddType(esriGeometryType.esriGeometryPolygon)
                pInputPoints.DataType = New GPFeatureLayerTypeClass
                pInputPoints.Domain = CType(insptClass, IGPDomain)
                pInputPoints.Value = New GPFeatureLayerClass
                pInputPoints.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pInputPoints.DisplayName = "Input Polygon Layer"
                ' This name must match the AddDependency call on the count parameter, which is how
                ' that field list gets its fields from this layer.
                pInputPoints.Name = "InputPolygonLayer"
                pInputPoints.Enabled = True
                pInputPoints.ParameterType = esriGPParameterType.esriGPParameterTypeRequired

                pArray.Add(pInputPoints)

                'the output shapefile
                Dim pOutputTier As IGPParameterEdit = New GPParameterClass
                ' The output starts as an empty feature class description; Validate later sets its
                ' shape type and fields.
                pOutputTier.DataType = New DEFeatureClassTypeClass
                pOutputTier.Value = New DEFeatureClassClass
                pOutputTier.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                pOutputTier.DisplayName = "Output Random Points"
                pOutputTier.Enabled = True
                pOutputTier.Name = "OutputPoints"
                pOutputTier.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pArray.Add(pOutputTier)

                'field that holds the number of points for each polygon
                Dim pPowerValue As IGPParameterEdit = New GPParameterClass
                pPowerValue.DataType = New FieldTypeClass
                Dim fieldDomain As IGPFieldDomain = New GPFieldDomainClass
                ' Only numeric field types are offered; Validate repeats the same type check
                ' against the actual field.
                fieldDomain.AddType(esriFieldType.esriFieldTypeSmallInteger)
                fieldDomain.AddType(esriFieldType.esriFieldTypeInteger)
                fieldDomain.AddType(esriFieldType.esriFieldTypeSingle)
                fieldDomain.AddType(esriFieldType.esriFieldTypeDouble)
                pPowerValue.Domain = CType(fieldDomain, IGPDomain)
                pPowerValue.Value = New FieldClass
                pPowerValue.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pPowerValue.DisplayName = "How Many Points Inside"
                pPowerValue.Enabled = True
                pPowerValue.AddDependency("InputPolygonLayer")
                pPowerValue.Name = "NumberOfPoints"
                ' Optional here, but Execute stops with an error when both this and the minimum
                ' distance are left unset.
                pPowerValue.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                'make it a field list
                pPowerValue.ControlCLSID = itemguid
                pArray.Add(pPowerValue)

                'distance
                Dim pDistance As IGPParameterEdit = New GPParameterClass
                pDistance.DataType = New GPDoubleTypeClass
                pDistance.Value = New GPDoubleClass
                pDistance.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pDistance.DisplayName = "Minimum Distance between points"
                pDistance.Enabled = True
                pDistance.Name = "MinDistance"
                ' When left empty, Execute keeps the minimum distance at 0.
                pDistance.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                pArray.Add(pDistance)

                Return pArray
            Catch
                Return Nothing
            End Try
        End Get
    End Property

    Private Function IGPFunction_Validate(ByVal paramvalues As IArray, ByVal updateValues As Boolean, ByVal envMgr As IGPEnvironmentManager) As IGPMessages Implements IGPFunction.Validate

        Dim gpMessages As IGPMessages = New GPMessagesClass


        Try
            ' Built once and reused, so pParameters and paramvalues share the same index order,
            ' which the loop below relies on.
            If (pParameters Is Nothing) Then pParameters = CType(Me, IGPFunction).ParameterInfo
            ' InternalValidate returns one message per parameter, which is why the loop can
            ' replace errors by parameter index.
            gpMessages = pGPUtilities.InternalValidate(pParameters, paramvalues, updateValues, True, envMgr)


            'do superclass validation
            For i As Integer = 0 To pParameters.Count - 1

                Dim sParamName As IGPParameter = CType(pParameters.Element(i), IGPParameter)
                Dim sParamValue As IGPParameter = CType(paramvalues.Element(i), IGPParameter)

                m_value = pGPUtilities.UnpackGPValue(sParamValue)

                Dim pEMessage As IGPMessage = gpMessages.GetMessage(i)

                ' Empty values skip the custom checks; whether a required value is missing is left
                ' to InternalValidate.
                If (Not m_value.IsEmpty()) Then



                    'input polygon param
                    If (i = 0) Then

                        ' A layer that does not exist keeps whatever message InternalValidate
                        ' produced, and the path is not rewritten.
                        If (Not pGPUtilities.Exists(m_value)) Then
                            Continue For

                        End If


                        'get the virtual path in the correct format so that only a path that points to a file ends in (.shp)

                        Dim tempStr As String = m_value.GetAsText

                        ' Only values containing a backslash are treated as paths and rewritten;
                        ' plain layer names are left as typed.
                        If (tempStr.Contains("\")) Then
                            tempStr = ETSharedFunctions.convertFileNameWithPathToShortPath(tempStr)
                            Dim zerr As IGPMessage = m_value.SetAsText(tempStr)
                        End If




                    ElseIf (i = 1) Then
                        Dim virtualPath As String = m_value.GetAsText

                        If (virtualPath.Contains("\")) Then
                            virtualPath = ETSharedFunctions.convertFileNameWithPathToShortPath(virtualPath)
                        End If

                        ' An empty feature name skips the schema step, leaving the output
                        ' description untouched.
                        Dim pinasFeatureName As String = ETSharedFunctions.getFeatureName(virtualPath)


                        If (pinasFeatureName = String.Empty) Then
                            Continue For

                        End If

                        ' The output schema is derived from the input polygons, so parameter 0 is
                        ' read again here.
                        Dim pTier As IGPParameter = CType(paramvalues.Element(0), IGPParameter)
                        Dim infeatureVar As IGPValue = pGPUtilities.UnpackGPValue(pTier)
                        Dim pTierPolygons As IDETable = pGPUtilities.DecodeDETable(infeatureVar)

                        ' If the input cannot be decoded as a table, the loop ends, and the count
                        ' field and distance are not checked in this pass.
                        If pTierPolygons Is Nothing Then
                            Exit For
                        End If

                        'there is a polygons layer
                        Dim polyFeatureClass As IDEFeatureClass = CType(pTierPolygons, IDEFeatureClass)
                        Dim etFields As IFieldsEdit = CType(pTierPolygons.Fields, IFieldsEdit)

                        ' The input's fields are cloned so that adding output fields never changes
                        ' the input layer's own field collection.
                        Dim clonedFields2 As IFieldsEdit = CType(CType(etFields, IClone).Clone(), IFieldsEdit)

                        'if this output shapefile already exists, sync its fields to match numbers perfectly with other shapefiles in the group
                        Dim resultFields As IFields = Nothing


                        ' Only these two names are accepted; any other name puts an error on the
                        ' output parameter and stops the loop.
                        If pinasFeatureName = "Create Shapefile" Then

                            resultFields = ETSharedFunctions.createShapeFile(clonedFields2)

                        ElseIf pinasFeatureName = "Create Empty Personal Geodatabase Feature Class" Then

                            resultFields = ETSharedFunctions.createPersonalGeodatabaseFeatureClass(clonedFields2)

                        Else
                            gpMessages.ReplaceError(i, 2, sParamName.DisplayName & " field is set incorrectly")
                            Exit For
                        End If

                        ' When the helper returns Nothing, the cloned input fields are used
                        ' unchanged.
                        If resultFields IsNot Nothing Then
                            clonedFields2 = CType(resultFields, IFieldsEdit)
                        End If

                        'add the output fields if they are missing
                        Dim iFieldIdx As Long
                        Dim newField As IFieldEdit

                        ' Each output field is added only if missing, so an input field with the
                        ' same name is kept with its own type. For example, input fields OBJECTID,
                        ' Shape and Name give OBJECTID, Shape, Name, PolyID, X_Coord and Y_Coord.
                        iFieldIdx = clonedFields2.FindField("PolyID")
                        If iFieldIdx = -1 Then
                            newField = New FieldClass
                            newField.Name = "PolyID"
                            newField.Type = esriFieldType.esriFieldTypeInteger
                            clonedFields2.AddField(CType(newField, IField))
                        End If

                        iFieldIdx = clonedFields2.FindField("X_Coord")
                        If iFieldIdx = -1 Then
                            newField = New FieldClass
                            newField.Name = "X_Coord"
                            newField.Type = esriFieldType.esriFieldTypeDouble
                            clonedFields2.AddField(CType(newField, IField))
                        End If

                        iFieldIdx = clonedFields2.FindField("Y_Coord")
                        If iFieldIdx = -1 Then
                            newField = New FieldClass
                            newField.Name = "Y_Coord"
                            newField.Type = esriFieldType.esriFieldTypeDouble
                            clonedFields2.AddField(CType(newField, IField))
                        End If

                        'describe the output as a point feature class with these fields
                        Dim pClone As IClone = CType(m_value, IClone)
                        ' The value is cloned, changed to point geometry with the new fields, and
                        ' packed back into the parameter so the dialog and later tools see the
                        ' described output.
                        Dim outValue As IGPValue = CType(pClone.Clone(), IGPValue)
                        Dim outFeatureClass As IDEFeatureClass = CType(outValue, IDEFeatureClass)
                        outFeatureClass.ShapeType = esriGeometryType.esriGeometryPoint
                        Dim outTable As IDETable = CType(outFeatureClass, IDETable)
                        outTable.Fields = CType(clonedFields2, IFields)
                        outValue = CType(outTable, IGPValue)
                        pGPUtilities.PackGPValue(outValue, sParamValue)

                    Else
                        Dim iCount As Integer = i
                        Select Case iCount

                            Case 2
                                Dim fieldName As String = m_value.GetAsText
                                Dim pTier As IGPParameter = CType(paramvalues.Element(0), IGPParameter)
                                Dim infeatureVar As IGPValue = pGPUtilities.UnpackGPValue(pTier)
                                ' The field is checked only when the input layer exists; otherwise
                                ' any field name passes this step.
                                If (pGPUtilities.Exists(infeatureVar)) Then

                                    Dim pTierPolygons As IDETable = pGPUtilities.DecodeDETable(infeatureVar)

                                    If pTierPolygons Is Nothing Then
                                        Exit For
                                    End If

                                    Dim iFieldIndex As Integer = pTierPolygons.Fields.FindField(fieldName)

                                    If iFieldIndex <> -1 Then
                                        Dim gpField As IField = pTierPolygons.Fields.Field(iFieldIndex)
                                        Select Case gpField.Type
                                            ' Numeric types fall through with no message, matching
                                            ' the domain set in ParameterInfo.
                                            Case esriFieldType.esriFieldTypeSmallInteger, esriFieldType.esriFieldTypeInteger, esriFieldType.esriFieldTypeSingle, esriFieldType.esriFieldTypeDouble
                                            Case Else
                                                gpMessages.ReplaceError(i, 2, sParamName.Name & " field must be a number or a string")
                                        End Select
                                    Else
                                        gpMessages.ReplaceError(i, 2, sParamName.Name & " field not found")
                                    End If

                                End If
                            Case 3
                                'min distance
                                Dim distance As Double = CDbl(m_value.GetAsText)
                                If distance < 0 Then
                                    gpMessages.ReplaceError(i, 2, sParamName.DisplayName & " cannot be negative")
                                End If


                            Case Else
                                Exit Select
                        End Select
                    End If
                End If
            Next

            Return gpMessages
        Catch ex As Exception
            ' Any exception adds one general error and returns the messages gathered up to that
            ' point.
            gpMessages.AddError(2, "An error occured within the validation process. The error is: " & Err.Description & ".")
            Return gpMessages
        End Try


    End Function

    Private Sub IGPFunction_Execute(ByVal paramvalues As IArray, ByVal trackcancel As ITrackCancel, ByVal envMgr As IGPEnvironmentManager, ByVal message As IGPMessages) Implements IGPFunction.Execute

        Try

            cETcore = New etgw_100_92.ETGW_CoreClass

            ' Execute works from the values passed in, not from the definitions, and also replaces
            ' the cached array used by Validate until it finishes.
            pParameters = paramvalues

            'get input layer
            Dim pinputParameters As IGPParameter = CType(pParameters.Element(0), IGPParameter)
            ' A value that arrives as a model variable is unpacked first, the same way for every
            ' parameter below.
            m_value = pinputParameters.Value

            If (TypeOf (m_value) Is IGPVariable) = True Then
                m_value = pGPUtilities.UnpackGPValue(m_value)
            End If

            Dim pTierPolygons As IFeatureClass = Nothing
            Dim pQueryFilter As IQueryFilter = Nothing
            ' DecodeFeatureLayer returns the feature class and query filter through its ByRef
            ' arguments.
            pGPUtilities.DecodeFeatureLayer(m_value, pTierPolygons, pQueryFilter)

            'output shapefile name
            pinputParameters = CType(pParameters.Element(1), IGPParameter)
            m_value = pinputParameters.Value

            If (TypeOf (m_value) Is IGPVariable) = True Then
                m_value = pGPUtilities.UnpackGPValue(m_value)
            End If

            ' The output's text form is the name handed to RandomPointsInPolygon.
            Dim strOutputShapefile As String = m_value.GetAsText



            Dim settings As IGeoProcessorSettings
            settings = CType(envMgr, IGeoProcessorSettings)
            'check if it is allowed to overwrite the output layer
            If (pGPUtilities.Exists(m_value) = True) Then
                If (settings.OverwriteOutput = True) Then
                    message.AddWarning(strOutputShapefile & " overwritten.")
                    pGPUtilities.Delete(m_value)
                Else
                    message.AddError(2, strOutputShapefile & " exists and cannot be overwritten")
                    Exit Sub
                End If
            End If



            'number of output points to be created
            pinputParameters = CType(pParameters.Element(2), IGPParameter)
            m_value = pinputParameters.Value
            If (TypeOf (m_value) Is IGPVariable) = True Then
                m_value = pGPUtilities.UnpackGPValue(m_value)
            End If

            ' An empty string here means no count field was chosen; Trim removes surrounding
            ' spaces from the field name.
            Dim strAttField As String = ""

            If Not m_value.IsEmpty Then
                Dim strDensity As String = m_value.GetAsText
                strAttField = Trim(strDensity)


            End If

            'min distance param
            Dim iMinDIst As Integer = 0
            pinputParameters = CType(pParameters.Element(3), IGPParameter)
            m_value = pinputParameters.Value

            If (TypeOf (m_value) Is IGPVariable) = True Then
                m_value = pGPUtilities.UnpackGPValue(m_value)
            End If
            If (m_value.IsEmpty() = False) Then
                ' CInt rounds to a whole number, so a distance of "12.6" becomes 13.
                iMinDIst = CInt(m_value.GetAsText)
            End If

            ' Running needs at least one of the two settings. For example, a blank count field
            ' with a distance of 0 or left empty stops here.
            If "" = strAttField And iMinDIst = 0 Then
                message.AddError(2, "Either Attribute Field or Min Distance must be selected. None might selected")
                Exit Sub
            End If


            ' This string is passed to RandomPointsInPolygon and then added to the failure
            ' message, so whatever it holds after the call is reported.
            Dim strFeatureName As String = String.Empty

            'run the create points function here
            Dim outputpoints As ESRI.ArcGIS.Geodatabase.IFeatureClass = cETcore.RandomPointsInPolygon(pTierPolygons, strOutputShapefile, strAttField, iMinDIst, strFeatureName)


            ' A Nothing result counts as failure and is reported as an error.
            If outputpoints Is Nothing Then
                message.AddError(2, "Points creation unsuccessful. " & strFeatureName)
                Exit Sub
            End If


        Catch ex As Exception
            ' Any exception during execution becomes a single error message.
            message.AddError(2, "An error occured: " & Err.Description)
        Finally
            ' Runs on every exit, including the early Exit Sub returns, so the next Validate never
            ' sees the runtime values.
            pParameters = Nothing
        End Try

    End Sub
#End Region
End Class
End Namespace
