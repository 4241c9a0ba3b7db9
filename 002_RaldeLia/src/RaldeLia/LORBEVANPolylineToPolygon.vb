' Exposes a polyline-to-polygon conversion as an ArcGIS geoprocessing tool by implementing
' IGPFunction. ParameterInfo declares four parameters: the input polyline layer, the output
' feature class, an optional adjust-extent flag and an optional extension factor. Validate checks
' those values and builds the output schema from the input's fields. Execute reads the values in
' the same order and hands them to ETGW_Core.PolylineToPolygon. Positions 0 to 3 are shared by all
' three members, so reordering ParameterInfo needs matching changes in Validate and Execute.
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.DataSourcesGDB

Namespace RaldeLia
Public Class LORBEVANPolylineToPolygon
    Implements IGPFunction

#Region " GP Stuff "

    ''' <summary>
    ''' Scratch holder that Validate and Execute overwrite for each parameter in turn; it carries no
    ''' meaning between calls.
    ''' </summary>
    Private m_Value As IGPValue
    ''' <summary>
    ''' Parameter template, built on the first Validate call and then reused as the reference for
    ''' every later validation.
    ''' </summary>
    Private m_paramvalues As IArray
    Private m_GPUtilities As GPUtilities
    ''' <summary>
    ''' Assigned both by IsLicensed and by Execute, so Execute does not depend on IsLicensed having
    ''' run first.
    ''' </summary>
    Private m_ETGW_Core As etgw_100_92.ETGW_Core

    ''' <summary>
    ''' The GPUtilities instance does all unpacking, packing, validation, existence checks and
    ''' deletes in this class.
    ''' </summary>
    Public Sub New()
        m_GPUtilities = New GPUtilities
    End Sub

    Private ReadOnly Property displayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            Return "Polyline au Polygone"
        End Get
    End Property
    ''' <summary>
    ''' Obtains the tool's name object from Plugin.GetFunctionName, passing the fixed index this
    ''' tool uses.
    ''' </summary>
    Private ReadOnly Property FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            Return Plugin.GetFunctionName(70)
        End Get
    End Property

    Private ReadOnly Property HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            Return 5090
        End Get
    End Property

    Private ReadOnly Property HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            ' The help file is resolved against the application's directory, so it must sit in
            ' that folder.
            Return System.IO.Path.Combine(My.Application.Info.DirectoryPath, "VelriVan.chm")
        End Get
    End Property

    Private ReadOnly Property MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            Return ""
        End Get
    End Property

    Private ReadOnly Property Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            Return "PolylineToPolygon"
        End Get
    End Property

    Private ReadOnly Property DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            Return Nothing
        End Get
    End Property

    Private Function GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
        Return Nothing
    End Function

    ''' <summary>
    ''' Creates the core object and reports the tool as licensed only when ET_Torbi returns exactly
    ''' 101; any other result disables the tool.
    ''' </summary>
    Private Function IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        m_ETGW_Core = New etgw_100_92.ETGW_Core
        If m_ETGW_Core.ET_Torbi(552988) = 101 Then Return True
        Return False
    End Function

    ''' <summary>
    ''' Builds a new array on every read; if any step throws, Nothing is returned instead of a
    ''' partial array.
    ''' </summary>
    Private ReadOnly Property ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            Try
                Dim tmpArray As IArray = New ESRI.ArcGIS.esriSystem.Array            ' Return object
                Dim pGPFeatureClassDomain As IGPFeatureClassDomain
                Dim tmpPointParam As IGPParameterEdit = New GPParameter        ' Working object

                ' Shp_In
                ' -----------------------------------------------
                pGPFeatureClassDomain = New GPFeatureClassDomain()
                ' Only polyline feature classes satisfy this domain, so the input slot accepts
                ' polyline layers.
                pGPFeatureClassDomain.AddType(esriGeometryType.esriGeometryPolyline)
                tmpPointParam.DataType = New GPFeatureLayerType
                tmpPointParam.Domain = pGPFeatureClassDomain
                tmpPointParam.Value = New GPFeatureLayer
                tmpPointParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                tmpPointParam.DisplayName = "Couche Polyligne Entrée"
                tmpPointParam.Name = "In_Feature_Class"
                tmpPointParam.Enabled = True
                tmpPointParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                tmpArray.Add(tmpPointParam)

                ' Shp_Out
                ' -----------------------------------------------
                tmpPointParam = New GPParameter
                ' The output has no domain; its shape type and fields are filled in later by
                ' Validate.
                tmpPointParam.DataType = New DEFeatureClassType
                tmpPointParam.Value = New DEFeatureClass
                tmpPointParam.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                tmpPointParam.DisplayName = "Couche Polygone Sortie"
                tmpPointParam.Enabled = True
                tmpPointParam.Name = "Out_Feature_Class"
                tmpPointParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                tmpArray.Add(tmpPointParam)

                ' Adjust Extent
                ' -----------------------------------------------
                tmpPointParam = New GPParameter
                tmpPointParam.DataType = New GPBooleanType
                tmpPointParam.Value = New GPBoolean
                tmpPointParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                tmpPointParam.DisplayName = "Ajuster Emprise"
                tmpPointParam.Enabled = True
                tmpPointParam.Name = "Adjust_Extent"
                tmpPointParam.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                tmpArray.Add(tmpPointParam)

                ' Extension
                ' -----------------------------------------------
                tmpPointParam = New GPParameter
                tmpPointParam.DataType = New GPDoubleType
                tmpPointParam.Value = New GPDouble
                tmpPointParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                tmpPointParam.DisplayName = "Facteur d'Ajustement"
                tmpPointParam.Enabled = True
                tmpPointParam.Name = "Extension"
                ' Execute reads this factor only when Adjust_Extent is true.
                tmpPointParam.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                tmpArray.Add(tmpPointParam)

                Return tmpArray
            Catch e As Exception
                Return Nothing
            End Try
        End Get
    End Property

    ''' <summary>
    ''' InternalValidate produces one message per parameter in index order; the loop then refines
    ''' the message at position i for each non-empty value.
    ''' </summary>
    Private Function Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate
        Dim pGPMessage As IGPMessage
        Dim Messages As IGPMessages = New GPMessagesClass

        Try
            'retrieves and saves input parameters
            If Me.m_paramvalues Is Nothing Then Me.m_paramvalues = Me.ParameterInfo
            Messages = Me.m_GPUtilities.InternalValidate(Me.m_paramvalues, paramvalues, updateValues, True, envMgr)

            ' check variables for layers or tables
            For i As Integer = 0 To Me.m_paramvalues.Count - 1

                Dim paramvar As IGPParameter = Me.m_paramvalues.Element(i)
                Dim gpvar As IGPParameter = paramvalues.Element(i)
                Me.m_Value = Me.m_GPUtilities.UnpackGPValue(gpvar)
                pGPMessage = Messages.GetMessage(i)

                ' Empty values skip all the custom checks below.
                If Not Me.m_Value.IsEmpty Then
                    ' in = 0
                    If i = 0 Then
                        If Me.m_GPUtilities.Exists(Me.m_Value) Then
                            Dim strIn As String = Me.m_Value.GetAsText
                            ' When the input text contains the token, it is rewritten by
                            ' NORLATRO.ReplaceArcPath and written back into m_Value, so later
                            ' steps see the replaced text.
                            If strIn.Contains("ARC_PATH_TOKEN") Then
                                strIn = NORLATRO.ReplaceArcPath(strIn)
                                Me.m_Value.SetAsText(strIn)
                            End If
                        End If
                        ' out = 1
                    ElseIf i = 1 Then
                        ' Here the token replacement is local and serves only to find the
                        ' workspace; the output value's own text is not updated.
                        Dim strPath As String = Me.m_Value.GetAsText
                        If strPath.Contains("ARC_PATH_TOKEN") Then strPath = NORLATRO.ReplaceArcPath(strPath)
                        ' An empty workspace means the output schema is not derived, and the loop
                        ' moves on to the next parameter.
                        Dim strWorkspace As String = NORLATRO.GetWorkspaceFromPath(strPath)
                        ' Check for empty or local variable
                        If strWorkspace = String.Empty Then Continue For
                        ' Get input param to determine output
                        Dim paramvarin As IGPParameter = paramvalues.Element(0)
                        ' The schema is taken from the live input value at index 0. If that cannot
                        ' be decoded, Validate returns at once, so the index 3 check is skipped.
                        Dim pInputDETable As IDETable = Me.m_GPUtilities.DecodeDETable(Me.m_GPUtilities.UnpackGPValue(paramvarin))
                        ' Check input exists
                        If pInputDETable Is Nothing Then Return Messages
                        Dim pInputDEFeatureClass As IDEFeatureClass = pInputDETable
                        ' get fields and clone fields 
                        Dim pFieldsEdit As IFieldsEdit = pInputDETable.Fields
                        ' The fields are cloned so that filtering or adding fields never changes
                        ' the input layer's own schema.
                        Dim pClone As IClone = pFieldsEdit
                        Dim pNewFieldsEdit As IFieldsEdit = pClone.Clone
                        Dim pReturnFields As IFields = Nothing
                        ' Only these two workspace strings are accepted. Any other value puts an
                        ' error on the output message and returns before parameters 2 and 3 are
                        ' checked.
                        Select Case strWorkspace
                            Case "in_memory"
                                pReturnFields = NORLATRO.GetFilteredFields(pNewFieldsEdit)
                            Case "WORKSPACE_TYPE"
                                pReturnFields = NORLATRO.GetValidatedFields(pNewFieldsEdit)
                            Case Else
                                Messages.ReplaceError(i, 2, paramvar.DisplayName & " : unsupported output workspace.")
                                Return Messages
                        End Select
                        ' If the helper returns Nothing, the unfiltered clone is kept.
                        If Not pReturnFields Is Nothing Then pNewFieldsEdit = pReturnFields
                        ' add fields
                        Dim tmpIndex As Long = pNewFieldsEdit.FindField("POLYID")
                        If tmpIndex = -1 Then
                            Dim pAddField As IFieldEdit = New Field
                            pAddField.Name = "POLYID"
                            pAddField.Type_2 = esriFieldType.esriFieldTypeInteger
                            pNewFieldsEdit.AddField(pAddField)
                        End If
                        ' clone input value
                        Dim pClone2 As IClone = Me.m_Value
                        Dim pOutValue As IGPValue = pClone2.Clone
                        ' type of output (from input)
                        Dim pOutDEFC As IDEFeatureClass = pOutValue
                        pOutDEFC.ShapeType = esriGeometryType.esriGeometryPolygon
                        Dim pOutDETable As IDETable = pOutDEFC
                        pOutDETable.Fields = pNewFieldsEdit
                        pOutValue = pOutDETable
                        m_GPUtilities.PackGPValue(pOutValue, gpvar)
                    ElseIf i = 2 Then
                    ElseIf i = 3 Then
                        ' The text converts implicitly to Double, and non-numeric text throws into
                        ' the Catch below. For example, "1.5" passes, while "-0.2" puts an error
                        ' on message 3.
                        Dim Extension As Double = Me.m_Value.GetAsText
                        If Extension < 0 Then
                            Messages.ReplaceError(i, 2, paramvar.DisplayName & " must not be negative.")
                        End If
                    End If
                End If

            Next

        Catch
            ' Any failure during the loop adds one general error with Err.Description. Messages
            ' already refined before the failure are kept.
            Messages.AddError(2, "Unable to validate input parameters (" & Err.Description & ")")
        End Try

        Return Messages

    End Function
    ''' <summary>
    ''' Reads the parameters by index, deals with an existing output, then runs the conversion;
    ''' every failure is reported through message rather than thrown.
    ''' </summary>
    Private Sub Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute
        Dim OutFeatureClassText As String
        Dim AdjustExtent As Boolean
        Dim Extension As Double
        Dim ErrorString As String

        Dim InputFC As IFeatureClass = Nothing

        Try

            ' A fresh core instance is created for each run.
            Me.m_ETGW_Core = New etgw_100_92.ETGW_CoreClass

            Dim pGPParam As IGPParameter
            Dim cGPParam As IGPVariable

            ' 0 Input Feature Class
            pGPParam = paramvalues.Element(0)
            Me.m_Value = pGPParam.Value
            cGPParam = TryCast(Me.m_Value, IGPVariable)
            If Not cGPParam Is Nothing Then
                Me.m_Value = Me.m_GPUtilities.UnpackGPValue(Me.m_Value)
            End If
            Dim pQueryFilter As IQueryFilter = Nothing
            ' DecodeFeatureLayer fills InputFC through its ByRef argument.
            Me.m_GPUtilities.DecodeFeatureLayer(Me.m_Value, InputFC, pQueryFilter)

            ' 1 Output Feature Class
            pGPParam = paramvalues.Element(1)
            Me.m_Value = pGPParam.Value
            If TypeOf Me.m_Value Is IGPVariable Then Me.m_Value = Me.m_GPUtilities.UnpackGPValue(Me.m_Value)
            OutFeatureClassText = Me.m_Value.GetAsText
            ' OverWrite
            Dim pGeoProcessorSetting As IGeoProcessorSettings = CType(envMgr, IGeoProcessorSettings)
            ' An existing output is deleted with a warning when overwriting is enabled in the
            ' environment settings. Otherwise an error is added and the run stops before
            ' conversion.
            If Me.m_GPUtilities.Exists(Me.m_Value) Then
                If pGeoProcessorSetting.OverwriteOutput Then
                    message.AddWarning(OutFeatureClassText & " already exists and will be overwritten.")
                    Me.m_GPUtilities.Delete(Me.m_Value)
                Else
                    message.AddError(2, OutFeatureClassText & " already exists.")
                    Exit Sub
                End If
            End If

            ' 2 Adjust Extent
            pGPParam = paramvalues.Element(2)
            Me.m_Value = pGPParam.Value
            cGPParam = TryCast(Me.m_Value, IGPVariable)
            If Not cGPParam Is Nothing Then
                Me.m_Value = Me.m_GPUtilities.UnpackGPValue(Me.m_Value)
            End If
            ' The unpacked value is expected to be an IGPBoolean; any other type would throw into
            ' the Catch.
            Dim IAdjustExtent As IGPBoolean = Me.m_Value
            AdjustExtent = IAdjustExtent.Value

            ' 3 Extension
            pGPParam = paramvalues.Element(3)
            Me.m_Value = pGPParam.Value
            cGPParam = TryCast(Me.m_Value, IGPVariable)
            If Not cGPParam Is Nothing Then
                Me.m_Value = Me.m_GPUtilities.UnpackGPValue(Me.m_Value)
            End If
            ' Extension stays at its default 0 unless AdjustExtent is true. With the flag set, the
            ' text "abc" gives a warning and 0, and "2" gives 2.
            If AdjustExtent Then
                If Not IsNumeric(Me.m_Value.GetAsText) Then
                    message.AddWarning("The adjustment factor is not numeric, 0 is used.")
                    Extension = 0
                Else
                    Extension = Me.m_Value.GetAsText
                End If
            End If

            'execute function
            ErrorString = String.Empty
            ' ErrorString is reset to empty before the call, and whatever it holds afterwards is
            ' reported if no feature class comes back.
            Dim OutputFC As IFeatureClass = Me.m_ETGW_Core.PolylineToPolygon(InputFC, OutFeatureClassText, AdjustExtent, Extension, ErrorString)

            ' A feature class coming back means success and needs no further step; Nothing is
            ' treated as failure.
            If Not OutputFC Is Nothing Then
            Else
                message.AddError(2, "Polyline to polygon conversion failed: " & ErrorString)
                Exit Sub
            End If

        Catch e As Exception
            ' Exceptions from any step, including type casts and conversions, end as a single
            ' error built from Err.Description.
            message.AddError(2, "Error: " & Err.Description)
        End Try

    End Sub

#End Region

End Class
End Namespace
