' Defines an ArcGIS geoprocessing tool that passes a point feature layer, a second feature layer,
' an output feature class name, a search radius and an optional spatial reference to the ETGW
' core's PointDistance routine. The framework reads ParameterInfo to build the five parameters,
' calls Validate as values change, and then calls Execute. Validate and Execute both address
' parameters by index 0 to 4, so the order in ParameterInfo must not change. Validate also builds
' the output schema ahead of the run by cloning the input fields and appending distance and ID
' columns. The class fields gpv and paramArr carry state between these calls.
Imports System
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing

Namespace RaldeLia
    Public Class LORBEVANPointDistance : Implements IGPFunction
        ''' <summary>
        ''' Scratch value reused by Validate and Execute; it is overwritten for each parameter in
        ''' turn, so it only holds the value most recently read.
        ''' </summary>
        Private gpv As IGPValue
        ''' <summary>
        ''' Cached parameter definitions, filled by Validate on its first call; ParameterInfo
        ''' declares its own local of the same name and never writes this field.
        ''' </summary>
        Private paramArr As IArray
        Private pUtil As GPUtilities = New GPUtilitiesClass
        ''' <summary>
        ''' Created anew in IsLicensed and again in Execute, so no core state carries over between
        ''' those calls.
        ''' </summary>
        Dim pGPCore As etgw_100_92.ETGW_Core

