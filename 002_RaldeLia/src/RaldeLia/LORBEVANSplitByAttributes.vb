' Defines an ArcGIS geoprocessing tool that passes a feature layer, a destination workspace, a
' split field and an optional delimiter to VelriVan.SplitByAttributes. ParameterInfo builds the
' four parameter templates, and their order fixes the indices that Validate and Execute read.
' Validate runs the framework's validation against the cached template and strips single quotes
' from an existing layer's text. Execute unpacks the values and calls the core object. The shared
' paramvalues field is the template during validation and the runtime array during execution, and
' it is cleared afterwards. IsLicensed creates the core object and accepts only one return code.
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geoprocessing

Namespace RaldeLia
Public Class LORBEVANSplitByAttributes

    Implements ESRI.ArcGIS.Geoprocessing.IGPFunction

    ''' <summary>
    ''' Scratch holder that both Validate and Execute overwrite for each parameter they read, so it
    ''' only ever holds the most recently unpacked value.
    ''' </summary>
    Private Inputs As IGPValue
    ''' <summary>
    ''' Holds the template from ParameterInfo inside Validate, but the caller's runtime array inside
    ''' Execute. Execute's Finally resets it to Nothing, so the next Validate rebuilds a fresh
    ''' template.
    ''' </summary>
    Private paramvalues As IArray
    Dim gpUtils As GPUtilities = New GPUtilitiesClass
    ''' <summary>
    ''' Created anew in both IsLicensed and Execute, so no state on it carries over between the
    ''' license check and the run.
    ''' </summary>
    Private VelriVan As etgw_100_92.ETGW_Core

    Private ReadOnly Property IGPFunction_DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            Return "Split Layer by Attributes (ET)"
        End Get
    End Property

    Private ReadOnly Property IGPFunction_FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            Return getFullNameHelp(22)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            Return 2460
        End Get
    End Property

    Private ReadOnly Property IGPFunction_HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            ' Resolved against the application's install directory at each call rather than
            ' stored.
            Return My.Application.Info.DirectoryPath & "\VelriVan.chm"
        End Get
    End Property

    Private ReadOnly Property IGPFunction_MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            Return "LORBEVANSplitLayerByAttributes.xml"
        End Get
    End Property

    Private ReadOnly Property IGPFunction_Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            Return "SplitByAttributes_ET"
        End Get
    End Property

    Private ReadOnly Property DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            ' Returning Nothing lets the framework show its default parameter dialog.
            Return Nothing
        End Get
    End Property

    Private Function IGPFunction_GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
        Return Nothing
    End Function

    Private Function IGPFunction_IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        VelriVan = New etgw_100_92.ETGW_CoreClass
        ' Only an exact result of 101 counts as licensed. Every other value, including an error
        ' code, makes the tool unlicensed.
        Select Case VelriVan.ET_Torbi(552988)
            Case 101
                Return True
            Case Else
                Return False
        End Select
    End Function

    Private ReadOnly Property IGPFunction_ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            Dim [paramArray] As IArray
            Dim layerParam As IGPParameterEdit
            Dim paramName As IGPParameterEdit
            Dim paramField As IGPParameterEdit
            Dim paramField1 As IGPParameterEdit
            Dim fieldDomain As IGPFieldDomain
            Dim uidControl As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass

            Try
                ' This control id is attached only to the split field parameter further down.
                uidControl.Value = ComREghelper.INamesControl
                [paramArray] = New ESRI.ArcGIS.esriSystem.Array

                ' Parameters are added in a fixed order (layer 0, workspace 1, field 2, delimiter
                ' 3). Validate's Select Case and Execute's Element calls rely on those positions.
                layerParam = New GPParameter
                layerParam.DataType = New GPFeatureLayerType
                layerParam.Value = New GPFeatureLayer
                layerParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                layerParam.DisplayName = "Layer"
                layerParam.Name = "Layer"
                layerParam.Enabled = True
                layerParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                [paramArray].Add(layerParam)

                paramName = New GPParameter
                paramName.DataType = New DEWorkspaceType
                paramName.Value = New DEWorkspaceClass
                paramName.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                paramName.DisplayName = "Destination Workspace"
                paramName.Enabled = True
                paramName.Name = "Destination Workspace"
                paramName.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                [paramArray].Add(paramName)

                ' The domain limits the choice to small integer, integer, single, double and
                ' string fields.
                paramField1 = New GPParameter
                paramField1.DataType = New FieldType
                fieldDomain = New GPFieldDomain
                fieldDomain.AddType(ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeSmallInteger)
                fieldDomain.AddType(ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeInteger)
                fieldDomain.AddType(ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeSingle)
                fieldDomain.AddType(ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeDouble)
                fieldDomain.AddType(ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeString)
                paramField1.Domain = fieldDomain
                paramField1.Value = New Field
                paramField1.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                paramField1.DisplayName = "Split attribute field"
                paramField1.Enabled = True
                ' Ties the field list to the parameter whose Name is "Layer", so renaming that
                ' parameter would break the dependency.
                paramField1.AddDependency("Layer")
                paramField1.Name = "Split attribute field"
                paramField1.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                paramField1.ControlCLSID = uidControl
                [paramArray].Add(paramField1)

                ' The only optional parameter; when it is left empty, Execute reads its text as it
                ' stands.
                paramField = New GPParameter
                paramField.DataType = New GPStringType
                paramField.Value = New GPString
                paramField.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                paramField.DisplayName = "Field name delimiter"
                paramField.Enabled = True
                paramField.Name = "Delimiter"
                paramField.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                [paramArray].Add(paramField)

                Return [paramArray]
            Catch
                Return Nothing
            End Try

        End Get
    End Property

    Private Function IGPFunction_Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate
        Dim i As Integer
        Dim strValue As String
        Dim strValue1 As String

        Dim GPParam As IGPParameter
        Dim pGPParam As IGPParameter

        Dim msg As IGPMessage
        Dim msgs As IGPMessages

        Dim pFeatureClass As IFeatureClass = Nothing

        msgs = New GPMessages

        Try
            ' Builds the template lazily. It is reused across Validate calls until Execute clears
            ' it.
            If Me.paramvalues Is Nothing Then
                Me.paramvalues = IGPFunction_ParameterInfo
            End If

            ' InternalValidate checks the user's values against the template and returns one
            ' message per parameter, which is why GetMessage(i) is indexed in step with the loop.
            msgs = gpUtils.InternalValidate(Me.paramvalues, paramvalues, updateValues, True, envMgr)

            For i = 0 To Me.paramvalues.Count - 1
                GPParam = Me.paramvalues.Element(i)
                pGPParam = paramvalues.Element(i)

                Inputs = gpUtils.UnpackGPValue(pGPParam)

                msg = msgs.GetMessage(i)

                ' Empty values are left to the framework's own required or optional checks.
                If Inputs.IsEmpty Then
                    'do nothing
                Else

                    Select Case i
                        Case 0
                            ' Quote stripping applies only to a layer that exists; for example, a
                            ' text of 'Roads' is written back as Roads through SetAsText.
                            If gpUtils.Exists(Inputs) = True Then

                                strValue = Inputs.GetAsText
                                If strValue.Contains("'") Then
                                    strValue = Replace(strValue, "'", "")

                                    Inputs.SetAsText(strValue)
                                End If
                            End If

                        Case 1
                            strValue1 = Inputs.GetAsText
                            If strValue1.Contains("'") Then strValue1 = Replace(strValue1, "'", "")
                        Case 2

                        Case 3

                    End Select
                End If

            Next

            Return msgs
        Catch ex As Exception
            ' Any exception becomes a single error message carrying Err.Description, and the
            ' messages gathered so far are still returned.
            msgs.AddError(2, "Error initializing tool: " & Err.Description & ".")
            Return msgs
        End Try
    End Function

    Private Sub IGPFunction_Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, _
                    ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, _
                    ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, _
                    ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute

        Dim GPParam As IGPParameter
        Dim pFeatureClass As IFeatureClass = Nothing

        Dim strFieldName As String
        Dim strDestWorksp As String
        Dim strLayer As String

        Dim strError As String

        Dim resultBool As Boolean

        Try
            VelriVan = New etgw_100_92.ETGW_CoreClass
            ' Stores the runtime array in the shared field so the reads below go through
            ' Me.paramvalues; Finally clears it again.
            Me.paramvalues = paramvalues

            GPParam = Me.paramvalues.Element(0)
            Inputs = GPParam.Value

            ' A value can arrive wrapped in a variable, so it is unpacked before use. The same
            ' check is repeated for each parameter.
            If TypeOf Inputs Is IGPVariable Then
                Inputs = gpUtils.UnpackGPValue(Inputs)
            End If

            Dim pQueryFilter As IQueryFilter = Nothing
            ' Fills pFeatureClass, and a query filter, by reference from the layer value.
            Call gpUtils.DecodeFeatureLayer(Inputs, pFeatureClass, pQueryFilter)

            ' Elements 1, 2 and 3 are read as plain text into strFieldName, strLayer and
            ' strDestWorksp, in that order, and passed to the core call in that same variable
            ' order.
            GPParam = Me.paramvalues.Element(1)
            Inputs = GPParam.Value
            If TypeOf Inputs Is IGPVariable Then
                Inputs = gpUtils.UnpackGPValue(Inputs)
            End If
            strFieldName = Inputs.GetAsText

            GPParam = Me.paramvalues.Element(2)
            Inputs = GPParam.Value
            If TypeOf Inputs Is IGPVariable Then
                Inputs = gpUtils.UnpackGPValue(Inputs)
            End If
            strLayer = Inputs.GetAsText

            GPParam = Me.paramvalues.Element(3)
            Inputs = GPParam.Value
            If TypeOf Inputs Is IGPVariable Then
                Inputs = gpUtils.UnpackGPValue(Inputs)
            End If
            strDestWorksp = Inputs.GetAsText

            ' Starts empty so that nothing stray is appended to the failure message if the call
            ' does not set it.
            strError = String.Empty

            resultBool = VelriVan.SplitByAttributes(pFeatureClass, strFieldName, strDestWorksp, strLayer, False, Nothing, strError)

            ' A False result adds one error with the returned text and stops. A True result adds
            ' no message at all.
            If Not resultBool Then
                message.AddError(2, "Retry must succeed or fail but not both." & strError)
                Exit Sub
            End If

        Catch
            ' Any exception, including one from the core call, is reported as a single error with
            ' Err.Description appended.
            message.AddError(2, "Can not process Split Layer by Attribute" & Err.Description)
        Finally
            ' Runs on success, failure and the early Exit Sub, so a later Validate never reuses
            ' this run's values as its template.
            Me.paramvalues = Nothing
        End Try

    End Sub

End Class
End Namespace
