' Defines an ArcGIS geoprocessing tool that builds a TIN result from a feature layer and writes a
' polygon feature class. The framework reads ParameterInfo for the three parameters: input layer,
' output feature class and template field. Validate caches those definitions and runs the default
' checks. It also derives the output's schema from the input's fields. Execute reads the same
' three values by position, clears or rejects an existing output, and hands the work to the core
' object's BuildTIN. Both methods reuse the m_value field as scratch, so neither keeps a value in
' it between calls.
Imports System
Imports System.Linq
Imports System.Text
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Editor
Imports etgw_100_92

Namespace RaldeLia
''' <summary>
''' Implements IGPFunction, so the geoprocessing framework drives it through properties plus
''' Validate and Execute, with the parameter array in the fixed order 0 input, 1 output, 2 template.
''' </summary>
Public Class LORBEVANBuildTIN
    Implements IGPFunction
    ''' <summary>
    ''' Scratch holder for whichever parameter value is being handled; Validate and Execute
    ''' overwrite it on each step, so it carries nothing between calls.
    ''' </summary>
    Private m_value As IGPValue
    ''' <summary>
    ''' Cache of the parameter definitions, filled lazily on the first Validate so later validations
    ''' do not rebuild the array.
    ''' </summary>
    Private m_paramInfo As IArray
    Private m_gpUtilities As GPUtilities = New GPUtilities
    ''' <summary>
    ''' Created anew by IsLicensed and again by Execute, so Execute does not depend on a licence
    ''' check having run first.
    ''' </summary>
    Private m_core As ETGW_Core


    Public ReadOnly Property DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            DisplayName = LocalizeString.GetString(11851)
        End Get
    End Property
    Public ReadOnly Property FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            FullName = GetFullName(18)
        End Get
    End Property
    Public ReadOnly Property HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            HelpContext = 2080
        End Get
    End Property
    Public ReadOnly Property HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            HelpFile = My.Application.Info.DirectoryPath & LocalizeString.GetString(46447)
        End Get
    End Property
    Public ReadOnly Property MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            MetadataFile = LocalizeString.GetString(106414)
        End Get
    End Property
    Public ReadOnly Property Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            Name = LocalizeString.GetString(2415)
        End Get
    End Property
    Public ReadOnly Property DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            DialogCLSID = Nothing
        End Get
    End Property

    Public Function GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
        GetRenderer = Nothing
    End Function
    Public Function IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        m_core = New ETGW_Core
        ' The tool counts as licensed only when the core's check returns exactly 101; any other
        ' result, including an exception, leaves it unavailable.
        If m_core.ET_Torbi(552988) = 101 Then Return True Else Return False
    End Function

    Public ReadOnly Property ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            Dim pParam As IGPParameterEdit
            Dim pUID As UID = New UIDClass
            Try
                ' This UID later becomes the template parameter's ControlCLSID, so the template
                ' field is edited with that control instead of the default one.
                pUID.Value = LocalizeString.GetString(69631)

                'paramvalues -
                '   0 - fc
                '   1 - result fc
                '   2 - tin_Template

                ParameterInfo = New ESRI.ArcGIS.esriSystem.Array

                'Input feature class
                pParam = New GPParameter
                ' The input takes a feature layer rather than a bare feature class, which lets
                ' Execute decode both the class and any layer query filter.
                pParam.DataType = New GPFeatureLayerType
                pParam.Value = New GPFeatureLayer
                pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParam.DisplayName = LocalizeString.GetString(67215)
                pParam.Name = LocalizeString.GetString(67242)
                pParam.Enabled = True
                pParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                ParameterInfo.Add(pParam)

                'Output feature class
                pParam = New GPParameter
                pParam.DataType = New DEFeatureClassType
                pParam.Value = New DEFeatureClass
                pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                pParam.DisplayName = LocalizeString.GetString(67611)
                pParam.Enabled = True
                pParam.Name = LocalizeString.GetString(67652)
                pParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                ParameterInfo.Add(pParam)


                'TIN Template
                pParam = New GPParameter

                ' The template parameter is a field chosen from the input layer, limited by the
                ' domain below.
                pParam.DataType = New FieldType
                ' We also need to add the domain of valid values

                Dim pFieldDomain As IGPFieldDomain = New GPFieldDomain
                ' Only small integer, integer, single and double fields are accepted, so the
                ' template can only name a numeric field.
                pFieldDomain.AddType(esriFieldType.esriFieldTypeSmallInteger)
                pFieldDomain.AddType(esriFieldType.esriFieldTypeInteger)
                pFieldDomain.AddType(esriFieldType.esriFieldTypeSingle)
                pFieldDomain.AddType(esriFieldType.esriFieldTypeDouble)
                pParam.Domain = pFieldDomain

                pParam.Value = New Field
                pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParam.DisplayName = LocalizeString.GetString(106449)
                pParam.Enabled = True
                ' The dependency uses the same name string as the input parameter's Name, which is
                ' how the field list is drawn from the chosen input layer; if either name changes,
                ' the two must still match.
                pParam.AddDependency(LocalizeString.GetString(67242))
                pParam.Name = LocalizeString.GetString(106480)
                pParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pParam.ControlCLSID = pUID
                ParameterInfo.Add(pParam)
            Catch
                ' On any failure the array is Nothing; Validate would then fail on
                ' m_paramInfo.Count and report the error through its own Catch.
                ParameterInfo = Nothing
            End Try
        End Get
    End Property
    ''' <summary>
    ''' Builds on the framework's InternalValidate messages and then adds tool-specific work per
    ''' parameter, using the same index i into both the definitions and the values, so the two
    ''' arrays must stay in the same order.
    ''' </summary>
    Public Function Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate
        Dim i As Integer
        Dim msg As IGPMessage
        Dim messages As IGPMessages = New GPMessages
        Dim param As IGPParameter
        Dim paramValue As IGPParameter
        Dim sText As String = String.Empty
        Try
            ' - Get the parameter information for the Tool               


            If m_paramInfo Is Nothing Then m_paramInfo = ParameterInfo
            ' - Get the param messages from default implementation
            messages = m_gpUtilities.InternalValidate(m_paramInfo, paramvalues, updateValues, True, envMgr)

            For i = 0 To m_paramInfo.Count - 1
                param = m_paramInfo.Element(i)
                paramValue = paramvalues.Element(i)
                m_value = m_gpUtilities.UnpackGPValue(paramValue)
                msg = messages.GetMessage(i)

                ' - Don't try validating an input type parameter if there is no value
                If m_value.IsEmpty = False Then
                    Select Case i
                        Case 0
                            ' For an existing input, a name containing the localized marker is
                            ' replaced by the AliasGet result, so the parameter text holds the
                            ' plain name.
                            If m_gpUtilities.Exists(m_value) Then
                                Dim nameOut As String = m_value.GetAsText

                                ' make sure that we grab the feature layer name
                                If nameOut.Contains(LocalizeString.GetString(41678)) Then
                                    nameOut = AliasGet(nameOut)
                                    Dim value1 As IGPMessage
                                    value1 = m_value.SetAsText(nameOut)
                                End If
                            End If
                        Case 1
                            Dim sOut As String = m_value.GetAsText
                            If sOut.Contains(LocalizeString.GetString(41678)) Then
                                sOut = AliasGet(sOut)
                            End If

                            ' The output name picks the field template: one localized name selects
                            ' integer field options, another selects remove-field options, and any
                            ' other non-empty name is reported as an error on this parameter.
                            Dim sOutFCName As String = GetName(sOut)

                            If sOutFCName <> String.Empty Then

                                Dim inputFC As IGPParameter = paramvalues.Element(0)
                                Dim value As IGPValue = m_gpUtilities.UnpackGPValue(inputFC)

                                Dim inFeatClass As IDETable = m_gpUtilities.DecodeDETable(value)

                                ' If the input cannot be decoded as a table, the loop ends and the
                                ' messages gathered so far are returned unchanged.
                                If inFeatClass Is Nothing Then Exit For
                                Dim insameDES As IDEFeatureClass = inFeatClass

                                Dim insameDEFields As IFieldsEdit = inFeatClass.Fields
                                Dim insameClone As IClone = insameDEFields
                                ' The input fields are cloned so that deriving the output schema
                                ' never edits the input's own field set.
                                Dim inameDEFieldsEdit As IFieldsEdit = insameClone.Clone

                                Dim sameAFields As IFields = Nothing

                                Select Case sOutFCName
                                    Case LocalizeString.GetString(41110)
                                        sameAFields = GPHelpers.GetIntegerFieldOptions(inameDEFieldsEdit)
                                    Case LocalizeString.GetString(41129)
                                        sameAFields = GPHelpers.GetRemoveFieldOptions(inameDEFieldsEdit)
                                    Case Else
                                        messages.ReplaceError(i, 2, param.DisplayName & LocalizeString.GetString(68409))
                                        ' Returning here skips the remaining parameters, so the
                                        ' template parameter receives no further processing in
                                        ' this pass.
                                        Return messages
                                End Select
                                If (sameAFields Is Nothing) = False Then
                                    inameDEFieldsEdit = sameAFields
                                End If
                                Dim outAValue As IClone = m_value
                                ' A clone of the output value is edited and then packed back into
                                ' the parameter, so the derived schema replaces the parameter
                                ' value.
                                Dim outGPValue As IGPValue = outAValue.Clone

                                Dim outFC As IDEFeatureClass = outGPValue
                                ' The derived output is always a polygon class with the chosen
                                ' field set, whatever the input's geometry type is.
                                outFC.ShapeType = esriGeometryType.esriGeometryPolygon
                                Dim outFeatClass As IDETable = outFC
                                outFeatClass.Fields = inameDEFieldsEdit
                                outGPValue = outFeatClass
                                m_gpUtilities.PackGPValue(outGPValue, paramValue)
                            End If
                        Case 2
                    End Select

                End If
            Next
            Return messages
        Catch
            ' Any exception becomes one severity-2 error wrapping Err.Description, returned in
            ' place of the per-parameter messages.
            messages.AddError(2, LocalizeString.GetString(67432) & Err.Description & LocalizeString.GetString(67439))
            Return messages
        End Try

    End Function
    ''' <summary>
    ''' Reads the parameters in order 0, 1, 2; every error path adds a severity-2 message and
    ''' returns, so callers see failure only through the messages.
    ''' </summary>
    Public Sub Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute

        Dim inFeatureClass As IFeatureClass = Nothing

        Dim paramvalue As IGPParameter
        Dim outFeatureClass As IFeatureClass = Nothing

        Try
            ' build the tin
            m_core = New ETGW_Core

            ' A local: the field of this name keeps the definitions that Validate caches.
            Dim m_paramInfo As IArray = paramvalues
            paramvalue = m_paramInfo.Element(0)
            m_value = paramvalue.Value
            ' Values arriving as GP variables are unpacked first, so GetAsText and decoding work
            ' on the real value.
            If (TypeOf (m_value) Is IGPVariable) Then m_value = m_gpUtilities.UnpackGPValue(m_value)
            Dim queryFilter As IQueryFilter = Nothing
            ' DecodeFeatureLayer fills inFeatureClass through its reference argument; the query
            ' filter it returns is not used later.
            m_gpUtilities.DecodeFeatureLayer(m_value, inFeatureClass, queryFilter)

            paramvalue = m_paramInfo.Element(1)
            m_value = paramvalue.Value
            If (TypeOf (m_value) Is IGPVariable) Then m_value = m_gpUtilities.UnpackGPValue(m_value) ' funky code that addresses a weird array
            Dim outputFC As String = m_value.GetAsText

            ' get the gp settings
            Dim gpConfig As IGeoProcessorSettings = envMgr

            ' check to see if the output file exists
            If m_gpUtilities.Exists(m_value) Then
                ' An existing output is deleted, with a warning, only when the geoprocessor allows
                ' overwrite; otherwise the run stops before the template is read.
                If gpConfig.OverwriteOutput = True Then
                    message.AddWarning(outputFC & LocalizeString.GetString(68571))
                    m_gpUtilities.Delete(m_value)
                Else
                    message.AddError(2, outputFC & LocalizeString.GetString(68634))
                    Exit Sub
                End If
            End If

            paramvalue = m_paramInfo.Element(2)
            m_value = paramvalue.Value
            If (TypeOf (m_value) Is IGPVariable) Then m_value = m_gpUtilities.UnpackGPValue(m_value) ' funky code that addresses a weird array
            Dim tinTemplate As String = m_value.GetAsText

            ' buildtin
            Dim abc As String = String.Empty
            ' abc is passed in empty, and its text is appended to the error message when no
            ' feature class comes back.
            outFeatureClass = m_core.BuildTIN(inFeatureClass, outputFC, tinTemplate, abc)
            If outFeatureClass Is Nothing Then
                message.AddError(2, LocalizeString.GetString(106511) & abc)
                Exit Sub
            End If
        Catch
            ' Exceptions from decoding, deleting or building are reported as one error carrying
            ' Err.Description and are not rethrown.
            message.AddError(2, LocalizeString.GetString(106584) & Err.Description)
        End Try
    End Sub

End Class
End Namespace
