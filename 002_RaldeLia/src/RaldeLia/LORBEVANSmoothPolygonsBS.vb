' Runs an ArcGIS geoprocessing tool that smooths the polygons of a feature layer into a new
' feature class by passing the work to ET_Core.SmoothPolygons. The framework reads ParameterInfo
' to get six parameter definitions: an input polygon layer, an output feature class, two required
' integers and two optional doubles. It calls Validate as values change and Execute to run.
' Validate caches the definitions in m_pParamarray and builds the output's schema from the input's
' fields. Execute puts the run-time values into that same field and clears it at the end, so the
' next Validate builds the definitions again. m_InputParameter is scratch state that each step
' overwrites for the parameter it is handling.
Option Explicit On

Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.Geoprocessing
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ETGW = etgw_100_92

Namespace RaldeLia
''' <summary>
''' Summary description for LORBEVANSmoothPolygonsBS.
''' </summary>
<Guid("16ef1c1b-888a-44d4-b977-4d3ee2dc11ff")> _
Public Class LORBEVANSmoothPolygonsBS
    Implements IGPFunction
    'Class private variables
    Private m_InputParameter As IGPValue
    ''' <summary>
    ''' Holds the parameter definitions built on the first Validate call. Execute replaces it with
    ''' the run-time values and clears it when it finishes.
    ''' </summary>
    Private m_pParamarray As IArray
    ''' <summary>
    ''' Shared helper for unpacking, validating, decoding, checking and deleting geoprocessing
    ''' values; it is created once in the constructor and used by both Validate and Execute.
    ''' </summary>
    Private m_Utilities As GPUtilities
    ''' <summary>
    ''' Created anew in IsLicensed and again at the start of Execute, so each call works with a
    ''' fresh instance.
    ''' </summary>
    Private ET_Core As ETGW.ETGW_Core

    Public Sub New()
        m_Utilities = New GPUtilities
    End Sub

    Private ReadOnly Property IGPFunction_DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            Return "VelriVan Batch Smooth Polygons"
        End Get
    End Property

    Private ReadOnly Property IGPFunction_FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            Return CType(createFullName(78), IName)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            Return 6030 'context ID
        End Get
    End Property
    Private ReadOnly Property IGPFunction_HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            ' The install folder and Rv12's text are joined with no separator added here, so any
            ' separator must come from Rv12.
            Return My.Application.Info.DirectoryPath & Rv12()
        End Get
    End Property
    Private ReadOnly Property IGPFunction_MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            Return "LORBEVANSmoothPolygonsBS.xml"
        End Get
    End Property
    Private ReadOnly Property IGPFunction_Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            Return "LORBEVANSmoothPolygonsBS"
        End Get
    End Property

    Private ReadOnly Property IGPFunction_DialogCLSID() As UID Implements IGPFunction.DialogCLSID
        Get
            ' Returning Nothing leaves the tool on the framework's standard parameter dialog.
            Return Nothing
        End Get
    End Property

    Private Function IGPFunction_GetRenderer(ByVal pParam As IGPParameter) As Object Implements IGPFunction.GetRenderer
        'creates a renderer based on the parameter input
        Return Nothing
    End Function

    Private Function IGPFunction_IsLicensed() As Boolean Implements IGPFunction.IsLicensed
        ET_Core = New ETGW.ETGW_Core
        ' The tool reports itself licensed only when this call returns exactly 101; any other
        ' return value makes it unlicensed.
        If ET_Core.ET_Torbi(552988) = 101 Then
            Return True
        End If
        Return False
    End Function

    Private ReadOnly Property IGPFunction_ParameterInfo() As IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            ' Any exception while building the definitions makes the property return Nothing
            ' rather than a partial array. Validate would then fail on m_pParamarray.Count and
            ' report the failure through its Catch.
            Try
                Dim ipArray As IArray = New ESRI.ArcGIS.esriSystem.Array
                Dim pGPParamEdit As IGPParameterEdit
                Dim pGPDomainEdit As IGPFeatureClassDomain

                'Input Layer
                pGPParamEdit = New GPParameter
                'define the filter for the domain
                pGPDomainEdit = New GPFeatureClassDomain
                ' The domain limits the input to feature layers with polygon geometry.
                pGPDomainEdit.AddType(esriGeometryType.esriGeometryPolygon)
                pGPParamEdit.DataType = New GPFeatureLayerType
                pGPParamEdit.Domain = pGPDomainEdit
                pGPParamEdit.Value = New GPFeatureLayer
                pGPParamEdit.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pGPParamEdit.DisplayName = "Input Layer"
                pGPParamEdit.Name = "Input_Layer"
                pGPParamEdit.Enabled = True
                pGPParamEdit.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                ' Validate and Execute address the parameters by position 0 to 5, so any change to
                ' the order here must be matched in both.
                ipArray.Add(pGPParamEdit)

                'Output Layer
                pGPParamEdit = New GPParameter
                ' The output is a feature class description; Validate later sets its shape type
                ' and fields from the input layer.
                pGPParamEdit.DataType = New DEFeatureClassType
                pGPParamEdit.Value = New DEFeatureClass
                pGPParamEdit.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                pGPParamEdit.DisplayName = "Output Layer"
                pGPParamEdit.Name = "Output_Layer"
                pGPParamEdit.Enabled = True
                pGPParamEdit.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                ipArray.Add(pGPParamEdit)

                'Tolerance
                pGPParamEdit = New GPParameter
                pGPParamEdit.DataType = New GPLongType
                pGPParamEdit.Value = New GPLong
                pGPParamEdit.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pGPParamEdit.DisplayName = "Tolerance Count"
                pGPParamEdit.Enabled = True
                pGPParamEdit.Name = "in_tolcount"
                Dim pGPDomain As IGPNumericDomain
                pGPParamEdit.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pGPDomain = New GPNumericDomain
                pGPDomain.AllowEmpty = False
                ' The tolerance count must be an integer from 2 to 20 inclusive: 2 and 20 pass,
                ' while 1 and 21 fail validation against this domain.
                pGPDomain.LowLimit = 2 : pGPDomain.LowLimitInclusive = True
                pGPDomain.SetHighLimit(True, 20)
                pGPParamEdit.Domain = pGPDomain
                ipArray.Add(pGPParamEdit)

                'Weight Function
                pGPParamEdit = New GPParameter
                pGPParamEdit.DataType = New GPLongType
                pGPParamEdit.Value = New GPLong
                pGPParamEdit.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pGPParamEdit.DisplayName = "Weight Function"
                pGPParamEdit.Enabled = True
                pGPParamEdit.Name = "weightfunc"
                pGPParamEdit.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pGPDomain = New GPNumericDomain
                pGPDomain.AllowEmpty = False
                ' The weight function must be an integer from 3 to 10 inclusive. For example, 3
                ' passes and 11 fails.
                pGPDomain.LowLimit = 3 : pGPDomain.LowLimitInclusive = True
                pGPDomain.SetHighLimit(True, 10)
                pGPParamEdit.Domain = pGPDomain
                ipArray.Add(pGPParamEdit)

                'XY tolerance (Map Units)
                pGPParamEdit = New GPParameter
                pGPParamEdit.DataType = New GPDoubleType
                pGPParamEdit.Value = New GPDouble
                pGPParamEdit.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pGPParamEdit.DisplayName = "XY Tolerance (Map Units)"
                pGPParamEdit.Enabled = True
                pGPParamEdit.Name = "xytol_mu"
                ' This parameter is optional and has no domain. Validate rejects negative values
                ' itself, and Execute treats an empty value as 0.
                pGPParamEdit.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                ipArray.Add(pGPParamEdit)

                'Min angle (degrees)
                pGPParamEdit = New GPParameter
                pGPParamEdit.DataType = New GPDoubleType
                pGPParamEdit.Value = New GPDouble
                pGPParamEdit.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pGPParamEdit.DisplayName = "Min Angle (degrees)"
                pGPParamEdit.Enabled = True
                pGPParamEdit.Name = "minangle_deg"
                pGPParamEdit.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                ipArray.Add(pGPParamEdit)

                Return ipArray
            Catch
                Return Nothing
            End Try
        End Get
    End Property

    Private Function IGPFunction_Validate(ByVal paramvalues As IArray, ByVal updateValues As Boolean, ByVal envMgr As IGPEnvironmentManager) As IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate
        Dim i As Integer
        Dim ipMsgs As IGPMessages = New GPMessages
        Dim pOrigValueP As IGPParameter
        Dim pParamEdit As IGPParameter
        Dim messagePar As IGPMessage

        Try
            ' The definitions are built only when none are cached. Execute clears the field in its
            ' Finally, which forces them to be rebuilt afterwards.
            If m_pParamarray Is Nothing Then
                m_pParamarray = IGPFunction_ParameterInfo
            End If
            ' InternalValidate checks the values against the definitions and returns a message
            ' list indexed like the parameters, which the loop below can replace entry by entry.
            ipMsgs = m_Utilities.InternalValidate(m_pParamarray, paramvalues, updateValues, True, envMgr)

            For i = 0 To m_pParamarray.Count - 1
                pParamEdit = m_pParamarray.Element(i)
                pOrigValueP = paramvalues.Element(i)
                ' Unpacking resolves variables to their underlying values before the checks for
                ' each position.
                m_InputParameter = m_Utilities.UnpackGPValue(pOrigValueP)
                messagePar = ipMsgs.GetMessage(i)

                If Not m_InputParameter.IsEmpty Then
                    If i = 0 Then
                        If (m_Utilities.Exists(m_InputParameter)) Then
                            Dim tmpPth As String = m_InputParameter.GetAsText
                            ' When the input path contains idx48, it is rewritten through
                            ' ET_GetUncRoot and written back into the input value.
                            If tmpPth.Contains(idx48) Then tmpPth = ET_GetUncRoot(tmpPth)
                            Dim setMsg As IGPMessage = m_InputParameter.SetAsText(tmpPth)
                        End If
                    ElseIf i = 1 Then
                        Dim tmp As String = m_InputParameter.GetAsText
                        If tmp.Contains(idx48) Then tmp = ET_GetUncRoot(tmp)
                        ' The output's directory path selects the field rules. An empty path skips
                        ' the schema work for this pass and leaves the output value unchanged.
                        Dim oPath As String = ET_GetDirPath(tmp)
                        If oPath = String.Empty Then Continue For

                        Dim ipParameter As IGPParameter = paramvalues.Element(0)
                        Dim ipValue As IGPValue = m_Utilities.UnpackGPValue(ipParameter)
                        Dim pDETable As IDETable = m_Utilities.DecodeDETable(ipValue)
                        ' If the input cannot be decoded as a table, the loop ends here, so
                        ' parameters 2 to 5 get no custom checks in this call.
                        If pDETable Is Nothing Then Exit For
                        Dim pDEFeatureClass As IDEFeatureClass = pDETable
                        Dim fieldEdits As IFieldsEdit = pDETable.Fields
                        Dim fieldsClone As IClone = fieldEdits
                        ' The fields are cloned so the edits below change only the output schema
                        ' and not the input layer's description.
                        Dim fieldsEdit As IFieldsEdit = fieldsClone.Clone()
                        Dim iFields As IFields = Nothing
                        Dim inFields As IFields
                        ' The directory path must equal idx42 or idx41 exactly, and each value
                        ' selects its own field check. Any other path puts an error on the output
                        ' parameter and ends the loop.
                        Select Case oPath
                            Case idx42
                                inFields = fieldsEdit
                                iFields = CheckForCField(inFields)
                            Case idx41
                                inFields = fieldsEdit
                                iFields = CheckForBField(inFields)
                            Case Else
                                ipMsgs.ReplaceError(i, 2, pParamEdit.DisplayName & idx43)
                                Exit For
                        End Select
                        Dim nwsp As IFields = Nothing
                        ' Only a result that is not Nothing replaces the cloned fields; otherwise
                        ' the clone is kept unchanged.
                        If TypeOf iFields Is IFields Then
                            nwsp = iFields
                        End If
                        If Not nwsp Is Nothing Then
                            fieldsEdit = nwsp
                        End If
                        ' The integer field idx44 is added only when FindField returns -1, so
                        ' repeated validation passes never add it twice.
                        Dim fExist As Long = fieldsEdit.FindField(idx44)
                        If fExist = -1 Then
                            Dim fl As IFieldEdit = New Field()
                            With fl
                                .Name = idx44
                                .Type = esriFieldType.esriFieldTypeInteger
                            End With

                            fieldsEdit.AddField(fl)
                        End If
                        ' The output value is cloned, given polygon shape and the edited fields,
                        ' then packed back into paramvalues so the updated schema is returned to
                        ' the caller.
                        Dim clVal As IClone = m_InputParameter
                        Dim ocVal As IGPValue = clVal.Clone
                        Dim opDeFC As IDEFeatureClass = ocVal
                        opDeFC.ShapeType = esriGeometryType.esriGeometryPolygon
                        Dim opDeTb As IDETable = opDeFC
                        opDeTb.Fields = fieldsEdit
                        ocVal = opDeTb
                        m_Utilities.PackGPValue(ocVal, pOrigValueP)
                    ElseIf i = 2 Then
                    ElseIf i = 3 Then
                    ElseIf i = 4 Then
                        ' A negative XY tolerance is marked as an error on this parameter, while
                        ' zero is accepted. Text that is not a number makes CType throw, and the
                        ' Catch below turns that into one added error.
                        If CType(m_InputParameter.GetAsText, Double) < 0 Then
                            ipMsgs.ReplaceError(i, 2, pParamEdit.DisplayName & idx46)
                        End If
                    ElseIf i = 5 Then
                        ' The minimum angle follows the same rule: for example, -0.5 is marked as
                        ' an error, while 0 and 30 pass.
                        Dim iVal As Double = CType(m_InputParameter.GetAsText, Double)
                        Dim icheckVal As Double = 0
                        If iVal < icheckVal Then
                            ipMsgs.ReplaceError(i, 2, pParamEdit.DisplayName & idx46)
                        End If
                    End If
                End If
            Next

            'Standardize the outgoing message with the local message index
            IGPFunction_Validate = ipMsgs

        Catch
            ' Any exception becomes one error wrapped in cidx1 and cidx2, and the messages
            ' gathered before the exception are still returned.
            Call ipMsgs.AddError(2, (cidx1 & Err.Description & cidx2))
            'Standardize the outgoing message with the local message index
            IGPFunction_Validate = ipMsgs
        End Try

    End Function

    Private Sub IGPFunction_Execute(ByVal paramvalues As IArray, ByVal trackcancel As ITrackCancel, ByVal envMgr As IGPEnvironmentManager, ByVal message As IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute
        Dim ipFeatureClass As IFeatureClass = Nothing
        Dim ipResultFC As IFeatureClass
        Dim iScale As Double
        Dim iScale2 As Double
        Dim I1 As Short
        Dim I2 As Short

        Try
            ET_Core = New ETGW.ETGW_Core
            ' The run-time values take the place of the cached definitions, and the Finally block
            ' clears the field afterwards.
            m_pParamarray = paramvalues

            'In Feature Class
            Dim pGPParam1 As IGPParameter = m_pParamarray.Element(0)
            m_InputParameter = pGPParam1.Value
            If TypeOf m_InputParameter Is IGPVariable Then
                m_InputParameter = m_Utilities.UnpackGPValue(m_InputParameter)
            End If
            Dim qFilter As IQueryFilter = Nothing
            ' DecodeFeatureLayer fills ipFeatureClass and qFilter by reference. Only the feature
            ' class is passed on to the smoothing call.
            m_Utilities.DecodeFeatureLayer(m_InputParameter, ipFeatureClass, qFilter)

            'Output Layer
            pGPParam1 = m_pParamarray.Element(1)
            m_InputParameter = pGPParam1.Value
            If TypeOf m_InputParameter Is IGPVariable Then
                m_InputParameter = m_Utilities.UnpackGPValue(m_InputParameter)
            End If
            Dim path As String = m_InputParameter.GetAsText
            Dim geoProcessor As IGeoProcessorSettings = envMgr
            ' An existing output is deleted with a warning only when overwrite is on. Otherwise
            ' the run stops with an error before any smoothing happens.
            If m_Utilities.Exists(m_InputParameter) = True Then
                If geoProcessor.OverwriteOutput = True Then
                    message.AddWarning(path & idx47)
                    m_Utilities.Delete(m_InputParameter)
                Else
                    message.AddError(2, path & idx59)
                    Exit Sub
                End If
            End If

            'Tolerance Count
            pGPParam1 = m_pParamarray.Element(2)
            m_InputParameter = pGPParam1.Value
            If TypeOf m_InputParameter Is IGPVariable Then
                m_InputParameter = m_Utilities.UnpackGPValue(m_InputParameter)
            End If
            ' Integer values are read as text and converted to Short; the domains keep them within
            ' 2 to 20 and 3 to 10, well inside Short's range.
            I1 = CType(m_InputParameter.GetAsText, Short)

            'Weight Function
            pGPParam1 = m_pParamarray.Element(3)
            m_InputParameter = pGPParam1.Value
            If TypeOf m_InputParameter Is IGPVariable Then
                m_InputParameter = m_Utilities.UnpackGPValue(m_InputParameter)
            End If
            I2 = CType(m_InputParameter.GetAsText, Short)

            pGPParam1 = m_pParamarray.Element(4)
            m_InputParameter = pGPParam1.Value
            If TypeOf m_InputParameter Is IGPVariable Then
                m_InputParameter = m_Utilities.UnpackGPValue(m_InputParameter)
            End If
            ' An empty optional value becomes 0, so SmoothPolygons receives 0 whenever the user
            ' leaves this field blank.
            If m_InputParameter.IsEmpty Then
                iScale = 0
            Else
                iScale = CType(m_InputParameter.GetAsText, Double)
            End If

            pGPParam1 = m_pParamarray.Element(5)
            m_InputParameter = pGPParam1.Value
            If TypeOf m_InputParameter Is IGPVariable Then
                m_InputParameter = m_Utilities.UnpackGPValue(m_InputParameter)
            End If
            If m_InputParameter.IsEmpty Then
                iScale2 = 0
            Else
                iScale2 = CType(m_InputParameter.GetAsText, Double)
            End If

            '----------------------------------------------------------------------------------------------------------
            Dim errM As String = String.Empty
            ' All six values go to SmoothPolygons together with the fixed cidx3. A result of
            ' Nothing means failure, and the text in errM becomes the tool's error message; a
            ' non-empty result is not used further here.
            ipResultFC = ET_Core.SmoothPolygons(ipFeatureClass, path, cidx3, I1, I2, iScale, iScale2, errM)

            If (ipResultFC Is Nothing) Then
                message.AddError(2, (cidx4 & errM))
                Exit Sub
            End If
        Catch
            ' An exception from any step, including the text conversions, becomes one error
            ' prefixed with cidx5, and the Finally block still clears m_pParamarray.
            Call message.AddError(2, (cidx5 & Err.Description))
        Finally
            m_pParamarray = Nothing
        End Try

    End Sub


End Class
End Namespace
