' Implements a geoprocessing tool that takes a polyline layer, an output feature class, a distance
' with its unit and an optional threshold, and hands them to the VelriVan9 core to build point
' features. ParameterInfo defines the five parameters in a fixed order, and Validate and Execute
' both read the values purely by index 0 to 4, so that order must stay in step across all three.
' Validate checks the values and rewrites the output parameter's schema into a point feature class
' with extra fields. Execute unpacks the values, handles an existing output, clamps the threshold
' and calls PointsAlongPolylines. m_Pvalue is reused as scratch by both methods, and pEtgw is
' created fresh in IsLicensed and again in Execute.
Imports System.Runtime.InteropServices
Imports System.Reflection
Imports System.IO
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Windows.Forms
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing
Imports ET = NorlaTro.EtFunctions
Imports ETCustSection = NorlaTro.ET_ConfigFileHandler
Imports ETAuth = VelriVan9.Authorization
Imports ETGW = VelriVan9
Imports ETAddIn = VelriVan9.ET_Addin
Imports ETStrings = NorlaTro.EtStrings
Imports etgw_100_92

Namespace RaldeLia
Public Class LORBEVANPointsAlongPolylines : Implements IGPFunction
    ' GP Function Members

    Private m_Pvalue As IGPValue
    ''' <summary>
    ''' Cached parameter definitions, filled lazily by Validate on its first call and reused
    ''' afterwards; Execute declares a local of the same name instead of using it.
    ''' </summary>
    Dim m_ParamArray As IArray
    Dim m_GPUtilities As GPUtilities
    Dim pEtgw As ETGW_Core

#Region "Constructors"

    Public Sub New()
        m_GPUtilities = New GPUtilities
    End Sub

#End Region

