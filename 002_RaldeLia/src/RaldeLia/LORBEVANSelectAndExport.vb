Imports System.IO

Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geoprocessing
Imports etgw_100_92

Namespace RaldeLia
Public Class LORBEVANSelectAndExport
    Implements ESRI.ArcGIS.Geoprocessing.IGPFunction

    Private pValue As IGPValue
    ' Cache the parameter information. Used to track the parmater names to use them for querying.
    Private pArrayCache As IArray
    Private gpUtilities As GPUtilities = New GPUtilities

    Private pCore As ETGW_Core

    Public Sub New()
    End Sub

    ReadOnly Property pName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            pName = ET_GeoWizards10.pName & "Selektieren und Zieldaten exportieren"
        End Get
    End Property

    ReadOnly Property pClassName() As IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            pClassName = CType(GetFunctionName(33), IName)
        End Get
    End Property

    ReadOnly Property pHelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            pHelpContext = 2400
        End Get
    End Property

    ReadOnly Property pHelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            pHelpFile = My.Application.Info.DirectoryPath & "\ETGW_HELP.chm"
        End Get
    End Property

    ReadOnly Property pMetaDataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            pMetaDataFile = "LORBEVANSelectAndExport.xml"
        End Get
    End Property

    ReadOnly Property pToolName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            ' Scripts and models call the tool by this name, so changing it breaks existing calls.
            pToolName = "LORBEVANSelectAndexport"
        End Get
    End Property

    ReadOnly Property pDialogClsID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            ' Nothing makes the tool use the default geoprocessing dialog.
            pDialogClsID = Nothing
        End Get
    End Property

    Function GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
        Return Nothing
    End Function

    Function IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        Try

            pCore = New ETGW_Core
            Dim LicenseError As Short

            ' Only a return of 101 counts as licensed. Any other code, or an exception, yields
            ' False.
            LicenseError = pCore.ET_Torbi(552988)

            If LicenseError = 101 Then
                Return True
            End If

        Catch ex As Exception
        End Try
        Return False
    End Function

    ReadOnly Property ParameterInfo() As IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            Try

                'get the first parameter
                'Set up the input table parameter
                Dim pArray As IArray = New ESRI.ArcGIS.esriSystem.Array

                ' The order of the Add calls below defines the indices 0, 1 and 2 read in Validate
                ' and Execute.
                Dim pParam As IGPParameterEdit = New GPParameter

                With pParam
                    .DataType = New GPFeatureLayerType
                    .Value = New GPFeatureLayer
                    .Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    .DisplayName = "Eingangsfeatures"
                    .Name = "ET_Input"
                    .Enabled = True
                    .ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                End With

                pArray.Add(pParam)

                pParam = New GPParameter

                With pParam
                    .DataType = New DEFeatureClassType
                    .Value = New DEFeatureClass
                    .Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                    .DisplayName = "Zieldaten"
                    .Enabled = True
                    .Name = "ET_Output"
                    .ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                End With

                pArray.Add(pParam)


                pParam = New GPParameter

                With pParam
                    .DataType = New GPSQLExpressionType
                    .Value = New GPString
                    .Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    .DisplayName = "Klausel"
                    .Enabled = True
                    ' Ties the clause builder to the input's fields. The string must equal the
                    ' input's Name, so renaming either one breaks the link.
                    .AddDependency("ET_Input")
                    .Name = "ET_Expression"
                    .ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                End With

                pArray.Add(pParam)

                ParameterInfo = pArray

            Catch
                ' Any failure while building the parameters returns Nothing instead of a partial
                ' array.
                ParameterInfo = Nothing
            End Try
        End Get
    End Property

    Function Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate
        Dim pFeatClass As IFeatureClass = Nothing
        Dim pParam As IGPParameter
        Dim param As IGPParameter
        Dim strName As String = String.Empty

        ' Create a messages collection to return. This will be used
        ' in the error handling of the function.
        Dim msgs As IGPMessages = New GPMessages
        Dim pMessage As IGPMessage

        Try
            ' Only create the cache once.
            If pArrayCache Is Nothing Then pArrayCache = ParameterInfo
            ' Internal Validation.
            msgs = gpUtilities.InternalValidate(pArrayCache, paramvalues, updateValues, True, envMgr)

            ' Validate and Execute both assume this order: index 0 is the input, 1 the output and
            ' 2 the clause. The same index also selects the message in msgs, so the parameter
            ' order in ParameterInfo must not change.
            For i As Integer = 0 To pArrayCache.Count - 1
                param = CType(pArrayCache.Element(i), IGPParameter)
                pParam = CType(paramvalues.Element(i), IGPParameter)
                pValue = gpUtilities.UnpackGPValue(pParam)
                pMessage = msgs.GetMessage(i)

                ' Parameters the user has not filled in get no further checks, so an empty output
                ' skips the schema derivation entirely.
                If pValue.IsEmpty = True Then
                    Continue For
                End If

                Select Case i
                    Case 0
                        ' Example to clean up a value in parameter 0 and set it back to the parameter value.
                        If gpUtilities.Exists(pValue) = False Then GoTo skip0
                        strName = pValue.GetAsText

                        ' The text is written back as typed, never cut to its folder part.
                        If strName.Contains("\") Then
                            Dim strFolder As String = GetPathPart(strName)
                            Dim pOutputError As IGPMessage = pValue.SetAsText(strName)
                        End If
skip0:
                    Case 1
                        ' Example getting the path (minus the feature class name) out of parameter 1.
                        Dim strOutputPath As String = pValue.GetAsText
                        If strOutputPath.Contains("\") Then strOutputPath = GetPathPart(strOutputPath)
                        Dim strWorkspaceType As String = GetWorkspaceType(strOutputPath)
                        ' An unrecognised workspace leaves the output schema untouched, with no
                        ' error added.
                        If strWorkspaceType = String.Empty Then Continue For

                        ' Get the input feature class data type and shape from paramvalues.
                        Dim pInputParam As IGPParameter = CType(paramvalues.Element(0), IGPParameter)
                        Dim pInputValue As IGPValue = gpUtilities.UnpackGPValue(pInputParam)

                        ' Decode the input feature class into a DataElement.
                        Dim pDataElement As IDETable
                        pDataElement = gpUtilities.DecodeDETable(pInputValue)

                        ' Make sure that the Input Datatype Feature Class is valid
                        If pDataElement Is Nothing Then
                            ' An undecodable input ends the whole loop. The output keeps its
                            ' previous schema and the clause parameter is not visited.
                            Exit For
                        End If

                        ' Grab the input Feature Class data type.
                        Dim pDEFeatureClass As IDEFeatureClass
                        Dim pInputFeatureClass As IDEFeatureClass
                        pDEFeatureClass = CType(pDataElement, IDEFeatureClass)

                        ' Cast the Requested Fields to its IFields Interface.
                        ' Assume any new fields are added to the Requested fields.
                        Dim pFields As IFieldsEdit
                        Dim pFieldsEdit As IFieldsEdit
                        pFields = CType(pDataElement.Fields, IFieldsEdit)
                        ' Edits go to a clone, so the input's own field collection is never
                        ' changed by the output fields.
                        pFieldsEdit = CType(CType(pFields, IClone).Clone, IFieldsEdit)

                        Dim pOutputFields As IFields = Nothing
                        Select Case strWorkspaceType
                            Case ET_GeoWizards10.s_fGDB
                                ' Add Input feature class fields ontop of the default output fields to the Geodatabase
                                pOutputFields = addFieldToGDBOutput(CType(pFieldsEdit, IFields))
                            Case ET_GeoWizards10.s_fGEdit
                                ' Add Input feature class fields ontop of the default output fields to the coverage
                                pOutputFields = addFieldToCVOutput(CType(pFieldsEdit, IFields))
                            Case Else
                                ' If workspaceType has some other value notify user choices are limited
                                msgs.ReplaceError(i, 2, param.DisplayName & "  Only " _
                                    & ET_GeoWizards10.s_fGEdit & " or " & ET_GeoWizards10.s_fGDB & " may be choices.")
                                ' After reporting the workspace error the loop stops, so the
                                ' output schema is not rewritten.
                                Exit For
                        End Select

                        ' If the new output fields have been created then use those as the new output fields. (otherwise leave the previous output fields)
                        If pOutputFields IsNot Nothing Then pFieldsEdit = CType(pOutputFields, IFieldsEdit)

                        ' Set the clone(update) the Feature Class definition by setting the output fields (input fields + new fields).
                        Dim pOutputValue As IGPValue = CType(CType(pValue, IClone).Clone, IGPValue)
                        ' The output value is cloned before editing. Its shape type is taken from
                        ' the input so the derived schema has matching geometry.
                        pInputFeatureClass = CType(pOutputValue, IDEFeatureClass)
                        pInputFeatureClass.ShapeType = pDEFeatureClass.ShapeType
                        pDataElement = CType(pInputFeatureClass, IDETable)
                        pDataElement.Fields = pFieldsEdit

                        ' Re-encode the output data type
                        pOutputValue = CType(pDataElement, IGPValue)

                        ' Set the gpvalue into the parameter object
                        gpUtilities.PackGPValue(pOutputValue, pParam)

                    ' The clause gets no checks beyond internal validation.
                    Case 2
                End Select
            Next
            ' Return General Message Set
            Validate = msgs

        Catch ex As Exception
            ' Any exception is turned into an error message, so the caller always receives a
            ' message set.
            msgs.AddError(2, "NicHt bekannter Fehler bei der Validierung: " & Err.Description & "  Die Ursache kann sein:  Sind die Anwendungseinstellungen korrekt?")
            Return msgs
        End Try
    End Function

    Sub Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute
        Dim pFeatClass As IFeatureClass = Nothing
        Dim pQFClass As IQueryFilter = Nothing

        Try
            pCore = New ETGW_Core
            ' Make the global paramvalues available to the dialog.
            pArrayCache = paramvalues
            Dim pParam As IGPParameter
            Dim pOutput As IFeatureClass
            Dim pSettings As IGeoProcessorSettings

            ' Get the Input Feature Layer Variable
            pParam = paramvalues.Element(0)
            pValue = pParam.Value
            If TypeOf pValue Is IGPVariable Then
                pValue = gpUtilities.UnpackGPValue(pValue)
            End If
            ' Fills pFeatClass and pQFClass through their by-reference arguments.
            gpUtilities.DecodeFeatureLayer(pValue, pFeatClass, pQFClass)

            ' Get the output feature class name
            pParam = paramvalues.Element(1)
            pValue = pParam.Value
            If TypeOf pValue Is IGPVariable Then
                pValue = gpUtilities.UnpackGPValue(pValue)
            End If

            Dim FC_name As String = pValue.GetAsText
            pSettings = CType(envMgr, IGeoProcessorSettings)
            ' An existing output is deleted only when the overwrite setting is on, with a warning.
            ' Otherwise the run stops with an error before anything is written.
            If gpUtilities.Exists(pValue) Then
                If pSettings.OverwriteOutput Then
                    message.AddWarning(FC_name & " wird ÜBERSCHRIEBEN.")
                    gpUtilities.Delete(pValue)
                Else
                    message.AddError(2, FC_name & " DAS OUTPUT-FEATURE EXISTIERT BEREITS.")
                    Exit Sub
                End If
            End If

            ' Get the where clause, which is only a Text value
            pParam = paramvalues.Element(2)
            pValue = pParam.Value
            If TypeOf pValue Is IGPVariable Then
                pValue = gpUtilities.UnpackGPValue(pValue)
            End If
            Dim pWhere As String = pValue.GetAsText
            ' Keep the layer's own filter so that only the features it admits are exported.
            If pQFClass IsNot Nothing AndAlso Not String.IsNullOrEmpty(pQFClass.WhereClause) Then
                If String.IsNullOrEmpty(pWhere) Then
                    pWhere = pQFClass.WhereClause
                Else
                    pWhere = "(" & pQFClass.WhereClause & ") AND (" & pWhere & ")"
                End If
            End If

            Dim strError As String = String.Empty
            ' A Nothing return means failure, and strError carries the reason added to the error
            ' message.
            pOutput = pCore.SelectAndExport(pFeatClass, FC_name, pWhere, strError)

            If pOutput Is Nothing Then
                message.AddError(2, "Selektier- und Exportfunktion nicht erfolgreich." & strError)
                Exit Sub
            End If

        Catch ex As Exception
            ' Exceptions are reported through the message set and are not rethrown.
            message.AddError(2, "NicHt bekannter Fehler bei der Ausführung. " & Err.Description)
        Finally
            pArrayCache = Nothing
        End Try
    End Sub


End Class
End Namespace
