' Registers a geoprocessing tool that takes a point feature layer, an output feature class path
' and a field of the input, and hands them to ETGW_Core.PointToMultipoint to build a multipoint
' feature class. The framework reads ParameterInfo for three parameters in a fixed order. It calls
' Validate as values change, so the output's schema can be derived from the input's fields, and
' then calls Execute to do the work. Validate and Execute both read parameters by position 0, 1
' and 2, so the order in ParameterInfo must stay in step with them. IsLicensed gates the tool
' through a check on the core object.
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports System.Runtime.InteropServices
Imports Microsoft.Win32

Namespace RaldeLia
Public Class LORBEVANPointToMultipoint
    Implements ESRI.ArcGIS.Geoprocessing.IGPFunction

#Region "Private Members"

    ''' <summary>
    ''' Scratch holder for the value being unpacked. Validate and Execute overwrite it for each
    ''' parameter, so it carries nothing meaningful between calls.
    ''' </summary>
    Private m_pGPValue As IGPValue
    ''' <summary>
    ''' Parameter definitions cached by Validate on first use. Execute declares a local of the same
    ''' name, so only Validate reads this field.
    ''' </summary>
    Private m_pEnumGPParameters As IArray 'List of Parameters
    ''' <summary>
    ''' Shared helper for validating, unpacking, packing, checking existence and deleting
    ''' geoprocessing values.
    ''' </summary>
    Private m_pUtilities As GPUtilities
    ''' <summary>
    ''' Core object used for the licence check and the conversion; IsLicensed and Execute each
    ''' create it anew.
    ''' </summary>
    Private m_etgwCore As etgw_100_92.ETGW_Core

#End Region

    Public Sub New()
        m_pUtilities = New GPUtilities
    End Sub

