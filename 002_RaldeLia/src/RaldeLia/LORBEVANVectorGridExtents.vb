' A geoprocessing tool that builds a grid of extent features, either lines or polygons, in a new
' feature class. ParameterInfo declares seven parameters in a fixed order: output, coordinate
' system, geometry type, boundary layer, grid extent, X step and Y step. Validate and Execute both
' read values by those indexes, so the order must not change. While the dialog is edited, Validate
' gives the output its schema and fills the grid extent from the boundary layer. Execute reads the
' final values, handles an existing output, and passes the work to geowiz.VectorGridExtents.
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geoprocessing
Imports System.Drawing
Imports RaldeLia
Imports etgw_100_92

Namespace RaldeLia
Public Class LORBEVANVectorGridExtents
    Implements IGPFunction
    ''' <summary>
    ''' Shared scratch value. Each Validate loop pass and each parameter step in Execute overwrites
    ''' it, so it holds nothing between calls.
    ''' </summary>
    Private pInputGPValue As IGPValue
    ''' <summary>
    ''' Validate fills this from ParameterInfo on first use. Execute replaces it with the runtime
    ''' values and clears it when it finishes.
    ''' </summary>
    Private pParamArray As IArray
    Private pGPUtilities As IGPUtilities = New GPUtilitiesClass()
    ''' <summary>
    ''' Created both in IsLicensed and at the start of Execute, so Execute never depends on the
    ''' licence check having run first.
    ''' </summary>
    Dim geowiz As ETGW_Core
    ''' <summary>
    ''' The last boundary layer value seen by Validate. It is compared by reference, so the grid
    ''' extent is refilled only when a different value object arrives.
    ''' </summary>
    Private pPreviousPolyFC As IGPValue = Nothing

    ReadOnly Property DisplayName() As String Implements IGPFunction.DisplayName
        Get
            ' All user-visible text comes from ET_LANG, so names and domain codes follow the
            ' current language strings.
            Return ET_LANG("LORBEVANVectorGridExtents")
        End Get
    End Property
    ReadOnly Property FullName() As IName Implements IGPFunction.FullName
        Get
            Dim zi As Integer = 64
            Return GPFunctionNames.CreateFunctionName(zi)
        End Get
    End Property
    ReadOnly Property HelpContext() As Integer Implements IGPFunction.HelpContext
        Get
            Return 5070
        End Get
    End Property

    ReadOnly Property HelpFile() As String Implements IGPFunction.HelpFile
        Get
            ' The help path is the application folder joined directly to the localized file name.
            ' No separator is inserted, so the localized text must begin with one.
            Return My.Application.Info.DirectoryPath & ET_LANG("HLP_ET_GeoWizards")
        End Get
    End Property
    ReadOnly Property MetadataFile() As String Implements IGPFunction.MetadataFile
        Get
            Return ET_LANG("MetadataLORBEVANVectorGridExtents")
        End Get
    End Property
    ReadOnly Property Name() As String Implements IGPFunction.Name
        Get
            Return ET_LANG("LORBEVANVectorGridExtentsName")
        End Get
    End Property
    ReadOnly Property DialogCLSID() As UID Implements IGPFunction.DialogCLSID
        Get
            Return Nothing
        End Get
    End Property

    Function GetRenderer(ByVal pParam As IGPParameter) As Object Implements IGPFunction.GetRenderer
        Return Nothing
    End Function

    Function IsLicensed() As Boolean Implements IGPFunction.IsLicensed
        geowiz = New ETGW_Core
        ' The tool is licensed only when ET_Torbi returns exactly 101 for this code; any other
        ' result disables it.
        If geowiz.ET_Torbi(552988) = 101 Then Return True
        Return False
    End Function

