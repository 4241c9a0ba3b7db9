' Wraps a line-building routine of ETGW_Core as a geoprocessing tool: from a point layer it makes
' a new feature class, using a direction field, a distance field and chosen distance and angle
' units. The framework reads ParameterInfo to learn the six parameters, calls Validate while the
' user edits them, and calls Execute to run. All three rely on the same index order: 0 input
' points, 1 output, 2 direction field, 3 distance field, 4 distance units, 5 angle units. Validate
' derives an output schema from the input fields so it is visible before the run. Execute unpacks
' every value to text and hands the work to LinesFromPointsDirectionDistance.
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.ArcMapUI
Imports etgw_100_92

Namespace RaldeLia
Public Class LORBEVANLinesFromPointDirDist
    Implements ESRI.ArcGIS.Geoprocessing.IGPFunction

    ''' <summary>
    ''' Scratch value reused by Validate and Execute; it only ever holds the parameter most recently
    ''' unpacked, so nothing in it carries over between calls.
    ''' </summary>
    Private pGPValue As IGPValue
    ''' <summary>
    ''' Parameter definitions cached by the first Validate call, so later calls compare against the
    ''' same array instead of rebuilding six parameters each time.
    ''' </summary>
    Private pParameterInfo As IArray
    Private pGeoProcessorHelper As ESRI.ArcGIS.Geoprocessing.GPUtilities
    ''' <summary>
    ''' Replaced by a new instance each time IsLicensed or Execute runs.
    ''' </summary>
    Private pCore As ETGW_Core

    Public Sub New()
        ' Shared helper that every method uses to unpack, pack, decode, test and delete parameter
        ' values.
        pGeoProcessorHelper = New ESRI.ArcGIS.Geoprocessing.GPUtilitiesClass
    End Sub

#Region "IGPFunction Members"

    ReadOnly Property DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        'LINES FROM POINTS BY DIRECTION AND DISTANCE
        Get
            Return "Ευθείες με διεύθυνση και απόσταση"
        End Get
    End Property

    ReadOnly Property FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            Return CType(ET_GetGPFunctionName(98), ESRI.ArcGIS.esriSystem.IName)
        End Get
    End Property

    ReadOnly Property HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            Return 6250
        End Get
    End Property

    ReadOnly Property HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            ' The help file must sit in a Help subfolder of the directory reported by
            ' gETGW.Info.DirectoryPath.
            Return (gETGW.Info.DirectoryPath & "\Help\VelriVan_Help.html")
        End Get
    End Property

    ReadOnly Property MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            Return "ETGeWiz_LineFromPointDirectionDistance.xml"
        End Get
    End Property

    ReadOnly Property Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            Return "LORBEVANLinesFromPointDirDist"
        End Get
    End Property

    ReadOnly Property DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            ' Returning Nothing lets the framework show its standard parameter dialog.
            Return Nothing
        End Get
    End Property

    Function GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
        Return Nothing
    End Function

    Function IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        ' Each call creates a fresh core, and the tool counts as licensed only when ET_Torbi
        ' answers 101 for the fixed argument; any other answer disables it.
        pCore = New ETGW_CoreClass

        If (pCore.ET_Torbi((552988)) = 101) Then Return True
        Return False
    End Function

    ReadOnly Property ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            Dim pArray As IArray
            ' The same UID instance is assigned as ControlCLSID to both field parameters, 2 and 3.
            Dim pUID As UID = New UIDClass
            Try
                pUID.Value = "Editor.IncidentPicker"

                ' The order of the Add calls fixes the indices that Validate and Execute read with
                ' Element(i), so inserting or reordering a parameter means updating both methods.
                pArray = New ESRI.ArcGIS.esriSystem.Array
                Dim pParameter As IGPParameterEdit
                Dim pParamDomain As IGPFeatureClassDomain

                'input point features
                pParameter = New ESRI.ArcGIS.Geoprocessing.GPParameterClass
                ' The domain limits the input layer to point geometry.
                pParamDomain = New GPFeatureClassDomainClass
                pParamDomain.AddType(esriGeometryType.esriGeometryPoint)
                pParameter.DataType = New ESRI.ArcGIS.Geoprocessing.GPFeatureLayerTypeClass
                pParameter.Domain = pParamDomain
                pParameter.Value = New ESRI.ArcGIS.Geoprocessing.GPFeatureLayerClass
                pParameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParameter.DisplayName = "Σημειακή στρώση"
                pParameter.Name = "Σημειακή_στρώση"
                pParameter.Enabled = True
                pParameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pArray.Add(pParameter)

                'outputFeatureClass
                pParameter = New ESRI.ArcGIS.Geoprocessing.GPParameterClass
                ' The output starts as an empty feature class description; Validate later fills in
                ' its shape type and fields.
                pParameter.DataType = New ESRI.ArcGIS.Geodatabase.DEFeatureClassTypeClass
                pParameter.Value = New ESRI.ArcGIS.Geodatabase.DEFeatureClassClass
                pParameter.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                pParameter.DisplayName = "Αποτελέσματα"
                pParameter.Enabled = True
                pParameter.Name = "Αποτελέσματα"
                pParameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pArray.Add(pParameter)

                'Name Direction field
                pParameter = New ESRI.ArcGIS.Geoprocessing.GPParameterClass
                pParameter.DataType = New ESRI.ArcGIS.Geodatabase.FieldTypeClass
                Dim pCodedValueDomain As IGPCodedValueDomain
                Dim pFieldDomain As IGPFieldDomain
                pFieldDomain = New ESRI.ArcGIS.Geoprocessing.GPFieldDomainClass
                ' The direction field may be numeric or text, whereas the distance field below
                ' accepts only numeric types.
                pFieldDomain.AddType(esriFieldType.esriFieldTypeDouble)
                pFieldDomain.AddType(esriFieldType.esriFieldTypeInteger)
                pFieldDomain.AddType(esriFieldType.esriFieldTypeSingle)
                pFieldDomain.AddType(esriFieldType.esriFieldTypeString)
                pFieldDomain.AddType(esriFieldType.esriFieldTypeSmallInteger)
                pParameter.Domain = pFieldDomain
                pParameter.Value = New ESRI.ArcGIS.Geodatabase.Field
                pParameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParameter.DisplayName = "Διεύθυνση"
                pParameter.Enabled = True
                ' The dependency refers to parameter 0 by its Name, so the field list comes from
                ' the chosen point layer; renaming parameter 0 means changing this string and the
                ' one for the distance field too.
                pParameter.AddDependency("Σημειακή_στρώση")
                pParameter.Name = "Διεύθυνση"
                pParameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pParameter.ControlCLSID = pUID
                pArray.Add(pParameter)

                'Name length field
                pParameter = New ESRI.ArcGIS.Geoprocessing.GPParameterClass
                pParameter.DataType = New ESRI.ArcGIS.Geodatabase.FieldTypeClass
                pFieldDomain = New ESRI.ArcGIS.Geoprocessing.GPFieldDomainClass
                pFieldDomain.AddType(esriFieldType.esriFieldTypeDouble)
                pFieldDomain.AddType(esriFieldType.esriFieldTypeInteger)
                pFieldDomain.AddType(esriFieldType.esriFieldTypeSingle)
                pFieldDomain.AddType(esriFieldType.esriFieldTypeSmallInteger)
                pParameter.Domain = pFieldDomain
                pParameter.Value = New ESRI.ArcGIS.Geodatabase.Field
                pParameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParameter.DisplayName = "Απόσταση"
                pParameter.Enabled = True
                pParameter.AddDependency("Σημειακή_στρώση")
                pParameter.Name = "Απόσταση"
                pParameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pParameter.ControlCLSID = pUID
                pArray.Add(pParameter)


                'name length units
                pParameter = New ESRI.ArcGIS.Geoprocessing.GPParameterClass
                pParameter.DataType = New ESRI.ArcGIS.Geoprocessing.GPStringTypeClass
                pParameter.Value = New ESRI.ArcGIS.Geoprocessing.GPString
                pParameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParameter.DisplayName = "Μονάδες Απόστασης"
                pParameter.Enabled = True
                pParameter.Name = "Μονάδες_Απόστασης"
                pParameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                ' Each code equals its label, so Execute receives the displayed text itself and
                ' passes it on unchanged; the core routine has to recognise these exact strings.
                pCodedValueDomain = New GPCodedValueDomainClass
                pCodedValueDomain.AddStringCode("Μέτρα", "Μέτρα")
                pCodedValueDomain.AddStringCode("Km", "Km")
                pCodedValueDomain.AddStringCode("Ναυτικά μίλια", "Ναυτικά μίλια")
                pCodedValueDomain.AddStringCode("Μίλια", "Μίλια")
                pParameter.Domain = pCodedValueDomain
                pArray.Add(pParameter)

                'Name direction units
                pParameter = New ESRI.ArcGIS.Geoprocessing.GPParameterClass
                pParameter.DataType = New ESRI.ArcGIS.Geoprocessing.GPStringTypeClass
                pParameter.Value = New ESRI.ArcGIS.Geoprocessing.GPString
                pParameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParameter.DisplayName = "Μονάδες Σχεσιακής Δ/νσης"
                pParameter.Enabled = True
                pParameter.Name = "Μονάδες_Σχεσιακής_Δ/νσης"
                pParameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pCodedValueDomain = New GPCodedValueDomainClass
                ' Five angle-unit choices, again with codes identical to their labels.
                pCodedValueDomain.AddStringCode("Μοίρες", "Μοίρες")
                pCodedValueDomain.AddStringCode("Ρίζα (DD)", "Ρίζα (DD)")
                pCodedValueDomain.AddStringCode("Καρτεσιανό (DMS)", "Καρτεσιανό (DMS)")
                pCodedValueDomain.AddStringCode("Ριζικό", "Ριζικό")
                pCodedValueDomain.AddStringCode("Καρτεσιανό", "Καρτεσιανό")
                pParameter.Domain = pCodedValueDomain
                pArray.Add(pParameter)

                ' Assigning to the property name sets the Get result; a new array is built on
                ' every read.
                ParameterInfo = pArray
            Catch
                ' Any failure while building the parameters yields Nothing rather than a partial
                ' array.
                ParameterInfo = Nothing
            End Try
        End Get
    End Property

    Function Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate
        Dim pGPMessages As IGPMessages = New ESRI.ArcGIS.Geodatabase.GPMessagesClass
        Dim pStr As String = String.Empty
        Try
            Dim pDEFeatureClass As IDEFeatureClass
            Dim pFieldsEdit As IFieldsEdit
            If pParameterInfo Is Nothing Then pParameterInfo = ParameterInfo
            ' InternalValidate runs the standard checks first and returns one message per
            ' parameter; the loop below only adjusts values or replaces messages.
            pGPMessages = pGeoProcessorHelper.InternalValidate(pParameterInfo, paramvalues, updateValues, True, envMgr)

            Dim i As Integer
            ' The loop assumes paramvalues has at least as many elements as the cached
            ' definitions.
            For i = 0 To pParameterInfo.Count - 1 Step 1
                Dim pParam As IGPParameter = pParameterInfo.Element(i)
                Dim pValue As IGPParameter = CType(paramvalues.Element(i), IGPParameter)

                pGPValue = pGeoProcessorHelper.UnpackGPValue(pValue)
                Dim pGPMsg As IGPMessage = pGPMessages.GetMessage(i)

                'Checking for empty variables
                If pGPValue.IsEmpty() Then Continue For

                'Checking only existing files
                If i = 0 Then 'input features
                    ' Only an input that exists is touched: quote characters are stripped with
                    ' ET_cutquotes and written back, so later steps see the plain path.
                    If Not pGeoProcessorHelper.Exists(pGPValue) Then Continue For
                    Dim pStrFile As String = pGPValue.GetAsText
                    'cut if it includes quotes
                    If pStrFile.Contains("""") Then
                        pStrFile = ET_cutquotes(pStrFile)
                        pGPValue.SetAsText(pStrFile)
                    End If
                    Continue For
                End If

                If i = 1 Then 'output features 
                    ' The output text is used only to pick a field set; the stripped form is not
                    ' written back, unlike the input.
                    Dim pOutStr As String = pGPValue.GetAsText
                    'cut if it includes quotes
                    If pOutStr.Contains("""") Then
                        pOutStr = ET_cutquotes(pOutStr)
                    End If
                    Dim pstr_dir As String = ET_C_cutlastdir(pOutStr)
                    ' An empty result from ET_C_cutlastdir skips schema building and leaves the
                    ' output as InternalValidate left it.
                    If pstr_dir = String.Empty Then
                        Continue For
                    End If

                    'check output feature class 
                    Dim pInFeatureClassGPValue As IGPValue
                    Dim pParamInput As IGPParameter
                    pParamInput = paramvalues.Element(0)
                    pInFeatureClassGPValue = pGeoProcessorHelper.UnpackGPValue(pParamInput)
                    Dim pDETable As IDETable
                    ' The input fields are the template for the output; if the input cannot be
                    ' decoded the loop ends, and the remaining parameters are ones the loop would
                    ' skip anyway.
                    pDETable = pGeoProcessorHelper.DecodeDETable(pInFeatureClassGPValue)
                    If pDETable Is Nothing Then Exit For
                    pDEFeatureClass = CType(pDETable, IDEFeatureClass)
                    pFieldsEdit = CType(pDETable.Fields, IFieldsEdit)
                    ' Working on a clone keeps the field changes below from altering the input's
                    ' own field description.
                    Dim pClone As IClone = CType(pFieldsEdit, IClone)
                    pFieldsEdit = CType(pClone.Clone, IFieldsEdit)
                    Dim pFields As IFields = Nothing
                    ' Only "Πολύγωνα" and "Ευθείες" are accepted. For example, a path whose
                    ' ET_C_cutlastdir result is "Ευθείες" gets the ET_FieldsForLines schema, while
                    ' any other result replaces the output's message with an error and stops the
                    ' loop.
                    Select Case pstr_dir
                        Case "Πολύγωνα"
                            pFields = ET_FieldsForPolygons(CType(pFieldsEdit, IFields))
                        Case "Ευθείες"
                            pFields = ET_FieldsForLines(CType(pFieldsEdit, IFields))
                        Case Else
                            pGPMessages.ReplaceError(i, 2, pParam.DisplayName & " Άκυρη παράμετρος")
                            Exit For
                    End Select
                    ' If the chosen helper returns Nothing, the cloned input fields are kept as
                    ' they are.
                    If pFields IsNot Nothing Then pFieldsEdit = CType(pFields, IFieldsEdit)
                    'check field [id]
                    Dim lfieldpos As Long
                    ' FindField gives -1 when the field is absent; only then is an integer "id"
                    ' field added. An existing "id" field of any type is left untouched.
                    lfieldpos = pFieldsEdit.FindField("id")
                    If lfieldpos = -1 Then
                        Dim pfield As IFieldEdit = New Field
                        pfield.Name = "id"
                        pfield.Type = esriFieldType.esriFieldTypeInteger
                        pFieldsEdit.AddField(pfield)
                    End If


                    'write pFeatureClass
                    Dim pOutGPValue As IGPValue
                    ' The output value is cloned before editing. Its shape type becomes polyline
                    ' in both branches of the Select above.
                    pClone = CType(pGPValue, IClone)
                    pOutGPValue = CType(pClone.Clone, IGPValue)
                    Dim pFeatureClass As IDEFeatureClass
                    pFeatureClass = CType(pOutGPValue, IDEFeatureClass)
                    pFeatureClass.ShapeType = esriGeometryType.esriGeometryPolyline
                    pDETable = CType(pFeatureClass, IDETable)
                    pDETable.Fields = pFieldsEdit
                    pOutGPValue = CType(pDETable, IGPValue)
                    ' Packing the edited description back into the output parameter lets the
                    ' framework and downstream tools see the schema before Execute runs.
                    pGeoProcessorHelper.PackGPValue(pOutGPValue, pValue)
                    Continue For
                End If

                'name direction test
                If i = 2 Then Continue For

                'name length test
                If i = 3 Then Continue For

                'name length units 
                If i = 4 Then Continue For

                'other tests
                If i = 5 Then Continue For

            Next i

            Validate = pGPMessages

        Catch ex As Exception
            ' Any exception becomes a general error with code 2, added after the messages already
            ' collected, and the messages are still returned.
            pGPMessages.AddError(2, "Σφάλμα κατά τον έλεγχο των παραμέτρων: " & ex.Message & "...")
            Validate = pGPMessages
        End Try
    End Function

    Sub Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, _
                        ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute

        ' Declared outside the Try; DecodeFeatureLayer fills it by reference.
        Dim pFeatureClassPoint As IFeatureClass = Nothing

        Try
            ' A fresh core is created for each run.
            pCore = New ETGW_CoreClass

            'store paramvalues
            Dim pParameterInfo As IArray = paramvalues

            'Input Point Feature Class
            Dim ppParam As IGPParameter = pParameterInfo.Element(0)
            ' A value may arrive wrapped as an IGPVariable; each parameter is unpacked before it
            ' is read, here and for the five parameters below.
            pGPValue = ppParam.Value
            If TypeOf pGPValue Is IGPVariable Then
                pGPValue = pGeoProcessorHelper.UnpackGPValue(pGPValue)
            End If
            Dim pQueryFilter As IQueryFilter = Nothing
            ' Fills pFeatureClassPoint and pQueryFilter from the layer value.
            pGeoProcessorHelper.DecodeFeatureLayer(pGPValue, pFeatureClassPoint, pQueryFilter)

            'output feature class
            ppParam = pParameterInfo.Element(1)
            pGPValue = ppParam.Value
            Dim pGPVariable As IGPVariable
            pGPVariable = TryCast(pGPValue, IGPVariable)
            If pGPVariable IsNot Nothing Then pGPValue = pGeoProcessorHelper.UnpackGPValue(pGPValue)
            Dim pStrOut As String
            pStrOut = pGPValue.GetAsText
            Dim pGPEnv As IGeoProcessorSettings
            pGPEnv = CType(envMgr, IGeoProcessorSettings)
            ' An existing output is deleted, with a warning, only when the environment allows
            ' overwriting. Otherwise an error is added and Exit Try ends the run before the core
            ' is called.
            If pGeoProcessorHelper.Exists(pGPValue) Then
                If pGPEnv.OverwriteOutput = True Then
                    message.AddWarning(pStrOut & " : Το αρχείο αντικαταστάθηκε")
                    pGeoProcessorHelper.Delete(pGPValue)
                Else
                    message.AddError(2, pStrOut & " : Απαγορεύεται η αντικατάσταση")
                    Exit Try
                End If
            End If

            'input azimuth field
            ppParam = pParameterInfo.Element(2)
            pGPValue = ppParam.Value
            pGPVariable = TryCast(pGPValue, IGPVariable)
            If pGPVariable IsNot Nothing Then pGPValue = pGeoProcessorHelper.UnpackGPValue(pGPValue)
            Dim pField1 As String
            ' Only the field's name as text is passed on, not a field object.
            pField1 = pGPValue.GetAsText

            'input distance field
            ppParam = pParameterInfo.Element(3)
            pGPValue = ppParam.Value
            pGPVariable = TryCast(pGPValue, IGPVariable)
            If pGPVariable IsNot Nothing Then pGPValue = pGeoProcessorHelper.UnpackGPValue(pGPValue)
            Dim pField2 As String
            pField2 = pGPValue.GetAsText

            'input length units
            ppParam = pParameterInfo.Element(4)
            pGPValue = ppParam.Value
            pGPVariable = TryCast(pGPValue, IGPVariable)
            If pGPVariable IsNot Nothing Then pGPValue = pGeoProcessorHelper.UnpackGPValue(pGPValue)
            Dim pUnits1 As String
            ' The units arrive as the exact coded-domain text chosen in ParameterInfo.
            pUnits1 = pGPValue.GetAsText

            'input angle units 
            ppParam = pParameterInfo.Element(5)
            pGPValue = ppParam.Value
            If TypeOf pGPValue Is IGPVariable Then
                pGPValue = pGeoProcessorHelper.UnpackGPValue(pGPValue)
            End If
            Dim pUnits2 As String
            pUnits2 = pGPValue.GetAsText


            Dim pOutputfeatureClass As IFeatureClass
            Dim pStrErr As String
            pStrErr = String.Empty
            ' The distance field name (pField2) is passed before the direction field name
            ' (pField1), and pStrOut is the output path text. A Nothing result counts as failure,
            ' and pStrErr is quoted in the error.
            pOutputfeatureClass = pCore.LinesFromPointsDirectionDistance(pFeatureClassPoint, pStrOut, pField2, pField1, pUnits1, pUnits2, pStrErr)
            If pOutputfeatureClass Is Nothing Then
                message.AddError(2, "Αποτυχία στο βήμα :" & pStrErr)
                Exit Try
            End If
        Catch ex As Exception
            ' Exceptions are not rethrown; the framework learns of the failure only through the
            ' error added to message.
            message.AddError(2, "Σφάλμα κατά την εκτέλεση LORBEVANLinesFromPointDirDist: " & ex.Message)
        End Try
    End Sub


#End Region

End Class
End Namespace