#Region "Interface implementations"
    Private ReadOnly Property DisplayName() As String Implements _
                  ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            Return CommandCaption
        End Get
    End Property
    Private ReadOnly Property FullName() As IName Implements _
              ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName

        Get
            ' The cast assumes GetFunctionName returns an object that implements IName.
            Return CType(GetFunctionName(87), IName)
        End Get
    End Property
    Private ReadOnly Property HelpContext() As Integer Implements _
              ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            Return 6180
        End Get
    End Property

    Private ReadOnly Property HelpFile() As String Implements _
    ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            ' Plain concatenation adds no separator, so CategoryHelpFile must begin with one if
            ' the directory path lacks it.
            Return My.Application.Info.DirectoryPath + CategoryHelpFile
        End Get
    End Property
    Private ReadOnly Property MetadataFile() As String Implements _
              ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            Return gcPointToMultipointMetadataFile
        End Get
    End Property
    Private ReadOnly Property Name() As String Implements _
              ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            Return CommandName
        End Get
    End Property
    Private ReadOnly Property DialogCLSID() As ESRI.ArcGIS.esriSystem.UID _
   Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            ' Nothing means the tool supplies no custom dialog class.
            Return Nothing

        End Get
    End Property
    Private Function GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object _
     Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
        ' No parameter gets a custom renderer.
        Return Nothing
    End Function
    Private Function IsLicensed() As Boolean Implements _
              ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed

        m_etgwCore = New etgw_100_92.ETGW_Core
        ' Only a result of 101 reaches the empty Case and falls through to Return True; any other
        ' result, such as 0, hits Case Else and reports the tool as unlicensed.
        Select Case m_etgwCore.ET_Torbi(552988)
            Case 101
            Case Else
                Return False
        End Select

        Return True
    End Function

    Private ReadOnly Property ParameterInfo() As IArray _
     Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            Dim gpParamClassUID As UID = New UIDClass
            Try
                ' This UID is later set as the control for the field parameter. Because it is
                ' assigned inside the Try, a bad GUID makes the whole property return Nothing.
                gpParamClassUID.Value = gcGPDbColumnDomainGUID

                Dim [paramarray] As IArray
                [paramarray] = New ESRI.ArcGIS.esriSystem.Array
                Dim param As IGPParameterEdit

                '0 FeatureClass
                param = New GPParameter
                Dim fcDomain As IGPFeatureClassDomain = New GPFeatureClassDomain
                ' Only point geometry is accepted for parameter 0, matching Execute, which decodes
                ' this value as a feature layer.
                fcDomain.AddType(esriGeometryType.esriGeometryPoint)
                param.DataType = New GPFeatureLayerType
                param.Domain = fcDomain
                param.Value = New GPFeatureLayer
                param.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                param.DisplayName = cPointFLabel
                param.Name = cPointFName
                param.Enabled = True
                param.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                [paramarray].Add(param)

                '1
                param = New GPParameter

                ' The output starts as an empty feature class description; Validate clones it,
                ' sets the multipoint shape and replaces its fields.
                param.DataType = New DEFeatureClassType
                param.Value = New DEFeatureClass
                param.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                param.DisplayName = cMultipointFLabel
                param.Enabled = True
                param.Name = cMultipointFName
                param.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                [paramarray].Add(param)

                '2
                param = New ESRI.ArcGIS.Geoprocessing.GPParameter()
                param.DataType = New ESRI.ArcGIS.Geodatabase.FieldType() 'choises
                Dim cmbfieldDomain As IGPFieldDomain = New GPFieldDomain
                ' Only numeric and text field types are offered.
                cmbfieldDomain.AddType(esriFieldType.esriFieldTypeSmallInteger)
                cmbfieldDomain.AddType(esriFieldType.esriFieldTypeInteger)
                cmbfieldDomain.AddType(esriFieldType.esriFieldTypeSingle)
                cmbfieldDomain.AddType(esriFieldType.esriFieldTypeDouble)
                cmbfieldDomain.AddType(esriFieldType.esriFieldTypeString)
                param.Domain = cmbfieldDomain
                param.Value = New ESRI.ArcGIS.Geodatabase.Field
                param.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                param.DisplayName = cCHooseAnExistingFieldLabel
                param.Enabled = True
                ' The dependency makes the field list come from the layer chosen in parameter 0,
                ' so cPointFName must match the name set there.
                param.AddDependency(cPointFName)
                param.Name = cChooseAnExistingFieldName
                param.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeRequired
                param.ControlCLSID = gpParamClassUID
                [paramarray].Add(param)

                Return [paramarray]

            Catch
                ' Any failure while building the list yields Nothing rather than a partial list.
                Return Nothing
            End Try
        End Get
    End Property
    Private Function Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, _
            ByVal updateValues As Boolean, _
            ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages _
        Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate

        Dim messages As IGPMessages = New GPMessages
        Dim errorCOunt As Integer = -1

        Dim pGPParam, pOutGPParam As IGPParameter
        Dim sField As String = String.Empty
        Try
            ' ParameterInfo builds new objects on every read, so the definitions are cached once.
            If m_pEnumGPParameters Is Nothing Then m_pEnumGPParameters = ParameterInfo

            ' The standard checks run first and produce one message per parameter, which the loop
            ' below reads by index and may replace.
            messages = m_pUtilities.InternalValidate(m_pEnumGPParameters, paramvalues, updateValues, True, envMgr)

            Dim cnt As Integer = 0
            For cnt = 0 To m_pEnumGPParameters.Count - 1
                pGPParam = m_pEnumGPParameters.Element(cnt)
                pOutGPParam = paramvalues.Element(cnt)
                m_pGPValue = m_pUtilities.UnpackGPValue(pOutGPParam)

                Dim pGPMessage As IGPMessage = messages.GetMessage(cnt)

                ' Empty values get no further handling here and are left to the standard checks.
                If m_pGPValue.IsEmpty Then

                ElseIf (cnt = 0) Then ' FeatureClass
                    ' An input that does not exist is skipped, so its name is not rewritten.
                    If (m_pUtilities.Exists(m_pGPValue) = False) Then
                        Continue For
                    End If

                    Dim sFCName As String = m_pGPValue.GetAsText
                    ' A name containing cTableAllowedCharacters is passed through
                    ' GeodatabaseNameCheck and written back into the parameter.
                    If sFCName.Contains(cTableAllowedCharacters) Then
                        sFCName = GeodatabaseNameCheck(sFCName)
                        m_pGPValue.SetAsText(sFCName)
                    End If

                ElseIf cnt = 1 Then

                    Dim FCName As String = m_pGPValue.GetAsText
                    ' The checked output name is only used to derive the workspace string; it is
                    ' not written back into the parameter.
                    If FCName.Contains(cTableAllowedCharacters) Then
                        FCName = GeodatabaseNameCheck(FCName)
                    End If

                    Dim sWSName As String = GetWorkspacename(FCName)
                    ' An empty workspace string skips building the output schema.
                    If sWSName = String.Empty Then
                        Continue For
                    End If

                    Dim pGPParam2 As IGPParameter
                    Dim m_pGPValue2 As IGPValue
                    Dim pWSFeedName As IDETable
                    Dim pIFieldsEdit As IFieldsEdit
                    Dim pClone As IClone
                    Dim pNewFieldsEdit As IFieldsEdit

                    Dim pIDEFeatureClass2, pInDEFeatureClass As IDEFeatureClass
                    Dim pInGPValue2 As IGPValue
                    '-----------

                    pGPParam2 = paramvalues.Element(0)
                    m_pGPValue2 = m_pUtilities.UnpackGPValue(pGPParam2)

                    pWSFeedName = m_pUtilities.DecodeDETable(m_pGPValue2)

                    ' If the input cannot be decoded as a table description, the loop stops and
                    ' the remaining parameters are left as InternalValidate set them.
                    If pWSFeedName Is Nothing Then Exit For

                    pInDEFeatureClass = pWSFeedName
                    pIFieldsEdit = pWSFeedName.Fields
                    pClone = pIFieldsEdit
                    ' The fields are cloned so that the edits below change only the output schema,
                    ' not the input description.
                    pNewFieldsEdit = pClone.Clone

                    'Test for IFields
                    Dim pNewFields As IFields = Nothing
                    ' The workspace string chooses the field set. cPointID and cNoNewField each
                    ' map to a builder, while any other value replaces this parameter's message
                    ' with an error and ends the loop.
                    Select Case sWSName
                        Case cPointID
                            pNewFields = GetPointIDFields(CType(pNewFieldsEdit, IFields))

                        Case cNoNewField
                            pNewFields = GetNoNewFields(CType(pNewFieldsEdit, IFields))

                        Case Else
                            messages.ReplaceError(cnt, 2, pGPParam.DisplayName & " is empty!")
                            Exit For
                    End Select

                    ' A builder that returns Nothing leaves the cloned input fields in place.
                    If Not pNewFields Is Nothing Then
                        pNewFieldsEdit = CType(pNewFields, IFieldsEdit)
                    End If

                    ' Create the field.
                    Dim fieldID As Long = pNewFieldsEdit.FindField("ADD_ID")

                    ' FindField returns -1 for a missing name, so ADD_ID is added as an integer
                    ' field only when it is absent.
                    If (fieldID = -1) Then
                        Dim pField As IFieldEdit = New Field
                        pField.Name = "ADD_ID"
                        pField.Type = esriFieldType.esriFieldTypeInteger
                        pNewFieldsEdit.AddField(pField)
                    End If
                    '-----------
                    pClone = m_pGPValue
                    ' The output value is cloned, given the multipoint shape and the new fields,
                    ' and packed back into the output parameter, so the derived schema shows
                    ' before Execute runs.
                    pInGPValue2 = CType(pClone.Clone, IGPValue)
                    pIDEFeatureClass2 = pInGPValue2
                    pIDEFeatureClass2.ShapeType = esriGeometryType.esriGeometryMultipoint
                    pWSFeedName = pIDEFeatureClass2
                    pWSFeedName.Fields = pNewFieldsEdit

                    pInGPValue2 = pWSFeedName
                    m_pUtilities.PackGPValue(pInGPValue2, pOutGPParam)


                ElseIf cnt = 2 Then

                End If

            Next

            Return messages

        Catch
            ' Any exception becomes a single error carrying Err.Description instead of escaping to
            ' the framework.
            messages.AddError(2, "An error occured in the Validate method (ET: " & Err.Description & ")")
            Return messages
        End Try

    End Function

    Private Sub Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, _
            ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) _
        Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute

        Dim pFClass As IFeatureClass = Nothing
        Dim pResultFC As IFeatureClass = Nothing
        Dim pGPParam As IGPParameter
        Dim sAttribSource As String = String.Empty
        Try
            ' A fresh core object is created for each run.
            m_etgwCore = New etgw_100_92.ETGW_CoreClass

            ' This local hides the field of the same name; here it is simply the supplied values.
            Dim m_pEnumGPParameters As IArray = paramvalues
            pGPParam = m_pEnumGPParameters.Element(0)
            m_pGPValue = pGPParam.Value
            ' Values may arrive as variables, as from a model, so they are unpacked to their
            ' underlying value before use.
            Dim pVar As IGPVariable = TryCast(m_pGPValue, IGPVariable)
            If pVar IsNot Nothing Then
                m_pGPValue = m_pUtilities.UnpackGPValue(m_pGPValue)
            End If
            'we get here point feature
            Dim pQueryFilter As IQueryFilter = Nothing
            ' DecodeFeatureLayer fills pFClass and pQueryFilter through its arguments. The filter
            ' is not passed on, so only the feature class reaches the conversion.
            m_pUtilities.DecodeFeatureLayer(m_pGPValue, pFClass, pQueryFilter)
            '--------------------
            pGPParam = m_pEnumGPParameters.Element(1)
            m_pGPValue = pGPParam.Value
            If TypeOf m_pGPValue Is IGPVariable Then
                m_pGPValue = m_pUtilities.UnpackGPValue(m_pGPValue)
            End If
            Dim sResultFC As String = m_pGPValue.GetAsText

            Dim envWS As IGeoProcessorSettings = envMgr

            ' An existing output is deleted only when the environment allows overwriting.
            ' Otherwise the run stops with an error before any conversion.
            If (m_pUtilities.Exists(m_pGPValue)) Then
                If envWS.OverwriteOutput = True Then
                    message.AddWarning(sResultFC & " will be Overwrite!")
                    m_pUtilities.Delete(m_pGPValue)
                Else
                    message.AddError(2, sResultFC & " already exist!")
                    Exit Sub
                End If
            End If


            pGPParam = m_pEnumGPParameters.Element(2)
            m_pGPValue = pGPParam.Value
            Dim pVar2 As IGPVariable = TryCast(m_pGPValue, IGPVariable)
            If pVar2 IsNot Nothing Then
                m_pGPValue = m_pUtilities.UnpackGPValue(m_pGPValue)
            End If
            ' The field parameter's text becomes the attribute source for the conversion.
            sAttribSource = m_pGPValue.GetAsText


            Dim sResult As String = String.Empty

            ' PointToMultipoint returns the new feature class, or Nothing with its reason left in
            ' sResult.
            pResultFC = m_etgwCore.PointToMultipoint(pFClass, sResultFC, sAttribSource, sResult)

            If pResultFC Is Nothing Then
                ' sResult follows the fixed prefix, so the core's own reason appears in the tool's
                ' messages.
                message.AddError(2, "Something went wrong!  (ET: " & sResult)
                Exit Sub
            End If


        Catch
            ' Exceptions are reported as a tool error with Err.Description rather than thrown.
            message.AddError(2, "An error occured in the execute method (ET: " & Err.Description)


        End Try


    End Sub

#End Region

End Class
End Namespace
