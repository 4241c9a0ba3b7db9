' Defines a geoprocessing tool that takes a polyline feature layer and runs a library routine to
' write vertex coordinates into fields of that layer's table. ParameterInfo declares six
' parameters by position, and both Validate and Execute read values by those same indexes.
' Validate builds a cloned copy of the input table's schema, adds an X/Y pair of Double fields
' named from the distance and location, and packs it into the derived output parameter. Execute
' reads the run's values, fills in defaults for empty optional entries and hands them to
' ETGWFunctions.PolylineCoordinates, turning a false result or any exception into an error
' message.
Imports System.Windows.Forms
Imports System.Drawing
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.DataSourcesGDB
Imports etgw_100_92
Namespace RaldeLia
Public Class LORBEVANPolylineCoordinates
    Implements ESRI.ArcGIS.Geoprocessing.IGPFunction

#Region "Class member variables"
    ''' <summary>
    ''' Parameter definitions built by ParameterInfo the first time Validate runs and then reused,
    ''' so later validations don't rebuild the array.
    ''' </summary>
    Private m_pInArgArray As IArray
    ''' <summary>
    ''' Created once in the constructor and shared by Validate and Execute for unpacking, decoding
    ''' and packing parameter values.
    ''' </summary>
    Private gpUtilities As IGPUtilities
    ''' <summary>
    ''' Scratch value shared by Validate and Execute, overwritten for each parameter read; it holds
    ''' no state between calls that either method depends on.
    ''' </summary>
    Private pValue As IGPValue
    ''' <summary>
    ''' A new instance is assigned at the start of each Execute.
    ''' </summary>
    Private cETWizGW As ETGW_Core
#End Region

    Public Sub New()
        gpUtilities = New GPUtilities
    End Sub

#Region "IGPFunction Implementations"
    ReadOnly Property DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            Return "ET Polyline Coordinates"
        End Get
    End Property

    ReadOnly Property FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            ' The function name is looked up by a fixed index in GPFunctionNames.
            Return CType(GPFunctionNames.GetFunctionName(44), ESRI.ArcGIS.esriSystem.IName)
        End Get
    End Property

    ReadOnly Property HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            Return 3070
        End Get
    End Property

    ReadOnly Property HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            ' The compiled help file is expected in the same directory as the running application.
            Return My.Application.Info.DirectoryPath + "\RaldeLia.chm"
        End Get
    End Property

    ReadOnly Property MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            Return "Converts Polyline vertices to text coordinates"
        End Get
    End Property

    ReadOnly Property Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            Return "ETPolylineCoordinates"
        End Get
    End Property

    ReadOnly Property DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            Return Nothing
        End Get
    End Property

    Public Function GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
        Return Nothing
    End Function

    Public Function IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        ' No license check is made, so the tool is always reported as available.
        Return True
    End Function

    Public ReadOnly Property ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            ' Parameters are added in a fixed order, and Validate and Execute address them by
            ' position (0 to 5), so reordering here breaks both methods; any exception makes the
            ' property return Nothing.
            Try

                ' Create the array object to hold parameter objects
                Dim pParamArr As IArray = New ESRI.ArcGIS.esriSystem.ArrayClass

                '0  input table
                Dim pParam As IGPParameterEdit = New GPParameterClass
                ' The domain limits the input layer to polyline geometry.
                Dim pDomain As IGPFeatureClassDomain = New GPFeatureClassDomainClass
                pDomain.AddType(ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPolyline)
                pParam.DataType = New GPFeatureLayerType
                pParam.Domain = pDomain
                pParam.Value = New GPFeatureLayer
                pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParam.DisplayName = "Input Feature"
                pParam.Name = "Input_Feature"
                pParam.Enabled = True
                pParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pParamArr.Add(pParam)

                '1 Distance of vertices in unit of output coordinate system
                pParam = New GPParameterClass
                pParam.DataType = New GPDoubleType
                pParam.Value = New GPDouble
                pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParam.DisplayName = "Distance Along Line"
                pParam.Enabled = True
                pParam.Name = "Distance_Along"
                pParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired

                ' The distance is required and limited to the inclusive range 0 to 1.
                Dim pDflDomain As IGPNumericDomain = New GPNumericDomain
                pDflDomain.AllowEmpty = False
                pDflDomain.LowLimit = 0
                pDflDomain.LowLimitInclusive = True
                pDflDomain.SetHighLimit(True, 1)

                pParam.Domain = pDflDomain
                pParamArr.Add(pParam)


                '2.Location of Units
                pParam = New GPParameterClass
                pParam.DataType = New GPStringType
                pParam.Value = New GPString
                pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParam.DisplayName = "Distance Location"
                pParam.Enabled = True
                pParam.Name = "Location_Of_Units"
                pParam.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                ' Ties this parameter to the input feature so it is revalidated when the input
                ' layer changes.
                pParam.AddDependency("Input_Feature")

                Dim pLocationDomain As IGPCodedValueDomain = New GPCodedValueDomain
                pLocationDomain.AddStringCode("LEFT", "LEFT")
                pLocationDomain.AddStringCode("RIGHT", "RIGHT")
                pLocationDomain.AddStringCode("FRONT", "FRONT")
                ' The empty code lets the user leave the location unset; Validate and Execute both
                ' treat empty as LEFT.
                pLocationDomain.AddStringCode("", "")
                pParam.Domain = pLocationDomain
                pParamArr.Add(pParam)

                '3. x,y Offset from vertex
                pParam = New GPParameterClass
                pParam.DataType = New GPDoubleType
                pParam.Value = New GPDouble
                pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParam.DisplayName = "Offset"
                pParam.Enabled = True
                pParam.Name = "Offset"
                pParam.ParameterType = esriGPParameterType.esriGPParameterTypeOptional

                ' Offset is optional and kept within the inclusive range 0 to 8; Execute
                ' substitutes 2 when it is left empty.
                Dim pOffsetnDomain As IGPNumericDomain = New GPNumericDomain
                pOffsetnDomain.AllowEmpty = False
                pOffsetnDomain.LowLimit = 0
                pOffsetnDomain.LowLimitInclusive = True
                pOffsetnDomain.SetHighLimit(True, 8)

                pParam.Domain = pOffsetnDomain
                pParamArr.Add(pParam)

                '4.Coordinates as Map Coordinate System
                pParam = New GPParameterClass
                pParam.DataType = New GPBooleanType
                pParam.Value = New GPBoolean
                pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParam.DisplayName = "Map Coordinates"
                pParam.Enabled = True
                pParam.Name = "Map_Coordinates"
                pParam.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                pParamArr.Add(pParam)

                '5.output path and filename
                pParam = New GPParameterClass
                pParam.DataType = New GPFeatureLayerType
                pParam.Value = New GPFeatureLayer
                pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                pParam.DisplayName = "Output Path"
                pParam.Enabled = True
                pParam.Name = "Output_Path"
                ' Derived output: the user never enters it, and Validate sets its value to the
                ' input table with the new coordinate fields added.
                pParam.ParameterType = esriGPParameterType.esriGPParameterTypeDerived
                pParamArr.Add(pParam)

                Return pParamArr
            Catch
                Return Nothing
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Runs the framework's standard validation first, then walks the parameters in index order to
    ''' build the output schema; returns one message per parameter, or an error message if any step
    ''' throws.
    ''' </summary>
    Public Function Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate
        Dim pGpMsgs As IGPMessages = New GPMessagesClass
        Dim index As Integer
        Dim pGpValue As IGPValue = Nothing
        Dim pParam As IGPParameter
        Dim InputPath As String = String.Empty
        Dim pClonedValue As IClone = Nothing
        Dim clonedValue As IGPValue = Nothing
        Dim datasetVariable As IDETable = Nothing
        Dim pGpMsg As IGPMessage

        Try
            'Get the parameter information
            If (m_pInArgArray Is Nothing) Then m_pInArgArray = ParameterInfo
            'Cache the IArray of parameters locally for subsequent property calls 
            pGpMsgs = gpUtilities.InternalValidate(m_pInArgArray, paramvalues, updateValues, True, envMgr)
            'Now do your own internal validation
            For index = 0 To m_pInArgArray.Count - 1
                ' Index 0 must run before 1 and 1 before 2: case 0 sets pGpValue and case 1 sets
                ' InputPath, and case 2 only acts when both are set.
                pParam = m_pInArgArray.Element(index)
                Dim pVariable As IGPVariable = paramvalues.Element(index)
                pValue = gpUtilities.UnpackGPValue(pVariable)
                pGpMsg = pGpMsgs.GetMessage(index)
                Select Case index
                    Case 0
                        If Not pValue.IsEmpty() Then
                            If gpUtilities.Exists(pValue) Then
                                Dim tab As String = pValue.GetAsText()
                                ' For shapefile paths the value's text is replaced with the
                                ' dataset name taken from the full path.
                                If tab.Contains(".shp") Then 'accounts for shapefiles by separating the table name from the basepath
                                    tab = DatasetPaths.DatasetName(tab)
                                    Dim gpstring As IGPMessage = pValue.SetAsText(tab)
                                End If
                            End If
                            'decode the layer value to be passed into the TEXT values
                            pGpValue = pValue
                            datasetVariable = gpUtilities.DecodeDETable(pGpValue)
                        End If
                    Case 1 'Distance of vertices in unit of output coordinate system
                        If pValue.IsEmpty Then Exit Select
                        If pValue.GetAsText() <> String.Empty Then
                            ' Builds the field-name prefix from the distance scaled by 100 and
                            ' rounded. For example, 0.25 gives "Vertex25", so the fields become
                            ' "Vertex25_Left_X" and "Vertex25_Left_Y"; Math.Round rounds halves to
                            ' even, so 0.125 gives "Vertex12".
                            InputPath = "Vertex" + CStr(Math.Round(CDbl(pValue.GetAsText()) * 100))
                        Else
                            InputPath = String.Empty
                        End If
                    Case 2
                        If Not pGpValue Is Nothing And InputPath <> String.Empty Then
                            Dim lTable As IDETable
                            ' The input value is cloned so the new fields are added to a copy that
                            ' goes to the output parameter, not to the input layer's schema.
                            pClonedValue = pGpValue
                            clonedValue = pClonedValue.Clone

                            lTable = gpUtilities.DecodeDETable(clonedValue)
                            'now create the fields in the table value
                            Dim paramType As String = pValue.GetAsText()
                            Dim pTable As IFieldsEdit = lTable.Fields
                            ' An empty location is handled like LEFT, matching the default that
                            ' Execute applies.
                            If paramType = "LEFT" Or paramType = "" Then
                                ' Each field is added only when FindField returns -1, so
                                ' validating again with the same settings does not create
                                ' duplicate fields.
                                Dim fIndex As Integer = pTable.FindField(InputPath + "_Left_X")
                                If fIndex = -1 Then
                                    Dim pNewField As IFieldEdit = New Field
                                    pNewField.Name = InputPath + "_Left_X"
                                    pNewField.Type = esriFieldType.esriFieldTypeDouble
                                    pTable.AddField(pNewField)
                                End If
                                fIndex = pTable.FindField(InputPath + "_Left_Y")
                                If fIndex = -1 Then
                                    Dim pNewField As IFieldEdit = New Field
                                    pNewField.Name = InputPath + "_Left_Y"
                                    pNewField.Type = esriFieldType.esriFieldTypeDouble
                                    pTable.AddField(pNewField)
                                End If
                            ElseIf paramType = "RIGHT" Then
                                Dim fIndex As Integer = pTable.FindField(InputPath + "_Right_X")
                                If fIndex = -1 Then
                                    Dim pNewField As IFieldEdit = New Field
                                    pNewField.Name = InputPath + "_Right_X"
                                    pNewField.Type = esriFieldType.esriFieldTypeDouble
                                    pTable.AddField(pNewField)
                                End If
                                fIndex = pTable.FindField(InputPath + "_Right_Y")
                                If fIndex = -1 Then
                                    Dim pNewField As IFieldEdit = New Field
                                    pNewField.Name = InputPath + "_Right_Y"
                                    pNewField.Type = esriFieldType.esriFieldTypeDouble
                                    pTable.AddField(pNewField)
                                End If
                            ElseIf paramType = "FRONT" Then
                                Dim fIndex As Integer = pTable.FindField(InputPath + "_Front_X")
                                If fIndex = -1 Then
                                    Dim pNewField As IFieldEdit = New Field
                                    pNewField.Name = InputPath + "_Front_X"
                                    pNewField.Type = esriFieldType.esriFieldTypeDouble
                                    pTable.AddField(pNewField)
                                End If
                                fIndex = pTable.FindField(InputPath + "_Front_Y")
                                If fIndex = -1 Then
                                    Dim pNewField As IFieldEdit = New Field
                                    pNewField.Name = InputPath + "_Front_Y"
                                    pNewField.Type = esriFieldType.esriFieldTypeDouble
                                    pTable.AddField(pNewField)
                                End If
                            End If
                            ' Element 5 is the derived Output_Path parameter declared last in
                            ' ParameterInfo.
                            Dim ouputParam As IGPParameter = paramvalues.Element(5)
                            lTable.Fields = pTable
                            gpUtilities.PackGPValue(clonedValue, ouputParam)
                        End If
                    Case 3
                    Case 4
                    Case 5

                End Select
            Next

            Return pGpMsgs
        Catch
            pGpMsgs.AddError(2, "Error in Validate function: " & Err.Description & "" + vbNewLine)
            Return pGpMsgs
        End Try
    End Function

    ''' <summary>
    ''' Reads each parameter in turn, unpacking values held in variables, and applies defaults to
    ''' empty optional entries before calling the library routine.
    ''' </summary>
    Public Sub Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute
        Try
            cETWizGW = New ETGW_Core
            Dim pParam As IGPParameter

            ' From here on, the local array holds the values passed to this run; the cached
            ' definitions are kept.
            Dim m_pInArgArray As IArray = paramvalues

            Dim ActiveFeature As IFeatureClass = Nothing
            pParam = m_pInArgArray.Element(0)
            pValue = pParam.Value
            ' A parameter value may be a variable rather than a direct value, so it is unpacked
            ' first when the cast succeeds.
            Dim pVariable As IGPVariable = TryCast(pValue, IGPVariable)
            If pVariable IsNot Nothing Then
                pValue = gpUtilities.UnpackGPValue(pValue)
            End If
            Dim queryFilter As IQueryFilter = Nothing
            ' Resolves the layer value to its feature class, which is what the library routine
            ' receives.
            gpUtilities.DecodeFeatureLayer(pValue, ActiveFeature, queryFilter)
            pParam = m_pInArgArray.Element(1)
            pValue = pParam.Value
            pVariable = TryCast(pValue, IGPVariable)
            If pVariable IsNot Nothing Then
                pValue = gpUtilities.UnpackGPValue(pValue)
            End If
            Dim DistLine As Double
            ' An empty distance becomes 0; otherwise the text is converted to Double by Visual
            ' Basic's implicit conversion, and text that is not numeric throws and is reported by
            ' the Catch.
            If Len(pValue.GetAsText) = 0 Then
                DistLine = 0
            Else
                DistLine = pValue.GetAsText
            End If

            pParam = m_pInArgArray.Element(2)
            pValue = pParam.Value
            pVariable = TryCast(pValue, IGPVariable)
            If pVariable IsNot Nothing Then
                pValue = gpUtilities.UnpackGPValue(pValue)
            End If
            Dim location As String = pValue.GetAsText
            ' Falls back to LEFT when no location is chosen, the same default that Validate
            ' applies when naming fields.
            If Len(location) = 0 Then location = "LEFT"

            pParam = m_pInArgArray.Element(3)
            pValue = pParam.Value
            pVariable = TryCast(pValue, IGPVariable)
            If pVariable IsNot Nothing Then
                pValue = gpUtilities.UnpackGPValue(pValue)
            End If
            Dim offset As Integer
            If Len(pValue.GetAsText) = 0 Then
                ' When no offset is given, 2 is used; otherwise the text is converted to Integer.
                offset = 2
            Else
                offset = pValue.GetAsText
            End If

            pParam = m_pInArgArray.Element(4)
            pValue = pParam.Value
            pVariable = TryCast(pValue, IGPVariable)
            If pVariable IsNot Nothing Then
                pValue = gpUtilities.UnpackGPValue(pValue)
            End If

            ' The value is cast to IGPBoolean; if it is not a boolean value the cast throws and
            ' the Catch reports the error.
            Dim MapCoordinates As IGPBoolean = CType(pValue, IGPBoolean)
            Dim bMapCoordinates As Boolean

            bMapCoordinates = MapCoordinates.Value

            Dim sErrorMessage As String = String.Empty

            ' The routine signals failure by returning False and fills sErrorMessage, which is
            ' passed on to the geoprocessing messages.
            Dim bSuccess As Boolean = ETGWFunctions.PolylineCoordinates(ActiveFeature, DistLine, location, bMapCoordinates, offset, sErrorMessage)
            If Not bSuccess Then
                message.AddError(2, "Error in Polyline Coordinates: " + sErrorMessage)
                Exit Sub
            End If

        Catch
            ' Any exception from reading parameters or from the routine is reported as a
            ' geoprocessing error rather than being rethrown.
            message.AddError(2, "Error in Execute function: " & Err.Description)
        End Try
    End Sub

#End Region

End Class
End Namespace
