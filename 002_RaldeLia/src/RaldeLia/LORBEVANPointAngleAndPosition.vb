' Implements a geoprocessing tool that takes a point feature layer, a polyline feature layer, an
' output feature class path, a numeric value and an optional spatial reference, and hands them to
' an external core object that builds the output class. ParameterInfo fixes the five parameters
' and their order. Validate and Execute both read the values by position 0 to 4, so that order
' must not change. Validate cleans the input paths, checks that the spatial references match, and
' builds the output schema from the point input. Execute unpacks the same values, handles an
' existing output, and calls PointAngleAndPosition.
Imports ESRI.ArcGIS.esriSystem

Imports ESRI.ArcGIS.Geodatabase

Imports ESRI.ArcGIS.Geometry

Imports ESRI.ArcGIS.Geoprocessing


Namespace RaldeLia

Public Class LORBEVANPointAngleAndPosition
    Implements IGPFunction

    'Local variables  
    Dim pGPX As IGPValue
    ''' <summary>
    ''' Reference copy of the parameter definitions; Validate fills it from ParameterInfo on its
    ''' first call and reuses it on later calls.
    ''' </summary>
    Dim pParamvalues As IArray
    ''' <summary>
    ''' Helper for unpacking, decoding, packing, existence checks and deletes; created once in the
    ''' constructor and used by Validate and Execute.
    ''' </summary>
    Dim cls_GPX As ESRI.ArcGIS.Geoprocessing.GPUtilities
    ''' <summary>
    ''' Core object, created anew in IsLicensed and again in Execute rather than shared between
    ''' calls.
    ''' </summary>
    Dim pGP As etgw_100_92.ETGW_Core

    Public Sub New()
        MyBase.New()
        cls_GPX = New GPUtilities
    End Sub

    Private ReadOnly Property IGPFunction_DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            Return ETgw.StringTable.GetText(93794)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            Dim k As Integer = 35
            Return ETgw.GpNames.CreateFunctionName(k)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            Return 2260
        End Get
    End Property

    Private ReadOnly Property IGPFunction_HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            ' The help file path is the application's directory joined directly to a table text,
            ' so that text must carry its own leading separator.
            Return My.Application.Info.DirectoryPath & ETgw.StringTable.GetText(46447)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            Return ETgw.StringTable.GetText(93843)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            Return ETgw.StringTable.GetText(3074)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            ' Returning Nothing leaves the geoprocessing framework's standard dialog in use.
            Return Nothing
        End Get
    End Property

    Private Function IGPFunction_GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
        Return Nothing
    End Function

    Private Function IGPFunction_IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        pGP = New etgw_100_92.ETGW_CoreClass
        ' Licensed only when the core call returns exactly 101; any other result, or a new
        ' instance that cannot be created, makes the tool unavailable.
        If pGP.ET_Torbi(552988) = 101 Then Return True
        Return False
    End Function

    Private ReadOnly Property IGPFunction_ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            ' Builds the parameter list fresh on every read; positions 0 to 4 here are the indexes
            ' that Validate and Execute hard-code.
            Try
                Dim pParamArr As IArray
                pParamArr = New ArrayClass
                Dim pInFeaturePointLayer As IGPParameterEdit
                Dim FeatureClassDomain As IGPFeatureClassDomain

                ' The same variable is reused for the second layer parameter, so each parameter
                ' must be added to the array before the variable gets a new GPParameter.
                pInFeaturePointLayer = New GPParameter

                FeatureClassDomain = New GPFeatureClassDomain
                ' The domain limits the first layer to point geometry; the second layer below gets
                ' a polyline-only domain.
                FeatureClassDomain.AddType(esriGeometryType.esriGeometryPoint)

                pInFeaturePointLayer.DataType = New GPFeatureLayerType
                pInFeaturePointLayer.Domain = FeatureClassDomain
                pInFeaturePointLayer.Value = New GPFeatureLayer
                pInFeaturePointLayer.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pInFeaturePointLayer.DisplayName = ETgw.StringTable.GetText(67215)
                pInFeaturePointLayer.Name = ETgw.StringTable.GetText(67242)
                pInFeaturePointLayer.Enabled = True
                pInFeaturePointLayer.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pParamArr.Add(pInFeaturePointLayer)

                pInFeaturePointLayer = New GPParameter

                FeatureClassDomain = New GPFeatureClassDomain
                FeatureClassDomain.AddType(esriGeometryType.esriGeometryPolyline)

                pInFeaturePointLayer.DataType = New GPFeatureLayerType
                pInFeaturePointLayer.Domain = FeatureClassDomain
                pInFeaturePointLayer.Value = New GPFeatureLayer
                pInFeaturePointLayer.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pInFeaturePointLayer.DisplayName = ETgw.StringTable.GetText(81269)
                pInFeaturePointLayer.Name = ETgw.StringTable.GetText(81304)
                pInFeaturePointLayer.Enabled = True
                pInFeaturePointLayer.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pParamArr.Add(pInFeaturePointLayer)

                ' Output is a DE feature class with no domain; Validate later fills in its shape
                ' type and fields.
                Dim pOutputPointFC As IGPParameterEdit
                pOutputPointFC = New GPParameter
                pOutputPointFC.DataType = New DEFeatureClassType
                pOutputPointFC.Value = New DEFeatureClass
                pOutputPointFC.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                pOutputPointFC.DisplayName = ETgw.StringTable.GetText(67611)
                pOutputPointFC.Enabled = True
                pOutputPointFC.Name = ETgw.StringTable.GetText(67652)
                pOutputPointFC.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pParamArr.Add(pOutputPointFC)


                ' Required double, which Execute reads as text and converts to the value it passes
                ' as angle.
                Dim pDistance As IGPParameterEdit
                pDistance = New GPParameter
                pDistance.DataType = New GPDoubleType
                pDistance.Value = New GPDouble
                pDistance.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pDistance.DisplayName = ETgw.StringTable.GetText(93060)
                pDistance.Enabled = True
                pDistance.Name = ETgw.StringTable.GetText(81994)
                pDistance.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pParamArr.Add(pDistance)

                ' The only optional parameter; when it is left empty, Execute falls back to the
                ' point layer's reference.
                Dim pSpatialRefPPAP As IGPParameterEdit
                pSpatialRefPPAP = New GPParameter
                pSpatialRefPPAP.DataType = New GPSpatialReferenceType
                pSpatialRefPPAP.Value = New GPSpatialReference
                pSpatialRefPPAP.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pSpatialRefPPAP.DisplayName = ETgw.StringTable.GetText(74822)
                pSpatialRefPPAP.Enabled = True
                pSpatialRefPPAP.Name = ETgw.StringTable.GetText(74883)
                pSpatialRefPPAP.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                pParamArr.Add(pSpatialRefPPAP)


                Return pParamArr

            Catch

                ' Any failure while building the list returns Nothing instead of a partial array.
                Return Nothing

            End Try

        End Get
    End Property

    Private Function IGPFunction_Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate

        Dim m_GPMsgs As IGPMessages

        Dim m_inputFClass As IFeatureClass
        Dim m_inputLClass As IFeatureClass
        m_inputFClass = Nothing
        m_inputLClass = Nothing

        Dim pMessage As IGPMessage
        Dim pGPMsg As IGPMessage
        m_GPMsgs = New GPMessages
        Dim retMessages As IGPMessages

        Try

            ' The reference definitions are built only once and kept in the field for later calls;
            ' the standard internal validation then compares them with the current values to
            ' produce one message per parameter.
            If pParamvalues Is Nothing Then pParamvalues = IGPFunction_ParameterInfo

            'call internal validation
            m_GPMsgs = cls_GPX.InternalValidate(pParamvalues, paramvalues, updateValues, True, envMgr)

            Dim intparamCount As Integer
            Dim pParam As IGPParameter
            Dim pGPParam As IGPParameter

            ' Parameters are visited in index order, so the point class decoded at index 0 is
            ' available when index 1 and index 4 are compared against it.
            For intparamCount = 0 To pParamvalues.Count - 1

                'was there a warning in custom validate?
                pParam = pParamvalues.Element(intparamCount)
                pGPParam = paramvalues.Element(intparamCount)

                ' Unpacks the value so that a variable-wrapped parameter is examined as its
                ' underlying value.
                pGPX = cls_GPX.UnpackGPValue(pGPParam)

                Dim pGPS As IGeoDataset
                Dim pSpatRef As ISpatialReference
                Dim pSpatRef1 As ISpatialReference
                pMessage = m_GPMsgs.GetMessage(intparamCount)

                ' Empty values are skipped, which keeps optional or not-yet-filled parameters free
                ' of custom checks.
                If pGPX.IsEmpty = False Then


                    Select Case intparamCount
                        Case 0
                            'Check that feature class exists 
                            If cls_GPX.Exists(pGPX) Then
                                Dim pFClStr As String
                                pFClStr = pGPX.GetAsText
                                ' When the path contains the marker text from the string table,
                                ' the cleaned path is written back into the value before it is
                                ' decoded.
                                If pFClStr.Contains(ETgw.StringTable.GetText(41678)) Then
                                    pFClStr = ETgw.DataTools.CleanPath(pFClStr)
                                    pGPMsg = pGPX.SetAsText(pFClStr)
                                End If
                                ' Decoding fills m_inputFClass, which is local to this call and
                                ' reset to Nothing at its start.
                                cls_GPX.DecodeFeatureLayer(pGPX, m_inputFClass, Nothing)
                            End If
                        Case 1
                            'Check that feature class exists 
                            If cls_GPX.Exists(pGPX) Then
                                Dim pFClStr As String
                                pFClStr = pGPX.GetAsText
                                If pFClStr.Contains(ETgw.StringTable.GetText(41678)) Then
                                    pFClStr = ETgw.DataTools.CleanPath(pFClStr)
                                    pGPMsg = pGPX.SetAsText(pFClStr)
                                End If
                                cls_GPX.DecodeFeatureLayer(pGPX, m_inputLClass, Nothing)
                                ' The reference comparison runs only when index 0 decoded a point
                                ' class; with no point input, the line input passes without this
                                ' check.
                                If Not m_inputFClass Is Nothing Then
                                    pGPS = m_inputFClass
                                    pSpatRef = pGPS.SpatialReference
                                    pGPS = m_inputLClass
                                    pSpatRef1 = pGPS.SpatialReference
                                    If Not ETgw.SpatialTools.SpatialReferencesEqual(pSpatRef, pSpatRef1) Then
                                        ' Replaces the parameter's message with an error of code
                                        ' 2, so a reference mismatch between the two inputs blocks
                                        ' the run.
                                        m_GPMsgs.ReplaceError(intparamCount, 2, ETgw.StringTable.GetText(79791))
                                    End If
                                End If

                            End If
                        ' Builds the output schema from the point input: its fields, adjusted for
                        ' the target workspace, plus the result fields, with the point input's
                        ' shape type.
                        Case 2
                            Dim pFClStr As String
                            pFClStr = pGPX.GetAsText

                            If pFClStr.Contains(ETgw.StringTable.GetText(41678)) Then
                                pFClStr = ETgw.DataTools.CleanPath(pFClStr)

                            End If

                            Dim pDsNm As String
                            ' An empty workspace kind means the path cannot be placed yet, so
                            ' schema building is skipped for this pass without an error.
                            pDsNm = ETgw.DataTools.GetWorkspaceKind(pFClStr)

                            If pDsNm = String.Empty Then Exit Select

                            Dim pParameter As IGPParameter
                            pParameter = paramvalues.Element(0)
                            Dim pInGPX As IGPValue
                            pInGPX = cls_GPX.UnpackGPValue(pParameter)

                            Dim pStartDet As IDETable
                            pStartDet = cls_GPX.DecodeDETable(pInGPX)

                            ' Exit For leaves the whole parameter loop, not just this case, so
                            ' index 4 is not examined in that pass.
                            If pStartDet Is Nothing Then Exit For


                            Dim pStFClass As IDEFeatureClass

                            pStFClass = pStartDet

                            Dim pFields As IFieldsEdit
                            pFields = pStartDet.Fields

                            Dim pClone As IClone
                            Dim pFieldsClone As IFieldsEdit
                            pClone = pFields

                            ' The input's fields are cloned so that the adjustments and added
                            ' fields change only the output schema and not the decoded input.
                            pFieldsClone = pClone.Clone

                            Dim nField As Long

                            Dim pNewFLds As IFields
                            pNewFLds = Nothing
                            ' Only the two workspace kinds named by these table texts are
                            ' accepted; any other kind gets an error on this parameter and ends
                            ' the loop.
                            If pDsNm = ETgw.StringTable.GetText(41110) Then
                                pNewFLds = ETgw.DataTools.AdjustFieldsForShapefile(CType(pFieldsClone, IFields))
                            ElseIf pDsNm = ETgw.StringTable.GetText(41129) Then
                                pNewFLds = ETgw.DataTools.AdjustFieldsForGeodatabase(CType(pFieldsClone, IFields))
                            Else
                                m_GPMsgs.ReplaceError(intparamCount, 2, pParam.DisplayName & ETgw.StringTable.GetText(68409))
                                Exit For
                            End If

                            ' If the adjusting call returns Nothing, the unadjusted clone is kept.
                            If Not pNewFLds Is Nothing Then

                                pFieldsClone = pNewFLds
                            End If

                            ' Each result field is added only when FindField returns -1, so
                            ' running Validate again, or having an input that already holds the
                            ' name, never adds it twice; the six fields are Integer, Double,
                            ' Double, Double, Double and Integer, in that order.
                            nField = pFieldsClone.FindField(ETgw.StringTable.GetText(69028))

                            If nField = -1L Then
                                Dim pFEdit As IFieldEdit
                                pFEdit = New Field
                                pFEdit.Name = ETgw.StringTable.GetText(69028)
                                pFEdit.Type = esriFieldType.esriFieldTypeInteger
                                pFieldsClone.AddField(pFEdit)
                            End If

                            nField = pFieldsClone.FindField(ETgw.StringTable.GetText(91461))

                            If nField = -1L Then
                                Dim pFEdit As IFieldEdit
                                pFEdit = New Field
                                pFEdit.Name = ETgw.StringTable.GetText(91461)
                                pFEdit.Type = esriFieldType.esriFieldTypeDouble
                                pFieldsClone.AddField(pFEdit)
                            End If

                            nField = pFieldsClone.FindField(ETgw.StringTable.GetText(93093))

                            If nField = -1L Then
                                Dim pFEdit As IFieldEdit
                                pFEdit = New Field
                                pFEdit.Name = ETgw.StringTable.GetText(93093)
                                pFEdit.Type = esriFieldType.esriFieldTypeDouble
                                pFieldsClone.AddField(pFEdit)
                            End If

                            nField = pFieldsClone.FindField(ETgw.StringTable.GetText(91478))

                            If nField = -1L Then
                                Dim pFEdit As IFieldEdit
                                pFEdit = New Field
                                pFEdit.Name = ETgw.StringTable.GetText(91478)
                                pFEdit.Type = esriFieldType.esriFieldTypeDouble
                                pFieldsClone.AddField(pFEdit)
                            End If

                            nField = pFieldsClone.FindField(ETgw.StringTable.GetText(82698))

                            If nField = -1L Then
                                Dim pFEdit As IFieldEdit
                                pFEdit = New Field
                                pFEdit.Name = ETgw.StringTable.GetText(82698)
                                pFEdit.Type = esriFieldType.esriFieldTypeDouble
                                pFieldsClone.AddField(pFEdit)
                            End If

                            nField = pFieldsClone.FindField(ETgw.StringTable.GetText(93904))

                            If nField = -1L Then
                                Dim pFEdit As IFieldEdit
                                pFEdit = New Field
                                pFEdit.Name = ETgw.StringTable.GetText(93904)
                                pFEdit.Type = esriFieldType.esriFieldTypeInteger
                                pFieldsClone.AddField(pFEdit)
                            End If

                            Dim gpt2 As IGPValue
                            pClone = pGPX
                            ' The output value is cloned before it is edited, and the edited clone
                            ' is packed back into the runtime parameter in place of the original.
                            gpt2 = pClone.Clone
                            Dim pEditFClass As IDEFeatureClass

                            pEditFClass = gpt2

                            ' The output takes the shape type of the point input's DE class, not
                            ' of the line input.
                            pEditFClass.ShapeType = pStFClass.ShapeType

                            pStartDet = pEditFClass

                            pStartDet.Fields = pFieldsClone

                            gpt2 = pStartDet


                            ' Packing updates the runtime parameter in paramvalues, so the dialog
                            ' shows the derived schema.
                            cls_GPX.PackGPValue(gpt2, pGPParam)

                        ' Index 4 is the optional spatial reference; index 3, the number, has no
                        ' custom check here.
                        Case 4
                            Dim pGpVar As ESRI.ArcGIS.Geodatabase.IGPVariable
                            pGpVar = TryCast(pGPX, IGPVariable)

                            If Not pGpVar Is Nothing Then

                                ' A variable-wrapped value is unpacked again before it is cast to
                                ' IGPSpatialReference, since the cast needs the underlying
                                ' reference value.
                                pGPX = cls_GPX.UnpackGPValue(pGPX)

                            End If

                            Dim pSR As IGPSpatialReference

                            pSR = pGPX

                            pSpatRef = pSR.SpatialReference

                            If Not m_inputFClass Is Nothing Then

                                pGPS = m_inputFClass

                                pSpatRef1 = pGPS.SpatialReference
                                ' A reference that differs from the point class's gives only a
                                ' warning, because Execute falls back to the point class's
                                ' reference in that case.
                                If Not ETgw.SpatialTools.SpatialReferencesEqual(pSpatRef1, pSpatRef) Then
                                    m_GPMsgs.ReplaceWarning(intparamCount, ETgw.StringTable.GetText(93106))

                                End If

                            End If

                    End Select

                End If

            Next

            retMessages = m_GPMsgs

        Catch e As Exception

            ' Any exception is turned into an error of code 2 that carries Err.Description, and
            ' the messages gathered so far are still returned.
            m_GPMsgs.AddError(2, ETgw.StringTable.GetText(67432) & Err.Description & ETgw.StringTable.GetText(67439))
            retMessages = m_GPMsgs

        End Try

        Return retMessages

    End Function


    Private Sub IGPFunction_Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute

        Dim pSpatRef As ISpatialReference
        Dim m_pointfc As IFeatureClass
        Dim m_bearfc As IFeatureClass
        Dim m_outputfc As IFeatureClass
        Dim angle As Double
        Dim pOrigSpRef As ISpatialReference
        Dim spatGP As IGPSpatialReference
        m_pointfc = Nothing
        m_bearfc = Nothing
        pSpatRef = Nothing

        Try

            ' A new core instance is created for each run.
            pGP = New etgw_100_92.ETGW_CoreClass

            ' The runtime values are read through a local, so the reference array that Validate
            ' built from ParameterInfo is kept.
            Dim pParamvalues As IArray = paramvalues

            Dim pParam As IGPParameter
            pParam = pParamvalues.Element(0)

            pGPX = pParam.Value


            ' Each value is unpacked when it arrives as a variable, as in model-built runs, before
            ' it is decoded or read as text.
            If TypeOf pGPX Is IGPVariable Then pGPX = cls_GPX.UnpackGPValue(pGPX)

            ' Decoding fills m_pointfc and m_bearfc; the point class must decode, because its
            ' spatial reference is read further down without a null check.
            cls_GPX.DecodeFeatureLayer(pGPX, m_pointfc, Nothing)

            pParam = pParamvalues.Element(1)

            pGPX = pParam.Value

            If TypeOf pGPX Is IGPVariable Then pGPX = cls_GPX.UnpackGPValue(pGPX)

            cls_GPX.DecodeFeatureLayer(pGPX, m_bearfc, Nothing)

            pParam = pParamvalues.Element(2)
            pGPX = pParam.Value

            If TypeOf pGPX Is IGPVariable Then pGPX = cls_GPX.UnpackGPValue(pGPX)

            Dim pOutputFcStr As String
            ' The output path is taken as text, and that text is what goes to the core call.
            pOutputFcStr = pGPX.GetAsText
            Dim envMgr2 As IGeoProcessorSettings
            envMgr2 = envMgr


            ' An existing output is deleted with a warning only when the environment allows
            ' overwriting; otherwise the run stops with an error before any work is done.
            If cls_GPX.Exists(pGPX) Then
                If envMgr2.OverwriteOutput = True Then
                    message.AddWarning(pOutputFcStr & ETgw.StringTable.GetText(68571))
                    cls_GPX.Delete(pGPX)
                Else
                    message.AddError(2, pOutputFcStr & ETgw.StringTable.GetText(68634))
                    Return
                End If
            End If

            pParam = pParamvalues.Element(3)
            pGPX = pParam.Value

            If TypeOf pGPX Is IGPVariable Then pGPX = cls_GPX.UnpackGPValue(pGPX)

            ' The text-to-Double conversion is implicit; text that does not parse throws and lands
            ' in the Catch below.
            angle = pGPX.GetAsText
            pParam = pParamvalues.Element(4)
            pGPX = pParam.Value

            If TypeOf pGPX Is IGPVariable Then pGPX = cls_GPX.UnpackGPValue(pGPX)

            Dim pGS As IGeoDataset
            pGS = m_pointfc
            pOrigSpRef = pGS.SpatialReference

            ' In every branch the reference passed on equals the point class's reference by
            ' SpatialReferencesEqual: an equal parameter is kept, a differing one is replaced with
            ' a warning, and an empty one is replaced silently.
            If Not pGPX.IsEmpty Then

                spatGP = pGPX
                pSpatRef = spatGP.SpatialReference
                If Not ETgw.SpatialTools.SpatialReferencesEqual(pOrigSpRef, pSpatRef) Then
                    message.AddWarning(ETgw.StringTable.GetText(76045))

                    pSpatRef = pOrigSpRef
                End If
            Else
                pSpatRef = pOrigSpRef
            End If

            Dim outdir As String

            ' outdir starts empty and goes to the core call; its text is appended to the error
            ' when no class comes back.
            outdir = String.Empty
            ' The core call creates the output; a result of Nothing is the only failure signal
            ' checked here.
            m_outputfc = pGP.PointAngleAndPosition(m_pointfc, m_bearfc, pOutputFcStr, angle, pSpatRef, outdir)
            If m_outputfc Is Nothing Then

                message.AddError(2, ETgw.StringTable.GetText(93919) & outdir)
                Return

            End If

        Catch e As Exception

            ' Any exception during the run is reported as an error of code 2 with Err.Description,
            ' and the method then returns normally.
            message.AddError(2, ETgw.StringTable.GetText(94030) & Err.Description)

        End Try

    End Sub


End Class
End Namespace
