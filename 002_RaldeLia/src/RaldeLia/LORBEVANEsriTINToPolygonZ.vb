' Builds a geoprocessing tool that turns a TIN dataset or TIN layer into a polygon feature class
' by handing the work to ETGW_Core. The framework gets four parameters from ParameterInfo: input
' TIN, output feature class, and optional strike and dip. It calls Validate while the user edits
' them and Execute to run the tool. Validate caches the parameter definitions in m_paramInfo,
' checks the input type and writes a polygon schema with eight fields onto the output value.
' Execute opens the TIN and handles an existing output according to the overwrite setting. It then
' defaults strike to 315 and dip to 45 when they are empty and calls the core conversion. Both
' methods read parameters by position, so the order set in ParameterInfo is a contract.
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Geometry
Imports System.Runtime.InteropServices
Imports System.Reflection
Imports System.IO
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.DataSourcesFile
Imports etgw_100_92

Namespace RaldeLia

Public Class LORBEVANEsriTINToPolygonZ
    Implements ESRI.ArcGIS.Geoprocessing.IGPFunction

    ''' <summary>
    ''' Parameter definitions built by ParameterInfo on the first Validate call and reused
    ''' afterwards; positions 0 to 3 (TIN, output, strike, dip) must match the indexes Validate and
    ''' Execute read.
    ''' </summary>
    Dim m_paramInfo As ESRI.ArcGIS.esriSystem.IArray
    ''' <summary>
    ''' Shared helper used for unpacking and packing values, existence checks, opening or decoding
    ''' datasets and deleting outputs.
    ''' </summary>
    Dim m_GPUtils As IGPUtilities = New GPUtilities
    ''' <summary>
    ''' Scratch value reassigned for each parameter in turn before it is read, in both Validate and
    ''' Execute.
    ''' </summary>
    Dim m_Value As IGPValue
    ''' <summary>
    ''' Created in IsLicensed and again in Execute, so Execute does not rely on IsLicensed having
    ''' run first on this instance.
    ''' </summary>
    Private m_Core As ETGW_Core

#Region " Function Properties "

    'DisplayName property returns the name shown for the function
    ReadOnly Property DisplayName() As String Implements IGPFunction.DisplayName
        Get
            ' Caption shown in the tool dialog; the scripting name comes from Name instead.
            Return "TIN to Polygon"
        End Get
    End Property


    ReadOnly Property FullName() As IName Implements IGPFunction.FullName
        Get
            ' Fetches the name object from the factory by a fixed index, which ties this tool to
            ' its entry in the factory.
            Return CType(LORBEVANFunctionFactory.GetFunctionName(91), IName)
        End Get
    End Property

    'HelpContext property returns the help context used for the 
    'tool help and what's this help. The property is used in conjunction 
    'with the HelpFile property
    ReadOnly Property HelpContext() As Integer Implements IGPFunction.HelpContext
        Get
            ' Topic number looked up inside the file returned by HelpFile.
            Return 6140
        End Get
    End Property

    'HelpFile property returns the name of the help file for 
    'the function. This directory is optionally used in conjunction 
    'with the Help Context property
    ReadOnly Property HelpFile() As String Implements IGPFunction.HelpFile
        Get
            ' The help file is expected in the same folder as the running assembly, so it has to
            ' be deployed beside it.
            Return System.IO.Path.Combine(My.Application.Info.DirectoryPath, "VelriVan.chm")
        End Get
    End Property

    'MetadataFile property returns the path to the metadata file 
    ReadOnly Property MetadataFile() As String Implements IGPFunction.MetadataFile
        Get
            Return "TinToPolygon_bkgt.xml"
        End Get
    End Property

    'Name property returns the function name
    ReadOnly Property Name() As String Implements IGPFunction.Name
        Get
            Return "EsriTinToPolygonZ"
        End Get
    End Property

    ReadOnly Property DialogCLSID() As UID Implements IGPFunction.DialogCLSID
        Get
            ' Not implemented, return nothing
            ' (if property is not required) 
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' No parameter gets a custom renderer.
    ''' </summary>
    Function GetRenderer(ByVal pParam As IGPParameter) As Object Implements IGPFunction.GetRenderer
        Return Nothing
    End Function

