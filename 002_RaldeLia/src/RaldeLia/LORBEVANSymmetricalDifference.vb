' Exposes a symmetrical difference of two polygon layers as an ArcGIS geoprocessing tool by
' implementing IGPFunction. ParameterInfo defines four positional parameters: two polygon inputs,
' an output feature class and an XY tolerance. Validate and Execute both read these by index 0 to
' 3, so that order must be kept. Validate fills the tolerance from the first input, compares the
' inputs' spatial references and builds the output schema from a copy of the first input's fields.
' Execute decodes the same values, handles an existing output and passes everything to
' ET.SymmetricalDifference. The pParams field links the two: Execute sets it and clears it on
' exit, so the next Validate rebuilds it from ParameterInfo.
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing

Namespace RaldeLia
Public Class LORBEVANSymmetricalDifference : Implements IGPFunction

#Region "Global Variables"
    ''' <summary>
    ''' Holds whichever parameter value was unpacked last. Validate and Execute both overwrite it
    ''' while stepping through the parameters, so it carries no meaning between calls.
    ''' </summary>
    Private paramvar As IGPValue
    ''' <summary>
    ''' In Validate this holds the parameter definitions from ParameterInfo, and in Execute the
    ''' caller's values. Execute resets it to Nothing in its Finally block.
    ''' </summary>
    Private pParams As IArray
    Private GPUTIL As GPUtilities = New GPUtilities
    ''' <summary>
    ''' Assigned a new instance both in IsLicensed and at the start of Execute, so Execute does not
    ''' rely on IsLicensed having run first.
    ''' </summary>
    Private ET As etgw_100_92.ETGW_Core
#End Region

