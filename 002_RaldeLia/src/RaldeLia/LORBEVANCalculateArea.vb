' Declares a geoprocessing tool that takes a polygon feature layer, an optional spatial reference,
' an optional area unit and an optional numeric field, and passes the resolved feature class,
' spatial reference, unit and field name to et_CalculateArea. The framework reads ParameterInfo to
' build the tool's parameter list, Validate checks incoming values against that same list, and
' Execute receives the values in the same order. Execute reads parameters by position 0 to 3, so
' the order in which ParameterInfo adds them binds the two members together. Blank optional values
' are replaced with defaults before the call, and failures are reported through the message object
' rather than thrown.
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

Namespace RaldeLia
Public Class LORBEVANCalculateArea
    Implements ESRI.ArcGIS.Geoprocessing.IGPFunction

    ''' <summary>
    ''' Holds whichever parameter value Execute is decoding; it is reused for each of the four
    ''' inputs in turn, so after a run it holds only the last one read.
    ''' </summary>
    Dim Parameter As IGPValue
    ''' <summary>
    ''' Set to the array passed into Execute so its elements can be read by index; it keeps
    ''' referring to that array after the call returns.
    ''' </summary>
    Dim pParameters As IArray
    ''' <summary>
    ''' One helper instance serves both Validate and Execute for validation, unpacking variables and
    ''' decoding the feature layer.
    ''' </summary>
    Dim m_GPUtils As GPUtilities = New GPUtilities
    ''' <summary>
    ''' Replaced with a new instance at the start of every Execute.
    ''' </summary>
    Dim m_core As etgw_100_92.ETGW_Core


#Region "IGPFunction Members"

    Private ReadOnly Property IGPFunction_DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            Return PublicFunctions.GetResourceString(17039)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            Return GetGPFullName(37)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            Return 2100
        End Get
    End Property

    Private ReadOnly Property IGPFunction_HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            ' The help path is the directory held in g_ET_Path with a resource file name appended,
            ' so it follows wherever that directory points.
            Return g_ET_Path.Info.DirectoryPath & PublicFunctions.GetResourceString(46447)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            Return PublicFunctions.GetResourceString(74777)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            Return PublicFunctions.GetResourceString(3164)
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
        ' The tool reports itself as licensed unconditionally.
        Return True
    End Function

    Private ReadOnly Property IGPFunction_ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            Dim pArray As IArray
            Dim pParamInfo As IGPParameterEdit3
            Dim pFCtypeDomain As IGPFeatureClassDomain
            Dim CLSID As UID = New UID

            ' Any exception while building the list makes the property return Nothing instead of a
            ' partially filled array.
            Try
                ' This identifier is assigned only to the field parameter, as its control.
                CLSID.Value = PublicFunctions.GetResourceString(69631)
                pArray = New Array

                '0 INPUT
                pParamInfo = New GPParameter
                ' The domain restricts the input layer to polygon geometry.
                pFCtypeDomain = New GPFeatureClassDomain
                pFCtypeDomain.AddType(esriGeometryType.esriGeometryPolygon)
                pParamInfo.DataType = New GPFeatureLayerType
                pParamInfo.Domain = pFCtypeDomain
                pParamInfo.Value = New GPFeatureLayer
                pParamInfo.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParamInfo.DisplayName = PublicFunctions.GetResourceString(67215)
                ' This name is also the key that the unit and field parameters depend on, so it
                ' must stay equal to the resource used in their AddDependency calls.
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
                ' Optional; when left empty, Execute falls back to the input dataset's spatial
                ' reference.
                pParamInfo.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                pArray.Add(pParamInfo)

                '2 AREA UNIT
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
                ' Each code uses the same resource string as value and display name, so the text
                ' shown is exactly what Execute later reads with GetAsText.
                pSValueDomain.AddStringCode(PublicFunctions.GetResourceString(41210), PublicFunctions.GetResourceString(41210))
                pSValueDomain.AddStringCode(PublicFunctions.GetResourceString(41175), PublicFunctions.GetResourceString(41175))
                pSValueDomain.AddStringCode(PublicFunctions.GetResourceString(41164), PublicFunctions.GetResourceString(41164))
                pSValueDomain.AddStringCode(PublicFunctions.GetResourceString(41237), PublicFunctions.GetResourceString(41237))
                pSValueDomain.AddStringCode(PublicFunctions.GetResourceString(41310), PublicFunctions.GetResourceString(41310))
                pSValueDomain.AddStringCode(PublicFunctions.GetResourceString(41262), PublicFunctions.GetResourceString(41262))
                pSValueDomain.AddStringCode(PublicFunctions.GetResourceString(41287), PublicFunctions.GetResourceString(41287))
                ' The empty code lets the unit be left blank without failing the domain check;
                ' Execute then substitutes the first unit of this list.
                pSValueDomain.AddStringCode("", "")
                pParamInfo.Domain = pSValueDomain
                pArray.Add(pParamInfo)

                '3 AREA FIELD NAME
                pParamInfo = New GPParameter
                pParamInfo.DataType = New FieldType
                Dim pFieldDomain As IGPFieldDomain = New GPFieldDomain
                ' Only these four numeric field types pass validation, so text or date fields
                ' cannot be chosen.
                pFieldDomain.AddType(esriFieldType.esriFieldTypeSmallInteger)
                pFieldDomain.AddType(esriFieldType.esriFieldTypeInteger)
                pFieldDomain.AddType(esriFieldType.esriFieldTypeSingle)
                pFieldDomain.AddType(esriFieldType.esriFieldTypeDouble)
                pParamInfo.Domain = pFieldDomain
                pParamInfo.Value = New Field
                pParamInfo.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParamInfo.DisplayName = PublicFunctions.GetResourceString(74978)
                pParamInfo.Enabled = True
                pParamInfo.AddDependency(PublicFunctions.GetResourceString(67242))
                pParamInfo.Name = PublicFunctions.GetResourceString(74999)
                pParamInfo.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                ' Attaches the control built from the identifier read at the top of the property.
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
                ' Derived, so the framework does not ask the user for it; Execute reads only
                ' positions 0 to 3 and never reads this element.
                pParamInfo.ParameterType = esriGPParameterType.esriGPParameterTypeDerived
                pArray.Add(pParamInfo)
                Return pArray
            Catch
                Return Nothing
            End Try
        End Get
    End Property

    Private Function IGPFunction_Validate(ByVal paramvalues As IArray, ByVal updateValues As Boolean, ByVal envMgr As IGPEnvironmentManager) As IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate
        ' ParameterInfo is rebuilt on every validation, so values are always checked against the
        ' rules declared above.
        Return m_GPUtils.InternalValidate(IGPFunction_ParameterInfo, paramvalues, updateValues, True, envMgr)
    End Function

    ''' <summary>
    ''' Função que executa o cálculo da área
    ''' </summary>
    ''' <param name="paramvalues">
    ''' 0 - Feature Layer de Input
    ''' 1 - Spatial Reference de Output da área
    ''' 2 - Unidade de Output da área
    ''' 3 - Campo de área do Input 
    ''' </param>
    Private Sub IGPFunction_Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute
        Dim result As Boolean
        Dim fClass As IFeatureClass = Nothing
        Dim SR As ISpatialReference = Nothing

        Try


            m_core = New etgw_100_92.ETGW_Core

            Dim pGeoDataset As IGeoDataset
            pParameters = paramvalues

            '0
            Parameter = CType(pParameters.Element(0), IGPParameter).Value
            ' A value that arrives wrapped as a variable is unpacked first, giving the concrete
            ' value that the decode and text calls expect.
            If TypeOf Parameter Is IGPVariable Then Parameter = m_GPUtils.UnpackGPValue(Parameter)
            Dim pQueryFilter As IQueryFilter = Nothing
            ' Resolves the layer to its feature class; only the feature class goes on, viewed next
            ' as a geodataset to read its spatial reference.
            m_GPUtils.DecodeFeatureLayer(Parameter, fClass, pQueryFilter)
            pGeoDataset = CType(fClass, IGeoDataset)

            '1
            Parameter = CType(pParameters.Element(1), IGPParameter).Value
            If TypeOf Parameter Is IGPVariable Then Parameter = m_GPUtils.UnpackGPValue(Parameter)
            ' An empty parameter means the dataset's own spatial reference is used.
            If Not Parameter.IsEmpty Then
                Dim mySR As IGPSpatialReference = Parameter
                SR = mySR.SpatialReference
                ' Names are compared case-insensitively: a requested reference whose name differs
                ' only in case, such as abc against ABC, is kept, while any other name triggers a
                ' warning and the dataset's reference replaces it.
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
            ' A blank unit, including the empty code from the domain, becomes the first unit of
            ' the coded list.
            If Len(MeasureUnit) = 0 Then
                MeasureUnit = GetResourceString(41210)
            End If

            '3
            Dim CalculationName As String = String.Empty
            Parameter = CType(pParameters.Element(3), IGPParameter).Value
            If TypeOf Parameter Is IGPVariable Then Parameter = m_GPUtils.UnpackGPValue(Parameter)
            Dim FieldName As String = Parameter.GetAsText()
            ' A blank field choice is replaced by a default field name taken from the resources.
            If Len(FieldName) = 0 Then
                FieldName = GetResourceString(74654)
            End If
            result = et_CalculateArea(fClass, SR, MeasureUnit, FieldName, CalculationName)

            ' A False result is reported as an error with code 2, the resource text followed by
            ' CalculationName, and the sub ends.
            If Not result Then
                message.AddError(2, GetResourceString(76299) & CalculationName)
                Exit Sub
            End If

        Catch
            ' Any exception from decoding or from the calculation lands here and is turned into an
            ' error message with Err.Description after the resource prefix.
            message.AddError(2, GetResourceString(76382) & Err.Description)
        End Try

    End Sub

#End Region
End Class
End Namespace
