' Implements a geoprocessing tool that dissolves an input polyline feature class into a new output
' feature class, optionally grouped by one field. The framework reads ParameterInfo to get three
' parameters in a fixed order: input layer, output feature class, and an optional field that
' depends on the input. Validate caches those definitions in infoarray, runs the standard checks,
' then checks the output folder and predicts the output's field list from the input. Execute
' unpacks the same three values by position, handles an existing output according to the overwrite
' setting, and passes everything to the core object's DissolvePolylines. The eValue field is
' shared scratch space that both Validate and Execute overwrite.
Imports ESRI.ArcGIS
Imports System.IO
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Geometry

Namespace RaldeLia
Public Class LORBEVANCleanPseudo
    Implements ESRI.ArcGIS.Geoprocessing.IGPFunction

    ''' <summary>
    ''' Holds whichever parameter value is being worked on at the moment; each pass in Validate and
    ''' each step in Execute replaces it, so its content means nothing between calls.
    ''' </summary>
    Private eValue As ESRI.ArcGIS.Geodatabase.IGPValue
    ''' <summary>
    ''' Filled on the first Validate call and reused afterwards, so parameter definitions and user
    ''' values are matched by the same index on every validation.
    ''' </summary>
    Private infoarray As IArray
    Private m_GPUtilities As Geoprocessing.GPUtilities = New Geoprocessing.GPUtilitiesClass
    ''' <summary>
    ''' Created anew in IsLicensed and again at the start of Execute, so Execute does not depend on
    ''' IsLicensed having run first.
    ''' </summary>
    Private VelriVan As etgw_100_92.ETGW_Core

    Private ReadOnly Property FunctionName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            Return "Clean pseudonode polylines"
        End Get
    End Property

    Private ReadOnly Property IGPFunction_FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            Return ETGW_Name.ETGW_NameTool(10)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            Return 2150
        End Get
    End Property

    Private ReadOnly Property IGPFunction_HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            ' The help file is looked up next to the running application's own directory, not next
            ' to the data.
            Return My.Application.Info.DirectoryPath + "\ET_GeoWizards_Help.chm"
        End Get
    End Property

    Private ReadOnly Property IGPFunction_MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            Return "ET_Clean_Pseudo.xml"
        End Get
    End Property

    Private ReadOnly Property IGPFunction_Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            Return "VelriVan_CleanPseudo"
        End Get
    End Property

    Private ReadOnly Property IGPFunction_DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            'No tool dialog
            Return Nothing
        End Get
    End Property

    Private Function IGPFunction_GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
        'No Renderer
        Return Nothing
    End Function

    Private Function IGPFunction_IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        VelriVan = New etgw_100_92.ETGW_CoreClass

        Dim VelriVan_Licensed As Short
        VelriVan_Licensed = VelriVan.ET_Torbi(552988)

        ' Only a return of exactly 101 from the core check counts as licensed; every other value
        ' falls through to False.
        If VelriVan_Licensed = 101 Then

            IGPFunction_IsLicensed = True
            Exit Function

        End If

        IGPFunction_IsLicensed = False
    End Function

    Private ReadOnly Property IGPFunction_ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            ' Each read builds a fresh array, so callers never share parameter objects. Index
            ' order 0 input, 1 output, 2 field is what Validate and Execute rely on, and any
            ' failure while building returns Nothing instead of throwing.
            Dim pUIDFieldSelect As ESRI.ArcGIS.esriSystem.IUID = New ESRI.ArcGIS.esriSystem.UID
            Try
                ' This class ID is attached to parameter 2 as its control, giving the field
                ' parameter its field picker.
                pUIDFieldSelect.Value = "{67188BDD-19BA-4c2b-8211-2104CB8C76AD}"

                Dim parameterArray As IArray = New ArrayClass
                Dim parameter As IGPParameterEdit3 = New GPParameter

                Dim mydie As IGPFeatureClassDomain = New GPFeatureClassDomain

                ' Limiting the domain to polylines makes validation reject point or polygon layers
                ' before Execute runs.
                mydie.AddType(esriGeometryType.esriGeometryPolyline)

                '0 Input Feature class
                parameter.DataType = New GPFeatureLayerType
                parameter.Domain = mydie
                parameter.Value = New GPFeatureLayer
                parameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                parameter.DisplayName = "Input line feature class"
                parameter.Name = "in_feature_class"
                parameter.Enabled = True
                parameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                parameterArray.Add(parameter)

                '1 Output Feature class.
                parameter = New GPParameter
                parameter.DataType = New DEFeatureClassType
                parameter.Value = New DEFeatureClass
                parameter.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                parameter.DisplayName = "Output Feature Class Name"
                parameter.Name = "out_feature_class"
                parameter.Enabled = True
                parameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                parameterArray.Add(parameter)

                '2 Dissolve field name
                parameter = New GPParameter
                parameter.DataType = New Geodatabase.FieldType
                Dim fieldDomain As IGPFieldDomain = New GPFieldDomain
                ' The field parameter accepts numeric, text and date fields; other field types are
                ' left out of the domain and cannot be picked.
                fieldDomain.AddType(esriFieldType.esriFieldTypeSmallInteger)
                fieldDomain.AddType(esriFieldType.esriFieldTypeInteger)
                fieldDomain.AddType(esriFieldType.esriFieldTypeSingle)
                fieldDomain.AddType(esriFieldType.esriFieldTypeDouble)
                fieldDomain.AddType(esriFieldType.esriFieldTypeString)
                fieldDomain.AddType(esriFieldType.esriFieldTypeDate)
                parameter.Domain = fieldDomain
                parameter.Value = New Field
                parameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                parameter.DisplayName = "Feature class"
                parameter.Enabled = True
                ' The dependency makes the field choices come from whichever layer is set as
                ' in_feature_class; without it the picker has no fields to offer.
                parameter.AddDependency("in_feature_class")
                parameter.Name = "pseudo_weed_fields"
                parameter.ParameterType = esriGPParameterType.esriGPParameterTypeOptional

                parameter.ControlCLSID = pUIDFieldSelect
                parameterArray.Add(parameter)

                IGPFunction_ParameterInfo = parameterArray
            Catch
                IGPFunction_ParameterInfo = Nothing
            End Try


        End Get
    End Property

    Private Function IGPFunction_Validate(ByVal paramvalues As IArray, ByVal updateValues As Boolean, ByVal envMgr As IGPEnvironmentManager) As IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate
        Dim Messages As IGPMessages = New GPMessages
        Try
            If infoarray Is Nothing Then
                infoarray = IGPFunction_ParameterInfo
            End If
            ' Internal validation yields one message per parameter, and the checks below change
            ' those messages by index, so message i always belongs to parameter i.
            Messages = m_GPUtilities.InternalValidate(infoarray, paramvalues, updateValues, True, envMgr)
            Dim i As Integer
            For i = 0 To infoarray.Count - 1
                Dim inputParam As IGPParameter = infoarray.Element(i)
                Dim userParam As IGPParameter = paramvalues.Element(i)
                eValue = m_GPUtilities.UnpackGPValue(userParam)
                'get the input message from GP messages
                Dim outMsg As IGPMessage = Messages.GetMessage(i)

                ' Empty values get no custom checks and keep only the result of internal
                ' validation.
                If (Not eValue.IsEmpty) Then
                    Select Case i
                        Case 0
                            If (m_GPUtilities.Exists(eValue)) Then
                                Dim outputName As String = eValue.GetAsText
                                ' An existing input whose text holds an apostrophe is rewritten by
                                ' FixString and set back on the value; the message returned by
                                ' SetAsText is not used.
                                If (outputName.Contains("'")) Then
                                    outputName = ETGW_Utilities.FixString(outputName)
                                    Dim outMsg2 As IGPMessage = eValue.SetAsText(outputName)
                                End If
                            End If
                        Case 1
                            Dim outputName As String = eValue.GetAsText
                            ' The cleaned name is used only locally, to find the file name and the
                            ' folder below.
                            If (outputName.Contains("'")) Then
                                outputName = ETGW_Utilities.FixString(outputName)
                            End If

                            Dim LFileName As String = ETGW_Utilities.RemoveDirFromPath(outputName)


                            ' Taking Parent of the full output path gives the containing folder,
                            ' so "C:\data\out.shp" is checked as "C:\data".
                            Dim outputDir As DirectoryInfo = My.Computer.FileSystem.GetDirectoryInfo(outputName)
                            outputDir = outputDir.Parent
                            ' A missing or read-only folder replaces the output parameter's
                            ' message with an error and ends the loop, so the field parameter is
                            ' not checked on that pass.
                            If Not outputDir.Exists Then
                                Messages.ReplaceError(i, 2, inputParam.DisplayName + " output workspace: " + outputDir.FullName + " is not a valid directory.")
                                Exit For
                            Else
                                ' The attribute bitmask ANDed with ReadOnly is above zero only
                                ' when the read-only flag is set.
                                If ((outputDir.Attributes And IO.FileAttributes.ReadOnly) > 0) Then
                                    Messages.ReplaceError(i, 2, inputParam.DisplayName + " output workspace: " + outputDir.FullName + " is read only.")
                                    Exit For
                                End If
                            End If

                            ' Without a file name there is no output to describe, so schema
                            ' building is skipped and the loop goes on to the next parameter.
                            If (LFileName = String.Empty) Then
                                Continue For
                            End If

                            Dim LV As IGPValue
                            Dim uParam As IGPParameter
                            uParam = paramvalues.Element(0)
                            LV = m_GPUtilities.UnpackGPValue(uParam)

                            ' The output schema is built from the input parameter at index 0; if
                            ' that cannot be read as a data element table, validation stops here
                            ' and the output value is left as it is.
                            Dim aDEName As IDETable = m_GPUtilities.DecodeDETable(LV)
                            Dim LDEF As IDEFeatureClass

                            If (aDEName Is Nothing) Then
                                Exit For
                            End If

                            ' The input is a feature class because of the polyline domain, so its
                            ' shape type can be copied to the output further down.
                            LDEF = aDEName

                            Dim LOof As IFieldsEdit
                            LOof = aDEName.Fields
                            Dim LcloneOofFields As IClone
                            LcloneOofFields = LOof
                            Dim LcloneNewOofFields As IFieldsEdit
                            ' The fields are cloned so that the changes below touch only the copy
                            ' and leave the input's description unchanged.
                            LcloneNewOofFields = LcloneOofFields.Clone
                            Dim LNewOof As IFields = Nothing

                            ' Two special file names pick a field-type conversion from the
                            ' utilities; for any other name the cloned fields are kept as they
                            ' are.
                            If (LFileName = "SourceDBaseFieldNames") Then
                                LNewOof = ETGW_Utilities.SetDBaseFieldType(LcloneNewOofFields)
                            ElseIf (LFileName = "SourceVPFFieldNames") Then
                                LNewOof = ETGW_Utilities.SetVPFFieldType(LcloneNewOofFields)
                            Else
                                LNewOof = Nothing
                            End If

                            If (Not LNewOof Is Nothing) Then
                                LcloneNewOofFields = LNewOof
                            End If

                            Dim LuniqueNameIndex As Long
                            ' GP_Target_Count is added as an integer field only when it is
                            ' missing, so repeated validations never add it twice.
                            LuniqueNameIndex = LcloneNewOofFields.FindField("GP_Target_Count")

                            'Field does not exist
                            If (LuniqueNameIndex = -1) Then

                                Dim LOf As IFieldEdit ' as new field
                                LOf = New Field
                                LOf.Name = "GP_Target_Count"
                                LOf.Type = esriFieldType.esriFieldTypeInteger
                                LcloneNewOofFields.AddField(LOf)

                            End If


                            'Update the fields
                            LcloneOofFields = eValue
                            ' The output value is cloned instead of edited in place, then given
                            ' the input's shape type and the new field list, and packed back into
                            ' the user's parameter so the framework shows the expected output
                            ' schema.
                            Dim LclonedGPValue As IGPValue
                            LclonedGPValue = LcloneOofFields.Clone
                            Dim LEditiDEFC As IDEFeatureClass = LclonedGPValue
                            LEditiDEFC.ShapeType = LDEF.ShapeType
                            Dim LEditiDET As IDETable = LEditiDEFC
                            LEditiDET.Fields = LcloneNewOofFields
                            LclonedGPValue = LEditiDET
                            m_GPUtilities.PackGPValue(LclonedGPValue, userParam)

                        Case 2
                            'nothing to do
                    End Select

                End If

            Next i


            ' Any exception adds one general error to the messages gathered so far and still
            ' returns them, so the framework always gets a message set back.
            IGPFunction_Validate = Messages
        Catch
            Messages.AddError(2, "Error in Validate: " + Err.Description + ".")
            IGPFunction_Validate = Messages
        End Try
    End Function

    ''' <summary>
    ''' Errors are reported through message, and Exit Sub stops the run; nothing is thrown back to
    ''' the framework.
    ''' </summary>
    Private Sub IGPFunction_Execute(ByVal paramvalues As IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As IGPEnvironmentManager, ByVal message As IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute
        Dim inFeat As ESRI.ArcGIS.Geodatabase.IFeatureClass = Nothing
        Dim ouFeat As ESRI.ArcGIS.Geodatabase.IFeatureClass
        Dim lyrParam As ESRI.ArcGIS.Geoprocessing.IGPParameter
        Dim PseudoFields As String = String.Empty

        Try
            VelriVan = New etgw_100_92.ETGW_CoreClass
            ' This local array shadows the cached field and holds the user's values, not the
            ' parameter definitions.
            Dim infoarray As IArray = paramvalues

            'Get the first layer
            lyrParam = infoarray.Element(0)
            eValue = lyrParam.Value

            ' A value may come as a variable; it is unpacked first so DecodeFeatureLayer gets the
            ' real layer value and fills inFeat by reference.
            Dim lgpVal As ESRI.ArcGIS.Geodatabase.IGPVariable = TryCast(eValue, ESRI.ArcGIS.Geodatabase.IGPVariable)
            If Not lgpVal Is Nothing Then
                eValue = m_GPUtilities.UnpackGPValue(eValue)
            End If
            m_GPUtilities.DecodeFeatureLayer(eValue, inFeat, Nothing)

            'Get the output Feature class.
            lyrParam = infoarray.Element(1)
            eValue = lyrParam.Value
            Dim lgpVal2 As ESRI.ArcGIS.Geodatabase.IGPVariable = TryCast(eValue, ESRI.ArcGIS.Geodatabase.IGPVariable)
            If Not lgpVal2 Is Nothing Then
                eValue = m_GPUtilities.UnpackGPValue(eValue)
            End If

            ' The output path text is later passed to DissolvePolylines as the output name.
            Dim OutputName As String = eValue.GetAsText

            Dim Env As ESRI.ArcGIS.Geoprocessing.IGeoProcessorSettings
            Env = envMgr
            ' An existing output is deleted with a warning only when overwrite is on; otherwise
            ' the run ends with an error before any processing.
            If m_GPUtilities.Exists(eValue) = True Then
                If Env.OverwriteOutput = True Then
                    message.AddWarning(OutputName + " exists. It will be overwritten.")
                    m_GPUtilities.Delete(eValue)
                Else
                    message.AddError(2, OutputName + " exists. Unable to overwrite.")
                    Exit Sub
                End If
            End If

            'Dissolve field.
            lyrParam = infoarray.Element(2)
            eValue = lyrParam.Value
            Dim lgpVal3 As ESRI.ArcGIS.Geodatabase.IGPVariable = TryCast(eValue, ESRI.ArcGIS.Geodatabase.IGPVariable)
            If Not lgpVal3 Is Nothing Then
                eValue = m_GPUtilities.UnpackGPValue(eValue)
            End If
            ' An empty text here means no field was chosen.
            PseudoFields = eValue.GetAsText()


            Dim PseudoArray() As String
            ' Empty text gives a zero-length array through ReDim to -1; otherwise the whole text
            ' becomes one element, so "ROAD_ID" gives a one-item array and at most one name
            ' reaches the dissolve.
            If Len(PseudoFields) = 0 Then
                ReDim PseudoArray(-1)
            Else
                ReDim PseudoArray(0)
                PseudoArray(0) = PseudoFields
            End If
            Dim outmessage As String
            outmessage = String.Empty
            ' The core returns Nothing when it cannot build the output and puts the reason in
            ' outmessage, which is used in the error below.
            ouFeat = VelriVan.DissolvePolylines(inFeat, OutputName, PseudoArray, outmessage)

            ''Could not create the output feature class
            If ouFeat Is Nothing Then
                message.AddError(2, "Could not create Output Pseudonode cleaned dataset : " + outmessage)
                Exit Sub
            End If


        Catch
            ' Any exception, including one from the core call, is reported as a single error with
            ' its description.
            message.AddError(2, "Error in Execute: " + Err.Description)
        End Try

    End Sub
End Class
End Namespace