#Region " IGPFunction Interface "

    Private ReadOnly Property DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            Return ET_Lang.Instance.getLangString("26331")
        End Get
    End Property
    Private ReadOnly Property FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            Return ET_GeoWizards.EnumAD.MetaData.GPFullName(71)
        End Get
    End Property
    Private ReadOnly Property HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            Return 6020
        End Get
    End Property
    Private ReadOnly Property HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            ' The help file is looked up in the directory of the running application, not in the
            ' working directory.
            Return My.Application.Info.DirectoryPath & "\VelriVan.chm"
        End Get
    End Property
    Private ReadOnly Property MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            Return "etSymmetricalDifference.xml"
        End Get
    End Property
    Private ReadOnly Property Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            Return "st_symmetricalDifference"
        End Get
    End Property

    Private ReadOnly Property DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            ' Returning Nothing means no custom dialog is supplied, so the framework's standard
            ' tool dialog is used.
            Return Nothing
        End Get
    End Property

    Private Function GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
        Return Nothing
    End Function

    Private Function IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        ET = New etgw_100_92.ETGW_Core
        ' The tool reports itself licensed only when ET.ET_Torbi(552988) returns exactly 101; any
        ' other result makes it unlicensed. A fresh instance is created on every call.
        If ET.ET_Torbi(552988) = 101 Then
            Return True
        Else : Return False
        End If
    End Function

    Private ReadOnly Property ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            Try

                ' Parameters are added in a fixed order (0 first input, 1 second input, 2 output,
                ' 3 tolerance), and the index checks in Validate and Execute depend on that order.
                Dim [paramarray] As IArray = New Array
                Dim param As IGPParameterEdit
                Dim featureClassDomain As IGPFeatureClassDomain

                ' input featureclass layer 1
                param = New GPParameter
                featureClassDomain = New GPFeatureClassDomain
                ' The domain accepts only polygon feature classes, so other geometry types are
                ' rejected during the internal validation.
                featureClassDomain.AddType(esriGeometryType.esriGeometryPolygon)
                param.DataType = New GPFeatureLayerType
                param.Domain = featureClassDomain
                param.Value = New GPFeatureLayer
                param.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                param.DisplayName = ET_Lang.Instance.getLangString("84655")
                param.Enabled = True
                param.Name = "st_symmetricalDifference_input"
                param.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                [paramarray].Add(param)

                ' input featureclass layer 2
                param = New GPParameter
                featureClassDomain = New GPFeatureClassDomain
                featureClassDomain.AddType(esriGeometryType.esriGeometryPolygon)
                param.DataType = New GPFeatureLayerType
                param.Domain = featureClassDomain
                param.Value = New GPFeatureLayer
                param.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                param.DisplayName = ET_Lang.Instance.getLangString("84709")
                param.Enabled = True
                param.Name = "st_symmetricalDifference_input2"
                param.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                [paramarray].Add(param)

                ' output featureclass
                param = New GPParameter
                ' This output data element starts empty; Validate later sets its shape type and
                ' fields from the first input.
                param.DataType = New DEFeatureClassType
                param.Value = New DEFeatureClass
                param.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                param.DisplayName = ET_Lang.Instance.getLangString("67611")
                param.Enabled = True
                param.Name = "st_symmetricalDifference_output"
                param.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                [paramarray].Add(param)

                ' XY tolerance
                param = New GPParameter
                ' The tolerance is a required double; Validate fills it with a default from the
                ' first input unless the user has changed it.
                param.DataType = New GPDoubleType
                param.Value = New GPDouble
                param.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                param.DisplayName = ET_Lang.Instance.getLangString("79446")
                param.Enabled = True
                param.Name = "st_symmetricalDifference_xyTolerance"
                param.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                [paramarray].Add(param)

                Return [paramarray]
            Catch ex As Exception
                ' Any failure while building the definitions yields Nothing rather than a partial
                ' array.
                Return Nothing
            End Try
        End Get
    End Property

    Private Function Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate


        ' Stays 0 unless the first input resolves to a feature class, and a value of 0 turns off
        ' the range warnings for the tolerance at index 3.
        Dim defaultTolerance As Double
        ' Local to each call and set only when index 0 holds an existing dataset; the spatial
        ' reference check at index 1 relies on the loop visiting index 0 first.
        Dim pFeatClass1 As IFeatureClass = Nothing
        Dim pFeatClass2 As IFeatureClass = Nothing

        'Create new messages object to return
        Dim returnMessages As IGPMessages = New GPMessages
        Dim gpParam As IGPParameter
        Dim gpParamTemp As IGPParameter


        Try
            ' initialize the validate
            If Me.pParams Is Nothing Then Me.pParams = ParameterInfo
            ' InternalValidate returns one message per parameter in the same order, which is why
            ' the checks below replace messages by the loop index i.
            returnMessages = GPUTIL.InternalValidate(Me.pParams, paramvalues, updateValues, True, envMgr)

            ' loop through and validate each parameter
            For i As Integer = 0 To pParams.Count - 1

                gpParam = pParams.Element(i)
                gpParamTemp = paramvalues.Element(i)
                paramvar = GPUTIL.UnpackGPValue(gpParamTemp)
                Dim message As IGPMessage = returnMessages.GetMessage(i)

                ' An empty value skips all custom checks, leaving only what InternalValidate
                ' reported for it.
                If paramvar.IsEmpty Then Continue For

                ' FIRST FC
                If i = 0 Then

                    ' quit if no data is entered for this parameter 
                    If Not GPUTIL.Exists(paramvar) Then Continue For

                    ' Get the table from the IGPValue
                    Dim strFCName1 As String = paramvar.GetAsText
                    ' A multivalue string such as "a;b" is reduced to its first entry and written
                    ' back, so only one layer is used.
                    If strFCName1.Contains(";") Then strFCName1 = ET_GeoWizards.LORBEVAN_Mapping.GetFirstOfMultivalue(strFCName1)
                    Dim setText As IGPMessage = paramvar.SetAsText(strFCName1)

                    ' get the featureclass
                    Dim queryFilter As IQueryFilter = Nothing
                    ' DecodeFeatureLayer fills pFeatClass1 through its argument; the returned
                    ' query filter is not used.
                    GPUTIL.DecodeFeatureLayer(paramvar, pFeatClass1, queryFilter)

                    ' get the xy tolerance from the dataset
                    defaultTolerance = ET_GeoWizards.LORBEVAN_Geoprocessing.getDefaultTolerance(pFeatClass1)

                    '' set default value
                    Dim xyTolParam As IGPParameter = paramvalues.Element(3)
                    ' The default is written only when the user has not edited the tolerance.
                    ' Validation is then run again so the message at index 3 reflects the
                    ' filled-in value.
                    If Not xyTolParam.Altered Then
                        Dim result As IGPValue = GPUTIL.UnpackGPValue(xyTolParam)
                        result.SetAsText(defaultTolerance.ToString("G"))
                        GPUTIL.PackGPValue(result, xyTolParam)

                        ' revalidate
                        returnMessages = GPUTIL.InternalValidate(pParams, paramvalues, updateValues, True, envMgr)
                    End If

                    '' SECOND FC
                ElseIf i = 1 Then

                    ' quit if no data is entered for this parameter 
                    If Not GPUTIL.Exists(paramvar) Then Continue For

                    ' Get the table from the IGPValue
                    Dim strFCName2 As String = paramvar.GetAsText
                    If strFCName2.Contains(";") Then strFCName2 = ET_GeoWizards.LORBEVAN_Mapping.GetFirstOfMultivalue(strFCName2)
                    paramvar.SetAsText(strFCName2)

                    ' get the featureclass
                    Dim queryFilter As IQueryFilter = Nothing
                    GPUTIL.DecodeFeatureLayer(paramvar, pFeatClass2, queryFilter)

                    ' compare the spatial references
                    If pFeatClass1 IsNot Nothing Then
                        Dim sr1 As ISpatialReference = CType(pFeatClass1, IGeoDataset).SpatialReference
                        Dim sr2 As ISpatialReference = CType(pFeatClass2, IGeoDataset).SpatialReference
                        If Not ET_GeoWizards.LORBEVAN_Geoprocessing.compareSpatialReferences(sr1, sr2) Then
                            returnMessages.ReplaceError(i, 2, ET_Lang.Instance.getLangString("84767"))
                        End If
                    End If ' ENDE Compare SR

                ElseIf i = 2 Then    ' ######## OUTPUT CLASS  ########

                    ' get the name of the outputclass
                    Dim value As String = paramvar.GetAsText
                    If value.Contains(";") Then value = ET_GeoWizards.LORBEVAN_Mapping.GetFirstOfMultivalue(value)

                    ' An empty name skips building the output schema altogether; otherwise the
                    ' name selects which field layout is produced.
                    Dim featName As String = ET_GeoWizards.LORBEVAN_Mapping.getFCNameByPath(value)

                    ' geodatabase name matches a featureclass name
                    If Not featName = String.Empty Then

                        '' get the inputtable, need to unpack iGPValue first
                        Dim gpValTempInput As IGPParameter = paramvalues.Element(0)
                        Dim iGPValueInput As IGPValue = GPUTIL.UnpackGPValue(gpValTempInput)

                        Dim deTable As IDETable = GPUTIL.DecodeDETable(iGPValueInput)
                        ' If the first input cannot be decoded as a data element, validation ends
                        ' here and the tolerance at index 3 is not checked in this pass.
                        If deTable Is Nothing Then Return returnMessages
                        Dim deFeatClass As IDEFeatureClass = CType(deTable, IDEFeatureClass)

                        ' get a copy of the original fields
                        Dim origFields As IFieldsEdit = deTable.Fields
                        ' The fields are cloned so that adding the id field changes only the copy
                        ' and never the first input's own field set.
                        Dim fields As IFieldsEdit = CType(CType(origFields, IClone).Clone, IFieldsEdit)
                        Dim newFields As IFields = Nothing
                        ' Only the names returned for keys "41110" and "41129" are accepted. Any
                        ' other name adds an error to the output parameter and ends validation.
                        Select Case featName
                            Case ET_Lang.Instance.getLangString("41110")
                                newFields = ET_GeoWizards.LORBEVAN_Mapping.getOutputTable(CType(fields, IFields))
                            Case ET_Lang.Instance.getLangString("41129")
                                newFields = ET_GeoWizards.LORBEVAN_Mapping.getOutputLine(CType(fields, IFields))
                            Case Else
                                returnMessages.ReplaceError(i, 2, String.Concat(gpParam.DisplayName, ET_Lang.Instance.getLangString("68409")))
                                Return returnMessages
                        End Select


                        ' add new fields
                        If Not newFields Is Nothing Then
                            fields = CType(newFields, IFieldsEdit)
                        End If
                        ' FindField returns -1 when the field is absent, so the integer id field
                        ' is added only once, even if the input or the getOutput result already
                        ' carries it.
                        Dim idPos As Long = fields.FindField("st_symmetricalDifference_inputid")
                        If idPos = -1 Then
                            Dim newField As IFieldEdit = New Field
                            newField.Name = "st_symmetricalDifference_inputid"
                            newField.Type_2 = esriFieldType.esriFieldTypeInteger
                            fields.AddField(newField)
                        End If


                        '' copy the value and assign the deJoin values
                        Dim iGPDeTable As IClone = CType(paramvar, IClone)
                        ' The user's output value is cloned so its path is kept, while the shape
                        ' type comes from the first input and the fields come from the edited
                        ' copy.
                        Dim gpValueOutput As IGPValue = CType(iGPDeTable.Clone, IGPValue)
                        Dim deOuputFeatureClass As IDEFeatureClass = CType(gpValueOutput, IDEFeatureClass)
                        deOuputFeatureClass.ShapeType = deFeatClass.ShapeType
                        deTable = CType(deOuputFeatureClass, IDETable)
                        deTable.Fields = (fields)
                        gpValueOutput = deTable

                        ' re-pack so that the values are stored
                        GPUTIL.PackGPValue(gpValueOutput, gpParamTemp)

                        ' ################## ENDE Output creation ###########################
                    End If


                ElseIf i = 3 Then   ' ############### XY TOLERANCE  ########################
                    ' Negative values are errors and zero only warns. Each check ends with
                    ' Continue For, so at most one message is set for this parameter.
                    If CDbl(paramvar.GetAsText) < 0 Then
                        returnMessages.ReplaceError(i, 2, String.Concat(gpParam.DisplayName, ET_Lang.Instance.getLangString("72892")))
                        Continue For
                    ElseIf CDbl(paramvar.GetAsText) = 0 Then
                        returnMessages.ReplaceWarning(i, ET_Lang.Instance.getLangString("79964"))
                        Continue For
                    End If
                    ' With a default of 0.001, a value above 100 gets this warning, below 0.00001
                    ' the next one, and above 1 the last one. Because the 100000-times check comes
                    ' first, a value such as 500 receives only that warning.
                    If CDbl(paramvar.GetAsText) > defaultTolerance * 100000 And Not defaultTolerance = 0 Then
                        returnMessages.ReplaceWarning(i, ET_Lang.Instance.getLangString("80091"))
                        Continue For
                    End If
                    If CDbl(paramvar.GetAsText) < (defaultTolerance / 100) And Not defaultTolerance = 0 Then
                        returnMessages.ReplaceWarning(i, ET_Lang.Instance.getLangString("80253"))
                        Continue For
                    End If
                    If CDbl(paramvar.GetAsText) > defaultTolerance * 1000 And Not defaultTolerance = 0 Then
                        returnMessages.ReplaceWarning(i, ET_Lang.Instance.getLangString("80411"))
                        Continue For
                    End If

                End If  ' ############### ENDE INPUT CLASS ########################

            Next

            Return returnMessages

        Catch ex As Exception
            ' Any exception adds a single error that includes Err.Description, and the messages
            ' gathered so far are returned with it.
            returnMessages.AddError(2, String.Concat(ET_Lang.Instance.getLangString("67432"), Err.Description, ET_Lang.Instance.getLangString("67439")))
            Return returnMessages
        End Try

    End Function

    Private Sub Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute

        Dim pInputClass As IFeatureClass = Nothing
        Dim pOverlayClass As IFeatureClass = Nothing

        Try
            ET = New etgw_100_92.ETGW_Core

            ' get the inputParams
            Me.pParams = paramvalues

            Dim pOutputFeatClass As IFeatureClass

            ' get the variables
            Dim gpValTemp As IGPParameter = (pParams.Element(0))
            ' A parameter value may be a variable wrapping the real value; unpacking it whenever
            ' it is an IGPVariable means both forms are handled the same way.
            paramvar = gpValTemp.Value

            ' unpack the variable
            If TypeOf paramvar Is IGPVariable Then paramvar = GPUTIL.UnpackGPValue(paramvar)

            ' get first input featureclass
            Dim queryFilter As IQueryFilter = Nothing
            ' The query filter returned here is discarded, so only the feature class itself is
            ' passed on.
            GPUTIL.DecodeFeatureLayer(paramvar, pInputClass, queryFilter)

            ' Second FC
            gpValTemp = pParams.Element(1)
            paramvar = gpValTemp.Value

            ' unpack the variable
            If TypeOf paramvar Is IGPVariable Then paramvar = GPUTIL.UnpackGPValue(paramvar)
            ' get second input featureclass
            queryFilter = Nothing
            GPUTIL.DecodeFeatureLayer(paramvar, pOverlayClass, queryFilter)

            ' Output FeatureClass
            gpValTemp = pParams.Element(2)
            paramvar = gpValTemp.Value

            ' unpack the variable
            If TypeOf paramvar Is IGPVariable Then paramvar = GPUTIL.UnpackGPValue(paramvar)
            Dim outFCName As String = paramvar.GetAsText

            ' check the env settings
            Dim gptool As IGeoProcessorSettings = CType(envMgr, ESRI.ArcGIS.Geoprocessing.IGeoProcessorSettings)
            ' If the output already exists, it is deleted with a warning when OverwriteOutput is
            ' set. Otherwise an error is added and Execute stops before any processing.
            If GPUTIL.Exists(paramvar) Then
                If (gptool.OverwriteOutput) Then
                    message.AddWarning(String.Concat(outFCName, ET_Lang.Instance.getLangString("68571")))
                    GPUTIL.Delete(paramvar)
                Else : message.AddError(2, String.Concat(outFCName, ET_Lang.Instance.getLangString("68634")))
                    Exit Sub
                End If
            End If

            ' XY tolerance
            gpValTemp = pParams.Element(3)
            paramvar = gpValTemp.Value

            ' unpack the variable
            If TypeOf paramvar Is IGPVariable Then paramvar = GPUTIL.UnpackGPValue(paramvar)
            ' CDbl throws on text that is not numeric; the Catch below turns that into an error
            ' message.
            Dim xyTolerance As Double = CDbl(paramvar.GetAsText)

            ' get a dummy field to link the join
            Dim specialFields As String = String.Empty

            ' do it
            pOutputFeatClass = ET.SymmetricalDifference(pInputClass, pOverlayClass, outFCName, xyTolerance, specialFields)
            ' A result of Nothing is treated as failure. specialFields starts empty and is
            ' appended to the error text.
            If pOutputFeatClass Is Nothing Then
                message.AddError(2, String.Concat(ET_Lang.Instance.getLangString("84929"), specialFields))
                Exit Sub
            End If

        Catch ex As Exception
            ' Exceptions from any step are reported as a single error with Err.Description and are
            ' not rethrown.
            message.AddError(2, String.Concat(ET_Lang.Instance.getLangString("85028"), Err.Description))
        Finally
            ' Clearing pParams after every run, successful or not, makes the next Validate reload
            ' the parameter definitions from ParameterInfo instead of reusing these values.
            Me.pParams = Nothing
        End Try

    End Sub

#End Region

End Class
End Namespace
