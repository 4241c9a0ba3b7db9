' Implements a geoprocessing tool that builds a polygon feature class from a polyline, polygon or
' multipoint layer through the engine's FeaturesToBoundingCircles routine. The tool framework
' reads the name, help and parameter list from the properties. It calls Validate while the dialog
' is edited and Execute to run the tool. Validate derives the output's schema from the input's
' fields, adjusted for the target geodatabase type and extended by a double radius field. Execute
' unpacks both parameters, applies the overwrite setting and reports engine failures as errors.
' Both methods reuse the class-level m_value as scratch.
Imports ESRI.ArcGIS
Imports ESRI.ArcGIS.ComCategories
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Framework
Imports System.Runtime.InteropServices.Marshal
Imports RaldeLia
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.DataSourcesFile.FileGDBPropertyNames
Imports System.IO

Namespace RaldeLia
Public Class LORBEVANFeaturesToCircles
    Implements IGPFunction
    ''' <summary>
    ''' Holds the most recently unpacked parameter value; Validate and Execute both overwrite it, so
    ''' it is meaningful only within one call.
    ''' </summary>
    Private m_value As IGPValue
    ''' <summary>
    ''' Parameter definitions, filled on the first Validate call from ParameterInfo and reused on
    ''' later calls.
    ''' </summary>
    Private paraArray As IArray
    Private geoUtils As GPUtilities = New GPUtilitiesClass
    ''' <summary>
    ''' A new instance is created in IsLicensed and again in Execute rather than at construction.
    ''' </summary>
    Dim etEngine As etgw_100_92.ETGW_Core

    Private ReadOnly Property IGPFunction_DisplayName() As String Implements IGPFunction.DisplayName
        Get
            IGPFunction_DisplayName = ResourceText.GetText("RM_GPRepair_Geometry_2014")
        End Get
    End Property

    Private ReadOnly Property IGPFunction_FullName() As ESRI.ArcGIS.esriSystem.IName Implements IGPFunction.FullName
        Get
            IGPFunction_FullName = DirectCast(GetGPFunctionName(75), ESRI.ArcGIS.esriSystem.IName)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_HelpContext() As Integer Implements IGPFunction.HelpContext
        Get
            IGPFunction_HelpContext = 6100
        End Get
    End Property

    Private ReadOnly Property IGPFunction_HelpFile() As String Implements IGPFunction.HelpFile
        Get
            ' Help is resolved relative to the application directory, so the PDF must sit in a pdf
            ' subfolder beside it.
            Return My.Application.Info.DirectoryPath & "\pdf\ArcToolboxHelpErweitert_GP_Updates.pdf"
        End Get
    End Property

    Private ReadOnly Property IGPFunction_MetadataFile() As String Implements IGPFunction.MetadataFile
        Get
            IGPFunction_MetadataFile = GP_FeaturesToCircles_metadata
        End Get
    End Property

    Private ReadOnly Property IGPFunction_Name() As String Implements IGPFunction.Name
        Get
            IGPFunction_Name = GP_FeaturesToCircles_name
        End Get
    End Property

    Private ReadOnly Property IGPFunction_DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements IGPFunction.DialogCLSID
        Get
            ' No custom dialog class is supplied.
            IGPFunction_DialogCLSID = Nothing
        End Get
    End Property

    Private Function IGPFunction_GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements IGPFunction.GetRenderer
        IGPFunction_GetRenderer = Nothing
    End Function

    Private Function IGPFunction_IsLicensed() As Boolean Implements IGPFunction.IsLicensed
        Dim t As Short
        etEngine = New etgw_100_92.ETGW_CoreClass
        ' The tool counts as licensed only when this call returns exactly 101; any other return
        ' code disables it.
        t = etEngine.ET_Torbi(552988)
        Select Case t
            Case 101
                Return True
            Case Else
                Return False
        End Select
    End Function

    Private ReadOnly Property IGPFunction_ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements IGPFunction.ParameterInfo
        Get
            ' Two parameters are built in this order, and Validate and Execute address them by
            ' position: 0 is the input layer and 1 is the output feature class. Any exception
            ' while building them yields Nothing rather than a partial list.
            Try
                Dim parameters As IArray = New ESRI.ArcGIS.esriSystem.ArrayClass
                Dim parameter As IGPParameterEdit3 = New GPParameterClass

                'Input Feature Classes   
                Dim fcDomain As IGPFeatureClassDomain = New GPFeatureClassDomainClass
                ' Point layers are not in the domain; only line, polygon and multipoint inputs
                ' pass the standard check.
                fcDomain.AddType(esriGeometryType.esriGeometryPolyline)
                fcDomain.AddType(esriGeometryType.esriGeometryPolygon)
                fcDomain.AddType(esriGeometryType.esriGeometryMultipoint)

                parameter.DataType = New GPFeatureLayerType
                parameter.Domain = fcDomain
                parameter.Value = New GPFeatureLayer
                parameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                parameter.DisplayName = GP_FeaturesToCircles_InputclassDisplay_RM
                parameter.Name = GP_FeaturesToCircles_Inputclass_name

                parameter.Enabled = True
                parameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                parameters.Add(parameter)

                ' A fresh object is needed because the first one is already referenced by the
                ' array, and changing it would alter that entry.
                parameter = New GPParameterClass


                'Construct dataset   
                parameter.DataType = New DEFeatureClassType
                ' The output starts as an empty dataset element whose schema Validate fills in.
                parameter.Value = New DEFeatureClass
                parameter.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                parameter.DisplayName = GP_FeaturesToCircles_OutFC_RM
                parameter.Name = GP_FeaturesToCircles_OutFC_Name

                parameter.Enabled = True
                parameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                parameters.Add(parameter)

                Return parameters
            Catch
                Return Nothing
            End Try
        End Get
    End Property


    Private Function IGPFunction_Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements IGPFunction.Validate

        Dim pFeatureClass As IFeatureClass = Nothing
        'initialize return messages object
        Dim pGPMessages As IGPMessages = New GPMessagesClass

        Try
            If paraArray Is Nothing Then paraArray = IGPFunction_ParameterInfo

            ' The standard checks return one message per parameter, which the loop below fetches
            ' by the same index and may replace.
            pGPMessages = DirectCast(geoUtils.InternalValidate(paraArray, paramvalues, updateValues, True, envMgr), ESRI.ArcGIS.Geodatabase.IGPMessages)

            Dim i As Integer
            Dim ipgparam As IGPParameter, ipgpval As IGPParameter
            Dim pGPMsg As IGPMessage
            Dim strOutFC As String
            Dim lnLengthindex As Long, pField As IField, idex As Integer
            Dim pClone As IClone, pDETab As IDETable, pFieldEdit As IFieldEdit
            Dim flds As IFieldsEdit, fullfds As IFieldsEdit, fds As IFields
            Dim dfc As IDEFeatureClass, outdfc As IDEFeatureClass, gvout As IGPValue, gpFC As IGPValue
            Dim gpParam As IGPParameter


            For i = 0 To paraArray.Count - 1
                ipgparam = DirectCast(paraArray.Element(i), IGPParameter) 'This parameter
                ipgpval = DirectCast(paramvalues.Element(i), IGPParameter) ' current param values
                m_value = geoUtils.UnpackGPValue(ipgpval)
                pGPMsg = pGPMessages.GetMessage(i) 'message object corresponding to this parameter
                Select Case i
                    Case 0
                        If Not m_value.IsEmpty Then
                            If geoUtils.Exists(m_value) Then
                                strOutFC = m_value.GetAsText
                                ' A GPPath marker in the input text is stripped and the cleaned
                                ' text is written back into the value.
                                If strOutFC.Contains(GPPath) Then
                                    strOutFC = LORBEVAN_File_Functions.RemoveGPPath(strOutFC)
                                    Dim IgpMsg_sourceDir As IGPMessage = m_value.SetAsText(strOutFC)
                                End If
                            End If
                        End If

                    Case 1
                        If Not m_value.IsEmpty Then

                            Dim p_outLayer As String = m_value.GetAsText
                            If p_outLayer.Contains(GPPath) Then
                                p_outLayer = RemoveGPPath(p_outLayer)
                            End If
                            ' An empty result means no recognised output workspace, and the output
                            ' schema is then left as it is.
                            Dim OutLayerPath As String = GetFGDBPath(p_outLayer)
                            If Not OutLayerPath = String.Empty Then
                                gpParam = paramvalues.Element(0)
                                gpFC = geoUtils.UnpackGPValue(gpParam)
                                pDETab = geoUtils.DecodeDETable(gpFC)

                                ' If the input cannot be decoded as a table, for example while it
                                ' is still unset, the loop stops and no output schema is built.
                                If pDETab Is Nothing Then Exit For

                                outdfc = DirectCast(pDETab, IDEFeatureClass)

                                flds = pDETab.Fields
                                pClone = flds
                                ' The field collection is cloned so that the type corrections and
                                ' the added radius field affect only a copy, not the input layer's
                                ' own fields.
                                fullfds = pClone.Clone
                                fds = Nothing

                                ' The workspace kind selects the field-type correction; any other
                                ' kind puts an error on the output parameter and ends the loop.
                                Select Case OutLayerPath
                                    Case FileGDBFolder
                                        fds = FGDBCorrectFieldType(fullfds)
                                    Case PersonalGDBFolder
                                        fds = MDBCorrectFieldType(fullfds)
                                    Case Else
                                        pGPMessages.ReplaceError(i, 2, ipgparam.DisplayName & GP_InvalidTargetWorkspaceDataType_RM)
                                        Exit For
                                End Select
                                ' If the correction returns Nothing, the uncorrected clone is
                                ' kept.
                                If Not fds Is Nothing Then fullfds = DirectCast(fds, ESRI.ArcGIS.Geodatabase.IFieldsEdit)

                                ' The radius field is added only when it is absent, so an input
                                ' that already has it is not given a duplicate; input fields ID,
                                ' Shape, Name become ID, Shape, Name plus a double radius field.
                                lnLengthindex = fullfds.FindField(FN_FeaturesToCircles_RadiusCircleField)
                                If lnLengthindex = -1 Then
                                    pFieldEdit = New Field
                                    pFieldEdit.Name = FN_FeaturesToCircles_RadiusCircleField
                                    pFieldEdit.Type = esriFieldType.esriFieldTypeDouble
                                    fullfds.AddField(pFieldEdit)
                                End If
                                ' The output value is cloned so the entered path is kept while the
                                ' shape type and fields are replaced. Packing the clone into
                                ' ipgpval is what makes the derived schema visible to the
                                ' framework and later tools.
                                pClone = m_value
                                gvout = pClone.Clone
                                dfc = DirectCast(gvout, IDEFeatureClass)
                                ' The output is polygon whatever the input geometry type is.
                                dfc.ShapeType = esriGeometryType.esriGeometryPolygon
                                pDETab = DirectCast(dfc, IDETable)
                                pDETab.Fields = fullfds
                                gvout = pDETab
                                geoUtils.PackGPValue(gvout, ipgpval)
                            End If
                        End If
                End Select

            Next i


            'Return the message object

            Return pGPMessages
        Catch
            ' Any exception adds a single error with the description and returns the messages
            ' gathered so far.
            pGPMessages.AddError(2, "Exception" & Err.Description & " occured ")

            Return pGPMessages

        End Try
    End Function

    Private Sub IGPFunction_Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements IGPFunction.Execute

        Dim pFeatureClass As IFeatureClass = Nothing
        Try
            etEngine = New etgw_100_92.ETGW_CoreClass

            Dim paraArray As IArray = paramvalues
            Dim ipgpval As IGPParameter = paraArray.Element(0)
            m_value = (ipgpval).Value
            ' check if its a Variable, then Unpack it to get the path value
            Dim ipgVar As IGPVariable = TryCast(m_value, IGPVariable)
            If Not ipgVar Is Nothing Then m_value = geoUtils.UnpackGPValue(m_value)
            Dim pQueryFilter As IQueryFilter = Nothing
            ' pFeatureClass is filled by reference here and passed to the engine below.
            geoUtils.DecodeFeatureLayer(m_value, pFeatureClass, pQueryFilter)
            ipgpval = (paraArray.Element(1))
            m_value = (ipgpval).Value
            ' check if its a Variable, then Unpack it to get the path value
            ipgVar = TryCast(m_value, IGPVariable)
            If Not ipgVar Is Nothing Then m_value = geoUtils.UnpackGPValue(m_value)
            Dim p_outLayer As String = m_value.GetAsText
            Dim gpb As IGeoProcessorSettings = DirectCast(envMgr, IGeoProcessorSettings)

            ' If the output already exists and overwrite is enabled, it is deleted with a warning.
            ' Otherwise an error is added and the run stops before the engine is called.
            If geoUtils.Exists(m_value) Then
                If gpb.OverwriteOutput Then
                    message.AddWarning(p_outLayer & GP_PreviousDataDeleted_RM)
                    geoUtils.Delete(m_value)
                Else
                    message.AddError(2, p_outLayer & GP_FileExists_RM)
                    Exit Sub
                End If
            End If

            Dim pOutFeatureClass As IFeatureClass
            ' Starts empty and is appended to the error text when the engine returns Nothing.
            Dim parm1 As String = String.Empty

            ' The engine writes the result to the path given by the output parameter and returns
            ' the new feature class.
            pOutFeatureClass = etEngine.FeaturesToBoundingCircles(pFeatureClass, p_outLayer, parm1)

            If pOutFeatureClass Is Nothing Then
                message.AddError(2, FeaturesToCircles_Error_RM & parm1)
                Exit Sub
            End If

            ' Success adds no messages.
            Return
        Catch
            ' Any exception during the run is reported as one error carrying its description.
            message.AddError(2, CalcChangedErrors_RM & Err.Description)
        End Try

    End Sub
End Class
End Namespace