#Region "IGPFunction Implementation"

    Private ReadOnly Property IGPFunction_DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            Return "Haltepunkte entlang von Richtungsänderungen"
        End Get
    End Property

    Private ReadOnly Property IGPFunction_FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            ' The function name object comes from the shared function factory, so the tool is
            ' identified through that factory rather than by the Name string alone.
            Return CType(ETGW.LORBEVANFunctionFactory.GetFunctionName(99), IName)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            Return 6290
        End Get
    End Property

    Private ReadOnly Property IGPFunction_HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            ' The help file is resolved relative to the add-in's install directory, so it follows
            ' wherever the add-in is deployed.
            Return ETGW.Globals.g_Addin.Info.DirectoryPath & "\Help\VelriVan.chm"
        End Get
    End Property

    Private ReadOnly Property IGPFunction_MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            Return "wd_etc_polyline_punktfeatures.xml"
        End Get
    End Property

    Private ReadOnly Property IGPFunction_Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            Return "PointsAlongPolyline"
        End Get
    End Property

    Private ReadOnly Property IGPFunction_DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            ' Returning Nothing supplies no custom dialog class for the tool.
            Return Nothing
        End Get
    End Property

    Private Function IGPFunction_GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
        Return Nothing
    End Function

    Private Function IGPFunction_IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        ' A new core instance is created on every licence query, and this also sets the field that
        ' Execute later replaces.
        pEtgw = New ETGW_CoreClass
        With pEtgw
            ' The tool counts as licensed only when this call returns exactly 101; any other
            ' return value disables it.
            If .ET_Torbi(552988) = 101 Then
                Return True
            Else
                Return False
            End If
        End With
    End Function

    Private ReadOnly Property IGPFunction_ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            Try
                ' Parameters are added in the order polylines, output, distance, unit, threshold,
                ' which becomes element indexes 0 to 4 for Validate and Execute.
                Dim [ParamArray] As IArray = New Array
                Dim pParam As IGPParameterEdit

                Dim fcDomain As IGPFeatureClassDomain
                ' Get Input Features
                pParam = New GPParameter
                fcDomain = New GPFeatureClassDomain
                ' The domain limits the input to polyline feature layers, so point or polygon
                ' layers are rejected by the standard validation.
                fcDomain.AddType(esriGeometryType.esriGeometryPolyline)
                pParam.DataType = New GPFeatureLayerType
                pParam.Domain = fcDomain
                pParam.Value = New GPFeatureLayer
                pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParam.DisplayName = "Eingabe Polylines"
                pParam.Name = "in_Polylines"
                pParam.Enabled = True
                pParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                [ParamArray].Add(pParam)

                '' Out features
                pParam = New GPParameter
                pParam.DataType = New ESRI.ArcGIS.Geodatabase.DEFeatureClassType
                ' The output starts as an empty DEFeatureClass; Validate later replaces its shape
                ' type and fields.
                pParam.Value = New ESRI.ArcGIS.Geodatabase.DEFeatureClass
                pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                pParam.DisplayName = "Ausgabefeature"
                pParam.Enabled = True
                pParam.Name = "out_features"
                pParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                [ParamArray].Add(pParam)

                '' Distance
                pParam = New GPParameter
                pParam.DataType = New GPDoubleType
                pParam.Value = New GPDouble
                pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParam.DisplayName = "Abstand"
                pParam.Enabled = True
                pParam.Name = "in_distance"
                pParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                [ParamArray].Add(pParam)

                ''Distance Unit
                pParam = New GPParameter
                pParam.DataType = New GPStringType
                pParam.Value = New GPString
                pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParam.DisplayName = "Abstandseinheit"
                pParam.Enabled = True
                pParam.Name = "in_distance_unit"
                pParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired


                ' The coded value domain limits the unit to these three strings, and Execute
                ' passes the chosen text unchanged to the core.
                Dim cvDomain As IGPCodedValueDomain
                cvDomain = New GPCodedValueDomain
                cvDomain.AddStringCode("METERS", "METERS")
                cvDomain.AddStringCode("KILOMETERS", "KILOMETERS")
                cvDomain.AddStringCode("FEET", "FEET")
                pParam.Domain = cvDomain

                [ParamArray].Add(pParam)

                '' Threshold
                pParam = New GPParameter
                pParam.DataType = New GPDoubleType
                pParam.Value = New GPDouble
                pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParam.DisplayName = "Schwellwert (0-1)"
                pParam.Enabled = True
                pParam.Name = "in_angle"
                ' Only the threshold is optional; Execute turns an empty, non-numeric or
                ' out-of-range value into a number between 0 and 1.
                pParam.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                [ParamArray].Add(pParam)

                Return [ParamArray]

            Catch
                ' Any failure while building the definitions yields Nothing instead of a partial
                ' array.
                Return Nothing
            End Try

        End Get

    End Property

    Private Function IGPFunction_Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate
        Dim pMessages As IGPMessages = New GPMessages
        Dim pEveryParam As IGPParameter
        Dim pParam As IGPParameter
        Dim sMsg As String = String.Empty

        Try
            'Returns the warnings and errors associated with the given paramvalues and, optionally, any errors associated with the current arguments.
            If m_ParamArray Is Nothing Then
                m_ParamArray = Me.IGPFunction_ParameterInfo
            End If
            ' The framework's standard checks run first; the loop below then replaces messages per
            ' index through ReplaceError instead of adding new ones.
            pMessages = m_GPUtilities.InternalValidate(m_ParamArray, paramvalues, updateValues, True, envMgr)

            For idx As Integer = 0 To m_ParamArray.Count - 1
                pEveryParam = CType(m_ParamArray.Element(idx), IGPParameter)
                ' paramvalues is assumed to line up index for index with the definitions in
                ' m_ParamArray.
                pParam = CType(paramvalues.Element(idx), IGPParameter)
                m_Pvalue = m_GPUtilities.UnpackGPValue(pParam)
                Dim pGPMessage As IGPMessage = pMessages.GetMessage(idx)

                ' Empty values are skipped, so for a required but empty parameter only the message
                ' from InternalValidate applies.
                If Not m_Pvalue.IsEmpty Then
                    Select Case idx
                        Case 0
                            If m_GPUtilities.Exists(m_Pvalue) Then
                                Dim checkPath As String = m_Pvalue.GetAsText
                                ' When the input path text contains a double quote, it is passed
                                ' through ETStrings.RemoveHyphens and the result is written back
                                ' into the value. This only happens when the input exists.
                                If checkPath.Contains("""") Then
                                    checkPath = ETStrings.RemoveHyphens(checkPath)
                                    m_Pvalue.SetAsText(checkPath)
                                End If
                            End If
                        Case 1
                            Dim newPath As String = m_Pvalue.GetAsText
                            'Check if we are dealing with a LayerName
                            If newPath.Contains("""") Then
                                ' Here the cleaned text is used only to extract the file name; the
                                ' output value itself keeps its original text.
                                newPath = ETStrings.RemoveHyphens(newPath)
                            End If
                            Dim oFileName As String = ETStrings.GetFileFromPath(newPath)
                            ' Without a file name in the path, no schema is built and validation
                            ' continues with the next index.
                            If oFileName = String.Empty Then
                                ' there is no path 
                                Exit Select
                            End If
                            Dim p1Param As IGPParameter
                            p1Param = CType(paramvalues.Element(0), IGPParameter)
                            Dim pvParam As IGPValue = m_GPUtilities.UnpackGPValue(p1Param)
                            ' Returning early when the input cannot be decoded as a table also
                            ' skips the distance and threshold checks at indexes 2 and 4.
                            Dim IDETAb As IDETable = m_GPUtilities.DecodeDETable(pvParam)
                            If IDETAb Is Nothing Then
                                Return pMessages
                            Else
                                Dim pDEFC As IDEFeatureClass = CType(IDETAb, IDEFeatureClass)
                                Dim pDEFields As IFieldsEdit = CType(IDETAb.Fields, IFieldsEdit)
                                Dim pClone As IClone
                                pClone = DirectCast(pDEFields, IClone)
                                ' The input fields are cloned so that the skip and add steps below
                                ' never alter the input layer's own schema.
                                Dim pCloningFields As IFieldsEdit = CType(pClone.Clone, IFieldsEdit)
                                Dim skippedFields As IFields = Nothing

                                'Get Fieldnames to skip
                                Select Case oFileName
                                    Case "wd_etc_ground_point.shp"
                                        'Skip following fieldnames
                                        skippedFields = ETStrings.SkipGroundwaterFieldnames(pCloningFields)
                                    Case "wd_etc_sensor.shp"
                                        'Skip following fieldnames
                                        skippedFields = ETStrings.SkipSensorFieldnames(pCloningFields)
                                    Case Else
                                        pMessages.ReplaceError(idx, 2, pEveryParam.DisplayName & " Datendatei kann nicht mit Ausgabedatei verglichen werden.")
                                        Return pMessages
                                End Select
                                'Check skippedFields
                                If Not (skippedFields Is Nothing) Then
                                    ' When the skip helper returns a field set, that set replaces
                                    ' the clone. When it returns Nothing, the full clone is kept.
                                    pCloningFields = CType(skippedFields, IFieldsEdit)
                                End If

                                Dim sFielddef As Long
                                ' AddTableID
                                sFielddef = pCloningFields.FindField("ORIG_FID")
                                If sFielddef = -1 Then
                                    Dim pFlD As IFieldEdit = New Field
                                    pFlD.Name = "ORIG_FID"
                                    pFlD.Type = esriFieldType.esriFieldTypeInteger
                                    pCloningFields.AddField(pFlD)
                                End If
                                sFielddef = pCloningFields.FindField("DISTANCE")
                                If sFielddef = -1 Then
                                    Dim pFlD As IFieldEdit = New Field
                                    pFlD.Name = "DISTANCE"
                                    pFlD.Type = esriFieldType.esriFieldTypeDouble
                                    pCloningFields.AddField(pFlD)
                                End If
                                sFielddef = pCloningFields.FindField("ANGLE_CHNG")
                                If sFielddef = -1 Then
                                    Dim pFlD As IFieldEdit = New Field
                                    pFlD.Name = "ANGLE_CHNG"
                                    pFlD.Type = esriFieldType.esriFieldTypeDouble
                                    pCloningFields.AddField(pFlD)
                                End If

                                pClone = DirectCast(m_Pvalue, IClone)
                                ' The output value is cloned before editing, so the packed value
                                ' is a new object rather than the one read from paramvalues.
                                Dim pGPTable As IGPValue = CType(pClone.Clone, IGPValue)
                                Dim pPFC As IDEFeatureClass = CType(pGPTable, IDEFeatureClass)
                                ' The output always becomes a point feature class whatever the
                                ' input geometry, and it receives the adjusted field list.
                                pPFC.ShapeType = esriGeometryType.esriGeometryPoint 'works
                                IDETAb = CType(pPFC, IDETable)
                                IDETAb.Fields = CType(pCloningFields, IFields)
                                pGPTable = CType(IDETAb, IGPValue)
                                ' Packing writes the rebuilt schema back into the output parameter
                                ' in paramvalues, which lets later tools see the point schema
                                ' before Execute runs.
                                m_GPUtilities.PackGPValue(pGPTable, pParam)
                            End If

                        Case 2
                            ' Non-numeric text makes CDbl throw. The outer Catch then turns that
                            ' into the generic validation error instead of a per-parameter
                            ' message.
                            Dim dVal As Double = CDbl(m_Pvalue.GetAsText)
                            ' Zero passes this check; only negative distances are flagged.
                            If dVal < 0 Then
                                pMessages.ReplaceError(idx, 2, pEveryParam.DisplayName & " invalid value.")
                            End If
                        Case 3
                            'In_Distance_unit
                        Case 4
                            Dim dVal As Double = CDbl(m_Pvalue.GetAsText)
                            ' Only negative thresholds are flagged here. Values above 1 pass and
                            ' are clamped to 1 in Execute.
                            If dVal < 0 Then
                                pMessages.ReplaceError(idx, 2, pEveryParam.DisplayName & " invalid value.")
                            End If

                    End Select
                End If

            Next idx
            Return pMessages
        Catch
            ' The exception's description is embedded so the user sees the underlying cause.
            pMessages.AddError(2, "An unexpected error has occurred during Validation (" & Err.Description & ").")
            Return pMessages
        End Try

    End Function

    Private Sub IGPFunction_Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute
        Dim pFeatureClass As IFeatureClass = Nothing
        Dim PAVFC As IFeatureClass
        Dim pParam As IGPParameter
        Dim shFC As IFeatureClass = Nothing

        Try
            ' A fresh core instance is created for each run and does not rely on the one from
            ' IsLicensed.
            pEtgw = New ETGW_CoreClass
            ' From here on the local m_ParamArray holds the run's values; the definitions are kept.
            Dim m_ParamArray As IArray = paramvalues

            'Decode FC from in_polylines 
            pParam = CType(m_ParamArray.Element(0), IGPParameter)
            m_Pvalue = pParam.Value 'GPValue
            ' Values bound to model variables are unpacked first; the same pattern is repeated for
            ' each parameter below.
            If TypeOf m_Pvalue Is IGPVariable Then m_Pvalue = m_GPUtilities.UnpackGPValue(m_Pvalue)
            Dim pvPolylines As IGPValue = m_Pvalue
            Dim pQueryFilter As IQueryFilter = Nothing
            ' DecodeFeatureLayer fills pFeatureClass and pQueryFilter from the layer value; only
            ' pFeatureClass is passed on to the core.
            m_GPUtilities.DecodeFeatureLayer(pvPolylines, pFeatureClass, pQueryFilter)

            'retrieve Output features from paramArray (1)
            pParam = CType(m_ParamArray.Element(1), IGPParameter)
            m_Pvalue = pParam.Value
            Dim pOutFeatureCls As IGPVariable = TryCast(m_Pvalue, IGPVariable)
            If pOutFeatureCls IsNot Nothing Then
                m_Pvalue = m_GPUtilities.UnpackGPValue(m_Pvalue)
            End If
            ' The output's text form is used both as the path for the core and in the user
            ' messages.
            Dim pOutFC As String = m_Pvalue.GetAsText 'GetFilename()
            Dim pEnv As IGeoProcessorSettings = envMgr

            ' An existing output is deleted only when the environment allows overwriting.
            ' Otherwise the run ends with an error before any work is done.
            If m_GPUtilities.Exists(m_Pvalue) Then
                'Overwrite?
                If pEnv.OverwriteOutput Then
                    message.AddWarning(pOutFC & " overwrite has been enabled and already exists, it will be overwritten!")
                    m_GPUtilities.Delete(m_Pvalue)
                Else
                    message.AddError(2, "The output file " & pOutFC & " already exists.")
                    Exit Sub
                End If
            End If

            'retrieve distance from paramArray (2)
            pParam = CType(m_ParamArray.Element(2), IGPParameter)
            m_Pvalue = pParam.Value
            Dim pDistance As IGPVariable = TryCast(m_Pvalue, IGPVariable)
            If pDistance IsNot Nothing Then
                m_Pvalue = m_GPUtilities.UnpackGPValue(m_Pvalue)
            End If
            ' The text is converted implicitly to Double, so non-numeric text throws and ends up
            ' in the Catch below.
            Dim dpDistance As Double = m_Pvalue.GetAsText

            '' retrieve Distance Unit
            pParam = CType(m_ParamArray.Element(3), IGPParameter)
            m_Pvalue = pParam.Value
            If TypeOf m_Pvalue Is IGPVariable Then m_Pvalue = m_GPUtilities.UnpackGPValue(m_Pvalue)
            Dim pDistanceUnit As String = m_Pvalue.GetAsText

            'retrieve Threshold from paramArray (4)
            pParam = CType(m_ParamArray.Element(4), IGPParameter)
            m_Pvalue = pParam.Value
            Dim dpThreshold As Double
            Dim pAngle As IGPVariable = TryCast(m_Pvalue, IGPVariable)
            If pAngle IsNot Nothing Then
                m_Pvalue = m_GPUtilities.UnpackGPValue(m_Pvalue)
            End If
            ' The threshold is clamped to the range 0 to 1. For example, 1.5 becomes 1, -0.2
            ' becomes 0, and empty or non-numeric text also gives 0.
            If Not m_Pvalue.IsEmpty Then
                If IsNumeric(m_Pvalue.GetAsText) Then
                    dpThreshold = CDbl(m_Pvalue.GetAsText)
                    If dpThreshold <= 0 Then
                        dpThreshold = 0
                    ElseIf dpThreshold >= 1 Then
                        dpThreshold = 1
                    End If
                Else
                    dpThreshold = 0
                End If
            Else
                dpThreshold = 0
            End If

            'Create Output
            Dim strOutMsg As String = String.Empty
            ' The core builds the output from the decoded polyline class, the output path, the
            ' distance, the unit text and the clamped threshold. strOutMsg is handed along so its
            ' contents can be reported if the call fails.
            PAVFC = pEtgw.PointsAlongPolylines(pFeatureClass, pOutFC, dpDistance, pDistanceUnit, dpThreshold, strOutMsg)
            ' A Nothing result is the only failure signal checked; the error then includes
            ' whatever text strOutMsg holds after the call.
            If PAVFC Is Nothing Then
                message.AddError(2, "Fehler beim Erzeugen der Ausgabedatei " & " Meldung folgt: " & strOutMsg)
                Exit Sub
            End If

        Catch
            ' Any exception during the run is reported as a single error that carries its
            ' description.
            message.AddError(2, "An unexpected error has occurred during Execute (" & Err.Description)
        End Try
    End Sub

#End Region

End Class
End Namespace
