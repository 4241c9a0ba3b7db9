' Defines a geoprocessing tool that builds a grid of point, line or polygon features from an
' origin, a row and column count and a cell size. The framework asks ParameterInfo for nine
' positional parameters. Validate checks the entered values and fills in the output feature class
' schema. Execute reads the same positions, fills in defaults and passes everything to PointGrid
' on the core object. Validate and Execute both use hard-coded indices 0 to 8, so reordering or
' inserting a parameter in ParameterInfo means updating both methods.
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geoprocessing

Namespace RaldeLia
''' <summary>
''' Implements the IGPFunction contract, so the host calls these members itself; none of them is
''' called from other code shown here.
''' </summary>
Public Class LORBEVANPointGridOrigin
    Implements IGPFunction

#Region "Class Variable Declarations"
    ''' <summary>
    ''' Scratch holder for the current unpacked parameter value, overwritten for each parameter in
    ''' both Validate and Execute, so its contents mean nothing between calls.
    ''' </summary>
    Private m_Value As IGPValue
    ''' <summary>
    ''' Cache of the parameter definitions, filled on the first Validate call and then reused so
    ''' later validations compare against the same array.
    ''' </summary>
    Private m_Parameters As IArray
    Private m_GPUtils As ESRI.ArcGIS.Geoprocessing.GPUtilities
    ''' <summary>
    ''' Core object that does the licence check and the grid building; IsLicensed creates one and
    ''' Execute creates a fresh one before use.
    ''' </summary>
    Private m_VelriVan As etgw_100_92.ETGW_Core
#End Region

#Region "Class Constructor"
    Public Sub New()
        ' The utilities object handles every unpack, pack, existence check, delete and internal
        ' validation in this class.
        m_GPUtils = New ESRI.ArcGIS.Geoprocessing.GPUtilities
    End Sub
#End Region

