' Defines a geoprocessing tool that creates a vector grid feature class by handing its parameter
' values to ETGW_Core.VectorGridOrigin. ParameterInfo declares nine parameters in a fixed order,
' and both Validate and Execute read values by position, so the three must stay in step. Validate
' runs the framework's standard checks, then writes an output schema into the first parameter and
' rejects negative values in the later ones. Execute unpacks each value, handles an existing
' output according to the overwrite setting, calls the core routine and reports failures as
' messages. The shared pParamArray is filled lazily by Validate from ParameterInfo, replaced by
' Execute with the runtime values, and cleared in Execute's Finally so the next Validate rebuilds
' it.
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Framework
Imports System.Runtime.InteropServices
Imports etgw_100_92


Namespace RaldeLia
    Public Class LORBEVANVectorGridOrigin
        Implements IGPFunction

        'Class members
        Private pInputGPValue As IGPValue = Nothing
        ''' <summary>
        ''' Holds the parameter definitions during Validate and the runtime values during Execute;
        ''' Nothing between runs.
        ''' </summary>
        Private pParamArray As IArray = Nothing
        ''' <summary>
        ''' Created once in the constructor and used for validating, unpacking, packing, checking
        ''' existence of and deleting values.
        ''' </summary>
        Private pUtil As IGPUtilities = Nothing
        ''' <summary>
        ''' Replaced with a new instance by each IsLicensed and Execute call.
        ''' </summary>
        Dim pCore As ETGW_Core


        Sub New()
            pUtil = New GPUtilities
        End Sub

#Region "IGPFunction Members"

        Public ReadOnly Property DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
            Get
                Return "Vector Grid Origin"
            End Get
        End Property

        Public ReadOnly Property FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
            Get
                ' The returned function name is cast to IName, the type the interface requires.
                Return CType(GetGPFunctionName(65), IName)
            End Get
        End Property

        Public ReadOnly Property HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
            Get
                Return 5080
            End Get
        End Property

        Public ReadOnly Property HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
            Get
                ' The help PDF is expected in a toolspack folder under the directory reported by
                ' My.Application.Info.
                Return My.Application.Info.DirectoryPath & "\toolspack\et_geowizards.pdf"
            End Get
        End Property

        Public ReadOnly Property MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
            Get
                Return "vectorgridorigin_et.xml"
            End Get
        End Property

        Public ReadOnly Property Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
            Get
                Return "VectorGridOrigin_et"
            End Get
        End Property

        Public ReadOnly Property DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
            Get
                Return Nothing
            End Get
        End Property

        Public Function GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
            Return Nothing
        End Function

        ''' <summary>
        ''' Each call creates a fresh ETGW_Core; the tool counts as licensed only when ET_Torbi
        ''' returns 101 for this argument, and any other result gives False.
        ''' </summary>
        Public Function IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
            pCore = New ETGW_Core
            If pCore.ET_Torbi(552988) = 101 Then Return True
            Return False
        End Function

        Public ReadOnly Property ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
            Get
                ' If building any parameter throws, the property returns Nothing rather than a
                ' partial array.
                Try
                    'Set up parameters
                    Dim pParams As IArray = New ESRI.ArcGIS.esriSystem.Array

                    'Output feature class
                    Dim pParam As IGPParameterEdit = New ESRI.ArcGIS.Geoprocessing.GPParameter
                    ' Although labelled as input, this parameter is declared with output
                    ' direction, so its path names a dataset to be created; Validate writes its
                    ' schema and Execute deletes or refuses an existing dataset at that path.
                    With pParam
                        .DataType = New DEFeatureClassType
                        .Value = New DEFeatureClass
                        .Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                        .DisplayName = "Input feature class"
                        .Enabled = True
                        .Name = "Input_feature_class"
                        .ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                    End With
                    pParams.Add(pParam)
                    'Output coordinate system
                    pParam = New ESRI.ArcGIS.Geoprocessing.GPParameter
                    ' Optional; when left empty, Execute uses an unknown coordinate system
                    ' instead.
                    With pParam
                        .DataType = New ESRI.ArcGIS.Geoprocessing.GPSpatialReferenceType
                        .Value = New ESRI.ArcGIS.Geoprocessing.GPSpatialReference
                        .Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                        .DisplayName = "Output coordinate system"
                        .Enabled = True
                        .Name = "Output_coordinate_system"
                        .ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                    End With
                    pParams.Add(pParam)
                    'Geometry type
                    pParam = New ESRI.ArcGIS.Geoprocessing.GPParameter
                    With pParam
                        .DataType = New GPStringType
                        .Value = New GPString
                        .Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                        .DisplayName = "Geometry Type"
                        .Enabled = True
                        .Name = "Geometry_type"
                        .ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                        ' The coded domain limits the string to these two exact, mixed-case codes,
                        ' and both Validate and Execute compare against the same spelling.
                        Dim pDomain As IGPCodedValueDomain = New GPCodedValueDomain
                        pDomain.AddStringCode("POLygon", "POLygon")
                        pDomain.AddStringCode("POINt", "POINt")
                        .Domain = pDomain
                    End With
                    pParams.Add(pParam)
                    'XMIN
                    pParam = New ESRI.ArcGIS.Geoprocessing.GPParameter
                    ' Execute reads the parameters from this one onward as elements 3 to 8 in
                    ' order and passes them positionally to VectorGridOrigin, so reordering them
                    ' changes which value reaches which argument.
                    With pParam
                        .DataType = New ESRI.ArcGIS.Geoprocessing.GPDoubleType
                        .Value = New ESRI.ArcGIS.Geoprocessing.GPDouble
                        .Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                        .DisplayName = "VectorProperty xmin"
                        .Enabled = True
                        .Name = "VectorProperty_xmin"
                        .ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                    End With
                    pParams.Add(pParam)
                    'YMIN
                    pParam = New ESRI.ArcGIS.Geoprocessing.GPParameter
                    With pParam
                        .DataType = New ESRI.ArcGIS.Geoprocessing.GPDoubleType
                        .Value = New ESRI.ArcGIS.Geoprocessing.GPDouble
                        .Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                        .DisplayName = "VectorProperty ymin"
                        .Enabled = True
                        .Name = "VectorProperty_ymin"
                        .ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                    End With
                    pParams.Add(pParam)
                    'NumRows
                    pParam = New ESRI.ArcGIS.Geoprocessing.GPParameter
                    With pParam
                        ' Long values are converted to Integer in Execute.
                        .DataType = New ESRI.ArcGIS.Geoprocessing.GPLongType
                        .Value = New ESRI.ArcGIS.Geoprocessing.GPLong
                        .Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                        .DisplayName = "VectorProperty numrows"
                        .Enabled = True
                        .Name = "VectorProperty_numrows"
                        .ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                    End With
                    pParams.Add(pParam)
                    'NumCols
                    pParam = New ESRI.ArcGIS.Geoprocessing.GPParameter
                    With pParam
                        .DataType = New ESRI.ArcGIS.Geoprocessing.GPLongType
                        .Value = New ESRI.ArcGIS.Geoprocessing.GPLong
                        .Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                        .DisplayName = "VectorProperty numcols"
                        .Enabled = True
                        .Name = "VectorProperty_numcols"
                        .ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                    End With
                    pParams.Add(pParam)
                    'ROTATION
                    pParam = New ESRI.ArcGIS.Geoprocessing.GPParameter
                    With pParam
                        .DataType = New ESRI.ArcGIS.Geoprocessing.GPDoubleType
                        .Value = New ESRI.ArcGIS.Geoprocessing.GPDouble
                        .Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                        .DisplayName = "VectorProperty orient"
                        .Enabled = True
                        .Name = "VectorProperty_orient"
                        .ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                    End With
                    pParams.Add(pParam)
                    'PIXELSIZE
                    pParam = New ESRI.ArcGIS.Geoprocessing.GPParameter
                    ' Optional; when empty, Execute reuses the value of element 7 for this
                    ' argument.
                    With pParam
                        .DataType = New ESRI.ArcGIS.Geoprocessing.GPDoubleType
                        .Value = New ESRI.ArcGIS.Geoprocessing.GPDouble
                        .Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                        .DisplayName = "VectorProperty cellsize"
                        .Enabled = True
                        .Name = "VectorProperty_cellsize"
                        .ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                    End With
                    pParams.Add(pParam)

                    Return pParams
                Catch ex As Exception
                    Return Nothing
                End Try

            End Get
        End Property

        ''' <summary>
        ''' Starts from the framework's InternalValidate messages and then adjusts them per
        ''' parameter, so messages set here sit alongside the standard ones for the same index.
        ''' </summary>
        Public Function Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate
            Dim pMessages As IGPMessages = New GPMessages
            Dim i As Integer
            Try
                '#Checks if pParamArray has been populated with parameter info yet
                If pParamArray Is Nothing Then pParamArray = ParameterInfo

                'Call InternalValidate, which handles the standard validation
                pMessages = pUtil.InternalValidate(pParamArray, paramvalues, updateValues, True, envMgr)

                Dim pTempParam, pTempValueParam As IGPParameter
                Dim pMessage As IGPMessage

                ' Definitions and values are walked together by index, so paramvalues must have at
                ' least as many elements as pParamArray.
                For i = 0 To pParamArray.Count - 1
                    pTempParam = pParamArray.Element(i)
                    pTempValueParam = paramvalues.Element(i)

                    'Unpack GPValue
                    pInputGPValue = pUtil.UnpackGPValue(pTempValueParam)
                    pMessage = pMessages.GetMessage(i)

                    '#If Parameter is empty OK, otherwise keep Checking
                    If pInputGPValue.IsEmpty Then Continue For
                    ' Index 0 gets an output schema, indices 1 to 4 are skipped, and every higher
                    ' index gets a negative check; for example a value of "-3" at index 7 replaces
                    ' that message with an error saying the display name cannot be negative, while
                    ' "0" passes.
                    Select Case i
                        Case 0 'output feature class
                            Dim inputPath As String = pInputGPValue.GetAsText()
                            If inputPath.Contains("=") Then inputPath = StripParameterPrefix(inputPath)
                            Dim wksName As String = GetWorkspaceName(inputPath)
                            'Return if path is Folder variable
                            If wksName = String.Empty Then Continue For
                            ' A new field collection is built here; each FindField check adds its
                            ' field only when the name is absent, so each of GRID_NAME, MINSIZE
                            ' and PIXSIZE appears once.
                            Dim fieldsCls As IFieldsEdit = New Fields
                            Dim fieldIdx As Long = fieldsCls.FindField("GRID_NAME")
                            If fieldIdx = -1 Then
                                Dim NewField As IFieldEdit = New Field
                                NewField.Name = "GRID_NAME"
                                NewField.Type = esriFieldType.esriFieldTypeString
                                fieldsCls.AddField(NewField)
                            End If
                            fieldIdx = fieldsCls.FindField("MINSIZE")
                            If fieldIdx = -1 Then
                                Dim NewField As IFieldEdit = New Field
                                NewField.Name = "MINSIZE"
                                NewField.Type = esriFieldType.esriFieldTypeInteger
                                fieldsCls.AddField(NewField)
                            End If
                            fieldIdx = fieldsCls.FindField("PIXSIZE")
                            If fieldIdx = -1 Then
                                Dim NewField As IFieldEdit = New Field
                                NewField.Name = "PIXSIZE"
                                NewField.Type = esriFieldType.esriFieldTypeDouble
                                fieldsCls.AddField(NewField)
                            End If
                            ' The schema edits are made on a clone of the value, and that edited
                            ' copy is what is packed back into the parameter below.
                            Dim pClone As IClone = CType(pInputGPValue, IClone)
                            Dim pOutGpVal As IGPValue = CType(pClone.Clone, IGPValue)
                            Dim pOutFeatureClass As IDEFeatureClass = CType(pOutGpVal, IDEFeatureClass)
                            Dim pTempValueParam3 As IGPParameter
                            Dim pInputGPVal As IGPValue
                            ' The geometry choice is read from paramvalues element 2 directly;
                            ' text matching neither code leaves the cloned shape type as it was.
                            pTempValueParam3 = paramvalues.Element(2)
                            pInputGPVal = pUtil.UnpackGPValue(pTempValueParam3)
                            Dim geonmType As String = pInputGPVal.GetAsText
                            Select Case geonmType
                                Case "POINt"
                                    pOutFeatureClass.ShapeType = esriGeometryType.esriGeometryPolyline
                                Case "POLygon"
                                    pOutFeatureClass.ShapeType = esriGeometryType.esriGeometryPolygon
                            End Select
                            Dim pOutTable As IDETable = CType(pOutFeatureClass, IDETable)
                            pOutTable.Fields = fieldsCls
                            pOutGpVal = CType(pOutTable, IGPValue)
                            ' Packing the edited copy into the index 0 parameter is what lets the
                            ' framework see the output's shape type and fields before Execute
                            ' runs.
                            pUtil.PackGPValue(pOutGpVal, pTempValueParam)
                        Case 1, 2, 3, 4
                            Continue For
                        ' The text is compared numerically with zero; text that cannot convert
                        ' throws, and the Catch below reports it as ET103.
                        Case Else
                            'Check for negative values
                            If pInputGPValue.GetAsText < 0 Then pMessages.ReplaceError(i, 2, pTempParam.DisplayName & " cannot be negative")
                    End Select
                Next i

                Return pMessages
            Catch ex As Exception
                ' Any exception adds an ET103 error and still returns the messages gathered so
                ' far, so earlier results stay visible.
                pMessages.AddError(2, "A geoprocessing error has occured." & Err.Description & ", Error code: ET103")
                Return pMessages
            End Try
        End Function

        ''' <summary>
        ''' Each parameter is unpacked when it holds a model variable, then read as text and
        ''' converted by VB's implicit conversion, so empty or non-numeric text in a required
        ''' numeric parameter throws and ends in the ET102 handler.
        ''' </summary>
        Public Sub Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute
            Try
                pCore = New ETGW_Core
                ' The runtime values replace any cached definitions; Finally resets the field so a
                ' later Validate reloads ParameterInfo.
                pParamArray = paramvalues
                Dim pParam As IGPParameter = pParamArray.Element(0)
                pInputGPValue = pParam.Value
                Dim pVariable As IGPVariable = TryCast(pInputGPValue, IGPVariable)
                If Not pVariable Is Nothing Then
                    pInputGPValue = pUtil.UnpackGPValue(pInputGPValue)
                End If
                Dim inputPath As String = pInputGPValue.GetAsText()
                Dim pSettings As IGeoProcessorSettings = CType(envMgr, IGeoProcessorSettings)
                ' An existing output is deleted with a warning when overwriting is enabled;
                ' otherwise an error is added and Execute stops before any grid work.
                If pUtil.Exists(pInputGPValue) Then
                    If pSettings.OverwriteOutput Then
                        message.AddWarning(inputPath & " already exists and will be overwritten")
                        pUtil.Delete(pInputGPValue)
                    Else
                        message.AddError(2, inputPath & " already exists")
                        ' Leaving here still runs the Finally block, so pParamArray is cleared on
                        ' this path too.
                        Exit Sub
                    End If
                End If

                'Get ouput coordinate system parameter
                pParam = pParamArray.Element(1)
                pInputGPValue = pParam.Value
                If TypeOf pInputGPValue Is IGPVariable Then
                    pInputGPValue = pUtil.UnpackGPValue(pInputGPValue)
                End If
                Dim pSpatialRef As ISpatialReference
                If pInputGPValue.IsEmpty = True Then
                    '#If Output Coordinate System is Empty then use the UnknownCoordinateSystem
                    pSpatialRef = New UnknownCoordinateSystem
                Else
                    Dim pGPSpatialRef As IGPSpatialReference = CType(pInputGPValue, IGPSpatialReference)
                    pSpatialRef = pGPSpatialRef.SpatialReference
                End If
                '----------------------------------------
                'geometry type
                pParam = pParamArray.Element(2)
                pInputGPValue = pParam.Value
                Dim pVariable2 As IGPVariable = TryCast(pInputGPValue, IGPVariable)
                If Not pVariable2 Is Nothing Then
                    pInputGPValue = pUtil.UnpackGPValue(pInputGPValue)
                End If
                Dim geonmType As String = pInputGPValue.GetAsText
                ' Any other text, including an empty value, falls back to POLygon.
                If geonmType = "POLygon" Or geonmType = "POINt" Then
                Else
                    geonmType = "POLygon"

                End If

                'InternCellSize
                pParam = pParamArray.Element(3)
                pInputGPValue = pParam.Value
                Dim pVariable3 As IGPVariable = TryCast(pInputGPValue, IGPVariable)
                If Not pVariable3 Is Nothing Then
                    pInputGPValue = pUtil.UnpackGPValue(pInputGPValue)
                End If
                Dim InternCellSize As Double = pInputGPValue.GetAsText

                '#Get VectorProperty_xmin parameter
                pParam = pParamArray.Element(4)
                pInputGPValue = pParam.Value
                If TypeOf pInputGPValue Is IGPVariable Then
                    pInputGPValue = pUtil.UnpackGPValue(pInputGPValue)
                End If
                Dim XFirstCenter As Double = pInputGPValue.GetAsText

                pParam = pParamArray.Element(5)
                pInputGPValue = pParam.Value
                Dim pVariable4 As IGPVariable = TryCast(pInputGPValue, IGPVariable)
                If Not pVariable4 Is Nothing Then
                    pInputGPValue = pUtil.UnpackGPValue(pInputGPValue)
                End If
                Dim numrows As Integer = pInputGPValue.GetAsText

                pParam = pParamArray.Element(6)
                pInputGPValue = pParam.Value
                Dim pVariable5 As IGPVariable = TryCast(pInputGPValue, IGPVariable)
                If Not pVariable5 Is Nothing Then
                    pInputGPValue = pUtil.UnpackGPValue(pInputGPValue)
                End If
                Dim numcols As Integer = pInputGPValue.GetAsText
                '-----------------------------------------

                '#Get VectorProperty_xll parameter
                pParam = pParamArray.Element(7)
                pInputGPValue = pParam.Value
                Dim pVariable6 As IGPVariable = TryCast(pInputGPValue, IGPVariable)
                If Not pVariable6 Is Nothing Then
                    pInputGPValue = pUtil.UnpackGPValue(pInputGPValue)
                End If
                Dim xll As Double = pInputGPValue.GetAsText

                '#Get VectorProperty_yll parameter
                pParam = pParamArray.Element(8)
                pInputGPValue = pParam.Value
                Dim pVariable7 As IGPVariable = TryCast(pInputGPValue, IGPVariable)
                If Not pVariable7 Is Nothing Then
                    pInputGPValue = pUtil.UnpackGPValue(pInputGPValue)
                End If
                ' If element 8 is empty, element 7's value is reused; for example an element 7 of
                ' 25 and an empty element 8 pass 25 for both xll and yll.
                Dim yll As Double
                If Not pInputGPValue.IsEmpty Then
                    yll = pInputGPValue.GetAsText
                Else
                    yll = xll
                End If

                Dim CenterPoint As String = String.Empty
                ' Arguments are positional, in the order elements 0 to 8 were read; CenterPoint
                ' starts empty and its text after the call is appended to the failure message.
                Dim resultParam As IFeatureClass = pCore.VectorGridOrigin(inputPath, pSpatialRef, geonmType, InternCellSize, XFirstCenter, numrows, numcols, xll, yll, CenterPoint)
                ' A Nothing result is reported as ET102 and no further work is done.
                If resultParam Is Nothing Then

                    message.AddError(2, "A geoprocessing error has occured in this command, Error code: ET102" & CenterPoint)
                    Exit Sub

                End If

            Catch ex As Exception
                ' Err.Description carries the exception's message inside the Catch, so the
                ' reported error includes the cause.
                message.AddError(2, "A geoprocessing error has occured in this command, Error code: ET102" & Err.Description)
            Finally
                ' Runs on success, on both early exits and after any exception.
                pParamArray = Nothing
            End Try

        End Sub


#End Region

    End Class
End Namespace