#End Region

#Region " Function Members "

    'IsLicensed returns whether the function is licensed
    Function IsLicensed() As Boolean Implements IGPFunction.IsLicensed
        ' A new core is built on every call, and the answer depends only on the check below.
        m_Core = New ETGW_Core

        ' The tool counts as licensed only when the core's check returns exactly 101; any other
        ' result disables it.
        If CType(m_Core, _ETGW_Core).ET_Torbi(552988) = 101 Then
            Return True
        Else
            Return False
        End If
    End Function

    'ParameterInfo property returns array of parameters
    ReadOnly Property ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements IGPFunction.ParameterInfo
        Get
            ' Any failure while building the definitions returns Nothing rather than a partly
            ' filled array.
            Try
                ' The order of the Add calls below fixes the parameter indexes 0 to 3.
                Dim paramvalues As ESRI.ArcGIS.esriSystem.IArray = New ESRI.ArcGIS.esriSystem.Array

                Dim in_TinFC As IGPParameterEdit = New GPParameter
                in_TinFC.DataType = New DETinType
                in_TinFC.DataType = New GPTinLayerType
                ' Starts empty; Validate only inspects the input once the user has supplied a
                ' value.
                in_TinFC.Value = New DETin
                in_TinFC.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                in_TinFC.DisplayName = "Input TIN"
                in_TinFC.Enabled = True
                in_TinFC.Name = "Input_TIN"
                in_TinFC.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                paramvalues.Add(in_TinFC)

                Dim out_polyFC As IGPParameterEdit = New GPParameter
                out_polyFC.DataType = New DEFeatureClassType
                ' Its shape type and fields are filled in later by Validate case 1, not here.
                out_polyFC.Value = New DEFeatureClass
                out_polyFC.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                out_polyFC.DisplayName = "Output Feature Class"
                out_polyFC.Enabled = True
                out_polyFC.Name = "Output_Feature_Class"
                out_polyFC.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                paramvalues.Add(out_polyFC)

                Dim in_strikeZ As IGPParameterEdit = New GPParameter
                in_strikeZ.DataType = New GPDoubleType
                in_strikeZ.Value = New GPDouble
                in_strikeZ.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                in_strikeZ.DisplayName = "Strike Z"
                in_strikeZ.Enabled = True
                in_strikeZ.Name = "Strike_Z"
                ' Optional; when left blank, Execute uses a strike of 315.
                in_strikeZ.ParameterType = esriGPParameterType.esriGPParameterTypeOptional

                Dim nrDomainsZ As IGPNumericDomain = New GPNumericDomain
                ' Empty is allowed so the optional field can stay blank; otherwise values must lie
                ' from 0 to 360, with both ends inclusive.
                nrDomainsZ.AllowEmpty = True
                nrDomainsZ.LowLimit = 0
                nrDomainsZ.LowLimitInclusive = True
                nrDomainsZ.SetHighLimit(True, 360)
                in_strikeZ.Domain = CType(nrDomainsZ, IGPDomain)
                paramvalues.Add(in_strikeZ)

                Dim In_dipZ As IGPParameterEdit = New GPParameter
                In_dipZ.DataType = New GPDoubleType
                In_dipZ.Value = New GPDouble
                In_dipZ.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                In_dipZ.DisplayName = "Dip Z"
                In_dipZ.Enabled = True
                In_dipZ.Name = "Dip_Z"
                ' Optional; when left blank, Execute uses a dip of 45.
                In_dipZ.ParameterType = esriGPParameterType.esriGPParameterTypeOptional

                Dim nrDomainsZ2 As IGPNumericDomain = New GPNumericDomain
                nrDomainsZ2.AllowEmpty = True
                nrDomainsZ2.LowLimit = 0
                nrDomainsZ2.LowLimitInclusive = True
                ' Dip must lie from 0 to 90, with both ends inclusive.
                nrDomainsZ2.SetHighLimit(True, 90)
                In_dipZ.Domain = CType(nrDomainsZ2, IGPDomain)
                paramvalues.Add(In_dipZ)

                Return paramvalues

            Catch
                Return Nothing
            End Try
        End Get
    End Property

    'Validate method.
    Function Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, _
          ByVal updateValues As Boolean, _
          ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements IGPFunction.Validate

        Dim pFeatureClass As IFeatureClass = Nothing
        Dim errMsg As IGPMessage
        ' Guarantees a messages object to return even if an exception occurs before
        ' InternalValidate replaces it.
        Validate = New GPMessages
        Dim para As IGPParameter
        Dim para_tmp As IGPParameter
        Dim TmpParamValue As String = String.Empty

        Try
            If m_paramInfo Is Nothing Then m_paramInfo = ParameterInfo
            ' Standard validation runs first and yields one message per parameter in index order;
            ' the checks below overwrite entries by that same index.
            Validate = m_GPUtils.InternalValidate(m_paramInfo, paramvalues, _
                                                  updateValues, True, envMgr)

            Dim i As Integer

            ' Iterates over the definition count and reads paramvalues at the same index, so both
            ' arrays must line up.
            For i = 0 To m_paramInfo.Count - 1

                para = m_paramInfo.Element(i)
                para_tmp = paramvalues.Element(i)
                ' Unpacks variables so the checks see the underlying value and not a model
                ' variable.
                m_Value = m_GPUtils.UnpackGPValue(para_tmp)
                errMsg = Validate.GetMessage(i)

                ' Empty values get no extra checks, so blank optional fields and unfilled paths
                ' add no messages here.
                If Not m_Value.IsEmpty Then

                    Select Case i

                        ' Only an existing dataset is type-checked; for a missing one, whatever
                        ' InternalValidate reported stands.
                        Case 0
                            'check if the input TIN dataset exists on disk
                            If m_GPUtils.Exists(m_Value) Then

                                'First of all, clean up the path field (in case it is quoted)
                                TmpParamValue = m_Value.GetAsText
                                ' Text containing a single quote is passed through
                                ' ET_String.CleanString and written back into the value, so later
                                ' reads get the cleaned text.
                                If TmpParamValue.Contains("'") Then
                                    TmpParamValue = ET_String.CleanString(TmpParamValue)
                                    m_Value.SetAsText(TmpParamValue)
                                End If
                                ' Compares type names as strings: only "Tin" and "Tin Layer" pass,
                                ' and any other type replaces this parameter's message with an
                                ' error.
                                If Not (m_Value.DataType.Name = "Tin Layer" Or m_Value.DataType.Name = "Tin") Then
                                    Validate.ReplaceError(i, 2, para.Name & " must be TIN Dataset or TIN Layer.")
                                End If
                            End If


                        ' Runs on every validation pass, so the output schema is rebuilt each time
                        ' the dialog revalidates.
                        Case 1
                            'the output feature class gets its fields and polygon shape type here

                            TmpParamValue = m_Value.GetAsText

                            If TmpParamValue.Contains("'") Then TmpParamValue = ET_String.CleanString(TmpParamValue)
                            Dim strFileName As String = ET_String.ExtractFileNameFromPath(TmpParamValue)

                            ' When no file name can be extracted from the path, the schema step is
                            ' skipped and the output value is left unchanged.
                            If strFileName = String.Empty Then Continue For

                            Dim pFields As IFieldsEdit = Nothing
                            Dim pField As IFieldEdit
                            Dim fldid As Long

                            ' The collection starts empty, so each FindField call below returns -1
                            ' and all eight fields are added in this order.
                            Dim pFieldsF As IFields = New Fields
                            If pFieldsF IsNot Nothing Then pFields = CType(pFieldsF, IFieldsEdit)

                            fldid = pFields.FindField("ID")

                            If fldid = -1 Then
                                pField = New Field
                                pField.Name = "ID"
                                ' ID is the only integer field; the seven fields after it are
                                ' doubles.
                                pField.Type = esriFieldType.esriFieldTypeInteger
                                pFields.AddField(pField)
                            End If

                            fldid = pFields.FindField("STRIKE_ANGL")
                            If fldid = -1 Then
                                pField = New Field
                                pField.Name = "STRIKE_ANGL"
                                pField.Type = esriFieldType.esriFieldTypeDouble
                                pFields.AddField(pField)
                            End If

                            fldid = pFields.FindField("STRIKE_DIRE")
                            If fldid = -1 Then
                                pField = New Field
                                pField.Name = "STRIKE_DIRE"
                                pField.Type = esriFieldType.esriFieldTypeDouble
                                pFields.AddField(pField)
                            End If

                            fldid = pFields.FindField("STRIKE_LENG")
                            If fldid = -1 Then
                                pField = New Field
                                pField.Name = "STRIKE_LENG"
                                pField.Type = esriFieldType.esriFieldTypeDouble
                                pFields.AddField(pField)
                            End If

                            fldid = pFields.FindField("AVG_WAT_DE")
                            If fldid = -1 Then
                                pField = New Field
                                pField.Name = "AVG_WAT_DE"
                                pField.Type = esriFieldType.esriFieldTypeDouble
                                pFields.AddField(pField)
                            End If

                            fldid = pFields.FindField("FACE_ANGLE")
                            If fldid = -1 Then
                                pField = New Field
                                pField.Name = "FACE_ANGLE"
                                pField.Type = esriFieldType.esriFieldTypeDouble
                                pFields.AddField(pField)
                            End If

                            fldid = pFields.FindField("FACE_DIREC")
                            If fldid = -1 Then
                                pField = New Field
                                pField.Name = "FACE_DIREC"
                                pField.Type = esriFieldType.esriFieldTypeDouble
                                pFields.AddField(pField)
                            End If

                            fldid = pFields.FindField("FACE_AREA")
                            If fldid = -1 Then
                                pField = New Field
                                pField.Name = "FACE_AREA"
                                pField.Type = esriFieldType.esriFieldTypeDouble
                                pFields.AddField(pField)
                            End If


                            ' The schema is applied to a clone, and the clone is packed back into
                            ' the parameter, so the framework sees the output as a polygon class
                            ' with these fields.
                            Dim pClone As IClone = CType(m_Value, IClone)
                            Dim pOutValue As IGPValue = CType(pClone.Clone, IGPValue)
                            Dim pDetinfc As IDEFeatureClass = CType(pOutValue, IDEFeatureClass)
                            pDetinfc.ShapeType = esriGeometryType.esriGeometryPolygon
                            Dim pDEtable As IDETable = CType(pDetinfc, IDETable)
                            pDEtable.Fields = CType(pFields, IFields)
                            pOutValue = CType(pDEtable, IGPValue)
                            m_GPUtils.PackGPValue(pOutValue, para_tmp)

                        ' No extra checks for strike and dip; their ranges come from the numeric
                        ' domains checked by InternalValidate.
                        Case 2

                        Case 3

                    End Select

                End If

            Next i

            Return Validate

        Catch
            ' Any exception adds one error containing Err.Description and returns the messages
            ' gathered so far.
            Validate.AddError(2, "Error in validating the function: " & Err.Description & ".")
            Return Validate
        End Try

    End Function


    ''' <summary>
    ''' Reads the four parameters by position, prepares the output location, then runs the
    ''' conversion; any exception is reported as a single error message.
    ''' </summary>
    Sub Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements IGPFunction.Execute

        Dim pFeatureClass As IFeatureClass = Nothing
        Dim strike As Double
        Dim dip As Double
        Dim TinIn As ITin = Nothing
        Dim outFC As IFeatureClass = Nothing
        Dim pParam As IGPParameter
        TinIn = Nothing

        Try
            m_Core = New ETGW_Core

            'READ Input Parameter Values
            pParam = paramvalues.Element(0)

            m_Value = pParam.Value
            If TypeOf m_Value Is ESRI.ArcGIS.Geodatabase.IGPVariable Then m_Value = m_GPUtils.UnpackGPValue(m_Value)
            ' A "Tin" value is opened only when it exists; otherwise TinIn stays Nothing and is
            ' still passed to the conversion.
            If m_Value.DataType.Name = "Tin" Then
                If m_GPUtils.Exists(m_Value) Then
                    TinIn = CType(m_GPUtils.OpenDataset(m_Value), ITin)
                End If
            ElseIf m_Value.DataType.Name = "Tin Layer" Then
                Dim pTinLyr As ESRI.ArcGIS.Carto.ITinLayer
                ' For a layer, the TIN comes from the layer's dataset, not from a path.
                pTinLyr = CType(m_GPUtils.DecodeLayer(m_Value), ESRI.ArcGIS.Carto.ITinLayer)
                TinIn = CType(pTinLyr.Dataset, ITin)
            Else
                ' An unexpected type records an error, but execution continues with TinIn still
                ' Nothing.
                message.AddError(2, pParam.Name + " is not of the expected data type.")
            End If

            pParam = paramvalues.Element(1)
            m_Value = pParam.Value
            If TypeOf m_Value Is ESRI.ArcGIS.Geodatabase.IGPVariable Then m_Value = m_GPUtils.UnpackGPValue(m_Value)


            ' The output path as text; the core creates the feature class at this location.
            Dim Out_FeatCl As String = m_Value.GetAsText
            Dim pGPProcessEnv As ESRI.ArcGIS.Geoprocessing.IGeoProcessorSettings = CType(envMgr, ESRI.ArcGIS.Geoprocessing.IGeoProcessorSettings)

            ' An existing output is deleted, with a warning, when the environment allows
            ' overwriting; otherwise an error is recorded and the method stops before any
            ' conversion.
            If m_GPUtils.Exists(m_Value) Then
                If pGPProcessEnv.OverwriteOutput Then
                    message.AddWarning(Out_FeatCl & " already exists. It will be overwritten.")
                    m_GPUtils.Delete(m_Value)
                Else
                    message.AddError(2, Out_FeatCl & " already exists. Please delete existing dataset first ")
                    Exit Sub
                End If
            End If

            pParam = paramvalues.Element(2)
            m_Value = pParam.Value
            If TypeOf m_Value Is ESRI.ArcGIS.Geodatabase.IGPVariable Then m_Value = m_GPUtils.UnpackGPValue(m_Value)
            ' Example: a blank strike gives 315, while a strike of "90" gives 90.
            If m_Value.IsEmpty = False Then

                If IsNumeric(CDbl(m_Value.GetAsText)) Then
                    ' The text is converted to Double implicitly on assignment.
                    strike = m_Value.GetAsText
                Else
                    strike = 315
                End If
            Else
                strike = 315
            End If

            pParam = paramvalues.Element(3)
            m_Value = pParam.Value
            If TypeOf m_Value Is ESRI.ArcGIS.Geodatabase.IGPVariable Then m_Value = m_GPUtils.UnpackGPValue(m_Value)

            ' Same rule as strike, but with 45 as the default; a blank dip gives 45.
            If m_Value.IsEmpty = False Then
                If IsNumeric(CDbl(m_Value.GetAsText)) Then
                    dip = m_Value.GetAsText
                Else
                    dip = 45
                End If
            Else
                dip = 45
            End If

            Dim msg As String
            msg = String.Empty

            ' Returns the new feature class, or Nothing on failure; in that case msg holds the
            ' detail shown in the error below.
            outFC = CType(m_Core, _ETGW_Core).EsriTIN2TINPolygonZ(TinIn, Out_FeatCl, strike, dip, msg)

            If outFC Is Nothing Then
                ' The core's msg text is appended so the user sees why the conversion failed.
                message.AddError(2, "An error occured during the conversion. Details: " & msg)
                Exit Sub
            End If

        Catch
            ' Any exception during reading, deletion or conversion becomes a single error carrying
            ' Err.Description.
            message.AddError(2, "Error in executing function: " + Err.Description)
        End Try

    End Sub

#End Region
End Class

End Namespace