#Region "IGPFunction Members"

    ReadOnly Property ParameterInfo() As IArray Implements IGPFunction.ParameterInfo
        Get
            Try
                ' A new array is built on every get, so callers never share parameter objects.
                ' Validate caches one copy in pParamArray.
                Dim [paramArray] As IArray = New ESRI.ArcGIS.esriSystem.Array

                Dim param1 As IGPParameterEdit = New GPParameter()
                param1.DataType = New DEFeatureClassType
                param1.Value = New DEFeatureClass()
                param1.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                param1.DisplayName = ET_LANG("LORBEVAN_OUTPUT")
                param1.Enabled = True
                param1.Name = "out_extent"
                param1.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                [paramArray].Add(param1)

                param1 = New GPParameter()
                param1.DataType = New GPSpatialReferenceType
                param1.Value = New GPSpatialReference
                param1.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                param1.DisplayName = ET_LANG("LORBEVANVectorGridExtents_coordsys")
                param1.Enabled = True
                param1.Name = "coordsys"
                param1.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                [paramArray].Add(param1)

                param1 = New GPParameter()
                param1.DataType = New GPStringType
                param1.Value = New GPString
                param1.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                param1.DisplayName = ET_LANG("LORBEVAN_GEOMTYPE")
                param1.Enabled = True
                param1.Name = "geomtype"
                param1.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                ' Each coded value uses the same localized string as both code and name. Validate
                ' and Execute therefore match against ET_LANG("LORBEVAN_LINE") and
                ' ET_LANG("LORBEVAN_POLYGON") directly.
                Dim cValueDomain As IGPCodedValueDomain = New GPCodedValueDomain
                cValueDomain.AddStringCode(ET_LANG("LORBEVAN_LINE"), ET_LANG("LORBEVAN_LINE"))
                cValueDomain.AddStringCode(ET_LANG("LORBEVAN_POLYGON"), ET_LANG("LORBEVAN_POLYGON"))
                param1.Domain = cValueDomain
                [paramArray].Add(param1)

                param1 = New GPParameter()
                param1.DataType = New GPFeatureLayerType
                param1.Value = New GPFeatureLayer
                param1.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                param1.DisplayName = ET_LANG("LORBEVAN_BOUNDFC")
                param1.Enabled = True
                param1.Name = "boundfc"
                param1.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                [paramArray].Add(param1)

                param1 = New GPParameter()
                param1.DataType = New GPEnvelopeType
                param1.Value = New GPEnvelope
                param1.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                param1.DisplayName = ET_LANG("LORBEVAN_GRIDEXTENT")
                param1.Enabled = True
                ' Unlike the others, this parameter's name is the localized label rather than a
                ' fixed identifier.
                param1.Name = ET_LANG("LORBEVAN_GRIDEXTENT")
                param1.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                ' Ties the extent to boundfc, so the framework revalidates it when the boundary
                ' layer changes. Validate case 3 then supplies the new extent.
                param1.AddDependency("boundfc")
                [paramArray].Add(param1)

                param1 = New GPParameter()
                param1.DataType = New GPDoubleType
                param1.Value = New GPDouble
                param1.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                param1.DisplayName = ET_LANG("LORBEVAN_XCOORD")
                param1.Enabled = True
                param1.Name = "XValue"
                param1.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                [paramArray].Add(param1)

                param1 = New GPParameter()
                param1.DataType = New GPDoubleType
                param1.Value = New GPDouble
                param1.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                param1.DisplayName = ET_LANG("LORBEVAN_YCOORD")
                param1.Enabled = True
                param1.Name = "YValue"
                ' Optional because Execute reuses the X step when Y is left empty.
                param1.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                [paramArray].Add(param1)

                'Return our capabilities to the client application
                Return [paramArray]
            Catch
                ' Any failure while building the parameters yields Nothing instead of a partial
                ' list.
                Return Nothing
            End Try
        End Get
    End Property

    Function Validate(ByVal paramvalues As IArray, ByVal updateValues As Boolean, ByVal envMgr As IGPEnvironmentManager) As IGPMessages Implements IGPFunction.Validate

        Dim pGPMessages As IGPMessages = New GPMessages
        Dim numParams As Integer
        Dim pGPParameter, pParameter As IGPParameter

        Try
            ' The parameter definitions are built lazily and then reused by later Validate calls
            ' until Execute clears them.
            If pParamArray Is Nothing Then pParamArray = Me.ParameterInfo
            ' InternalValidate runs first so there is one message per parameter. The loop then
            ' refines message numParams for each index.
            pGPMessages = pGPUtilities.InternalValidate(pParamArray, paramvalues, updateValues, True, envMgr)

            For numParams = 0 To pParamArray.Count - 1
                pGPParameter = pParamArray.Element(numParams)
                pParameter = paramvalues.Element(numParams)
                pInputGPValue = pGPUtilities.UnpackGPValue(pParameter)
                Dim pMessage As IGPMessage = pGPMessages.GetMessage(numParams)

                ' Empty values skip the custom checks, leaving required-but-empty parameters to
                ' the messages from InternalValidate.
                If Not pInputGPValue.IsEmpty Then
                    Select Case numParams
                        Case 0
                            Dim dname As String
                            Dim dfile As String
                            dname = pInputGPValue.GetAsText()
                            ' Names containing ".gdb" go through getInMem before
                            ' ET_BufferFileName, and the schema is set only if that yields a
                            ' non-empty file name.
                            If dname.Contains(".gdb") Then dname = getInMem(dname)
                            dfile = ET_BufferFileName(dname)
                            If Not dfile = String.Empty Then
                                ' The fields collection starts empty here, so each FindField check
                                ' adds its field. The output schema then advertises ExtentID,
                                ' Description and Shape_Area to later tools.
                                Dim dFields As IFieldsEdit = New Fields
                                Dim ix As Long = dFields.FindField("ExtentID")
                                If ix = -1 Then
                                    Dim dField As IFieldEdit = New Field
                                    dField.Name = "ExtentID"
                                    dField.Type = esriFieldType.esriFieldTypeInteger
                                    dFields.AddField(dField)
                                End If
                                ix = dFields.FindField("Description")
                                If ix = -1 Then
                                    Dim dField As IFieldEdit = New Field
                                    dField.Name = "Description"
                                    dField.Type = esriFieldType.esriFieldTypeInteger
                                    dFields.AddField(dField)
                                End If
                                ix = dFields.FindField("Shape_Area")
                                If ix = -1 Then
                                    Dim dField As IFieldEdit = New Field
                                    dField.Name = "Shape_Area"
                                    dField.Type = esriFieldType.esriFieldTypeDouble
                                    dFields.AddField(dField)
                                End If
                                ' The output value is cloned, and the clone is modified and packed
                                ' back into the parameter, so the edited value object is not
                                ' changed in place.
                                Dim cpinputGPValue As IClone = pInputGPValue
                                Dim pOutputGPValue As IGPValue = cpinputGPValue.Clone()
                                Dim pDEout As IDEFeatureClass = pOutputGPValue
                                Dim geomParam As IGPParameter = paramvalues.Element(2)
                                Dim pgptxt As IGPValue = pGPUtilities.UnpackGPValue(geomParam)
                                Dim geomTxt As String = pgptxt.GetAsText
                                ' The shape type follows the geometry type parameter's text. Text
                                ' matching neither option leaves the shape type as cloned.
                                Select Case geomTxt
                                    Case ET_LANG("LORBEVAN_POLYGON")
                                        pDEout.ShapeType = esriGeometryType.esriGeometryPolygon
                                    Case ET_LANG("LORBEVAN_LINE")
                                        pDEout.ShapeType = esriGeometryType.esriGeometryPolyline
                                End Select
                                Dim tbl As IDETable = pDEout
                                tbl.Fields = dFields
                                pOutputGPValue = tbl
                                pGPUtilities.PackGPValue(pOutputGPValue, pParameter)
                            End If

                        Case 1
                        Case 2
                        Case 3
                            ' A boundary layer that does not exist yet is ignored, and the extent
                            ' is left as it is.
                            If Not pGPUtilities.Exists(pInputGPValue) Then Continue For
                            If Not pPreviousPolyFC Is pInputGPValue Then
                                pPreviousPolyFC = pInputGPValue
                                Dim paramModi As IGPParameter = paramvalues.Element(4)
                                ' An extent the user has edited is never overwritten. The layer is
                                ' still recorded as seen, so it will not be applied later either.
                                If paramModi.Altered Then Continue For
                                Dim pInputFeatureClass As IFeatureClass = Nothing
                                pGPUtilities.DecodeFeatureLayer(pInputGPValue, pInputFeatureClass, Nothing)
                                Dim pGeoDataSet As IGeoDataset = pInputFeatureClass
                                Dim pGPEnvelope As IGPEnvelope = New GPEnvelope()
                                ' The grid extent defaults to the full extent of the boundary
                                ' layer's feature class.
                                pGPEnvelope.Extent = pGeoDataSet.Extent
                                Dim pFeatureExtentValue As IGPValue = pGPEnvelope
                                pGPUtilities.PackGPValue(pFeatureExtentValue, paramModi)
                                ' Validation runs again after packing the new extent, so the
                                ' returned messages describe the updated values.
                                pGPMessages = pGPUtilities.InternalValidate(pParamArray, paramvalues, updateValues, True, envMgr)
                            End If
                        Case 4
                        Case Else
                            ' Only indexes 5 and 6, the X and Y steps, reach this branch. For
                            ' example, -5 gets an error, while 0 passes. Text that CDbl cannot
                            ' convert throws and ends in the Catch below.
                            If CDbl(pInputGPValue.GetAsText()) < 0 Then
                                pGPMessages.ReplaceError(numParams, 2, pGPParameter.DisplayName & ET_LANG("LORBEVAN_0VALUE"))
                            End If
                    End Select
                End If

            Next

            Return pGPMessages

        Catch
            ' Any exception is reported as one generic error carrying Err.Description, and the
            ' messages gathered so far are returned.
            pGPMessages.AddError(2, ET_LANG("ET_GPGENERICERROR") & Err.Description & ET_LANG("ET_GPASSISTANTERROR"))
            Return pGPMessages
        End Try

    End Function

    Sub Execute(ByVal paramvalues As IArray, ByVal trackcancel As ITrackCancel, ByVal envMgr As IGPEnvironmentManager, ByVal message As IGPMessages) Implements IGPFunction.Execute

        Dim pSpatialRef As ISpatialReference = Nothing
        Dim pEnvelope As IEnvelope = Nothing

        Try
            geowiz = New ETGW_Core
            ' The runtime values replace the cached definitions, so the Element calls below read
            ' what the user entered.
            pParamArray = paramvalues
            Dim pGPParameter As IGPParameter

            'Output FD Parameter
            pGPParameter = pParamArray.Element(0)
            pInputGPValue = pGPParameter.Value
            ' Values bound to model variables are unpacked to the underlying value before use;
            ' every parameter below repeats this step.
            If TypeOf pInputGPValue Is IGPVariable Then
                pInputGPValue = pGPUtilities.UnpackGPValue(pInputGPValue)
            End If
            Dim gpFCpath As String = pInputGPValue.GetAsText()
            Dim cParam As IGeoProcessorSettings = envMgr
            ' An existing output is deleted with a warning when the overwrite setting is on.
            ' Otherwise the tool stops with an error before reading any other parameter.
            If pGPUtilities.Exists(pInputGPValue) Then
                If cParam.OverwriteOutput = True Then
                    message.AddWarning(gpFCpath & ET_LANG("ET_GPOVERWRITE"))
                    pGPUtilities.Delete(pInputGPValue)
                Else
                    message.AddError(2, gpFCpath & ET_LANG("ET_GPALREADYEXISTS"))
                    ' Leaving here still runs the Finally block, so pParamArray is cleared on this
                    ' path too.
                    Exit Sub
                End If
            End If

            'Coordinate Reference Parameter
            pGPParameter = pParamArray.Element(1)
            pInputGPValue = pGPParameter.Value
            If TypeOf pInputGPValue Is IGPVariable Then
                pInputGPValue = pGPUtilities.UnpackGPValue(pInputGPValue)
            End If

            ' With no coordinate system given, the grid is built with an UnknownCoordinateSystem.
            If pInputGPValue.IsEmpty Then
                pSpatialRef = New UnknownCoordinateSystem
            Else
                Dim pGPSpatialReference As IGPSpatialReference = pInputGPValue
                pSpatialRef = pGPSpatialReference.SpatialReference
            End If


            'Geom Type Parameter
            pGPParameter = pParamArray.Element(2)
            pInputGPValue = pGPParameter.Value
            If TypeOf pInputGPValue Is IGPVariable Then
                pInputGPValue = pGPUtilities.UnpackGPValue(pInputGPValue)
            End If
            Dim geomTxt As String = pInputGPValue.GetAsText
            ' Geometry text matching neither localized option falls back to the line option
            ' instead of failing.
            If geomTxt = ET_LANG("LORBEVAN_LINE") Or geomTxt = ET_LANG("LORBEVAN_POLYGON") Then
                'OK
            Else
                geomTxt = ET_LANG("LORBEVAN_LINE")
            End If

            'Grid extent Parameter
            pGPParameter = pParamArray.Element(4)
            pInputGPValue = pGPParameter.Value
            If TypeOf pInputGPValue Is IGPVariable Then
                pInputGPValue = pGPUtilities.UnpackGPValue(pInputGPValue)
            End If
            ' An empty extent leaves pEnvelope as Nothing, and it is passed on in that state.
            If Not pInputGPValue.IsEmpty Then
                Dim pGPEnvelope As IGPEnvelope = pInputGPValue
                pEnvelope = pGPEnvelope.Extent
            End If

            'XValue Parameter
            pGPParameter = pParamArray.Element(5)
            pInputGPValue = pGPParameter.Value
            If TypeOf pInputGPValue Is IGPVariable Then
                pInputGPValue = pGPUtilities.UnpackGPValue(pInputGPValue)
            End If
            ' The X step is required. Non-numeric text throws, and the Catch reports it as an
            ' execute error.
            Dim stepX As Double = CDbl(pInputGPValue.GetAsText())

            'YValue Parameter
            pGPParameter = pParamArray.Element(6)
            pInputGPValue = pGPParameter.Value
            If TypeOf pInputGPValue Is IGPVariable Then
                pInputGPValue = pGPUtilities.UnpackGPValue(pInputGPValue)
            End If
            Dim stepY As Double
            If Not pInputGPValue.IsEmpty Then
                stepY = CDbl(pInputGPValue.GetAsText())
            Else
                ' A missing Y step copies X; for example, X = 100 with Y empty gives a 100 by 100
                ' cell.
                stepY = stepX
            End If

            Dim msg As String = String.Empty
            Dim fc As IFeatureClass

            ' A result of Nothing means the grid was not created. msg is then appended to the
            ' reported error text.
            fc = geowiz.VectorGridExtents(gpFCpath, pEnvelope, pSpatialRef, geomTxt, stepX, stepY, msg)
            If fc Is Nothing Then
                message.AddError(2, ET_LANG("ET_VGR_ERROR4") & msg)
                Exit Sub
            End If

        Catch
            ' Any exception raised while reading parameters or building the grid becomes one
            ' execute error containing Err.Description.
            message.AddError(2, ET_LANG("ET_GPEXECUTEERROR") & Err.Description)

        Finally
            ' Clearing the array on every exit makes the next Validate call rebuild the
            ' definitions from ParameterInfo, instead of treating runtime values as definitions.
            pParamArray = Nothing
        End Try

    End Sub

#End Region

End Class
End Namespace
