' Implements a geoprocessing tool that writes every feature of one input layer to a KML document,
' and zips it into a KMZ when the output name ends in .kmz. ParameterInfo defines eighteen
' parameters by position. Validate reads them back by index to enable or disable dependent
' parameters and to raise messages. Execute reads the same indexes, fills a LayerProps record and
' a style dictionary, and hands them to KmlFeatureWriter, which streams features through a cursor
' into an XmlTextWriter using the ET_ArcMapGlobalFunctions helpers. Validate and Execute share the
' pIGPValue and bReproject fields, so bReproject reflects only the input checked in the latest
' Validate pass.
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Display
Imports System.IO
Imports System.Text
Imports System.Xml
Imports ESRI.ArcGIS.Framework
Imports ES = ET_ExportToGE
Imports ESRI.ArcGIS.DataSourcesFile
Imports etgw_100_92

Namespace RaldeLia

''' <summary>
''' Export to Google Earth
''' </summary>
Public Class LORBEVANExportToGoogleEarth
Implements ESRI.ArcGIS.Geoprocessing.IGPFunction
    ''' <summary>
    ''' Scratch holder for the unpacked value of whichever parameter is being read. Validate and
    ''' Execute overwrite it for every parameter, so it carries nothing meaningful from one call to
    ''' the next.
    ''' </summary>
    Private pIGPValue As ESRI.ArcGIS.Geodatabase.IGPValue
    ''' <summary>
    ''' Parameter definitions that the first Validate call caches from ParameterInfo and then
    ''' reuses. Their positions must line up one to one with the paramvalues array that Validate
    ''' receives.
    ''' </summary>
    Private [paramArray] As IArray
    Private gpUtil As ESRI.ArcGIS.Geoprocessing.GPUtilities = New ESRI.ArcGIS.Geoprocessing.GPUtilities
    ''' <summary>
    ''' Set during Validate, when parameter 0 names an existing layer, to whether that layer's
    ''' coordinate system is geographic; the Absolute altitude check at index 5 in the same pass
    ''' reads it. It starts False, so Absolute is flagged until a geographic input has been
    ''' validated.
    ''' </summary>
    Private bReproject As Boolean = False
    ''' <summary>
    ''' Core object created fresh in IsLicensed and again at the start of each Execute.
    ''' </summary>
    Private pCore As ETGW_Core