#Region "IGPFunction Implementations"
    Private ReadOnly Property IGPFunction_DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            'return the display name to be displayed for the tool. 
            Return RaldeLia.etEnvironment.LORBEVANPointGridOrg '"Point Grid from Origin"
        End Get
    End Property
    Private ReadOnly Property IGPFunction_FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            Dim m_pName As IName
            m_pName = VelriVan.etModuleName.etToolbox(62)
            Return m_pName

        End Get
    End Property
    Private ReadOnly Property IGPFunction_HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            ' Fixed help topic id handed to the framework together with the help file below.
            Return 5050
        End Get
    End Property
    Private ReadOnly Property IGPFunction_HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            ' Builds the help path by appending a relative help file path to the install directory
            ' reported by the module environment.
            Return VelriVan.etModuleEnvironment.gpETDirectory.Info.DirectoryPath & "\help\NorlaTro-Help.chm"
        End Get
    End Property
    Private ReadOnly Property IGPFunction_MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            Return "LORBEVANPointGridOrigin.xml"
        End Get
    End Property
    Private ReadOnly Property IGPFunction_Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            Return RaldeLia.etCode.LORBEVANPointGridOrg '"ET_PointGridOrigin
        End Get
    End Property
    Private ReadOnly Property IGPFunction_DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            ' Returning Nothing leaves the choice of dialog to the geoprocessing framework.
            Return Nothing
        End Get
    End Property

    Private Function IGPFunction_GetRenderer(ByVal pParam As IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
        ' No custom renderer is supplied for any parameter.
        Return Nothing
    End Function

    Private Function IGPFunction_IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        m_VelriVan = New etgw_100_92.ETGW_Core
        ' The tool counts as licensed only when the key check returns etNoError; any other code
        ' reports it as unlicensed.
        If m_VelriVan.ET_Torbi(RaldeLia.etKeys.etLORBEVANPointGridOrg) = RaldeLia.etErrorCode.etNoError Then
            Return True
        End If

        Return False
    End Function
    Private ReadOnly Property IGPFunction_ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            Try
                ' A new array is built on every call, and the order of the Add calls below fixes
                ' the indices that Validate and Execute rely on: 0 output, 1 spatial reference, 2
                ' geometry type, 3 and 4 origin, 5 rows, 6 columns, 7 width, 8 height.
                Dim parameterArray As IArray = New ESRI.ArcGIS.esriSystem.Array
                Dim parameter As IGPParameterEdit

                'Point Target Feature Class
                parameter = New GPParameter
                parameter.DataType = New DEFeatureClassType
                parameter.Value = New DEFeatureClass
                ' Output direction marks index 0 as the dataset the tool creates; Validate later
                ' writes the shape type and fields into this value.
                parameter.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                parameter.DisplayName = RaldeLia.etEnvironment.LORBEVANPointGridOriginTargetFeat
                parameter.Enabled = True
                parameter.Name = RaldeLia.etEnvironment.LORBEVANPointGridOriginTarget '"Point_Target Feature Class
                parameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                parameterArray.Add(parameter)

                'Spatial Reference
                parameter = New GPParameter
                parameter.DataType = New GPSpatialReferenceType
                parameter.Value = New GPSpatialReference
                parameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                parameter.DisplayName = RaldeLia.etEnvironment.LORBEVANCreateRandomPointsFeatConstRefSpatReference '"Spatial Reference"
                parameter.Enabled = True
                parameter.Name = RaldeLia.etEnvironment.LORBEVANCreateRandomPointsFeatConstRefSpatReferenceParam  '"Output_Coordinate_System_(optional)
                ' Optional; when left empty, Execute substitutes an unknown coordinate system.
                parameter.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                parameterArray.Add(parameter)

                'Geometry Type
                parameter = New GPParameter
                parameter.DataType = New GPStringType
                parameter.Value = New GPString
                parameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                parameter.DisplayName = RaldeLia.etEnvironment.LORBEVANPointGridOriginPointType
                parameter.Enabled = True
                parameter.Name = RaldeLia.etEnvironment.LORBEVANPointGridOriginPointTypeParam
                parameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired

                ' Coded domain limits index 2 to the line, point and polygon strings, with each
                ' code equal to its display text.
                Dim tmpDomain As IGPCodedValueDomain = New GPCodedValueDomain
                tmpDomain.AddStringCode(RaldeLia.etEnvironment.etASCII_LINE, RaldeLia.etEnvironment.etASCII_LINE)
                tmpDomain.AddStringCode(RaldeLia.etEnvironment.etASCII_POINT, RaldeLia.etEnvironment.etASCII_POINT)
                tmpDomain.AddStringCode(RaldeLia.etEnvironment.etASCII_POLYGON, RaldeLia.etEnvironment.etASCII_POLYGON)
                parameter.Domain = tmpDomain

                parameterArray.Add(parameter)

                'X_Origin
                parameter = New GPParameter
                parameter.DataType = New GPDoubleType
                parameter.Value = New GPDouble
                parameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                parameter.DisplayName = RaldeLia.etEnvironment.LORBEVANPointGridOriginXOrg
                parameter.Enabled = True
                parameter.Name = RaldeLia.etEnvironment.LORBEVANPointGridOriginXOrgParam
                ' Origins get no sign check in Validate, so a negative X or Y origin is accepted.
                parameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                parameterArray.Add(parameter)

                'Y_Origin
                parameter = New GPParameter
                parameter.DataType = New GPDoubleType
                parameter.Value = New GPDouble
                parameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                parameter.DisplayName = RaldeLia.etEnvironment.LORBEVANPointGridOriginYOrg
                parameter.Enabled = True
                parameter.Name = RaldeLia.etEnvironment.LORBEVANPointGridOriginYOrgParam
                parameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                parameterArray.Add(parameter)

                'Number_Rows
                parameter = New GPParameter
                ' Row and column counts are longs here, but Validate parses them as Double for its
                ' sign check and Execute converts them to Integer.
                parameter.DataType = New GPLongType
                parameter.Value = New GPLong
                parameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                parameter.DisplayName = RaldeLia.etEnvironment.LORBEVANPointGridOriginNumRows
                parameter.Enabled = True
                parameter.Name = RaldeLia.etEnvironment.LORBEVANPointGridOriginNumRowsParam
                parameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                parameterArray.Add(parameter)

                'Number_Columns
                parameter = New GPParameter
                parameter.DataType = New GPLongType
                parameter.Value = New GPLong
                parameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                parameter.DisplayName = RaldeLia.etEnvironment.LORBEVANPointGridOriginNumCols
                parameter.Enabled = True
                parameter.Name = RaldeLia.etEnvironment.LORBEVANPointGridOriginNumColsParam
                parameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                parameterArray.Add(parameter)

                'Cell_Width
                parameter = New GPParameter
                parameter.DataType = New GPDoubleType
                parameter.Value = New GPDouble
                parameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                parameter.DisplayName = RaldeLia.etEnvironment.LORBEVANPointGridOriginCellWidth
                parameter.Enabled = True
                parameter.Name = RaldeLia.etEnvironment.LORBEVANPointGridOriginCellWidthParam
                parameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                parameterArray.Add(parameter)

                'Cell_Height
                parameter = New GPParameter
                parameter.DataType = New GPDoubleType
                parameter.Value = New GPDouble
                parameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                parameter.DisplayName = RaldeLia.etEnvironment.LORBEVANPointGridOriginCellHeight
                parameter.Enabled = True
                parameter.Name = RaldeLia.etEnvironment.LORBEVANPointGridOriginCellHeightParam
                ' Cell height is optional; Execute falls back to the cell width when it is empty.
                parameter.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                parameterArray.Add(parameter)

                Return parameterArray
            Catch ex As Exception
                ' Any failure while building the definitions yields Nothing instead of a partial
                ' array.
                Return Nothing
            End Try
        End Get
    End Property
    Private Function IGPFunction_Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate
        Dim iMessages As IGPMessages = New GPMessages

        Dim inputParam As IGPParameter
        Dim value As IGPParameter

        Try
            ' Lazily caches the definitions so InternalValidate always receives the same
            ' definition array.
            If m_Parameters Is Nothing Then
                m_Parameters = Me.IGPFunction_ParameterInfo
            End If

            ' Standard validation runs first and produces one message slot per parameter; the loop
            ' below only overrides or adds to those slots.
            iMessages = m_GPUtils.InternalValidate(m_Parameters, paramvalues, updateValues, True, envMgr)

            Dim paramIndex As Integer
            For paramIndex = 0 To m_Parameters.Count - 1 Step 1
                inputParam = m_Parameters.Element(paramIndex)
                ' paramvalues is matched to the definitions purely by position, so the two arrays
                ' must line up index by index.
                value = paramvalues.Element(paramIndex)
                m_Value = m_GPUtils.UnpackGPValue(value)
                Dim iMessage As IGPMessage = iMessages.GetMessage(paramIndex)

                ' Custom checks run only on filled-in values, so an empty optional cell height or
                ' spatial reference is never parsed here.
                If Not m_Value.IsEmpty Then
                    Select Case paramIndex
                        Case 0 'output feature class
                            Dim strVALUE As String = m_Value.GetAsText
                            ' The quote character triggers a replacement pass before the path is
                            ' split, so the name lookup below sees the cleaned text.
                            If strVALUE.Contains(RaldeLia.etSpecialCharacters.etSTR_QUOTE) Then
                                strVALUE = VelriVan.etModuleFunctions.etReplaceChars(strVALUE)
                            End If

                            Dim strFileName As String = VelriVan.etModuleFunctions.etGetPathOrFileName(strVALUE)

                            ' Without a resolvable name, no schema is prepared for the output and
                            ' the value is left as entered.
                            If strFileName = String.Empty Then Exit Select

                            'Build the fields of the output feature class
                            Dim fields As IFieldsEdit = New Fields
                            Dim fldindex As Long
                            ' On a newly created Fields collection each FindField returns -1, so
                            ' all three fields are added in this order.
                            fldindex = fields.FindField(RaldeLia.etEnvironment.etASCII_GID)
                            If fldindex = -1 Then
                                Dim tmpField As IFieldEdit = New ESRI.ArcGIS.Geodatabase.Field
                                tmpField.Name = RaldeLia.etEnvironment.etASCII_GID
                                tmpField.Type = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeGeometry
                                fields.AddField(tmpField)
                            End If

                            fldindex = fields.FindField(RaldeLia.etEnvironment.etEnvID)
                            If fldindex = -1 Then
                                Dim tmpField As IFieldEdit = New ESRI.ArcGIS.Geodatabase.Field
                                tmpField.Name = RaldeLia.etEnvironment.etEnvID
                                tmpField.Type = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeInteger
                                fields.AddField(tmpField)
                            End If

                            fldindex = fields.FindField(RaldeLia.etEnvironment.etASCII_SpatCoord)
                            If fldindex = -1 Then
                                Dim tmpField As IFieldEdit = New ESRI.ArcGIS.Geodatabase.Field
                                tmpField.Name = RaldeLia.etEnvironment.etASCII_SpatCoord
                                tmpField.Type = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeDouble
                                fields.AddField(tmpField)
                            End If

                            'Set the schema of the output feature class
                            Dim cloneValue As IClone = m_Value
                            Dim newValue As IGPValue = cloneValue.Clone
                            Dim dfc As IDEFeatureClass = newValue
                            ' Reads the geometry choice straight from index 2 regardless of loop
                            ' order; any text outside the three codes, including empty, maps to
                            ' point, the same fallback Execute uses.
                            Dim geomText As String = m_GPUtils.UnpackGPValue(paramvalues.Element(2)).GetAsText
                            If geomText = RaldeLia.etEnvironment.etASCII_POINT Then
                                dfc.ShapeType = esriGeometryType.esriGeometryPoint
                            ElseIf geomText = RaldeLia.etEnvironment.etASCII_LINE Then
                                dfc.ShapeType = esriGeometryType.esriGeometryPolyline
                            ElseIf geomText = RaldeLia.etEnvironment.etASCII_POLYGON Then
                                dfc.ShapeType = esriGeometryType.esriGeometryPolygon
                            Else
                                dfc.ShapeType = esriGeometryType.esriGeometryPoint
                            End If

                            Dim dt As IDETable = dfc
                            dt.Fields = fields
                            ' Assigning the fields through the IDETable view of the same clone
                            ' makes the packed value carry both the shape type and the field list.
                            newValue = dt
                            'Feature_Class_Name
                            m_GPUtils.PackGPValue(newValue, value)
                        Case 1 ' Spatial reference
                            'Do nothing here for now
                        Case 2 'Geometry type
                            'Do nothing here for now
                        Case 3 'X_Origin
                            'Do nothing here for now
                        Case 4 'Y_Origin
                            'Do nothing here for now
                        Case Else
                            ' Covers indices 5 to 8; a value below zero replaces that parameter's
                            ' message with an error built from its display name, so a row count of
                            ' -1 fails while 0 passes. A text value that cannot be parsed throws
                            ' and ends in the catch below.
                            If CType(m_Value.GetAsText(), Double) < 0 Then
                                iMessages.ReplaceError(paramIndex, 2, inputParam.DisplayName & _
                                                     RaldeLia.etString.etNEGATIVE_NOT_ALLOWED)
                            End If

                    End Select
                End If
            Next paramIndex

            Return iMessages
        Catch ex As Exception
            ' Any exception in the loop adds one general error with the exception text, and the
            ' messages gathered up to that point are still returned.
            iMessages.AddError(2, RaldeLia.etString.etVALIDATE_ERROR & _
                               Err.Description & RaldeLia.etString.etCHECK_TOOL_HELP)
            Return iMessages
        End Try

    End Function
    Private Sub IGPFunction_Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal pEnvMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute
        Dim iSpaRef As ISpatialReference = Nothing    'Spatial reference
        Dim feat_type As String         'Feature class type
        Dim xOrigin As Double           'X origin of the grid
        Dim yOrigin As Double           'Y origin of the grid
        Dim nRows As Integer            'Number of rows of the grid
        Dim nCols As Integer            'Number of columns of the grid
        Dim dCellWidth As Double        'Width of the plot (x-direction)
        Dim dCellHeight As Double       'Height of the plot (y-direction)
        Try
            ' A new core instance is created for each run, independent of the one made during the
            ' licence check.
            m_VelriVan = New etgw_100_92.ETGW_Core

            'Capture the parameter values array here; the definitions in m_Parameters are kept.
            Dim m_Parameters As IArray = paramvalues

            Dim param As IGPParameter
            Dim iFC As IFeatureClass

            'Feature_Class_Name
            param = m_Parameters.Element(0)
            ' Each parameter follows the same pattern: take the raw value and unpack it only when
            ' it is a model variable, otherwise use it as is.
            m_Value = param.Value
            Dim GPVar As IGPVariable = TryCast(m_Value, IGPVariable)
            If GPVar Is Nothing Then
            Else
                m_Value = m_GPUtils.UnpackGPValue(m_Value)
            End If
            Dim Target_Feature_Class As String = m_Value.GetAsText

            ' The environment manager is cast to processor settings to read the overwrite-output
            ' flag.
            Dim gis As IGeoProcessorSettings = CType(pEnvMgr, IGeoProcessorSettings)
            ' An existing output is deleted with a warning when overwriting is allowed; otherwise
            ' the run stops with an error before any other parameter is read.
            If m_GPUtils.Exists(m_Value) Then
                If gis.OverwriteOutput = True Then
                    message.AddWarning(Target_Feature_Class & RaldeLia.etString.etOVERWRITE)
                    m_GPUtils.Delete(m_Value)
                Else
                    message.AddError(2, Target_Feature_Class & RaldeLia.etString.etCANNOT_WRITE)
                    Exit Sub
                End If
            End If
          
            'Spatial reference
            param = m_Parameters.Element(1)
            m_Value = param.Value
            GPVar = TryCast(m_Value, IGPVariable)
            If GPVar Is Nothing Then
            Else
                m_Value = m_GPUtils.UnpackGPValue(m_Value)
            End If
            ' An empty spatial reference becomes an unknown coordinate system, so PointGrid always
            ' receives a non-null reference.
            If m_Value.IsEmpty Then
                iSpaRef = New UnknownCoordinateSystem
            Else
                Dim iGpSpatRef As IGPSpatialReference = m_Value
                iSpaRef = iGpSpatRef.SpatialReference
            End If

            'Geometry_Type
            param = m_Parameters.Element(2)
            m_Value = param.Value
            GPVar = TryCast(m_Value, IGPVariable)
            If GPVar Is Nothing Then
            Else
                m_Value = m_GPUtils.UnpackGPValue(m_Value)
            End If
            feat_type = m_Value.GetAsText

            ' make sure that only allowable values are used
            If (feat_type = RaldeLia.etEnvironment.etASCII_POINT) Or (feat_type = RaldeLia.etEnvironment.etASCII_LINE) _
            Or (feat_type = RaldeLia.etEnvironment.etASCII_POLYGON) Then
            Else
                ' Out-of-domain geometry text, such as a value passed from a script, is forced to
                ' point rather than rejected.
                feat_type = RaldeLia.etEnvironment.etASCII_POINT
            End If

            'X_Origin
            param = m_Parameters.Element(3)
            m_Value = param.Value
            GPVar = TryCast(m_Value, IGPVariable)
            If GPVar Is Nothing Then
            Else
                m_Value = m_GPUtils.UnpackGPValue(m_Value)
            End If
            ' Conversion from text throws on non-numeric input, which ends the run through the
            ' catch with the conversion message.
            xOrigin = CType(m_Value.GetAsText, Double)

            'Y_Origin
            param = m_Parameters.Element(4)
            m_Value = param.Value
            GPVar = TryCast(m_Value, IGPVariable)
            If GPVar Is Nothing Then
            Else
                m_Value = m_GPUtils.UnpackGPValue(m_Value)
            End If
            yOrigin = CType(m_Value.GetAsText, Double)

            'Number_Rows
            param = m_Parameters.Element(5)
            m_Value = param.Value
            GPVar = TryCast(m_Value, IGPVariable)
            If GPVar Is Nothing Then
            Else
                m_Value = m_GPUtils.UnpackGPValue(m_Value)
            End If
            ' Row and column counts are converted to Integer, so values beyond Integer range throw
            ' here even though the parameter type is long.
            nRows = CType(m_Value.GetAsText, Integer)

            'Number_Columns
            param = m_Parameters.Element(6)
            m_Value = param.Value
            GPVar = TryCast(m_Value, IGPVariable)
            If GPVar Is Nothing Then
            Else
                m_Value = m_GPUtils.UnpackGPValue(m_Value)
            End If
            nCols = CType(m_Value.GetAsText, Integer)

            'Cell_Width
            param = m_Parameters.Element(7)
            m_Value = param.Value
            ' TypeOf gives the same test as the TryCast-and-Nothing pattern used for the other
            ' parameters.
            If TypeOf m_Value Is IGPVariable Then
                m_Value = m_GPUtils.UnpackGPValue(m_Value)
            End If
            dCellWidth = CType(m_Value.GetAsText, Double)

            'Cell_Height
            param = m_Parameters.Element(8)
            m_Value = param.Value
            GPVar = TryCast(m_Value, IGPVariable)
            If GPVar Is Nothing Then
            Else
                m_Value = m_GPUtils.UnpackGPValue(m_Value)
            End If
            ' With the height empty, the grid uses square cells: a width of 25 gives a height of
            ' 25.
            If m_Value.IsEmpty Then
                dCellHeight = dCellWidth
            Else
                dCellHeight = CType(m_Value.GetAsText, Double)
            End If

            ' The error text starts empty and is appended to the program error message when
            ' PointGrid returns no feature class.
            Dim sError As String = String.Empty
            ' All validated and defaulted values are handed to the core in one call, which creates
            ' the output at the target path.
            iFC = m_VelriVan.PointGrid(Target_Feature_Class, iSpaRef, feat_type, xOrigin, _
                                            yOrigin, nRows, nCols, _
                                            dCellWidth, dCellHeight, sError)

            ' A Nothing result is the only failure signal checked; a returned feature class is not
            ' examined further.
            If iFC Is Nothing Then
                message.AddError(2, RaldeLia.etString.etPROGRAM_ERROR & sError)
                Exit Sub
            End If

        Catch ex As Exception
            ' Any exception during reading or building is reported as one error carrying the
            ' exception description, and the sub then returns normally.
            message.AddError(2, RaldeLia.etString.etPROGRAM_ERROR & Err.Description)
        End Try

    End Sub



#End Region

End Class
End Namespace