#Region "IGPFunction Members"

        Public ReadOnly Property DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
            Get
                Return ("Point Distance")
            End Get
        End Property

        Public ReadOnly Property FullName() As IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
            Get
                Return CType(getFullName(34), IName)
            End Get
        End Property

        Public ReadOnly Property HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
            Get
                Return 2270
            End Get
        End Property

        Public ReadOnly Property HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
            Get
                ' The help file path is built from the running application's directory, so the
                ' .chm must sit beside the assembly.
                Return (My.Application.Info.DirectoryPath & "/VelriVan09_VB.chm")
            End Get
        End Property

        Public ReadOnly Property MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
            Get
                Return "PointDistance.xml"
            End Get
        End Property

        ''' <summary>
        ''' DisplayName is the label users see, while this string is the identifier the tool is
        ''' called by.
        ''' </summary>
        Public ReadOnly Property Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
            Get
                Return "PointDistance_ET"
            End Get
        End Property

        Public ReadOnly Property DialogCLSID() As UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
            Get
                ' Returning Nothing lets the framework use its standard parameter dialog.
                Return Nothing
            End Get
        End Property

        Public Function GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
            ' No custom renderer is supplied for any parameter.
            Return Nothing
        End Function

        Public Function IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
            ' The tool counts as licensed only when ET_Torbi returns exactly 101 for this
            ' argument; any other result disables it.
            pGPCore = New etgw_100_92.ETGW_Core
            If pGPCore.ET_Torbi(552988) <> 101 Then
                Return False
            End If
            Return True
        End Function

        Public ReadOnly Property ParameterInfo() As IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
            Get
                Try
                    ' This local shadows the class field, so each read builds a fresh array in the
                    ' order the index-based code relies on: 0 first input, 1 second input, 2
                    ' output, 3 radius, 4 spatial reference.
                    Dim paramArr As IArray = New ArrayClass
                    Dim gpParam1 As IGPParameterEdit = New GPParameterClass

                    ' The domain limits the first input to point geometry layers.
                    Dim ftDom As IGPFeatureClassDomain = New GPFeatureClassDomainClass
                    ftDom.AddType(esriGeometryType.esriGeometryPoint)
                    gpParam1.DataType = (New GPFeatureLayerTypeClass)
                    gpParam1.Domain = ftDom
                    gpParam1.Value = (New GPFeatureLayerClass)
                    gpParam1.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    gpParam1.DisplayName = ("Input Lines")
                    gpParam1.Name = ("In_Lines")
                    gpParam1.Enabled = True
                    gpParam1.ParameterType = esriGPParameterType.esriGPParameterTypeRequired


                    paramArr.Add(gpParam1)


                    ' The second input gets no domain, so any geometry type is accepted here.
                    gpParam1 = New GPParameterClass

                    gpParam1.DataType = (New GPFeatureLayerTypeClass)
                    gpParam1.Value = (New GPFeatureLayerClass)
                    gpParam1.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    gpParam1.DisplayName = ("Input Point Feature")
                    gpParam1.Name = ("In_Point_Features")
                    gpParam1.Enabled = True
                    gpParam1.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                    paramArr.Add(gpParam1)


                    gpParam1 = New GPParameterClass
                    ' The output is typed as a DE feature class so Validate can cast its cloned
                    ' value to IDEFeatureClass and set the shape type and fields.
                    gpParam1.DataType = (New DEFeatureClassTypeClass)
                    gpParam1.Value = (New DEFeatureClassClass)
                    gpParam1.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                    gpParam1.DisplayName = ("Output Feature Class")
                    gpParam1.Enabled = True
                    gpParam1.Name = ("Out_Feature_Class")
                    gpParam1.ParameterType = esriGPParameterType.esriGPParameterTypeRequired

                    paramArr.Add(gpParam1)

                    gpParam1 = New GPParameterClass
                    ' No domain bounds the radius; Validate rejects negative values instead.
                    gpParam1.DataType = (New GPDoubleTypeClass)
                    gpParam1.Value = (New GPDoubleClass)
                    gpParam1.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    gpParam1.DisplayName = ("Search Radius Distance")
                    gpParam1.Enabled = True
                    gpParam1.Name = ("Search_Radius_Distance")
                    gpParam1.ParameterType = esriGPParameterType.esriGPParameterTypeRequired

                    paramArr.Add(gpParam1)

                    gpParam1 = New GPParameterClass
                    gpParam1.DataType = (New GPSpatialReferenceTypeClass)
                    gpParam1.Value = (New GPSpatialReferenceClass)
                    gpParam1.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    gpParam1.DisplayName = ("Spatial Reference")
                    gpParam1.Enabled = True
                    gpParam1.Name = ("Spatial_Reference")
                    ' Optional: when it is left empty, Execute uses the first input's spatial
                    ' reference.
                    gpParam1.ParameterType = esriGPParameterType.esriGPParameterTypeOptional


                    paramArr.Add(gpParam1)

                    Return paramArr
                Catch e As Exception
                    ' Any failure while building the definitions yields Nothing instead of a
                    ' partial array.
                    Return Nothing
                End Try
            End Get
        End Property

        Public Function Validate(ByVal paramvalues As IArray, ByVal updateValues As Boolean, ByVal envMgr As IGPEnvironmentManager) As IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate
            'updates or raises appropriate errors on each parameter
            Dim gpMessages As IGPMessages = New GPMessagesClass
            Dim i As Integer
            Dim inlineFC As IFeatureClass = Nothing
            Dim inStdtblFC As IFeatureClass = Nothing
            Try
                ' Builds and caches the definitions once; later calls reuse the same array.
                If paramArr Is Nothing Then paramArr = ParameterInfo
                ' InternalValidate runs the framework's standard checks and returns one message
                ' per parameter index, which the custom checks below can replace.
                gpMessages = pUtil.InternalValidate(paramArr, paramvalues, updateValues, True, envMgr)
                ' Assumes paramvalues has the same count and order as the cached definitions.
                For i = 0 To paramArr.Count - 1
                    Dim gpType As IGPParameter = CType(paramArr.Element(i), IGPParameter)
                    Dim gpParam As IGPParameter = CType(paramvalues.Element(i), IGPParameter)
                    gpv = pUtil.UnpackGPValue(gpParam)
                    Dim reqmessage As IGPMessage = gpMessages.GetMessage(i)
                    ' Empty values skip the custom checks, so an unset optional spatial reference
                    ' is not compared.
                    If gpv.IsEmpty = False Then
                        Select Case i
                            Case 0
                                If pUtil.Exists(gpv) Then

                                    Dim strvalue As String = gpv.GetAsText
                                    ' Multi-value text separated by semicolons is cut to the value
                                    ' getfirstValue returns and written back; the message
                                    ' SetAsText returns is not inspected.
                                    If strvalue.Contains(";") Then
                                        strvalue = getfirstValue(strvalue)
                                        Dim msg As IGPMessage = gpv.SetAsText(strvalue)
                                    End If
                                    ' Fills inlineFC by reference; cases 1 and 4 compare against
                                    ' it, which works because the loop always reaches index 0
                                    ' first.
                                    pUtil.DecodeFeatureLayer(gpv, inlineFC, Nothing)
                                End If
                            Case 1
                                If pUtil.Exists(gpv) Then

                                    Dim strvalue As String = gpv.GetAsText
                                    If strvalue.Contains(";") Then
                                        strvalue = getfirstValue(strvalue)
                                        Dim msg As IGPMessage = gpv.SetAsText(strvalue)
                                    End If
                                    pUtil.DecodeFeatureLayer(gpv, inStdtblFC, Nothing)

                                    ' The comparison only happens when the first input was
                                    ' decoded; if it was empty or missing, no mismatch error is
                                    ' raised.
                                    If inlineFC Is Nothing = False Then
                                        Dim innewSr As ISpatialReference = CType(inlineFC, IGeoDataset).SpatialReference
                                        Dim instblSr As ISpatialReference = CType(inStdtblFC, IGeoDataset).SpatialReference
                                        If Not areSpatialrefEqual(innewSr, instblSr) Then
                                            ' Error code 2 replaces the framework message for this
                                            ' parameter index.
                                            gpMessages.ReplaceError(i, 2, ("Input locator spatial reference is not equal to  input standard table spatial reference"))
                                        End If
                                    End If
                                End If
                            Case 2
                                ' The output path is not checked with Exists, since it names a
                                ' class the run will create.
                                Dim strName As String = gpv.GetAsText
                                If strName.Contains(";") Then
                                    strName = getfirstValue(strName)
                                End If
                                ' The name taken from the path must match MIN DISTANCE or MAX
                                ' DISTANCE exactly, case included; any other non-empty name is
                                ' rejected below.
                                Dim strAddoutput As String = getFileNameFromPath(strName)
                                If strAddoutput <> String.Empty Then
                                    Dim inputdetable As IGPValue = pUtil.UnpackGPValue(paramvalues.Element(0))
                                    Dim inpdetbl As IDETable = pUtil.DecodeDETable(inputdetable)
                                    ' Leaving the loop here skips the custom checks on the radius
                                    ' and spatial reference for this pass.
                                    If inpdetbl Is Nothing Then Exit For
                                    Dim indefc As IDEFeatureClass = CType(inpdetbl, IDEFeatureClass)
                                    Dim inebaseFields As IFieldsEdit = CType(inpdetbl.Fields, IFieldsEdit)
                                    ' Cloning the input fields keeps the output schema edits from
                                    ' touching the input's own field collection.
                                    Dim vbaseFields As IClone = CType(inebaseFields, IClone)
                                    Dim addFields As IFieldsEdit = CType(vbaseFields.Clone, IFieldsEdit)
                                    Dim newfields As IFields = Nothing
                                    If strAddoutput = ("MIN DISTANCE") Then
                                        newfields = addMindistancetoOutfields(addFields)
                                    ElseIf strAddoutput = ("MAX DISTANCE") Then
                                        newfields = addMaxdistancetoOutfields(addFields)
                                    Else
                                        gpMessages.ReplaceError(i, 2, gpType.DisplayName & ("Provide string value for added field \nname either MIN DISTANCE or MAX DISTANCE"))
                                        ' Stops validation after the error, so later parameters
                                        ' get no custom messages on this pass.
                                        Exit For
                                    End If
                                    If Not (newfields Is Nothing) Then
                                        addFields = CType(newfields, IFieldsEdit)
                                    End If

                                    ' Each column is added only when absent, so repeated
                                    ' validation passes or an input that already has it will not
                                    ' duplicate it.
                                    Dim fldindex As Long = addFields.FindField("NEAR_FID")
                                    If fldindex = -1 Then
                                        Dim newFld As IFieldEdit = New FieldClass
                                        newFld.Name_2 = "NEAR_FID"
                                        newFld.Type_2 = esriFieldType.esriFieldTypeInteger
                                        addFields.AddField(CType(newFld, IField))
                                    End If

                                    fldindex = addFields.FindField("NEAR_DIST")
                                    If fldindex = -1 Then
                                        Dim newFld As IFieldEdit = New FieldClass
                                        newFld.Name_2 = "NEAR_DIST"
                                        newFld.Type_2 = esriFieldType.esriFieldTypeDouble
                                        addFields.AddField(CType(newFld, IField))
                                    End If
                                    fldindex = addFields.FindField("FROM_ID")
                                    If fldindex = -1 Then
                                        Dim newFld As IFieldEdit = New FieldClass
                                        newFld.Name_2 = "FROM_ID"
                                        newFld.Type_2 = esriFieldType.esriFieldTypeInteger
                                        addFields.AddField(CType(newFld, IField))
                                    End If
                                    ' The output value is cloned, given the input's shape type and
                                    ' the extended fields, then packed back into the parameter so
                                    ' the framework sees the schema before the run.
                                    Dim cloneValue As IClone = CType(gpv, IClone)
                                    Dim gpval As IGPValue = CType(cloneValue.Clone, IGPValue)
                                    Dim detblfeatrClass As IDEFeatureClass = CType(gpval, IDEFeatureClass)
                                    detblfeatrClass.ShapeType = indefc.ShapeType
                                    inpdetbl = CType(detblfeatrClass, IDETable)
                                    inpdetbl.Fields = CType(addFields, IFields)
                                    gpval = CType(inpdetbl, IGPValue)
                                    pUtil.PackGPValue(gpval, gpParam)
                                End If
                            Case 3
                                ' CDbl throws on text that is not numeric, and the outer Catch
                                ' turns that into a general validation error; zero passes the
                                ' check.
                                Dim searchRad As Double = CDbl(gpv.GetAsText)
                                If searchRad < 0 Then
                                    gpMessages.ReplaceError(i, 2, gpType.DisplayName & ("Provide positive number for Search Radius Distance"))
                                End If
                            Case 4
                                ' A value bound to a model variable is unwrapped before it is cast
                                ' to a spatial reference.
                                If TypeOf gpv Is IGPVariable Then
                                    gpv = pUtil.UnpackGPValue(gpv)
                                End If
                                Dim spURI As IGPSpatialReference = CType(gpv, IGPSpatialReference)
                                Dim gpsr As ISpatialReference = spURI.SpatialReference
                                If inlineFC Is Nothing = False Then
                                    Dim geoDs As IGeoDataset = CType(inlineFC, IGeoDataset)
                                    Dim nfcsr As ISpatialReference = geoDs.SpatialReference
                                    If Not areSpatialrefEqual(nfcsr, gpsr) Then
                                        ' Only a warning, since Execute falls back to the input's
                                        ' spatial reference instead of failing; the index 4 equals
                                        ' i here.
                                        gpMessages.ReplaceWarning(4, "Spatial reference specified by user is not equal to spatial reference of input point features, So the spatial reference of output features will be same as input features")
                                    End If
                                End If
                        End Select
                    End If
                Next

                Return gpMessages
            Catch e As Exception
                ' Err.Description comes from the Visual Basic Err object filled by the caught
                ' exception.
                gpMessages.AddError(2, ("An error occured while validating the tool: ") & Err.Description & (" file name LORBEVANPointDistance.vb"))
                Return gpMessages
            End Try
        End Function

        ''' <summary>
        ''' Runs the tool: it decodes each parameter by index, handles an existing output, settles
        ''' the spatial reference, then calls the core routine.
        ''' </summary>
        Private Sub Execute(ByVal paramvalues As IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As IGPEnvironmentManager, ByVal message As IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute

            Dim searchdist As Double
            Dim newSr As ISpatialReference

            Dim inLayer As IFeatureClass = Nothing
            newSr = Nothing

            Try
                pGPCore = New etgw_100_92.ETGW_CoreClass
                ' The Element(n) reads below take the runtime values, which follow the same
                ' order as ParameterInfo.

                Dim gpParam As IGPParameter = CType(paramvalues.Element(0), IGPParameter)
                Me.gpv = gpParam.Value
                ' Values from model variables are unwrapped before decoding, as in every read
                ' below.
                If TypeOf Me.gpv Is IGPVariable Then Me.gpv = pUtil.UnpackGPValue(Me.gpv)
                pUtil.DecodeFeatureLayer(Me.gpv, inLayer, Nothing)

                gpParam = CType(paramvalues.Element(1), IGPParameter)
                Me.gpv = gpParam.Value
                If TypeOf Me.gpv Is IGPVariable Then Me.gpv = pUtil.UnpackGPValue(Me.gpv)
                Dim inStdtblFC As IFeatureClass = Nothing
                pUtil.DecodeFeatureLayer(Me.gpv, inStdtblFC, Nothing)

                gpParam = CType(paramvalues.Element(2), IGPParameter)
                Me.gpv = gpParam.Value
                If TypeOf Me.gpv Is IGPVariable Then Me.gpv = pUtil.UnpackGPValue(Me.gpv)
                ' The output name is passed on as text; the semicolon trimming done in Validate is
                ' not repeated here.
                Dim outFcName As String = gpv.GetAsText
                Dim gpt As IGeoProcessorSettings = CType(envMgr, IGeoProcessorSettings)
                ' When the output already exists, the environment's overwrite setting decides:
                ' delete it with a warning, or report an error and stop before any processing.
                If pUtil.Exists(gpv) Then
                    If gpt.OverwriteOutput Then
                        message.AddWarning(outFcName & (" already exists, overwriting the feature class"))
                        'first delete existing output
                        pUtil.Delete(gpv)
                    Else
                        message.AddError(2, outFcName & ("' output feature class already exists"))
                        Exit Sub
                    End If
                End If

                gpParam = CType(paramvalues.Element(3), IGPParameter)
                Me.gpv = gpParam.Value
                If TypeOf Me.gpv Is IGPVariable Then Me.gpv = pUtil.UnpackGPValue(Me.gpv)
                ' A non-numeric radius throws here and lands in the Catch below.
                searchdist = CDbl(gpv.GetAsText)

                gpParam = CType(paramvalues.Element(4), IGPParameter)
                Me.gpv = gpParam.Value
                If TypeOf Me.gpv Is IGPVariable Then Me.gpv = pUtil.UnpackGPValue(Me.gpv)
                ' The first input's spatial reference is the one the output always gets.
                Dim ptFColds As IGeoDataset = CType(inLayer, IGeoDataset)
                Dim ptSR As ISpatialReference = ptFColds.SpatialReference
                ' Example: a user-chosen reference that areSpatialrefEqual judges different
                ' triggers a warning and is replaced by ptSR, and an empty value also gives ptSR,
                ' so the call below always receives a reference equal to the input's.
                If gpv.IsEmpty = False Then
                    Dim spURI As IGPSpatialReference = CType(gpv, IGPSpatialReference)
                    newSr = spURI.SpatialReference
                    If areSpatialrefEqual(ptSR, newSr) = False Then
                        message.AddWarning(("Spatial reference specified by user is not equal to spatial reference of input point, So the spatial reference of output features is same as input point features"))
                        newSr = ptSR
                    End If
                Else
                    newSr = ptSR
                End If
                ' Starts empty; its text is appended to the error message if the core call fails.
                Dim whereclause As String = String.Empty

                ' A Nothing result is the only failure signal checked; no result is used beyond
                ' that test.
                Dim NearfeatureClass As IFeatureClass = pGPCore.PointDistance(inLayer, inStdtblFC, outFcName, searchdist, newSr, whereclause)
                If NearfeatureClass Is Nothing Then
                    message.AddError(2, ("Error in PointDistance, probable cause: ") & whereclause)
                    Exit Sub
                End If

            Catch e As Exception
                ' Exceptions are reported through the message list rather than rethrown, so the
                ' framework sees a failed run with this text.
                message.AddError(2, ("An error occured while executing the tool: ") & Err.Description)
            End Try
        End Sub




#End Region


    End Class
End Namespace