#Region "IGPFunction Interface Members"

    Public ReadOnly Property DisplayName() As String Implements IGPFunction.DisplayName
        Get
            DisplayName = "Export to Google Earth (Attributes)"
        End Get
    End Property

    Public ReadOnly Property FullName() As ESRI.ArcGIS.esriSystem.IName Implements IGPFunction.FullName
        Get
            ' The IName reported to the geoprocessing framework comes from GetIName with a fixed
            ' argument that this class passes through unchanged.
            FullName = GetIName(84)
        End Get
    End Property

    Public ReadOnly Property HelpContext() As Integer Implements IGPFunction.HelpContext
        Get
            ' Topic id looked up inside the help file that HelpFile points to.
            HelpContext = 6220
        End Get
    End Property

    Public ReadOnly Property HelpFile() As String Implements IGPFunction.HelpFile
        Get
            ' Resolved relative to the folder of the running application, so help.chm has to sit
            ' next to it.
            HelpFile = My.Application.Info.DirectoryPath & "\help.chm"
        End Get
    End Property

    Public ReadOnly Property MetadataFile() As String Implements IGPFunction.MetadataFile
        Get
            MetadataFile = "et_gpexporttokmlfc.xml"
        End Get
    End Property

    Public ReadOnly Property Name() As String Implements IGPFunction.Name
        Get
            ' Internal tool name, separate from the DisplayName text shown to users.
            Name = "et_gpexporttogoogleearth"
        End Get
    End Property

    Public ReadOnly Property DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements IGPFunction.DialogCLSID
        Get
            ' Returning Nothing supplies no custom dialog class for this tool.
            DialogCLSID = Nothing
        End Get
    End Property

    Public Function GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
        ' No parameter gets a custom renderer.
        GetRenderer = Nothing
    End Function

    Public Function IsLicensed() As Boolean Implements IGPFunction.IsLicensed
        ' The result depends only on the code that ET_Torbi returns: 101 licenses the tool and any
        ' other code returns False. An exception from creating the core or from the call is
        ' swallowed and falls through to Return True, so a failure inside the check itself does
        ' not block the tool.
        Try
            pCore = New ETGW_Core
            Select Case pCore.ET_Torbi(552988)
                ' Empty case: leaves the Select so the function reaches Return True.
                Case 101

                Case Else
                    Return False
            End Select
        Catch

        End Try
        Return True
    End Function

    Public ReadOnly Property ParameterInfo() As IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            ' One control id shared by parameters 3 and 6, so both show the multi-value field
            ' picker.
            Dim paramVarID As UID = New UIDClass
            Dim pOutInfo As IArray
            Try
                paramVarID.Value = "esriGeoprocessing.GPMultiValueControl"

                ' The order of the Add calls defines each parameter's index. Validate and Execute
                ' address parameters only by these indexes (0 to 17), so inserting or reordering a
                ' parameter here means updating every Element(n) in both methods.
                pOutInfo = New ESRI.ArcGIS.esriSystem.ArrayClass
                Dim pParameter As IGPParameterEdit

                'Parameter #0 Input feature
                pParameter = New ESRI.ArcGIS.Geoprocessing.GPParameterClass
                pParameter.DataType = New GPFeatureLayerTypeClass
                pParameter.Value = New ESRI.ArcGIS.Geoprocessing.GPFeatureLayer
                pParameter.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                pParameter.DisplayName = "Input feature"
                ' Parameters 3 and 6 name "Input" in AddDependency, so renaming it breaks their
                ' field lists.
                pParameter.Name = "Input"
                pParameter.Enabled = True
                pParameter.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeRequired
                pOutInfo.Add(pParameter)

                'Parameter #1 Output file
                pParameter = New ESRI.ArcGIS.Geoprocessing.GPParameterClass
                ' Plain file type with no extension filter; Validate is what enforces the .kmz or
                ' .kml ending.
                pParameter.DataType = New DEFileTypeClass()
                pParameter.Value = New DEFileClass()
                pParameter.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionOutput
                pParameter.DisplayName = "Output file (kmz or kml)"
                pParameter.Enabled = True
                pParameter.Name = "Output_File"
                pParameter.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeRequired
                pOutInfo.Add(pParameter)

                'Parameter #2 Google earth application
                pParameter = New ESRI.ArcGIS.Geoprocessing.GPParameterClass
                pParameter.DataType = New GPStringTypeClass()
                pParameter.Value = New GPStringClass
                pParameter.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                pParameter.DisplayName = "Browse google earth app"
                pParameter.Enabled = True
                pParameter.Name = "Browse google earth app"
                pParameter.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeOptional
                pOutInfo.Add(pParameter)

                'Parameter #3 Name field
                pParameter = New ESRI.ArcGIS.Geoprocessing.GPParameterClass
                pParameter.DataType = New ESRI.ArcGIS.Geodatabase.FieldTypeClass
                Dim pCodeVal As IGPCodedValueDomain
                ' The name field accepts the four numeric field types plus String, so text fields
                ' can name the features. The altitude field below leaves String out.
                Dim pFieldDom As IGPFieldDomain = New GPFieldDomainClass
                pFieldDom.AddType(esriFieldType.esriFieldTypeSmallInteger)
                pFieldDom.AddType(esriFieldType.esriFieldTypeInteger)
                pFieldDom.AddType(esriFieldType.esriFieldTypeSingle)
                pFieldDom.AddType(esriFieldType.esriFieldTypeDouble)
                pFieldDom.AddType(esriFieldType.esriFieldTypeString)
                pParameter.Domain = pFieldDom
                pParameter.Value = New ESRI.ArcGIS.Geodatabase.FieldClass
                pParameter.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                pParameter.DisplayName = "Name field"
                pParameter.Enabled = True
                ' The dependency fills the field choices from the layer chosen in parameter 0.
                pParameter.AddDependency("Input")
                pParameter.Name = "Name"
                pParameter.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeOptional
                pParameter.ControlCLSID = paramVarID
                pOutInfo.Add(pParameter)

                'Parameter #4 Transparency
                pParameter = New ESRI.ArcGIS.Geoprocessing.GPParameterClass
                pParameter.DataType = New ESRI.ArcGIS.Geoprocessing.GPLongTypeClass
                pParameter.Value = New ESRI.ArcGIS.Geoprocessing.GPLong()
                pParameter.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                pParameter.DisplayName = "Transparency percentage"
                pParameter.Enabled = True
                pParameter.Name = "Transparency"
                pParameter.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeOptional
                ' Transparency is limited to 0 to 100, both ends inclusive, and may not be empty.
                ' Execute still falls back to 0 when the text is not numeric.
                Dim gpNumDom As IGPNumericDomain = New GPNumericDomainClass
                gpNumDom.AllowEmpty = False
                gpNumDom.LowLimit = 0
                gpNumDom.LowLimitInclusive = True
                gpNumDom.SetHighLimit(True, 100)
                pParameter.Domain = gpNumDom
                pOutInfo.Add(pParameter)

                'Parameter #5 Altitude setting
                pParameter = New ESRI.ArcGIS.Geoprocessing.GPParameterClass
                pParameter.DataType = New ESRI.ArcGIS.Geoprocessing.GPStringTypeClass()
                pParameter.Value = New GPStringClass
                pParameter.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                pParameter.DisplayName = "Altitude setting"
                pParameter.Enabled = True
                pParameter.Name = "Altitude_setting"
                pParameter.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeOptional
                ' Four modes. Validate enables parameters 6 to 10 per mode, and both Validate and
                ' Execute compare these exact strings, so a label changed here must change
                ' everywhere it is tested.
                pCodeVal = New GPCodedValueDomainClass
                pCodeVal.AddStringCode("Absolute", "Absolute")
                pCodeVal.AddStringCode("Relative to Ground", "Relative to Ground")
                pCodeVal.AddStringCode("Clamped to Ground", "Clamped to Ground")
                pCodeVal.AddStringCode("Independent of Terrain", "Independent of Terrain")
                pParameter.Domain = pCodeVal
                pOutInfo.Add(pParameter)

                'Parameter #6 Altitude field
                pParameter = New ESRI.ArcGIS.Geoprocessing.GPParameterClass
                pParameter.DataType = New ESRI.ArcGIS.Geodatabase.FieldTypeClass
                ' The altitude field is restricted to numeric types only.
                pFieldDom = New ESRI.ArcGIS.Geoprocessing.GPFieldDomainClass
                pFieldDom.AddType(esriFieldType.esriFieldTypeSmallInteger)
                pFieldDom.AddType(esriFieldType.esriFieldTypeInteger)
                pFieldDom.AddType(esriFieldType.esriFieldTypeSingle)
                pFieldDom.AddType(esriFieldType.esriFieldTypeDouble)
                pParameter.Domain = pFieldDom
                pParameter.Value = New ESRI.ArcGIS.Geodatabase.FieldClass
                pParameter.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                pParameter.DisplayName = "Altitude field"
                pParameter.Enabled = True
                pParameter.AddDependency("Input")
                pParameter.Name = "Altitude"
                pParameter.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeOptional
                pParameter.ControlCLSID = paramVarID
                pOutInfo.Add(pParameter)

                'Parameter #7 Altitude scale factor
                pParameter = New ESRI.ArcGIS.Geoprocessing.GPParameterClass
                pParameter.DataType = New ESRI.ArcGIS.Geoprocessing.GPDoubleTypeClass()
                pParameter.Value = New ESRI.ArcGIS.Geoprocessing.GPDouble
                pParameter.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                pParameter.DisplayName = "Altitude scale factor"
                pParameter.Enabled = True
                pParameter.Name = "Altitude_scale_factor"
                pParameter.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeOptional
                pOutInfo.Add(pParameter)

                'Parameter #8 Altitude units
                pParameter = New ESRI.ArcGIS.Geoprocessing.GPParameterClass
                pParameter.DataType = New ESRI.ArcGIS.Geoprocessing.GPStringTypeClass()
                pParameter.Value = New ESRI.ArcGIS.Geoprocessing.GPStringClass
                pParameter.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                pParameter.DisplayName = "Altitude units"
                pParameter.Enabled = True
                pParameter.Name = "Altitude_units"
                pParameter.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeOptional
                ' Only two unit codes; Execute substitutes Meters when the value is left empty.
                pCodeVal = New GPCodedValueDomainClass
                pCodeVal.AddStringCode("Meters", "Meters")
                pCodeVal.AddStringCode("Centimeters", "Centimeters")
                pParameter.Domain = pCodeVal
                pOutInfo.Add(pParameter)

                'Parameter #9 Label feature
                pParameter = New ESRI.ArcGIS.Geoprocessing.GPParameterClass
                pParameter.DataType = New ESRI.ArcGIS.Geoprocessing.GPStringTypeClass()
                pParameter.Value = New ESRI.ArcGIS.Geoprocessing.GPStringClass
                pParameter.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                pParameter.DisplayName = "Label feature"
                pParameter.Enabled = True
                pParameter.Name = "Label_feature"
                pParameter.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeOptional
                ' The chosen code ends up in LayerProps.settingAltitude. In KmlFeatureWriter it
                ' picks the KML altitudeMode: None gives absolute and Use FID gives
                ' relativeToGround.
                pCodeVal = New GPCodedValueDomainClass
                pCodeVal.AddStringCode("None", "None")
                pCodeVal.AddStringCode("Use FID", "Use FID")
                pParameter.Domain = pCodeVal
                pOutInfo.Add(pParameter)

                'Parameter #10 Extrude
                pParameter = New ESRI.ArcGIS.Geoprocessing.GPParameterClass
                pParameter.DataType = New ESRI.ArcGIS.Geoprocessing.GPBooleanTypeClass
                pParameter.Value = New ESRI.ArcGIS.Geoprocessing.GPBoolean()
                pParameter.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                pParameter.DisplayName = "Extrude features"
                pParameter.Enabled = True
                pParameter.Name = "Extrude"
                pParameter.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeOptional
                pOutInfo.Add(pParameter)

                'Parameter #11 Line/Polygon label color
                pParameter = New ESRI.ArcGIS.Geoprocessing.GPParameterClass
                pParameter.DataType = New ESRI.ArcGIS.Geoprocessing.GPStringTypeClass()
                pParameter.Value = New ESRI.ArcGIS.Geoprocessing.GPStringClass
                pParameter.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                pParameter.DisplayName = "Line/Polygon label color"
                pParameter.Enabled = True
                pParameter.Name = "Line_Polygon_label_color"
                pParameter.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeOptional
                ' Colour names must match the cases in GetColor; a name not listed there becomes
                ' gray.
                pCodeVal = New GPCodedValueDomainClass
                pCodeVal.AddStringCode("White", "White")
                pCodeVal.AddStringCode("Green", "Green")
                pCodeVal.AddStringCode("Blue", "Blue")
                pCodeVal.AddStringCode("Red", "Red")
                pCodeVal.AddStringCode("Cyan", "Cyan")
                pCodeVal.AddStringCode("Magenta", "Magenta")
                pCodeVal.AddStringCode("Yellow", "Yellow")
                pCodeVal.AddStringCode("Gray", "Gray")
                pCodeVal.AddStringCode("Black", "Black")
                pParameter.Domain = pCodeVal
                pOutInfo.Add(pParameter)

                'Parameter #12 Polygon color
                pParameter = New ESRI.ArcGIS.Geoprocessing.GPParameterClass
                pParameter.DataType = New ESRI.ArcGIS.Geoprocessing.GPStringTypeClass()
                pParameter.Value = New ESRI.ArcGIS.Geoprocessing.GPStringClass
                pParameter.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                pParameter.DisplayName = "Polygon color"
                pParameter.Enabled = True
                pParameter.Name = "Polygon_color"
                pParameter.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeOptional
                pCodeVal = New GPCodedValueDomainClass
                pCodeVal.AddStringCode("White", "White")
                pCodeVal.AddStringCode("Green", "Green")
                pCodeVal.AddStringCode("Blue", "Blue")
                pCodeVal.AddStringCode("Red", "Red")
                pCodeVal.AddStringCode("Cyan", "Cyan")
                pCodeVal.AddStringCode("Magenta", "Magenta")
                pCodeVal.AddStringCode("Yellow", "Yellow")
                pCodeVal.AddStringCode("Gray", "Gray")
                pCodeVal.AddStringCode("Black", "Black")
                pParameter.Domain = pCodeVal
                pOutInfo.Add(pParameter)

                'Parameter #13 Line/Polygon label scale
                pParameter = New ESRI.ArcGIS.Geoprocessing.GPParameterClass
                pParameter.DataType = New ESRI.ArcGIS.Geoprocessing.GPDoubleTypeClass()
                pParameter.Value = New ESRI.ArcGIS.Geoprocessing.GPDouble
                pParameter.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                pParameter.DisplayName = "Line/Polygon label scale"
                pParameter.Enabled = True
                pParameter.Name = "Line_Polygon_label_scale"
                pParameter.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeOptional
                pOutInfo.Add(pParameter)

                'Parameter #14 Export visible scale range
                pParameter = New ESRI.ArcGIS.Geoprocessing.GPParameterClass
                pParameter.DataType = New ESRI.ArcGIS.Geoprocessing.GPBooleanTypeClass
                pParameter.Value = New ESRI.ArcGIS.Geoprocessing.GPBoolean()
                pParameter.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                pParameter.DisplayName = "Export visible scale range"
                pParameter.Enabled = True
                pParameter.Name = "Export_visible_scale_range"
                pParameter.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeOptional
                pOutInfo.Add(pParameter)

                'Parameter #15 Label text symbol
                pParameter = New ESRI.ArcGIS.Geoprocessing.GPParameterClass
                pParameter.DataType = New ESRI.ArcGIS.Geoprocessing.GPStringTypeClass()
                pParameter.Value = New ESRI.ArcGIS.Geoprocessing.GPStringClass
                pParameter.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                pParameter.DisplayName = "Label text symbol"
                ' Starts disabled; Validate enables it only when parameter 14 is True.
                pParameter.Enabled = False
                pParameter.Name = "Label_text_symbol"
                pParameter.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeOptional
                ' Font names pass to LayerProps.labelSymbol as text; Execute uses Courier when
                ' none is chosen.
                pCodeVal = New GPCodedValueDomainClass
                pCodeVal.AddStringCode("Arial", "Arial")
                pCodeVal.AddStringCode("Baskerville Old Face", "Baskerville Old Face")
                pCodeVal.AddStringCode("Courier", "Courier")
                pCodeVal.AddStringCode("Forte", "Forte")
                pCodeVal.AddStringCode("Georgia", "Georgia")
                pCodeVal.AddStringCode("Minion Web", "Minion Web")
                pCodeVal.AddStringCode("Tahoma", "Tahoma")
                pCodeVal.AddStringCode("Times New Roman", "Times New Roman")
                pCodeVal.AddStringCode("Verdana", "Verdana")
                pCodeVal.AddStringCode("Papyrus", "Papyrus")
                pCodeVal.AddStringCode("Polygon", "Polygon")
                pCodeVal.AddStringCode("Curlz MT", "Curlz MT")
                pParameter.Domain = pCodeVal
                pOutInfo.Add(pParameter)

                'Parameter #16 Label scale
                pParameter = New ESRI.ArcGIS.Geoprocessing.GPParameterClass
                pParameter.DataType = New ESRI.ArcGIS.Geoprocessing.GPDoubleTypeClass()
                pParameter.Value = New ESRI.ArcGIS.Geoprocessing.GPDouble
                pParameter.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                pParameter.DisplayName = "Label scale"
                pParameter.Enabled = False
                pParameter.Name = "Label_scale"
                pParameter.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeOptional
                pOutInfo.Add(pParameter)

                'Parameter #17 Display decimals
                pParameter = New ESRI.ArcGIS.Geoprocessing.GPParameterClass
                pParameter.DataType = New ESRI.ArcGIS.Geoprocessing.GPLongTypeClass
                pParameter.Value = New ESRI.ArcGIS.Geoprocessing.GPLong()
                pParameter.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                pParameter.DisplayName = "Display decimals"
                pParameter.Enabled = True
                pParameter.Name = "Display_decimals"
                pParameter.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeOptional
                ' Decimals are limited to 0 to 15, both inclusive, and unlike transparency the
                ' value may be empty. Execute maps an empty value to 6 decimals.
                gpNumDom = New GPNumericDomainClass
                gpNumDom.AllowEmpty = True
                gpNumDom.LowLimit = 0
                gpNumDom.LowLimitInclusive = True
                gpNumDom.SetHighLimit(True, 15)
                pParameter.Domain = gpNumDom
                pOutInfo.Add(pParameter)

                Return pOutInfo

            Catch

            End Try

            ' Reached only when building the list throws.
            Return Nothing

        End Get

    End Property

    Public Function Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate
        Dim pFeatureClass As IFeatureClass = Nothing
        Dim pEnumGPMessage As ESRI.ArcGIS.Geodatabase.IGPMessage
        Dim pGPMessages As ESRI.ArcGIS.Geodatabase.IGPMessages = New GPMessagesClass
        Dim pGpParam, pGpParaValue As IGPParameter
        Dim pScale As String = String.Empty
        Dim pEdit As IGPParameterEdit
        Try
            ' Definitions are built once and kept in the field, since ParameterInfo creates new
            ' objects on every call.
            If [paramArray] Is Nothing Then [paramArray] = Me.ParameterInfo
            ' Framework validation runs first and yields one message slot per parameter. The code
            ' below replaces those slots by index with its own errors and warnings.
            pGPMessages = gpUtil.InternalValidate([paramArray], paramvalues, updateValues, True, envMgr)

            For i As Integer = 0 To [paramArray].Count - 1 Step 1
                pGpParam = [paramArray].Element(i)
                pGpParaValue = paramvalues.Element(i)
                pIGPValue = gpUtil.UnpackGPValue(pGpParaValue)
                pEnumGPMessage = pGPMessages.GetMessage(i)
                ' Empty values skip the per-parameter rules and go to the Else branch. That branch
                ' only checks the altitude field and the scale factor against the chosen altitude
                ' mode.
                If Not pIGPValue.IsEmpty Then
                    Select Case i
                        Case 0
                            ' The enabling rules run only when the input layer exists. Otherwise
                            ' parameters 11 to 14 keep their previous enabled state and bReproject
                            ' keeps its previous value.
                            If gpUtil.Exists(pIGPValue) Then
                                Dim strPath As String = pIGPValue.GetAsText
                                If strPath.Contains("|") Then
                                    ' A layer path containing "|" is rewritten with
                                    ' RemoveWhereClause and set back on the value before the layer
                                    ' is decoded.
                                    strPath = ES.ET_StringManagement.RemoveWhereClause(strPath)
                                    Dim pCheckFC As IGPMessage = pIGPValue.SetAsText(strPath)
                                End If
                                Dim pQueryFilter As IQueryFilter = Nothing
                                gpUtil.DecodeFeatureLayer(pIGPValue, pFeatureClass, pQueryFilter)

                                ' The geometry type decides which style parameters apply. Polygons
                                ' get all of 11 to 14, and polylines lose the label colour (11).
                                ' Points or multipoints lose 11 to 13 and have 14 locked to True.
                                ' Any other geometry type leaves them untouched.
                                Select Case pFeatureClass.ShapeType()
                                    Case esriGeometryType.esriGeometryPolygon
                                        pEdit = paramvalues.Element(11)
                                        pEdit.Enabled = True
                                        pEdit = paramvalues.Element(12)
                                        pEdit.Enabled = True
                                        pEdit = paramvalues.Element(13)
                                        pEdit.Enabled = True
                                        pEdit = paramvalues.Element(14)
                                        pEdit.Enabled = True
                                    Case esriGeometryType.esriGeometryPolyline
                                        pEdit = paramvalues.Element(11)
                                        pEdit.Enabled = False
                                        pEdit = paramvalues.Element(12)
                                        pEdit.Enabled = True
                                        pEdit = paramvalues.Element(13)
                                        pEdit.Enabled = True
                                        pEdit = paramvalues.Element(14)
                                        pEdit.Enabled = True
                                    Case esriGeometryType.esriGeometryPoint, esriGeometryType.esriGeometryMultipoint
                                        pEdit = paramvalues.Element(11)
                                        pEdit.Enabled = False
                                        pEdit = paramvalues.Element(12)
                                        pEdit.Enabled = False
                                        pEdit = paramvalues.Element(13)
                                        pEdit.Enabled = False
                                        pEdit = paramvalues.Element(14)
                                        ' True is packed into parameter 14 before it is disabled,
                                        ' and the order matters: the loop reaches index 14 later
                                        ' in this same pass, reads True and enables 15 and 16.
                                        ' Point layers therefore always get the label font and
                                        ' label scale controls.
                                        Dim pBoolConst As IGPBoolean = New GPBoolean
                                        pBoolConst.Value = True
                                        gpUtil.PackGPValue(pBoolConst, paramvalues.Element(14))
                                        pEdit.Enabled = False
                                End Select

                                ' Recomputed on every validation of an existing input, so the
                                ' Absolute check at index 5 later in this pass uses the current
                                ' layer.
                                bReproject = ES.ET_ArcMapGlobalFunctions.IsCoordinateSystemGeographic(pFeatureClass)

                            End If

                        Case 1
                            ' For example, C:\out\roads.kmz gives the parent folder "out". A
                            ' missing or read-only folder replaces this slot with an error, and
                            ' Exit For stops every later parameter from being checked in this
                            ' pass.
                            Dim sOutFile As String = pIGPValue.GetAsText
                            If sOutFile.Contains("|") Then
                                sOutFile = ES.ET_StringManagement.RemoveWhereClause(sOutFile)
                            End If
                            Dim sOutFileBase As String = ES.ET_StringManagement.GetBaseFromPath(sOutFile)
                            Dim sOutFolder As DirectoryInfo = My.Computer.FileSystem.GetDirectoryInfo(sOutFile)
                            sOutFolder = sOutFolder.Parent
                            If sOutFolder.Exists Then
                                ' The test here is the ReadOnly attribute bit of the folder.
                                If (sOutFolder.Attributes And FileAttributes.ReadOnly) > 0 Then
                                    pGPMessages.ReplaceError(i, 2, pGpParam.DisplayName & " (Validate): Output folder " & sOutFolder.Name & " is write protected.")
                                    Exit For
                                End If
                            Else
                                pGPMessages.ReplaceError(i, 2, pGpParam.DisplayName & " (Validate): Output folder " & sOutFolder.Name & " does not exist.")
                                Exit For
                            End If

                            ' The last four characters are upper-cased, so roads.KmZ passes as
                            ' .KMZ while a name such as roads.kmz2 is rejected.
                            Dim sExt As String = UCase(Right(sOutFile, 4))
                            If sExt <> ".KMZ" And sExt <> ".KML" Then
                                pGPMessages.ReplaceError(i, 2, "Output file extension should be kmz or kml.")
                            Else
                                ' This is only a warning. Execute decides from the OverwriteOutput
                                ' setting whether an existing file is actually replaced.
                                If gpUtil.Exists(pIGPValue) Then
                                    pGPMessages.ReplaceWarning(i, "Output file exist. The tool will overwrite it.")
                                End If
                            End If

                        ' Indexes with no rules of their own do nothing here when they are not
                        ' empty.
                        Case 2
                        Case 3
                        Case 4
                        Case 5
                            ' The mode picks which of parameter 6 (altitude field), 7 (scale
                            ' factor) and 8 to 10 (units, label feature, extrude) are editable. A
                            ' value outside the four codes changes nothing.
                            Select Case pIGPValue.GetAsText
                                Case "Absolute"
                                    pEdit = paramvalues.Element(6)
                                    pEdit.Enabled = False
                                    pEdit = paramvalues.Element(7)
                                    pEdit.Enabled = False
                                    pEdit = paramvalues.Element(8)
                                    pEdit.Enabled = True
                                    pEdit = paramvalues.Element(9)
                                    pEdit.Enabled = True
                                    pEdit = paramvalues.Element(10)
                                    pEdit.Enabled = True

                                    ' Absolute mode is refused unless the last validated input had
                                    ' a geographic coordinate system.
                                    If Not bReproject Then
                                        pGPMessages.ReplaceError(i, 2, "(Validate): Geometry reprojection require geographic coordinate system")
                                    End If

                                Case "Relative to Ground"
                                    pEdit = paramvalues.Element(6)
                                    pEdit.Enabled = True
                                    pEdit = paramvalues.Element(7)
                                    pEdit.Enabled = False
                                    pEdit = paramvalues.Element(8)
                                    pEdit.Enabled = True
                                    pEdit = paramvalues.Element(9)
                                    pEdit.Enabled = True
                                    pEdit = paramvalues.Element(10)
                                    pEdit.Enabled = True
                                Case "Clamped to Ground"
                                    pEdit = paramvalues.Element(6)
                                    pEdit.Enabled = False
                                    pEdit = paramvalues.Element(7)
                                    pEdit.Enabled = True
                                    pEdit = paramvalues.Element(8)
                                    pEdit.Enabled = True
                                    pEdit = paramvalues.Element(9)
                                    pEdit.Enabled = True
                                    pEdit = paramvalues.Element(10)
                                    pEdit.Enabled = True
                                ' Independent of Terrain disables every altitude-related
                                ' parameter, and KmlFeatureWriter then uses clampedToGround with
                                ' tessellation.
                                Case "Independent of Terrain"
                                    pEdit = paramvalues.Element(6)
                                    pEdit.Enabled = False
                                    pEdit = paramvalues.Element(7)
                                    pEdit.Enabled = False
                                    pEdit = paramvalues.Element(8)
                                    pEdit.Enabled = False
                                    pEdit = paramvalues.Element(9)
                                    pEdit.Enabled = False
                                    pEdit = paramvalues.Element(10)
                                    pEdit.Enabled = False
                            End Select
                        Case 6, 7, 8, 9, 10, 11
                        Case 12, 13
                        ' Parameter 14 toggles the label font and label scale. For a point layer
                        ' the value read here is the True packed at index 0.
                        Case 14
                            'Unpack value
                            Dim pBooleanValueGP As IGPBoolean = pIGPValue
                            Dim pbVal As Boolean = pBooleanValueGP.Value
                            If pbVal Then
                                pEdit = paramvalues.Element(15)
                                pEdit.Enabled = True
                                pEdit = paramvalues.Element(16)
                                pEdit.Enabled = True
                            Else
                                pEdit = paramvalues.Element(15)
                                pEdit.Enabled = False
                                pEdit = paramvalues.Element(16)
                                pEdit.Enabled = False
                            End If
                        Case 15, 16, 17
                    End Select
                Else
                    Select Case i
                        Case 6
                            ' An empty altitude field is an error only when mode 5 is Relative to
                            ' Ground, the one mode that enables parameter 6.
                            Dim pZFromParam As IGPParameter = paramvalues.Element(5)
                            Dim pZFromValue As IGPValue = gpUtil.UnpackGPValue(pZFromParam)
                            Dim strZFrom As String = pZFromValue.GetAsText
                            If strZFrom = "Relative to Ground" Then
                                pGPMessages.ReplaceError(i, 2, pGpParam.DisplayName & " (Validate): Attribute altitude not supported for Clamped to ground.")
                            End If
                        Case 7
                            ' An empty scale factor is an error only in Clamped to Ground mode,
                            ' where Execute turns the factor into the fixed altitude.
                            Dim pZModeParam As IGPParameter = paramvalues.Element(5)
                            Dim pZModeValue As IGPValue = gpUtil.UnpackGPValue(pZModeParam)
                            Dim strZMode As String = pZModeValue.GetAsText
                            If strZMode = "Clamped to Ground" Then
                                pGPMessages.ReplaceError(i, 2, pGpParam.DisplayName & " (Validate): Attribute altitude not supported for Clamped to ground.")
                            End If
                        Case Else
                    End Select

                End If
            Next

            Return pGPMessages

        Catch e As Exception
            ' Any exception, such as a null feature class or a failed cast, is added as one more
            ' error while keeping the messages already built.
            pGPMessages.AddError(2, "(Validate) Failed " & Err.Description & ".")
            Return pGPMessages
        End Try
    End Function

    Public Sub Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute
        Dim nTransDirection As Integer
        Dim pInFeatureClass As IFeatureClass = Nothing
        Try
            ' A new core object is made for each run, matching the one IsLicensed creates.
            pCore = New ETGW_Core
            ' paramArray holds this run's values, and every read below goes through it. A local:
            ' the field of this name keeps the definitions that Validate caches.
            Dim [paramArray] As IArray = paramvalues
            'Parameter 0 - Input layer
            Dim pGPParam As IGPParameter = [paramArray].Element(0)
            pIGPValue = pGPParam.Value
            ' Every parameter read below follows the same pattern: take Value, unpack it when it
            ' is a model variable, then read its text.
            Dim pVariable As IGPVariable = TryCast(pIGPValue, IGPVariable)
            If pVariable IsNot Nothing Then
                pIGPValue = gpUtil.UnpackGPValue(pIGPValue)
            End If
            'Value Object for Input Feature 
            Dim pQueryFilter As IQueryFilter = Nothing
            gpUtil.DecodeFeatureLayer(pIGPValue, pInFeatureClass, pQueryFilter)

            'Parameter 1 - Output file
            pGPParam = [paramArray].Element(1)
            pIGPValue = pGPParam.Value
            pVariable = TryCast(pIGPValue, IGPVariable)
            If pVariable IsNot Nothing Then
                pIGPValue = gpUtil.UnpackGPValue(pIGPValue)
            End If
            Dim pIGPString As String = pIGPValue.GetAsText

            Dim pGPEnvMgr As IGeoProcessorSettings = envMgr
            ' Existing output is deleted up front when overwrite is on. Otherwise the run stops
            ' with an error before anything is written.
            If gpUtil.Exists(pIGPValue) Then
                If pGPEnvMgr.OverwriteOutput = True Then
                    message.AddWarning(pIGPString & " exists and will be overwritten.")
                    gpUtil.Delete(pIGPValue)
                Else
                    message.AddError(2, pIGPString & " already exists.")
                    Exit Sub
                End If
            End If

            'Parameter 2 - Google earth app
            pGPParam = [paramArray].Element(2)
            pIGPValue = pGPParam.Value
            pVariable = TryCast(pIGPValue, IGPVariable)
            If pVariable IsNot Nothing Then
                pIGPValue = gpUtil.UnpackGPValue(pIGPValue)
            End If
            Dim appPath As String = pIGPValue.GetAsText

            ' Parameter 3 - Name Field
            pGPParam = [paramArray].Element(3)
            pIGPValue = pGPParam.Value
            pVariable = TryCast(pIGPValue, IGPVariable)
            If pVariable IsNot Nothing Then
                pIGPValue = gpUtil.UnpackGPValue(pIGPValue)
            End If
            Dim pStrNameField As String = pIGPValue.GetAsText

            ' Parameter 4 - Transparency
            pGPParam = [paramArray].Element(4)
            pIGPValue = pGPParam.Value
            pVariable = TryCast(pIGPValue, IGPVariable)
            If pVariable IsNot Nothing Then
                pIGPValue = gpUtil.UnpackGPValue(pIGPValue)
            End If
            Dim pVisValue As Integer
            ' Non-numeric or empty text becomes 0; for example "35" gives 35 and "" gives 0.
            If IsNumeric(pIGPValue.GetAsText) Then
                pVisValue = CInt(pIGPValue.GetAsText)
            Else
                pVisValue = 0
            End If
            'Parameter 5 - Altitude setting
            pGPParam = [paramArray].Element(5)
            pIGPValue = pGPParam.Value
            pVariable = TryCast(pIGPValue, IGPVariable)
            If pVariable IsNot Nothing Then
                pIGPValue = gpUtil.UnpackGPValue(pIGPValue)
            End If
            ' The mode text is kept verbatim. Later comparisons use the exact strings from the
            ' coded value domain, so an empty mode matches none of them.
            Dim strZFrom As String = pIGPValue.GetAsText

            'Parameter 6 - Altitude field
            pGPParam = [paramArray].Element(6)
            pIGPValue = pGPParam.Value
            If TypeOf (pIGPValue) Is IGPVariable Then
                pIGPValue = gpUtil.UnpackGPValue(pIGPValue)
            End If
            Dim strZValue As String = pIGPValue.GetAsText

            'Parameter 7 - Altitude scale factor
            pGPParam = [paramArray].Element(7)
            pIGPValue = pGPParam.Value
            If TypeOf (pIGPValue) Is IGPVariable Then
                pIGPValue = gpUtil.UnpackGPValue(pIGPValue)
            End If
            Dim dZSF As Double
            ' An empty or non-numeric scale factor becomes 0.0, which in Clamped to Ground mode
            ' becomes the altitude.
            If IsNumeric(pIGPValue.GetAsText) Then
                dZSF = CDbl(pIGPValue.GetAsText)
            Else
                dZSF = 0.0
            End If

            'Parameter 8 - Altitude units
            pGPParam = [paramArray].Element(8)
            pIGPValue = pGPParam.Value
            pVariable = TryCast(pIGPValue, IGPVariable)
            If pVariable IsNot Nothing Then
                pIGPValue = gpUtil.UnpackGPValue(pIGPValue)
            End If
            Dim strZUnit As String = pIGPValue.GetAsText
            If strZUnit = String.Empty Then strZUnit = "Meters"

            'Parameter 9 - Label feature
            pGPParam = [paramArray].Element(9)
            pIGPValue = pGPParam.Value
            pVariable = TryCast(pIGPValue, IGPVariable)
            If pVariable IsNot Nothing Then
                pIGPValue = gpUtil.UnpackGPValue(pIGPValue)
            End If
            Dim strLabelFeature As String = pIGPValue.GetAsText
            If strLabelFeature = String.Empty Then strLabelFeature = "None"

            'Parameter 10 - Extrude
            pGPParam = [paramArray].Element(10)
            pIGPValue = pGPParam.Value
            If TypeOf (pIGPValue) Is IGPVariable Then
                pIGPValue = gpUtil.UnpackGPValue(pIGPValue)
            End If
            ' Direct assignment to IGPBoolean; a value of another type throws and ends in the
            ' (Execute) Failed error.
            Dim pBooleanValueGP As IGPBoolean = pIGPValue
            Dim bExtrude As Boolean = pBooleanValueGP.Value

            'Parameter 11 - Line/Polygon label color
            pGPParam = [paramArray].Element(11)
            pIGPValue = pGPParam.Value
            pVariable = TryCast(pIGPValue, IGPVariable)
            If pVariable IsNot Nothing Then
                pIGPValue = gpUtil.UnpackGPValue(pIGPValue)
            End If
            Dim strLineColor As String = pIGPValue.GetAsText
            ' Defaults when the optional colours are empty: Blue for lines and labels, Gray for
            ' polygon fill.
            If strLineColor = String.Empty Then strLineColor = "Blue"

            'Parameter 12 - Polygon color
            pGPParam = [paramArray].Element(12)
            pIGPValue = pGPParam.Value
            pVariable = TryCast(pIGPValue, IGPVariable)
            If pVariable IsNot Nothing Then
                pIGPValue = gpUtil.UnpackGPValue(pIGPValue)
            End If
            Dim strPolygonColor As String = pIGPValue.GetAsText
            If strPolygonColor = String.Empty Then strPolygonColor = "Gray"

            'Parameter 13 - Line/Polygon label scale
            pGPParam = [paramArray].Element(13)
            pIGPValue = pGPParam.Value
            pVariable = TryCast(pIGPValue, IGPVariable)
            If pVariable IsNot Nothing Then
                pIGPValue = gpUtil.UnpackGPValue(pIGPValue)
            End If
            Dim dLineScale As Double
            If IsNumeric(pIGPValue.GetAsText) Then
                ' Both label scales default to 1.0 when the text is not numeric.
                dLineScale = CDbl(pIGPValue.GetAsText)
            Else
                dLineScale = 1.0
            End If

            'Parameter 14 - Export visible scale range
            pGPParam = [paramArray].Element(14)
            pIGPValue = pGPParam.Value
            pVariable = TryCast(pIGPValue, IGPVariable)
            If pVariable IsNot Nothing Then
                pIGPValue = gpUtil.UnpackGPValue(pIGPValue)
            End If

            pBooleanValueGP = pIGPValue
            ' This flag is stored in LayerProps.bLabel further down.
            Dim bInvisible As Boolean = pBooleanValueGP.Value

            'Parameter 15 - Label text symbol
            pGPParam = [paramArray].Element(15)
            pIGPValue = pGPParam.Value
            pVariable = TryCast(pIGPValue, IGPVariable)
            If pVariable IsNot Nothing Then
                pIGPValue = gpUtil.UnpackGPValue(pIGPValue)
            End If
            Dim strLabelTextSymbol As String = pIGPValue.GetAsText
            If strLabelTextSymbol = String.Empty Then strLabelTextSymbol = "Courier"

            'Parameter 16 - Label Scale
            pGPParam = [paramArray].Element(16)
            pIGPValue = pGPParam.Value
            If TypeOf (pIGPValue) Is IGPVariable Then
                pIGPValue = gpUtil.UnpackGPValue(pIGPValue)
            End If
            Dim dLabelScale As Double
            If IsNumeric(pIGPValue.GetAsText) Then
                dLabelScale = CDbl(pIGPValue.GetAsText)
            Else
                dLabelScale = 1.0
            End If

            'Parameter 17 - number of decimals
            pGPParam = [paramArray].Element(17)
            pIGPValue = pGPParam.Value
            pVariable = TryCast(pIGPValue, IGPVariable)
            If pVariable IsNot Nothing Then
                pIGPValue = gpUtil.UnpackGPValue(pIGPValue)
            End If
            Dim nDecimalCount As Integer
            ' Empty text gives 6 decimals. Any non-empty text goes straight to CInt, so
            ' non-numeric text throws and is reported by the Catch.
            If Len(pIGPValue.GetAsText) = 0 Then
                nDecimalCount = 6
            Else
                nDecimalCount = CInt(pIGPValue.GetAsText)
            End If

            ' Group Parameters into the layer properties
            Dim XmlParams As ES.ET_ArcMapGlobalFunctions.LayerProps = New ES.ET_ArcMapGlobalFunctions.LayerProps
            Dim strLayerType As String = String.Empty
            ' The layer name written to the KML comes from the feature class alias.
            XmlParams.layerName = pInFeatureClass.AliasName
            ' Maps the geometry to the layer type the style helpers expect. Multipoint is labelled
            ' MultiPatch, and any other type leaves strLayerType empty, which also means no
            ' polystyle entry is added further down.
            Select Case pInFeatureClass.ShapeType
                Case esriGeometryType.esriGeometryPoint
                    strLayerType = "Point"
                Case esriGeometryType.esriGeometryPolyline
                    strLayerType = "Polyline"
                Case esriGeometryType.esriGeometryPolygon
                    strLayerType = "Polygon"
                Case Else
                    If pInFeatureClass.ShapeType = esriGeometryType.esriGeometryMultipoint Then
                        strLayerType = "MultiPatch"

                    End If

            End Select
            XmlParams.layerType = strLayerType
            XmlParams.layerFC = pInFeatureClass

            Dim pGeoDs As IGeoDataset = CType(pInFeatureClass, IGeoDataset)
            Dim pInSpRef As ISpatialReference2 = CType(pGeoDs.SpatialReference, ISpatialReference2)
            XmlParams.spatialReference = pInSpRef

            Dim pSpRfFct As SpatialReferenceEnvironment = New SpatialReferenceEnvironmentClass()
            ' The target is built from factory code 4326, with false origin -180, -90 and
            ' 1,000,000 units per degree, giving a coordinate resolution of 0.000001 degree.
            ' KmlFeatureWriter builds an identical one.
            Dim pOutGeoComSys As IGeographicCoordinateSystem = pSpRfFct.CreateGeographicCoordinateSystem(4326)
            Dim pOutSpRef As ISpatialReference2 = CType(pOutGeoComSys, ISpatialReference2)
            pOutSpRef.SetFalseOriginAndUnits(-180, -90, 1000000)

            ' A missing or unknown coordinate system stops the run before any file is created.
            If pInSpRef Is Nothing OrElse TypeOf (pInSpRef) Is IUnknownCoordinateSystem Then
                message.AddError(2, "Input has no spatial reference or an unknown coordinate system.")
                Exit Sub
            End If
            ' There are three outcomes. A matching factory code needs no transformation
            ' (Geographic). When IsProjectionAvailable returns False, a transformation and
            ' nTransDirection are stored (Projected). Otherwise there is no transformation and
            ' projectionType is polystyle.
            If pInSpRef.FactoryCode = pOutSpRef.FactoryCode Then
                XmlParams.transParam = Nothing
                XmlParams.projectionType = "Geographic"
            Else
                If Not (ES.ET_ArcMapGlobalFunctions.IsProjectionAvailable(pInSpRef, pOutSpRef)) Then
                    XmlParams.transParam = ES.ET_ArcMapGlobalFunctions.GetTranformation(pInSpRef, pOutSpRef, nTransDirection)
                    XmlParams.projectionType = "Projected"
                    XmlParams.transDirection = nTransDirection
                Else
                    XmlParams.transParam = Nothing
                    XmlParams.projectionType = "polystyle"
                End If
            End If

            ' Create list of non-shape fields to populate in XML
            Dim strShpName As String = pInFeatureClass.ShapeFieldName
            Dim pOutFCFlds As IFields = pInFeatureClass.Fields
            ' The shape field is located by name so that HasZ can be read from its geometry
            ' definition.
            Dim intShp As Integer = pOutFCFlds.FindField(strShpName)
            Dim fieldShp As IField
            fieldShp = pOutFCFlds.Field(intShp)
            Dim geomDefOut As IGeometryDef
            geomDefOut = fieldShp.GeometryDef
            Dim bHasZ As Boolean = geomDefOut.HasZ
            If bHasZ Then
                XmlParams.hasZ = True
            Else
                XmlParams.hasZ = False
            End If

            XmlParams.layerFields = New List(Of String)()
            XmlParams.numFields = New List(Of String)

            ' Every field except blob, geometry and date goes to layerFields, and numeric ones
            ' (types below 4) also go to numFields. For example, a Double field lands in both
            ' lists and a String field only in the first.
            For i As Integer = 0 To pOutFCFlds.FieldCount - 1 Step 1

                fieldShp = pOutFCFlds.Field(i)
                If fieldShp.Type <> esriFieldType.esriFieldTypeBlob And _
                    fieldShp.Type <> esriFieldType.esriFieldTypeGeometry And _
                    fieldShp.Type <> esriFieldType.esriFieldTypeDate Then
                    XmlParams.layerFields.Add(fieldShp.Name)  'list of fields label can be populated from....does not reflect selections
                    If fieldShp.Type < 4 Then 'esri specific numeric field type order 0-3 in esri esriFieldType enumeration
                        XmlParams.numFields.Add(fieldShp.Name) 'list of numeric fields for dropdowns
                    End If
                End If

            Next

            XmlParams.layerNameField = pStrNameField
            XmlParams.layerTransparency = pVisValue
            XmlParams.layerZFrom = strZFrom
            ' layerZValue holds the scale factor as text in Clamped to Ground mode and the
            ' altitude field name in Relative to Ground mode; other modes leave it unset.
            ' KmlFeatureWriter converts it back with CDbl only in the clamped case, so a factor of
            ' 2.5 becomes '2.5' and then altitude 2.5.
            If strZFrom = "Clamped to Ground" Then
                XmlParams.layerZValue = dZSF.ToString
            ElseIf strZFrom = "Relative to Ground" Then
                XmlParams.layerZValue = strZValue
            End If
            XmlParams.layerZUnits = strZUnit
            ' settingAltitude carries the Label feature choice (None or Use FID), which
            ' KmlFeatureWriter uses to pick the altitudeMode.
            XmlParams.settingAltitude = strLabelFeature
            XmlParams.bExtrude = bExtrude
            ' bLabel receives the Export visible scale range flag.
            XmlParams.bLabel = bInvisible
            XmlParams.labelSymbol = strLabelTextSymbol
            XmlParams.labelScale = dLabelScale

            Dim StyleParams As Dictionary(Of String, String) = New Dictionary(Of String, String)

            'stylevalues
            StyleParams.Add("lineSymbol", "polystyle")
            ' The style dictionary always maps lineSymbol to polystyle. The polystyle key itself
            ' is added only for Point, Polyline and Polygon layers.
            Dim pLineColor, pPolygonColor As IColor
            pLineColor = GetColor(strLineColor) 'assign label and point color
            pPolygonColor = GetColor(strPolygonColor)
            Dim LineColorString, PolyColorString, strLineOpacity As String
            ' Both colours go through RGB_Hex with the same transparency value, so line and fill
            ' share one transparency.
            LineColorString = ES.ET_ArcMapGlobalFunctions.RGB_Hex(pLineColor, pVisValue)
            PolyColorString = ES.ET_ArcMapGlobalFunctions.RGB_Hex(pPolygonColor, pVisValue)
            ' The value format is 'lineColour,polygonColour,scale'. Points use the label scale
            ' (parameter 16), and lines and polygons use the line/polygon label scale (parameter
            ' 13). For example, a polygon layer with scale 1.5 gives the two hex strings followed
            ' by ',1.5'.
            If strLayerType = "Point" Then
                strLineOpacity = CStr(dLabelScale)
                StyleParams.Add("polystyle", LineColorString & "," & PolyColorString & "," & strLineOpacity)
            ElseIf strLayerType = "Polyline" Then
                strLineOpacity = CStr(dLineScale)
                StyleParams.Add("polystyle", LineColorString & "," & PolyColorString & "," & strLineOpacity)
            ElseIf strLayerType = "Polygon" Then
                strLineOpacity = CStr(dLineScale)
                StyleParams.Add("polystyle", LineColorString & "," & PolyColorString & "," & strLineOpacity)
            End If
            XmlParams.styleDictionary = StyleParams

            Dim ErrMsg As String = String.Empty

            ' The writer cleans up after itself and returns False on any internal exception, which
            ' ends the run with this error.
            If Not KmlFeatureWriter(pInFeatureClass, pIGPString, XmlParams, nDecimalCount) Then
                message.AddError(2, "Error encountered creating kml file. " & ErrMsg)
                Exit Sub
            End If

        Catch e As Exception
            ' Any unexpected failure anywhere in Execute becomes a single error message.
            message.AddError(2, "(Execute) Failed " & Err.Description)

        End Try
    End Sub

    'Writes the features to a kml file; for kmz output the kml file is written to a temp folder and zipped into the output file
    Private Function KmlFeatureWriter(ByRef pInFC As IFeatureClass, ByVal sOutFile As String, ByRef XmlParams As ES.ET_ArcMapGlobalFunctions.LayerProps, ByVal nDecimal As Integer) As Boolean
        Dim sOutTemp As String = String.Empty
        Dim xmlFeatWrite As XmlTextWriter = Nothing
        Dim oProgDlg As IProgressDialog2 = Nothing
        Dim pFeatCur As IFeatureCursor = Nothing
        Try
            Dim sKmlFile As String
            ' The extension test uses the last three characters, upper-cased. Anything other than
            ' KMZ, including KML, is written directly to sOutFile.
            Dim sExt As String = UCase(Right(sOutFile, 3))
            'Create temp out folder and kmlFile if output is kmz
            If sExt = "KMZ" Then
                Dim sTempFolder As String = ET_GeoCalculations_v10.ET_FileManagement.GetTempPath()
                Dim oOutTempFile As FileInfo = My.Computer.FileSystem.GetFileInfo(sOutFile)
                ' The temp folder name is KMZ plus the output file name minus its four-character
                ' extension, appended directly to the GetTempPath result. For example, roads.kmz
                ' gives KMZroads; if that exists, KMZroads1, KMZroads2 and so on are tried until a
                ' free name is found.
                sOutTemp = sTempFolder & "KMZ" & Left(oOutTempFile.Name, Len(oOutTempFile.Name) - 4)
                Dim intCount As Integer = 1
                If My.Computer.FileSystem.DirectoryExists(sOutTemp) Then
                    Dim sTemp As String = sOutTemp & intCount.ToString
                    While My.Computer.FileSystem.DirectoryExists(sTemp)
                        intCount = intCount + 1
                        sTemp = sOutTemp & intCount.ToString
                    End While
                    My.Computer.FileSystem.CreateDirectory(sTemp)
                    sOutTemp = sTemp
                Else
                    My.Computer.FileSystem.CreateDirectory(sOutTemp)
                End If
                ' Inside the KMZ the document is always named doc.kml.
                sKmlFile = sOutTemp & "\doc.kml"
            Else
                sKmlFile = sOutFile
            End If

            Dim pSpRfFct As SpatialReferenceEnvironment = New SpatialReferenceEnvironmentClass()
            Dim pOutGeoComSys As IGeographicCoordinateSystem = pSpRfFct.CreateGeographicCoordinateSystem(4326)
            ' Passed to WriteXmlGeometry for every feature as the output spatial reference; it has
            ' the same definition as the one in Execute.
            Dim sOutSpRef As ISpatialReference2 = CType(pOutGeoComSys, ISpatialReference2)
            sOutSpRef.SetFalseOriginAndUnits(-180, -90, 1000000)

            Dim pCancelTracker As ITrackCancel = New CancelTracker
            ' The feature loop polls this tracker for a cancel request from the progress dialog.
            pCancelTracker.CheckTime = 10
            Dim oProgDlgFact As IProgressDialogFactory = New ProgressDialogFactoryClass
            oProgDlg = oProgDlgFact.Create(pCancelTracker, 0)
            Dim sTitle As String = "Converting to KML file"
            With oProgDlg
                .CancelEnabled = True
                .Title = sTitle
                .Description = "Writing to file "
                .Animation = esriProgressAnimationTypes.esriProgressSpiral
            End With

            Dim bContinue As Boolean = True

            ' Create xml doc with root, Document, Style, and Folder elements, the folder having feature and schema elements
            xmlFeatWrite = New XmlTextWriter(sKmlFile, Encoding.UTF8)
            xmlFeatWrite.Formatting = Formatting.Indented
            xmlFeatWrite.WriteStartDocument()
            xmlFeatWrite.WriteStartElement("kml")
            xmlFeatWrite.WriteAttributeString("xmlns", "http://www.opengis.net/kml/2.2")
            xmlFeatWrite.WriteStartElement("Document")
            xmlFeatWrite.WriteElementString("name", "kmlFile")
            xmlFeatWrite.WriteElementString("open", "1")
            xmlFeatWrite.WriteElementString("visibility", "1")

            'Write style for point, line or polygon
            Dim pStyleDic As Dictionary(Of String, String) = ES.ET_ArcMapGlobalFunctions.GetStyleDictionary()
            ' Style and then schema are written before the Folder, so they sit directly under
            ' Document, ahead of the features.
            ES.ET_ArcMapGlobalFunctions.WriteXmlStyle(XmlParams, xmlFeatWrite, pStyleDic)

            ' Write XML for schema
            ES.ET_ArcMapGlobalFunctions.WriteXmlSchema(XmlParams, xmlFeatWrite)

            'Altitude, altitude mode, extrude and tessellate values for the geometry tags
            Dim dAltitude As Double = 0
            ' These four values are computed once and applied to every feature's geometry.
            Dim sAltitudeMode As String = String.Empty
            Dim sPolyExtrude As String = "0"
            Dim sTessellate As String = "0"

            ' Only Clamped to Ground gives a non-zero fixed altitude, parsed from the scale factor
            ' text that Execute stored; every other mode keeps 0.
            If XmlParams.layerZFrom = "Clamped to Ground" Then
                dAltitude = CDbl(XmlParams.layerZValue)
            End If
            ' The altitude mode comes from the Label feature choice unless the mode is Independent
            ' of Terrain. None gives absolute and Use FID gives relativeToGround, both extruded
            ' when Extrude is set. Any other value, and Independent of Terrain, give
            ' clampedToGround with tessellate on and no extrusion.
            If XmlParams.layerZFrom <> "Independent of Terrain" Then
                If XmlParams.settingAltitude = "None" Then
                    sAltitudeMode = "absolute"
                    If XmlParams.bExtrude Then sPolyExtrude = "1"
                ElseIf XmlParams.settingAltitude = "Use FID" Then
                    sAltitudeMode = "relativeToGround"
                    If XmlParams.bExtrude Then sPolyExtrude = "1"
                Else
                    sAltitudeMode = "clampedToGround"
                    sTessellate = "1"
                End If
            Else
                sAltitudeMode = "clampedToGround"
                sTessellate = "1"
            End If

            ' Counts features written so far. The progress message shows it before the current
            ' feature is written, so the first message reads '0 out of N'.
            Dim pFeatCtr As Integer = 0
            ' Obtain the cursor and loop through all the features of the feature class
            pFeatCur = pInFC.Search(Nothing, False)

            'Create folder element in kml file
            xmlFeatWrite.WriteStartElement("Folder")
            xmlFeatWrite.WriteElementString("name", XmlParams.layerName)
            xmlFeatWrite.WriteElementString("open", "0")

            ' Read and write XML for geometry & attributes
            Dim pLayerName, pScaleMessage As String
            Dim pFeature As IFeature
            ' FeatureCount with no filter counts every feature, matching the unfiltered Search, so
            ' the progressor range equals the number of loop iterations.
            Dim pFeatTotal As Integer = pInFC.FeatureCount(Nothing)
            Dim pStepProg As IStepProgressor = oProgDlg
            With pStepProg
                .MinRange = 0
                .MaxRange = pFeatTotal
                .StepValue = 1
            End With
            pLayerName = pInFC.AliasName

            pFeature = pFeatCur.NextFeature
            While Not pFeature Is Nothing

                pScaleMessage = CStr(pFeatCtr) & " out of " & CStr(pFeatTotal) & " have been processed..."
                pStepProg.Message = pScaleMessage
                ' Cancel is checked before writing, so a cancelled run stops without the current
                ' feature. The document is still closed, zipped and reported as a success with the
                ' features written so far.
                bContinue = pCancelTracker.Continue()
                pStepProg.Step()
                If Not bContinue Then Exit While

                ' Each feature is written inside the open Folder element, using the shared
                ' altitude settings and decimal count.
                ES.ET_ArcMapGlobalFunctions.WriteXmlGeometry(pFeature, XmlParams, xmlFeatWrite, nDecimal, dAltitude, sAltitudeMode, sPolyExtrude, sTessellate, pLayerName, sOutSpRef)
                pFeature = pFeatCur.NextFeature
                pFeatCtr = pFeatCtr + 1
            End While
            ' The cursor is released explicitly and cleared, so the Catch does not release it a
            ' second time.
            ComObjects.Release(pFeatCur)
            pFeatCur = Nothing
            ' The two end elements close Folder and Document. The kml root is closed by Close,
            ' which ends any elements still open.
            xmlFeatWrite.WriteEndElement() 'end folder
            xmlFeatWrite.WriteEndElement() 'end document
            xmlFeatWrite.Flush()
            xmlFeatWrite.Close()

            'ZIPPING
            If sExt = "KMZ" Then
                ' The archive is created at the final output path from the closed doc.kml, and the
                ' temp folder is deleted only after the archive is closed.
                Dim printArchive As IZipArchive = New ZipArchiveClass
                printArchive.CreateArchive(sOutFile)
                printArchive.AddFile(sKmlFile)
                printArchive.CloseArchive()
                'Cleanup
                My.Computer.FileSystem.DeleteDirectory(sOutTemp, FileIO.DeleteDirectoryOption.DeleteAllContents)
            End If
            oProgDlg.HideDialog()
            Return True
        Catch
            ' Cleanup mirrors the normal path: close the writer, release the cursor, hide the
            ' dialog and delete any temp folder, then report failure by returning False.
            If xmlFeatWrite IsNot Nothing Then xmlFeatWrite.Close()
            If pFeatCur IsNot Nothing Then ComObjects.Release(pFeatCur)
            If oProgDlg IsNot Nothing Then oProgDlg.HideDialog()
            If sOutTemp <> String.Empty AndAlso My.Computer.FileSystem.DirectoryExists(sOutTemp) Then
                My.Computer.FileSystem.DeleteDirectory(sOutTemp, FileIO.DeleteDirectoryOption.DeleteAllContents)
            End If
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Maps a colour name from parameters 11 and 12 to an RgbColor. Names are case-sensitive, and
    ''' anything unmatched, including an empty string, becomes gray (128, 128, 128).
    ''' </summary>
    Private Function GetColor(ByVal sColor As String) As IColor
        Dim pColor As IColor = New RgbColor
        Select Case sColor
            Case "White"
                ' VB's RGB packs red + green*256 + blue*65536, so Blue below is 16711680 and White
                ' is 16777215.
                pColor.RGB = RGB(255, 255, 255)
            Case "Red"
                pColor.RGB = RGB(255, 0, 0)
            Case "Green"
                pColor.RGB = RGB(0, 255, 0)
            Case "Blue"
                pColor.RGB = RGB(0, 0, 255)
            Case "Cyan"
                pColor.RGB = RGB(0, 255, 255)
            Case "Magenta"
                pColor.RGB = RGB(255, 0, 255)
            Case "Yellow"
                pColor.RGB = RGB(255, 255, 0)
            Case "Black"
                pColor.RGB = RGB(0, 0, 0)
            Case "Gray"
                pColor.RGB = RGB(128, 128, 128)
            Case Else
                pColor.RGB = RGB(128, 128, 128)

        End Select

        Return pColor
    End Function

#End Region

End Class
End Namespace
