' Defines a geoprocessing tool, through the ArcGIS IGPFunction interface, that passes an input
' feature class, a polygon feature class, an output workspace path, a radius and two text values
' to ETGW_Core.SplitByLocation and reports its outcome as geoprocessing messages. ParameterInfo
' builds six parameters in a fixed order, and both Validate and Execute read them purely by index
' 0 to 5, so that order is a contract between all three members. Validate fills a default radius
' from the input feature class and grades user radii against it. Validate caches the parameter
' array in a field, Execute overwrites that field and then clears it, and pVariable is scratch
' space that both of them overwrite.
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geoprocessing
Imports etgw_100_92

Namespace RaldeLia
Public Class LORBEVANSplitByLocation
    Implements IGPFunction

    ''' <summary>
    ''' Scratch holder for the most recently unpacked parameter value; Validate and Execute both
    ''' overwrite it on every parameter they read, so it carries no meaning between calls.
    ''' </summary>
    Private pVariable As IGPValue
    ''' <summary>
    ''' Cached parameter definitions used by Validate; Execute sets it to the run's values and
    ''' clears it in Finally, so the next Validate rebuilds it from ParameterInfo.
    ''' </summary>
    Private pArrayParameters As IArray
    Private pGPUtilities2 As IGPUtilities
    ''' <summary>
    ''' Created afresh in IsLicensed and again in Execute rather than being reused across calls.
    ''' </summary>
    Private LORBEVAN_Core As ETGW_Core

    Public Sub New()
        pGPUtilities2 = New GPUtilities
    End Sub
    Private ReadOnly Property IGPFunction_DisplayName() As String Implements IGPFunction.DisplayName

        Get
            Return "Split features by location"
        End Get
    End Property

    Private ReadOnly Property IGPFunction_FullName() As IName Implements IGPFunction.FullName
        Get
            Dim pName As IName

            ' Index 21 selects this tool's entry in LORBEVANFunctionFactory; it has to stay in
            ' step with whatever that factory returns for 21.
            pName = CType(LORBEVANFunctionFactory.GetFunctionName(21), IName)
            Return pName
        End Get

    End Property

    Private ReadOnly Property IGPFunction_HelpContext() As Integer Implements IGPFunction.HelpContext
        Get
            Return 2470
        End Get
    End Property

    Private ReadOnly Property IGPFunction_HelpFile() As String Implements IGPFunction.HelpFile
        Get
            ' Resolves the help file next to the running application's directory rather than
            ' relative to the current working directory.
            Return System.IO.Path.Combine(My.Application.Info.DirectoryPath, "RaldeLia-EN.chm")
        End Get
    End Property

    Private ReadOnly Property IGPFunction_MetadataFile() As String Implements IGPFunction.MetadataFile
        Get
            Return "SplitByLocation.xml"
        End Get
    End Property

    Private ReadOnly Property IGPFunction_Name() As String Implements IGPFunction.Name
        Get
            Return "ET SplitByLocation"
        End Get
    End Property

    Private ReadOnly Property IGPFunction_DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements IGPFunction.DialogCLSID
        Get
            ' Supplies no custom dialog class for this tool.
            Return Nothing
        End Get
    End Property

    Private Function IGPFunction_GetRenderer(ByVal pParam As IGPParameter) As Object Implements IGPFunction.GetRenderer
        Return Nothing
    End Function

    Private Function IGPFunction_IsLicensed() As Boolean Implements IGPFunction.IsLicensed
        ' The tool reports itself licensed only when ET_Torbi returns exactly 101 for this
        ' argument; any other result disables it.
        LORBEVAN_Core = New ETGW_Core
        If LORBEVAN_Core.ET_Torbi(552988) = 101 Then
            Return True
        Else
            Return False
        End If
    End Function

    Private ReadOnly Property IGPFunction_ParameterInfo() As IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            Dim pUID As UID
            Dim pAddTo As IGPParameterEdit
            Dim pFeatureClassDomain As IGPFeatureClassDomain
            Dim pFieldDomain As IGPFieldDomain
            ' This local shadows the class field of the same name, so building the definitions
            ' here never changes the cached field.
            Dim pArrayParameters As IArray


            Try
                pUID = New UID
                ' Used below as the ControlCLSID of the field parameter.
                pUID.Value = "{6FA0B1C1-1E7A-11d1-95A0-080009EC732A}"
                pArrayParameters = New ESRI.ArcGIS.esriSystem.Array
                'First parameter
                pAddTo = New GPParameter
                pAddTo.DataType = New GPFeatureLayerType
                pAddTo.Value = New GPFeatureLayer
                pAddTo.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pAddTo.DisplayName = ET_ArcInfo.GetNames(ET_ArcInfo.GetEnum("ET Fundamentals"), "SplitByLocation", "FeaturesLabel")
                pAddTo.Name = ET_ArcInfo.GetNames(ET_ArcInfo.GetEnum("ET Fundamentals"), "SplitByLocation", "FeaturesName")
                pAddTo.Enabled = True
                pAddTo.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                ' Index 0: the required input feature layer, with no geometry restriction;
                ' Validate derives the default radius from it.
                pArrayParameters.Add(DirectCast(pAddTo, IGPParameter))

                'Second parameter
                pAddTo = New GPParameter
                pFeatureClassDomain = New GPFeatureClassDomain
                ' Index 1: the domain limits the split layer to polygon feature classes.
                pFeatureClassDomain.AddType(esriGeometryType.esriGeometryPolygon)
                pAddTo.DataType = New GPFeatureLayerType
                pAddTo.Domain = pFeatureClassDomain
                pAddTo.Value = New GPFeatureLayer
                pAddTo.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pAddTo.DisplayName = ET_ArcInfo.GetNames(ET_ArcInfo.GetEnum("ET Fundamentals"), "SplitByLocation", "SplitLayerLabel")
                pAddTo.Enabled = True
                pAddTo.Name = ET_ArcInfo.GetNames(ET_ArcInfo.GetEnum("ET Fundamentals"), "SplitByLocation", "SplitLayerName")
                pAddTo.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pArrayParameters.Add(DirectCast(pAddTo, IGPParameter))

                'Third parameter
                pAddTo = New GPParameter
                ' Index 2: the output workspace; Execute reads it back only as text and passes
                ' that path on.
                pAddTo.DataType = New DEWorkspaceType
                pAddTo.Value = New DEWorkspace
                pAddTo.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pAddTo.DisplayName = ET_ArcInfo.GetNames(ET_ArcInfo.GetEnum("ET Fundamentals"), "SplitByLocation", "OutputLabel")
                pAddTo.Enabled = True
                pAddTo.Name = ET_ArcInfo.GetNames(ET_ArcInfo.GetEnum("ET Fundamentals"), "SplitByLocation", "OutputName")
                pAddTo.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pArrayParameters.Add(DirectCast(pAddTo, IGPParameter))

                'Fourth parameter ClusterRadius
                pAddTo = New GPParameter
                ' Index 3: the radius as a double; Validate overwrites it with a derived default
                ' until the user edits it.
                pAddTo.DataType = New GPDoubleType
                pAddTo.Value = New GPDouble
                pAddTo.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pAddTo.DisplayName = ET_ArcInfo.GetNames(ET_ArcInfo.GetEnum("ET Fundamentals"), "SplitByLocation", "RadiusLabel")
                pAddTo.Enabled = True
                pAddTo.Name = ET_ArcInfo.GetNames(ET_ArcInfo.GetEnum("ET Fundamentals"), "SplitByLocation", "RadiusName")
                pAddTo.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pArrayParameters.Add(DirectCast(pAddTo, IGPParameter))

                'Fifth parameter
                pAddTo = New GPParameter

                pAddTo.DataType = New ESRI.ArcGIS.Geodatabase.FieldType
                pFieldDomain = New GPFieldDomain
                ' Index 4: only small integer, integer, single, double and string fields can be
                ' picked.
                pFieldDomain.AddType(esriFieldType.esriFieldTypeSmallInteger)
                pFieldDomain.AddType(esriFieldType.esriFieldTypeInteger)
                pFieldDomain.AddType(esriFieldType.esriFieldTypeSingle)
                pFieldDomain.AddType(esriFieldType.esriFieldTypeDouble)
                pFieldDomain.AddType(esriFieldType.esriFieldTypeString)
                pAddTo.Domain = pFieldDomain
                pAddTo.Value = New Field
                pAddTo.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pAddTo.DisplayName = ET_ArcInfo.GetNames(ET_ArcInfo.GetEnum("ET Fundamentals"), "SplitByLocation", "LayerFieldLabel")
                pAddTo.Enabled = True
                ' The dependency string must match the Name of parameter 1 exactly, because that
                ' is how the field list gets filled from the split layer.
                pAddTo.AddDependency(ET_ArcInfo.GetNames(ET_ArcInfo.GetEnum("ET Fundamentals"), "SplitByLocation", "SplitLayerName"))
                pAddTo.Name = ET_ArcInfo.GetNames(ET_ArcInfo.GetEnum("ET Fundamentals"), "SplitByLocation", "LayerFieldName")
                pAddTo.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pAddTo.ControlCLSID = pUID
                pArrayParameters.Add(DirectCast(pAddTo, IGPParameter))

                'Sixth parameter
                pAddTo = New GPParameter
                pAddTo.DataType = New GPStringType
                pAddTo.Value = New GPString

                pAddTo.Direction = esriGPParameterDirection.esriGPParameterDirectionInput

                pAddTo.DisplayName = ET_ArcInfo.GetNames(ET_ArcInfo.GetEnum("ET Fundamentals"), "SplitByLocation", "DefaultOutPutLabel")
                pAddTo.Enabled = True
                pAddTo.Name = ET_ArcInfo.GetNames(ET_ArcInfo.GetEnum("ET Fundamentals"), "SplitByLocation", "DefaultOutPutName")
                ' Index 5 is the only optional parameter; Execute still reads its text and passes
                ' it on even when it is empty.
                pAddTo.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                pArrayParameters.Add(DirectCast(pAddTo, IGPParameter))

                Return pArrayParameters

            Catch
                ' Any failure while building the definitions yields Nothing instead of a partial
                ' list.
                Return Nothing
            End Try

        End Get
    End Property

    Private Function IGPFunction_Validate(ByVal paramvalues As IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements IGPFunction.Validate
        Dim messages As IGPMessages = New GPMessages
        Dim pCVal As IGPMessage
        Dim pGPParameter As IGPParameter, pGPParameter2 As IGPParameter
        Dim i As Integer
        Dim pInFechtureclass As IFeatureClass = Nothing
        Dim pSplitInFeatureclass As IFeatureClass = Nothing
        Dim pQueryFilter As IQueryFilter = Nothing

        Try

            ' Builds the definitions once and reuses them on later calls until Execute clears the
            ' field.
            If pArrayParameters Is Nothing Then
                pArrayParameters = IGPFunction_ParameterInfo
            End If
            ' Starts at 0 on every call and is set only when parameter 0 holds an existing layer;
            ' the ratio checks at index 3 are skipped while it stays 0.
            Dim ClusterRadius As Double
            ' The standard validation runs first, so the checks below only replace or add to
            ' messages it has already produced.
            messages = pGPUtilities2.InternalValidate(pArrayParameters, paramvalues, updateValues, True, envMgr)

            ' The ascending order matters: index 0 fills pInFechtureclass and ClusterRadius before
            ' indexes 1 and 3 use them.
            For i = 0 To pArrayParameters.Count - 1
                pGPParameter = pArrayParameters.Element(i)
                pGPParameter2 = paramvalues.Element(i)
                'Unpacking parameter
                pVariable = pGPUtilities2.UnpackGPValue(pGPParameter2)
                pCVal = messages.GetMessage(i)

                'Validating Parameter Value
                If Not pVariable.IsEmpty Then
                    Select Case i
                        Case 0
                            If pGPUtilities2.Exists(pVariable) Then
                                Dim pString As String
                                Dim pRadiusValue As IGPValue
                                pString = pVariable.GetAsText()
                                ' Layer text containing "=", such as a name carrying a query
                                ' expression, is quoted with ET_String.QuoteString before being
                                ' written back.
                                If pString.Contains("=") Then

                                    pString = ET_String.QuoteString(pString)
                                    pCVal = pVariable.SetAsText(pString)

                                End If

                                ' Reset so that DecodeFeatureLayer fills a fresh filter instead of
                                ' reusing one from an earlier layer.
                                pQueryFilter = Nothing
                                pGPUtilities2.DecodeFeatureLayer(pVariable, pInFechtureclass, pQueryFilter)

                                ' The value returned for the input feature class becomes both the
                                ' default radius and the reference for the ratio warnings at index
                                ' 3.
                                ClusterRadius = GetSpatialReferenceToleranceM(pInFechtureclass)

                                pGPParameter = paramvalues.Element(3)
                                ' The radius is filled in automatically only while the user has
                                ' not edited it, so a typed value is never overwritten.
                                If pGPParameter.Altered = False Then
                                    pRadiusValue = pGPUtilities2.UnpackGPValue(pGPParameter)
                                    pCVal = pRadiusValue.SetAsText(ClusterRadius.ToString(""))
                                    pGPUtilities2.PackGPValue(pRadiusValue, pGPParameter)

                                    ' Validation is run again because the radius value has just
                                    ' changed; this replaces the messages gathered so far.
                                    messages = pGPUtilities2.InternalValidate(pArrayParameters, paramvalues, updateValues, True, envMgr)
                                End If

                            End If

                        Case 1
                            If pGPUtilities2.Exists(pVariable) Then
                                Dim pString As String
                                pString = pVariable.GetAsText()
                                If pString.Contains("=") Then
                                    pString = ET_String.QuoteString(pString)
                                    pCVal = pVariable.SetAsText(pString)
                                End If
                                pQueryFilter = Nothing
                                pGPUtilities2.DecodeFeatureLayer(pVariable, pSplitInFeatureclass, pQueryFilter)

                                'Comparing spatial reference of the input feature class
                                If Not pInFechtureclass Is Nothing Then
                                    If Not LORBEVAN.CompareSpatialReferenceValues(DirectCast(pInFechtureclass, IGeoDataset).SpatialReference, DirectCast(pSplitInFeatureclass, IGeoDataset).SpatialReference) Then
                                        ' Marks the split layer with an error when its spatial
                                        ' reference differs from the input's, which blocks the
                                        ' tool from running.
                                        messages.ReplaceError(i, 2, ET_ArcInfo.GetNames(ET_ArcInfo.GetEnum("ET Fundamentals"), "SplitByLocation", "ErrorDifferentSpRef"))
                                    End If
                                End If
                            End If
                        Case 2
                            Dim pString As String
                            pString = pVariable.GetAsText()
                            If pString.Contains("=") Then
                                pString = ET_String.QuoteString(pString)

                            End If

                        Case 3
                            ' CDbl throws on text that is not numeric; the outer Catch then turns
                            ' that into an error message.
                            If CDbl(pVariable.GetAsText()) < 0 Then
                                ' pGPParameter here is definition 3, set at the top of this pass,
                                ' so the error begins with the radius parameter's display name.
                                messages.ReplaceError(i, 2, pGPParameter.DisplayName + ET_ArcInfo.GetNames(ET_ArcInfo.GetEnum("ET Fundamentals"), "SplitByLocation", "ErrorRadius"))
                                Continue For
                            End If

                            ' Zero is allowed but draws a warning; Continue For stops any further
                            ' radius checks.
                            If CDbl(pVariable.GetAsText()) = 0 Then
                                messages.ReplaceWarning(i, ET_ArcInfo.GetNames(ET_ArcInfo.GetEnum("ET Fundamentals"), "SplitByLocation", "WarningRadius"))
                                Continue For
                            End If
                            ' Worked example with ClusterRadius 0.001: a radius above 100 gets
                            ' WarningRadius2 here, and Continue For keeps it from also getting
                            ' WarningRadius4.
                            If CDbl(pVariable.GetAsText()) > ClusterRadius * 100000 And ClusterRadius <> 0 Then
                                messages.ReplaceWarning(i, ET_ArcInfo.GetNames(ET_ArcInfo.GetEnum("ET Fundamentals"), "SplitByLocation", "WarningRadius2"))
                                Continue For
                            End If
                            ' With ClusterRadius 0.001, a radius below 0.00001 gets
                            ' WarningRadius3.
                            If CDbl(pVariable.GetAsText()) < ClusterRadius / 100 And ClusterRadius <> 0 Then
                                messages.ReplaceWarning(i, ET_ArcInfo.GetNames(ET_ArcInfo.GetEnum("ET Fundamentals"), "SplitByLocation", "WarningRadius3"))
                                Continue For
                            End If
                            ' With ClusterRadius 0.001, a radius above 1 and no more than 100 gets
                            ' WarningRadius4, since larger values were caught earlier.
                            If CDbl(pVariable.GetAsText()) > ClusterRadius * 1000 And ClusterRadius <> 0 Then
                                messages.ReplaceWarning(i, ET_ArcInfo.GetNames(ET_ArcInfo.GetEnum("ET Fundamentals"), "SplitByLocation", "WarningRadius4"))
                                Continue For
                            End If
                        Case 4
                        Case 5

                    End Select
                End If
            Next i
            Return messages

        Catch ex As Exception
            ' Any exception during validation becomes one error built from two localized fragments
            ' wrapped around Err.Description, returned with the messages gathered so far.
            messages.AddError(2, ET_ArcInfo.GetNames(ET_ArcInfo.GetEnum("ET Fundamentals"), "Main", "Error") + Err.Description + ET_ArcInfo.GetNames(ET_ArcInfo.GetEnum("ET Fundamentals"), "Main", "Error1"))
            Return messages
        End Try

    End Function

    Private Sub IGPFunction_Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements IGPFunction.Execute
        Dim pInFeatureClass As IFeatureClass = Nothing
        Dim PSplitFeatureClass As IFeatureClass = Nothing
        Dim p5Fields As String
        Dim ouputShapefile As String
        Dim mDouble As Double
        Dim pString As String
        Dim RetMsg As String = String.Empty
        Dim CompleteSuccess As Boolean
        Dim pQueryFilter As IQueryFilter = Nothing

        Try

            LORBEVAN_Core = New ETGW_Core

            ' From here on the field holds this run's values rather than the definitions; the
            ' Finally block clears it again.
            pArrayParameters = paramvalues
            Dim pGPParameter As IGPParameter

            pGPParameter = pArrayParameters.Element(0)
            pVariable = pGPParameter.Value
            ' Values supplied as model variables are unwrapped to their underlying value before
            ' they are read; the same step repeats for each of the six parameters.
            If TypeOf pVariable Is IGPVariable Then
                pVariable = pGPUtilities2.UnpackGPValue(pVariable)
            End If
            pGPUtilities2.DecodeFeatureLayer(pVariable, pInFeatureClass, pQueryFilter)

            pGPParameter = pArrayParameters.Element(1)
            pVariable = pGPParameter.Value
            If TypeOf pVariable Is IGPVariable Then
                pVariable = pGPUtilities2.UnpackGPValue(pVariable)
            End If
            ' Reset before decoding the split layer so that the input layer's filter is not passed
            ' in again.
            pQueryFilter = Nothing
            pGPUtilities2.DecodeFeatureLayer(pVariable, PSplitFeatureClass, pQueryFilter)

            pGPParameter = pArrayParameters.Element(2)
            pVariable = pGPParameter.Value
            If TypeOf pVariable Is IGPVariable Then
                pVariable = pGPUtilities2.UnpackGPValue(pVariable)
            End If
            ' The output workspace is passed on as plain path text.
            ouputShapefile = pVariable.GetAsText

            pGPParameter = pArrayParameters.Element(3)
            pVariable = pGPParameter.Value
            If TypeOf pVariable Is IGPVariable Then
                pVariable = pGPUtilities2.UnpackGPValue(pVariable)
            End If
            ' The radius is converted with CDbl; non-numeric text throws and lands in the Catch
            ' below.
            mDouble = CDbl(pVariable.GetAsText())

            pGPParameter = pArrayParameters.Element(4)
            pVariable = pGPParameter.Value
            If TypeOf pVariable Is IGPVariable Then
                pVariable = pGPUtilities2.UnpackGPValue(pVariable)
            End If
            ' Parameter 4, the chosen field's name, is held in pString.
            pString = pVariable.GetAsText()

            pGPParameter = pArrayParameters.Element(5)
            pVariable = pGPParameter.Value
            If TypeOf pVariable Is IGPVariable Then
                pVariable = pGPUtilities2.UnpackGPValue(pVariable)
            End If
            p5Fields = pVariable.GetAsText()

            RetMsg = String.Empty
            ' Argument order matters: the text of parameter 5 (p5Fields) comes before the field
            ' name from parameter 4 (pString); RetMsg is filled by SplitByLocation and reported
            ' only when it returns False.
            CompleteSuccess = LORBEVAN_Core.SplitByLocation(pInFeatureClass, PSplitFeatureClass, ouputShapefile, mDouble, p5Fields, pString, False, Nothing, RetMsg)
            If Not CompleteSuccess Then
                ' A False result adds an error carrying RetMsg, which marks the tool run as
                ' failed.
                message.AddError(2, "Something went wrong: " & RetMsg)
                Exit Sub
            End If

        Catch
            ' Any exception while reading parameters or running the split is reported as a single
            ' error with Err.Description.
            message.AddError(2, "An error has occurred, check parameters and data. " & Err.Description)
        Finally
            pArrayParameters = Nothing
        End Try

    End Sub

End Class
End Namespace
