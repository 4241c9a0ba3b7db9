' Defines a geoprocessing tool that takes a polygon feature layer, an output feature class, a
' maximum gap and an optional cluster tolerance, and passes them to tool.AggregatePolygons.
' ParameterInfo builds the four parameter definitions in a fixed order, and Validate and Execute
' both read values by that position (0 input, 1 output, 2 gap, 3 tolerance). Validate caches the
' definitions in m_pParameters, checks each value and rewrites the output schema. Execute
' temporarily puts the run's values in m_pParameters and clears the field when it finishes, so the
' next Validate rebuilds the definitions.
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.Geometry
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports RaldeLia
Imports ESRI.ArcGIS.Editor
Imports System
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Catalog
#Region "Version Developed"
'ArcGIS 10.0.
#End Region

Namespace RaldeLia
Public Class LORBEVANAggregatePolygons
    Implements IGPFunction

    ''' <summary>
    ''' Scratch holder for the most recently unpacked parameter value; each loop pass and each
    ''' Execute step overwrites it, so it carries no meaning between calls.
    ''' </summary>
    Private m_val As IGPValue
    ''' <summary>
    ''' Filled lazily from ParameterInfo by Validate, swapped for the run's values by Execute, then
    ''' set back to Nothing.
    ''' </summary>
    Private m_pParameters As IArray
    Private m_pGPUtilities As GPUtilities
    ''' <summary>
    ''' Created anew both in IsLicensed and in Execute, replacing any earlier instance.
    ''' </summary>
    Private tool As etgw_100_92.ETGW_Core

    Public Sub New()
        m_pGPUtilities = New GPUtilities()

    End Sub

    '-----------------------------------------------------------------------------------------
    '                                  METADATA INTERFACE MEMBERS
    '-----------------------------------------------------------------------------------------

    Private ReadOnly Property DisplayName As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            Return "Aggregate Polygons"
        End Get
    End Property

    Private ReadOnly Property FullName As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            Return CType(LORBEVANFactory.CreateFunctionName(79), IName)
        End Get
    End Property

    Private ReadOnly Property HelpContext As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            Return 6060
        End Get
    End Property

    Private ReadOnly Property HelpFile As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            ' The help page is looked up by file name in the application's directory.
            Return System.IO.Path.Combine(My.Application.Info.DirectoryPath, "Aggregate Polygons.html")
        End Get
    End Property

    Private ReadOnly Property MetadataFile As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            Return Nothing
        End Get
    End Property

    Private ReadOnly Property Name As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            Return "LORBEVANAggregatePolygons"
        End Get
    End Property

    Private ReadOnly Property DialogCLSID As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            Return Nothing
        End Get
    End Property

    Private Function GetRenderer(ByVal pParam As IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
        Return Nothing
    End Function

    Private Function IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed

        ' The tool counts as licensed only when ET_Torbi(552988) returns exactly 101; any other
        ' result disables it.
        tool = New etgw_100_92.ETGW_Core
        If tool.ET_Torbi(552988) = 101 Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' A new array is built on every read; callers depend on the order of the Add calls, so
    ''' inserting or reordering parameters shifts every index used in Validate and Execute. Any
    ''' exception yields Nothing instead of a partial list.
    ''' </summary>
    Private ReadOnly Property ParameterInfo As IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            Try
                Dim pArray As IArray = New ESRI.ArcGIS.esriSystem.Array
                'Input layer
                Dim pInParameter As IGPParameterEdit = New GPParameter
                ' The domain limits the input to layers with polygon geometry.
                Dim pFeatureClassDomain As IGPFeatureClassDomain = New GPFeatureClassDomain
                pFeatureClassDomain.AddType(esriGeometryType.esriGeometryPolygon)
                pInParameter.DataType = New GPFeatureLayerType
                pInParameter.Domain = CType(pFeatureClassDomain, IGPDomain)
                pInParameter.Value = New GPFeatureLayer
                pInParameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pInParameter.DisplayName = "Input layer"
                pInParameter.Name = "InputLayer"
                pInParameter.Enabled = True
                pInParameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pArray.Add(pInParameter)

                'Output Parameter
                pInParameter = New GPParameter
                ' The output's fields and shape type are not fixed here; Validate replaces them
                ' based on the input layer and the output name.
                pInParameter.DataType = New DEFeatureClassType
                pInParameter.Value = New DEFeatureClass
                pInParameter.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                pInParameter.DisplayName = "Output Feature Class"
                pInParameter.Name = "output"
                pInParameter.Enabled = True
                pInParameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pArray.Add(pInParameter)

                'Gap
                pInParameter = New GPParameter
                pInParameter.DataType = New GPDoubleType
                pInParameter.Value = New GPDouble
                pInParameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pInParameter.DisplayName = "Maximum gap"
                pInParameter.Enabled = True
                pInParameter.Name = "GapThresh"
                pInParameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pArray.Add(pInParameter)

                pInParameter = New GPParameter
                pInParameter.DataType = New GPDoubleType
                pInParameter.Value = New GPDouble
                pInParameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pInParameter.DisplayName = "Cluster Tolerance"
                pInParameter.Enabled = True
                pInParameter.Name = "ClusterTolerance"
                ' Being optional, this value may arrive empty, and Execute then uses 0.
                pInParameter.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                pArray.Add(pInParameter)

                Return pArray
            Catch
                Return Nothing
            End Try
        End Get
    End Property

    Private Function Validate(ByVal paramvalues As IArray, ByVal updateValues As Boolean, ByVal envMgr As IGPEnvironmentManager) As IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate

        Dim pMessages As IGPMessages = New GPMessages()

        Try

            If m_pParameters Is Nothing Then m_pParameters = Me.ParameterInfo
            ' InternalValidate returns one message per parameter, which is why GetMessage(i) and
            ' ReplaceError(i, ...) below refer to the same parameter as index i.
            pMessages = m_pGPUtilities.InternalValidate(m_pParameters, paramvalues, updateValues, True, envMgr)

            For i As Integer = 0 To (m_pParameters.Count - 1)
                Dim pParam As IGPParameter = m_pParameters.Element(i)
                Dim pGPParam As IGPParameter = paramvalues.Element(i)
                m_val = m_pGPUtilities.UnpackGPValue(pGPParam)

                Dim msg As IGPMessage = pMessages.GetMessage(i)

                'Step 1 - Ensure that there is a value coming in
                If m_val.IsEmpty Then Continue For

                If i = 0 Then
                    If m_pGPUtilities.Exists(m_val) Then
                        Dim otext As String = m_val.GetAsText
                        ' Only text containing a backslash goes through CleanFC and is written
                        ' back into the value.
                        If otext.Contains("\") Then
                            otext = ET_Basic.CleanFC(otext)
                            Dim pMSG0 As IGPMessage = m_val.SetAsText(otext)
                        End If
                    End If
                    Continue For
                End If

                If i = 1 Then
                    Dim otext As String = m_val.GetAsText
                    If otext.Contains("\") = True Then
                        otext = ET_Basic.CleanFC(otext)
                    End If
                    ' If no feature class name can be taken from the output path, the output value
                    ' is left unchanged.
                    Dim sFCname As String = ET_Basic.GetFcNameFromPath(otext)
                    If sFCname = String.Empty Then Continue For

                    ' The output schema is derived from the input layer at index 0; if that cannot
                    ' be decoded as a table, the loop stops and the later parameters get no extra
                    ' checks.
                    Dim pParamoutWS As IGPParameter = paramvalues.Element(0)
                    Dim pGPValueoutWS As IGPValue = m_pGPUtilities.UnpackGPValue(pParamoutWS)
                    Dim deOutWS As IDETable = m_pGPUtilities.DecodeDETable(pGPValueoutWS)
                    If deOutWS Is Nothing Then Exit For
                    Dim fcOutWS As IDEFeatureClass = deOutWS
                    Dim dFields As IFieldsEdit = deOutWS.Fields

                    'Output fields edit
                    Dim dcloneFields As ESRI.ArcGIS.esriSystem.IClone = dFields
                    ' Editing a clone keeps the input layer's own field list untouched.
                    Dim cloneFields As IFieldsEdit = dcloneFields.Clone

                    Dim pFields As IFields = Nothing
                    ' The output name chooses the schema: a path ending in BcLevelGroup uses
                    ' GetLevelGroupFields, BcBoundaryGroup uses GetBoundaryGroupFields, and any
                    ' other name marks the output with an error and ends the loop.
                    If sFCname = "BcLevelGroup" Then
                        pFields = ET_Basic.GetLevelGroupFields(cloneFields)
                    ElseIf sFCname = "BcBoundaryGroup" Then
                        pFields = ET_Basic.GetBoundaryGroupFields(cloneFields)
                    Else

                        pMessages.ReplaceError(i, esriGPMessageType.esriGPMessageTypeError, pParam.DisplayName & " muss den Namen BcLevelGroup oder BcBoundaryGroup tragen!")
                        Exit For
                    End If

                    ' When the helper returns Nothing, the cloned input fields are used as they
                    ' are.
                    If Not pFields Is Nothing Then cloneFields = pFields

                    'Update Value with correct output fieldnames
                    Dim mvalcloned As ESRI.ArcGIS.esriSystem.IClone = m_val
                    ' The output value is cloned, given polygon shape type and the chosen fields,
                    ' and packed back into the incoming parameter so the new schema is visible to
                    ' whatever reads the parameter next.
                    Dim newGPfc As IGPValue = mvalcloned.Clone
                    Dim newfc As IDEFeatureClass = newGPfc
                    newfc.ShapeType = esriGeometryType.esriGeometryPolygon
                    deOutWS = newfc
                    deOutWS.Fields = cloneFields
                    newGPfc = deOutWS
                    m_pGPUtilities.PackGPValue(newGPfc, pGPParam)

                ElseIf i = 2 Then
                    ' CDbl on text that is not a number throws and ends in the Catch block; a gap
                    ' of -1 gets an error, while 0 passes.
                    Dim grenzbuffer As Double = CDbl(m_val.GetAsText)
                    If grenzbuffer < 0 Then
                        pMessages.ReplaceError(i, esriGPMessageType.esriGPMessageTypeError, pParam.DisplayName & " must be greater than 0!")
                    End If
                ElseIf i = 3 Then
                    ' The tolerance follows the same rule as the gap: negative values are
                    ' reported, and zero is accepted.
                    Dim tT As Double = CDbl(m_val.GetAsText)
                    If tT < 0 Then
                        pMessages.ReplaceError(i, esriGPMessageType.esriGPMessageTypeError, pParam.DisplayName & " must be greater than 0!")
                    End If

                End If

            Next

            Return pMessages

        Catch
            ' Any exception adds an error with code 2 and returns the messages gathered so far.
            pMessages.AddError(2, "Exception: " & Err.Description & ".")
            Return pMessages

        End Try
    End Function

    Private Sub Execute(ByVal paramvalues As IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As IGPEnvironmentManager, ByVal message As IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute
        Try
            tool = New etgw_100_92.ETGW_CoreClass
            Dim wfc As IFeatureClass = Nothing
            ' Until the run ends, m_pParameters holds the run's values, not the cached definitions.
            m_pParameters = paramvalues
            Dim pParam As IGPParameter = m_pParameters.Element(0)
            m_val = pParam.Value
            ' Values that come from model variables are unpacked before use; each parameter below
            ' repeats this step.
            If TypeOf m_val Is IGPVariable Then m_val = m_pGPUtilities.UnpackGPValue(m_val)
            Dim pFilter As IQueryFilter = Nothing
            ' DecodeFeatureLayer fills wfc and pFilter through its arguments.
            m_pGPUtilities.DecodeFeatureLayer(m_val, wfc, pFilter)


            'Output feature class
            pParam = m_pParameters.Element(1)
            m_val = pParam.Value
            If TypeOf m_val Is IGPVariable Then m_val = m_pGPUtilities.UnpackGPValue(m_val)
            Dim pFCName As String = m_val.GetAsText
            Dim pEnv As IGeoProcessorSettings = envMgr
            ' An existing output is deleted with a warning when the environment allows
            ' overwriting; otherwise an error is added and the run stops before any aggregation.
            If m_pGPUtilities.Exists(m_val) Then
                If pEnv.OverwriteOutput Then
                    message.AddWarning(pFCName & " will be deleted.")
                    m_pGPUtilities.Delete(m_val)
                Else
                    message.AddError(2, pFCName & " already exists and no overwrite is allowed!")
                    Exit Sub
                End If
            End If


            'Maximum gap
            pParam = m_pParameters.Element(2)
            m_val = pParam.Value
            If TypeOf m_val Is IGPVariable Then m_val = m_pGPUtilities.UnpackGPValue(m_val)
            ' Assigning the text to a Double converts it implicitly, so a non-numeric value throws
            ' into the Catch block.
            Dim grenzbuffer As Double = m_val.GetAsText

            'Cluster Tolerance
            pParam = m_pParameters.Element(3)
            m_val = pParam.Value
            If TypeOf m_val Is IGPVariable Then m_val = m_pGPUtilities.UnpackGPValue(m_val)
            Dim tT As Double
            ' An empty tolerance becomes 0, so the tool still runs when the optional value is
            ' omitted.
            If m_val.IsEmpty Then
                tT = 0
            Else
                tT = m_val.GetAsText
            End If

            'Aggregate Polygons
            Dim pReturnFC As IFeatureClass
            Dim un_st As String = String.Empty

            ' un_st starts empty and is appended to the error text when no feature class is
            ' returned.
            pReturnFC = tool.AggregatePolygons(wfc, pFCName, grenzbuffer, tT, un_st)
            If pReturnFC Is Nothing Then
                message.AddError(2, "Problem in AggregatePolygons" & un_st)
                Exit Sub
            End If

        Catch
            ' The exception description is reported with code 2, and the Finally block still
            ' clears m_pParameters.
            message.AddError(2, "Exception: " & Err.Description)

        Finally
            ' The run's values are dropped so the next validate rebuilds the definitions.
            m_pParameters = Nothing
        End Try
    End Sub
End Class
End Namespace
