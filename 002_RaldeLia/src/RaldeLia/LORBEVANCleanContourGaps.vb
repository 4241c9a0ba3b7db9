Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing

Namespace RaldeLia
    ''' <summary>
    ''' Geoprocessing function that closes the gaps of contour lines (the tool of CleanContoursWizard):
    ''' the ends of lines of one height (the height field's value) within the tolerance of each other
    ''' are joined, and the result written to a new feature class by ETGW_Core.CleanContourGaps.
    ''' Parameters by position: 0 input polyline layer, 1 output feature class, 2 height field,
    ''' 3 tolerance.
    ''' </summary>
    Public Class LORBEVANCleanContourGaps
        Implements IGPFunction

        ''' <summary>
        ''' Scratch holder for the parameter value being read; Validate and Execute each overwrite
        ''' it before use, so nothing left in it from an earlier call is relied on.
        ''' </summary>
        Private m_pGPValue As IGPValue
        ''' <summary>
        ''' Parameter definitions, built on the first Validate call and kept for the life of the
        ''' instance; Validate also reads the tolerance's display name from element 3 of this array.
        ''' </summary>
        Private m_pArgArray As IArray
        ''' <summary>
        ''' Unpacks, validates, tests for existence and deletes parameter values; it is created in
        ''' the constructor so every later member can use it.
        ''' </summary>
        Private m_gp As GPUtilities
        ''' <summary>
        ''' The core object that both answers IsLicensed and does the joining; IsLicensed and
        ''' Execute each create a new one before using it.
        ''' </summary>
        Private m_ETGW As etgw_100_92.ETGW_Core

        Public Sub New()
            m_gp = New GPUtilities
        End Sub

        Private ReadOnly Property DisplayName() As String Implements IGPFunction.DisplayName
            Get
                Return ResourceText.GetText("ETCleanContourGaps")
            End Get
        End Property

        Private ReadOnly Property FullName() As IName Implements IGPFunction.FullName
            Get
                ' The name comes from the shared GPFunctionNames factory, keyed by this index; the
                ' tools served by BatchToolNames and BuilderToolNames reach the same factory with
                ' their own indices.
                Return CType(GPFunctionNames.CreateFunctionName(96), IName)
            End Get
        End Property

        Private ReadOnly Property HelpContext() As Integer Implements IGPFunction.HelpContext
            Get
                Return 0
            End Get
        End Property

        Private ReadOnly Property HelpFile() As String Implements IGPFunction.HelpFile
            Get
                ' The add-in's folder is joined to a resource text with no separator added, so
                ' that text must supply its own leading separator.
                Return My.Application.Info.DirectoryPath & My.Resources.str69419
            End Get
        End Property

        Private ReadOnly Property MetadataFile() As String Implements IGPFunction.MetadataFile
            Get
                ' Empty, so the host has no metadata file for this function.
                Return ""
            End Get
        End Property

        Private ReadOnly Property Name() As String Implements IGPFunction.Name
            Get
                Return "ETCleanContourGaps"
            End Get
        End Property

        Private ReadOnly Property DialogCLSID() As UID Implements IGPFunction.DialogCLSID
            Get
                ' Nothing, so the host builds its standard parameter dialog rather than a custom
                ' one.
                Return Nothing
            End Get
        End Property

        Private Function GetRenderer(ByVal pParam As IGPParameter) As Object Implements IGPFunction.GetRenderer
            ' No custom renderer for any parameter.
            Return Nothing
        End Function

        Private Function IsLicensed() As Boolean Implements IGPFunction.IsLicensed
            ' The host treats False as unlicensed; any exception while creating or querying the
            ' core object also yields False rather than reaching the host.
            Try
                m_ETGW = New etgw_100_92.ETGW_Core
                ' Licensed only when ET_Torbi answers exactly 101 for this argument; any other
                ' answer means unlicensed.
                Return m_ETGW.ET_Torbi(552988) = 101
            Catch
                Return False
            End Try
        End Function

        Private ReadOnly Property ParameterInfo() As IArray Implements IGPFunction.ParameterInfo
            Get
                ' Any failure while the definitions are built makes the property return Nothing,
                ' and Validate would then cache that Nothing in m_pArgArray.
                Try
                    ' The order of the Add calls fixes the indices that Validate and Execute read
                    ' through Element(n); adding or reordering a parameter means changing those
                    ' reads too.
                    Dim [paramArray] As IArray = New Array

                    Dim domain As IGPFeatureClassDomain = New GPFeatureClassDomain
                    ' Only polyline layers are accepted as input; point or polygon layers fail
                    ' validation.
                    domain.AddType(esriGeometryType.esriGeometryPolyline)
                    Dim param As IGPParameterEdit = New GPParameter
                    With param
                        .DataType = New GPFeatureLayerType
                        .Domain = domain
                        .Value = New GPFeatureLayer
                        .Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                        .DisplayName = ResourceText.GetText("ETCleanContourGaps_in")
                        .Name = "in_features"
                        .Enabled = True
                        .ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                    End With
                    [paramArray].Add(param)

                    param = New GPParameter
                    With param
                        ' The output is a new feature class, not a layer; Execute deletes an
                        ' existing one first only when overwriting is allowed.
                        .DataType = New DEFeatureClassType
                        .Value = New DEFeatureClass
                        .Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                        .DisplayName = ResourceText.GetText("ETCleanContourGaps_out")
                        .Name = "out_feature_class"
                        .Enabled = True
                        .ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                    End With
                    [paramArray].Add(param)

                    ' The height field: the lines of one value in it are the contour of one height.
                    Dim fieldDomain As IGPFieldDomain = New GPFieldDomain
                    ' Integer and floating-point field types only, so a text field can't be chosen
                    ' as the height.
                    fieldDomain.AddType(esriFieldType.esriFieldTypeSmallInteger)
                    fieldDomain.AddType(esriFieldType.esriFieldTypeInteger)
                    fieldDomain.AddType(esriFieldType.esriFieldTypeSingle)
                    fieldDomain.AddType(esriFieldType.esriFieldTypeDouble)
                    param = New GPParameter
                    With param
                        .DataType = New FieldType
                        .Domain = fieldDomain
                        .Value = New Field
                        .Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                        .DisplayName = ResourceText.GetText("ETCleanContourGaps_field")
                        .Name = "height_field"
                        .Enabled = True
                        .ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                        ' Ties this parameter to "in_features", so the fields offered are those of
                        ' the chosen input layer; the text must match that parameter's Name
                        ' exactly.
                        .AddDependency("in_features")
                    End With
                    [paramArray].Add(param)

                    param = New GPParameter
                    With param
                        ' A double with no domain, so any number passes the host's own check;
                        ' Validate adds the rule that the value must be above 0.
                        .DataType = New GPDoubleType
                        .Value = New GPDouble
                        .Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                        .DisplayName = ResourceText.GetText("ETCleanContourGaps_tolerance")
                        .Name = "tolerance"
                        .Enabled = True
                        .ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                    End With
                    [paramArray].Add(param)

                    ' In VB, assigning to the property name inside its Get sets the value the Get
                    ' returns.
                    ParameterInfo = [paramArray]
                Catch
                    ParameterInfo = Nothing
                End Try
            End Get
        End Property

        Private Function Validate(ByVal paramvalues As IArray, ByVal updateValues As Boolean, ByVal envMgr As IGPEnvironmentManager) As IGPMessages Implements IGPFunction.Validate
            Dim pGPMessages As IGPMessages = New GPMessages
            Try
                If m_pArgArray Is Nothing Then m_pArgArray = ParameterInfo
                ' The standard checks against the definitions run first; the tolerance rule below
                ' then edits the messages they return.
                pGPMessages = m_gp.InternalValidate(m_pArgArray, paramvalues, updateValues, True, envMgr)
                ' The wizard takes only a tolerance above 0 (CleanContoursWizard's Finish).
                m_pGPValue = m_gp.UnpackGPValue(paramvalues.Element(3))
                ' Val reads the leading number of the text and yields 0 for text that doesn't
                ' start with one, so "0", "-2" and "abc" are all flagged while "0.5" passes; an
                ' empty value is left to the check for required parameters.
                If Not m_pGPValue.IsEmpty AndAlso Val(m_pGPValue.GetAsText) <= 0 Then
                    ' Replaces message 3, the tolerance's, with an error, so a tolerance of 0 or
                    ' below blocks the run instead of producing only a warning.
                    pGPMessages.ReplaceError(3, 2, CType(m_pArgArray.Element(3), IGPParameter).DisplayName & My.Resources.str26665)
                End If
            Catch ex As Exception
                ' An exception during validation becomes an error message instead of escaping;
                ' messages gathered before it are kept.
                pGPMessages.AddError(2, My.Resources.str26666 & Err.Description & My.Resources.str26667)
            End Try
            Return pGPMessages
        End Function

        Private Sub Execute(ByVal paramvalues As IArray, ByVal trackcancel As ITrackCancel, ByVal envMgr As IGPEnvironmentManager, ByVal message As IGPMessages) Implements IGPFunction.Execute
            ' Set below by decoding the input layer; it stays Nothing if decoding fails.
            Dim pFC As IFeatureClass = Nothing
            Try
                m_ETGW = New etgw_100_92.ETGW_CoreClass
                m_pGPValue = m_gp.UnpackGPValue(paramvalues.Element(0))
                ' Resolves the layer value to its feature class, which is what CleanContourGaps is
                ' given.
                m_gp.DecodeFeatureLayer(m_pGPValue, pFC, Nothing)

                m_pGPValue = m_gp.UnpackGPValue(paramvalues.Element(1))
                ' The output path goes to the core as text, so the core creates the feature class
                ' itself.
                Dim strOutPath As String = m_pGPValue.GetAsText
                Dim geoProcessor As IGeoProcessorSettings = CType(envMgr, IGeoProcessorSettings)
                ' An existing output is deleted, with a warning, when the host's overwrite setting
                ' is on; otherwise the run stops with an error before any work is done.
                If m_gp.Exists(m_pGPValue) Then
                    If geoProcessor.OverwriteOutput Then
                        message.AddWarning(strOutPath & " " & My.Resources.str26653)
                        m_gp.Delete(m_pGPValue)
                    Else
                        message.AddError(2, strOutPath & " " & My.Resources.str26654)
                        Exit Sub
                    End If
                End If

                Dim heightField As String = m_gp.UnpackGPValue(paramvalues.Element(2)).GetAsText
                ' CDbl throws on text it can't convert, and the Catch below reports that as an
                ' error rather than running with a default tolerance.
                Dim tolerance As Double = CDbl(m_gp.UnpackGPValue(paramvalues.Element(3)).GetAsText)

                Dim errorText As String = String.Empty
                ' A Nothing result means the join failed; errorText starts empty, so with no
                ' reason given the message is the resource text alone.
                If m_ETGW.CleanContourGaps(pFC, strOutPath, heightField, tolerance, errorText) Is Nothing Then
                    message.AddError(2, My.Resources.str26655 & errorText)
                End If
            Catch ex As Exception
                ' Err.Description holds the caught exception's text, so a failure in decoding,
                ' deleting or joining ends as one error message instead of an exception reaching
                ' the host.
                message.AddError(2, My.Resources.str26672 & Err.Description)
            End Try
        End Sub
    End Class
End Namespace
