' Declares a geoprocessing tool that takes a polygon or polyline feature layer, an optional
' spatial reference, an optional length unit and an optional numeric field, and passes the
' resolved feature class, spatial reference, unit and field name to et_CalculateLength. The
' framework reads ParameterInfo to build the parameter list, Validate checks values against that
' same list, and Execute reads the values by position 0 to 3, so the order in which ParameterInfo
' adds them must match what Execute expects. Blank optional inputs get defaults before the call,
' and errors go to the message object instead of being thrown.
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

Namespace RaldeLia
Public Class LORBEVANCalculateLength
    Implements ESRI.ArcGIS.Geoprocessing.IGPFunction

    ''' <summary>
    ''' Holds whichever parameter value Execute is decoding; it is reused for each input in turn, so
    ''' after a run it holds only the last one.
    ''' </summary>
    Dim Parameter As IGPValue
    ''' <summary>
    ''' Set to the array handed to Execute so its elements can be read by index; the reference stays
    ''' after Execute returns.
    ''' </summary>
    Dim pParameters As IArray
    ''' <summary>
    ''' A single helper instance used by both Validate and Execute for validation, unpacking
    ''' variables and decoding the feature layer.
    ''' </summary>
    Dim m_GPUtils As GPUtilities = New GPUtilities
    ''' <summary>
    ''' Replaced with a new instance each time Execute starts.
    ''' </summary>
    Dim m_core As etgw_100_92.ETGW_Core
      
#Region "IGPFunction Members"

    Private ReadOnly Property IGPFunction_DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            Return PublicFunctions.GetResourceString(17181)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            Return GetGPFullName(38)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            Return 2110
        End Get
    End Property

    Private ReadOnly Property IGPFunction_HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            ' The help path is the directory held in g_ET_Path with a resource file name appended.
            Return g_ET_Path.Info.DirectoryPath & PublicFunctions.GetResourceString(46447)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            Return PublicFunctions.GetResourceString(76427)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            Return PublicFunctions.GetResourceString(3201)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            ' Returning Nothing leaves the tool on the framework's default dialog.
            Return Nothing
        End Get
    End Property

    Private Function IGPFunction_GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
        Return Nothing
    End Function

    Private Function IGPFunction_IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        ' The tool reports itself as licensed without any check.
        Return True
    End Function

    Private ReadOnly Property IGPFunction_ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get

            Dim pArray As IArray
            Dim pParamInfo As IGPParameterEdit3
            Dim pFCtypeDomain As IGPFeatureClassDomain
            Dim CLSID As UID = New UID

            ' An exception anywhere while building the list makes the property return Nothing
            ' rather than a partial array.
            Try
                ' This identifier is later used only as the control of the field parameter.
                CLSID.Value = PublicFunctions.GetResourceString(69631)
                pArray = New Array

                '0 INPUT
                pParamInfo = New GPParameter
                pFCtypeDomain = New GPFeatureClassDomain
                ' Polygons and polylines are both accepted here, unlike an input restricted to
                ' polygons alone; point layers fail validation.
                pFCtypeDomain.AddType(esriGeometryType.esriGeometryPolygon)
                pFCtypeDomain.AddType(esriGeometryType.esriGeometryPolyline)
                pParamInfo.DataType = New GPFeatureLayerType
                pParamInfo.Domain = pFCtypeDomain
                pParamInfo.Value = New GPFeatureLayer
                pParamInfo.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParamInfo.DisplayName = PublicFunctions.GetResourceString(67215)
                ' This name is the dependency key used by the unit and field parameters, so it
                ' must stay equal to the resource passed to their AddDependency calls.
                pParamInfo.Name = PublicFunctions.GetResourceString(67242)
                pParamInfo.Enabled = True
                pParamInfo.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pArray.Add(pParamInfo)

                '1 SPATIAL REFERENCE
                pParamInfo = New GPParameter
                pParamInfo.DataType = New GPSpatialReferenceType
                pParamInfo.Value = New GPSpatialReference
                pParamInfo.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParamInfo.DisplayName = PublicFunctions.GetResourceString(74822)
                pParamInfo.Enabled = True
                pParamInfo.Name = PublicFunctions.GetResourceString(74883)
                ' Optional; left empty, Execute uses the input dataset's own spatial reference.
                pParamInfo.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                pArray.Add(pParamInfo)

                '2 LENGTH UNIT
                pParamInfo = New GPParameter
                pParamInfo.DataType = New GPStringType
                pParamInfo.Value = New GPString
                pParamInfo.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParamInfo.DisplayName = PublicFunctions.GetResourceString(74928)
                pParamInfo.Enabled = True
                pParamInfo.Name = PublicFunctions.GetResourceString(74953)
                pParamInfo.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                ' Ties this parameter to the input layer, so the framework revisits it when the
                ' input changes.
                pParamInfo.AddDependency(PublicFunctions.GetResourceString(67242))
                Dim pSValueDomain As IGPCodedValueDomain = New GPCodedValueDomain
                ' Value and display name come from the same resource, so the chosen text is
                ' exactly what Execute reads back; this first entry is also the default Execute
                ' applies to a blank unit.
                pSValueDomain.AddStringCode(PublicFunctions.GetResourceString(76476), PublicFunctions.GetResourceString(76476))
                pSValueDomain.AddStringCode(PublicFunctions.GetResourceString(41327), PublicFunctions.GetResourceString(41327))
                pSValueDomain.AddStringCode(PublicFunctions.GetResourceString(41416), PublicFunctions.GetResourceString(41416))
                pSValueDomain.AddStringCode(PublicFunctions.GetResourceString(41394), PublicFunctions.GetResourceString(41394))
                pSValueDomain.AddStringCode(PublicFunctions.GetResourceString(41405), PublicFunctions.GetResourceString(41405))
                pSValueDomain.AddStringCode(PublicFunctions.GetResourceString(41425), PublicFunctions.GetResourceString(41425))
                pSValueDomain.AddStringCode(PublicFunctions.GetResourceString(41348), PublicFunctions.GetResourceString(41348))
                pSValueDomain.AddStringCode(PublicFunctions.GetResourceString(41371), PublicFunctions.GetResourceString(41371))
                ' The empty code allows a blank unit to pass the domain check, leaving Execute to
                ' substitute its default.
                pSValueDomain.AddStringCode("", "")
                pParamInfo.Domain = pSValueDomain
                pArray.Add(pParamInfo)

                '3 LENGTH FIELD NAME
                pParamInfo = New GPParameter
                pParamInfo.DataType = New FieldType
                Dim pFieldDomain As IGPFieldDomain = New GPFieldDomain
                ' Only these four numeric field types are accepted, which keeps text and date
                ' fields out of the choice.
                pFieldDomain.AddType(esriFieldType.esriFieldTypeSmallInteger)
                pFieldDomain.AddType(esriFieldType.esriFieldTypeInteger)
                pFieldDomain.AddType(esriFieldType.esriFieldTypeSingle)
                pFieldDomain.AddType(esriFieldType.esriFieldTypeDouble)
                pParamInfo.Domain = pFieldDomain
                pParamInfo.Value = New Field
                pParamInfo.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParamInfo.DisplayName = PublicFunctions.GetResourceString(76489)
                pParamInfo.Enabled = True
                pParamInfo.AddDependency(PublicFunctions.GetResourceString(67242))
                pParamInfo.Name = PublicFunctions.GetResourceString(76514)
                pParamInfo.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                ' Attaches the control built from the identifier read at the start of the
                ' property.
                pParamInfo.ControlCLSID = CLSID
                pArray.Add(pParamInfo)

                '4 OUTPUT
                pParamInfo = New GPParameter
                pParamInfo.DataType = New DEFeatureClassType
                pParamInfo.Value = New DEFeatureClass
                pParamInfo.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                pParamInfo.DisplayName = PublicFunctions.GetResourceString(67611)
                pParamInfo.Enabled = True
                pParamInfo.Name = PublicFunctions.GetResourceString(67652)
                ' Derived, so the user is never prompted for it; Execute reads only positions 0 to
                ' 3 and does not touch this element.
                pParamInfo.ParameterType = esriGPParameterType.esriGPParameterTypeDerived
                pArray.Add(pParamInfo)

                Return pArray

            Catch
                Return Nothing
            End Try
        End Get
    End Property

    Private Function IGPFunction_Validate(ByVal paramvalues As IArray, ByVal updateValues As Boolean, ByVal envMgr As IGPEnvironmentManager) As IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate
        ' The parameter list is rebuilt on each validation, so checks always use the definitions
        ' above.
        Return m_GPUtils.InternalValidate(IGPFunction_ParameterInfo, paramvalues, updateValues, True, envMgr)
    End Function

    ''' <summary>
    ''' Função que executa o cálculo do comprimento
    ''' </summary>
    ''' <param name="paramvalues">
    ''' 0 - Feature Layer de Input
    ''' 1 - Spatial Reference de Output do comprimento
    ''' 2 - Unidade de Output do comprimento
    ''' 3 - Campo de comprimento do Input 
    ''' </param>
    Private Sub IGPFunction_Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute
        ' Execute decodes each input in the order ParameterInfo declares them, fills defaults, and
        ' hands the results to et_CalculateLength.
        Dim result As Boolean
        Dim fClass As IFeatureClass = Nothing
        Dim SR As ISpatialReference = Nothing

        Try

            m_core = New etgw_100_92.ETGW_Core

            Dim pGeoDataset As IGeoDataset
            pParameters = paramvalues

            '0
            Parameter = CType(pParameters.Element(0), IGPParameter).Value
            ' A value wrapped as a variable is unpacked first so later calls get the concrete
            ' value.
            If TypeOf Parameter Is IGPVariable Then Parameter = m_GPUtils.UnpackGPValue(Parameter)
            Dim pQueryFilter As IQueryFilter = Nothing
            ' Turns the layer into its feature class; only the feature class is passed on, viewed
            ' as a geodataset to reach its spatial reference.
            m_GPUtils.DecodeFeatureLayer(Parameter, fClass, pQueryFilter)
            pGeoDataset = CType(fClass, IGeoDataset)

            '1
            Parameter = CType(pParameters.Element(1), IGPParameter).Value
            If TypeOf Parameter Is IGPVariable Then Parameter = m_GPUtils.UnpackGPValue(Parameter)
            ' With no spatial reference given, the dataset's own one is used.
            If Not Parameter.IsEmpty Then
                Dim mySR As IGPSpatialReference = Parameter
                SR = mySR.SpatialReference
                ' The comparison ignores case: a requested name such as abc against a dataset name
                ' ABC keeps the requested object, while any other name raises a warning and is
                ' replaced by the dataset's reference.
                If Not UCase(pGeoDataset.SpatialReference.Name) = UCase(SR.Name) Then
                    message.AddWarning(GetResourceString(76045))
                    SR = pGeoDataset.SpatialReference
                End If
            Else
                SR = pGeoDataset.SpatialReference
            End If

            '2
            Parameter = CType(pParameters.Element(2), IGPParameter).Value
            If TypeOf Parameter Is IGPVariable Then Parameter = m_GPUtils.UnpackGPValue(Parameter)
            Dim MeasureUnit As String = Parameter.GetAsText
            ' A blank unit becomes the first entry of the coded list declared for this parameter.
            If Len(MeasureUnit) = 0 Then
                MeasureUnit = GetResourceString(76476)
            End If

            '3
            Parameter = CType(pParameters.Element(3), IGPParameter).Value
            If TypeOf Parameter Is IGPVariable Then Parameter = m_GPUtils.UnpackGPValue(Parameter)
            Dim FieldName As String = Parameter.GetAsText
            ' A blank field choice falls back to a default field name from the resources,
            ' different from the one the area tool uses.
            If Len(FieldName) = 0 Then
                FieldName = GetResourceString(74555)
            End If

            ' Starts empty and serves only as the suffix of the failure message below.
            Dim CalculationName As String = String.Empty
            result = et_CalculateLength(fClass, SR, MeasureUnit, FieldName, CalculationName)
            ' A False result becomes an error with code 2, followed by CalculationName, and the
            ' sub stops there.
            If Not result Then
                message.AddError(2, GetResourceString(77141) & CalculationName)
                Exit Sub
            End If

        Catch
            ' Exceptions from decoding or the calculation are caught here and reported with
            ' Err.Description after the resource prefix.
            message.AddError(2, GetResourceString(77228) & Err.Description)
        End Try

    End Sub

#End Region

End Class
End Namespace
