' Exposes a geoprocessing tool through IGPFunction. ParameterInfo declares five inputs: a value
' table of feature layers, a polygon feature layer, a workspace, an optional string and an
' optional double. Validate and Execute read these inputs back by the same positions. The
' framework calls Validate while values are edited, and Validate runs the standard internal
' validation against a parameter array cached on first use, then adds checks for particular
' positions. Execute unpacks each value, decodes the feature layers into feature classes and
' passes everything to BatchErase, reporting a False result or any exception as an error message
' instead of throwing. Display strings, names and paths come from numbered ResourceText lookups.
Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.ArcCatalog
Imports ESRI.ArcGIS.ArcCatalogUI
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.ArcMap
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.geoprocessing
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Editor
Imports System.Data.SqlClient
Imports System.Configuration.Install
Imports System.Windows.Forms
Imports VelriVan.cET
Imports VelriVan.rsMain
Imports VelriVan.DBFactory
Imports VelriVan.modTOC
Imports VelriVan.ETDialog
Imports VelriVan.ETUtilityClassLib
Imports VelriVan.ETForm1
Imports VelriVan.GeoUtility
Imports VelriVan.dotNetUtilities
Imports VelriVan.ModEdit
Imports VelriVan.ETDockwindow

Namespace RaldeLia
Public Class LORBEVANBatchErase
    Implements IGPFunction
    ''' <summary>
    ''' Scratch slot for the unpacked value of whichever parameter is being read. Validate and
    ''' Execute both overwrite it for each parameter, so it carries nothing meaningful between
    ''' calls.
    ''' </summary>
    Dim IETGPValue As IGPValue
    ''' <summary>
    ''' Filled by Validate from ParameterInfo on first use.
    ''' </summary>
    Dim pParams As IArray
    ''' <summary>
    ''' Shared helper used for internal validation, unpacking variables, existence checks and
    ''' decoding feature layers into a feature class plus a query filter.
    ''' </summary>
    Dim pGPUtilities As GPUtilities = New GPUtilities

    ''' <summary>
    ''' Created afresh in IsLicensed and again in Execute, so no instance carries over between those
    ''' calls.
    ''' </summary>
    Private ET As etgw_100_92.ETGW_Core


#Region "IGPFunction Members"

    Public ReadOnly Property DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            Return (ResourceText.GetText(3959 + 17118))
        End Get
    End Property

    Public ReadOnly Property FullName() As IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            Return CType(Info.info_Renamed(51), IName)
        End Get
    End Property

    Public ReadOnly Property HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            Return 4000
        End Get
    End Property

    Public ReadOnly Property HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            ' The resource text is appended directly to the application directory with no
            ' separator added, so the text itself must supply any leading separator.
            Return My.Application.Info.DirectoryPath & (ResourceText.GetText(46447 + 0))
        End Get
    End Property


    Public ReadOnly Property MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            Return (ResourceText.GetText(79508 + 0))
        End Get
    End Property

    Public ReadOnly Property Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            Return (ResourceText.GetText(3692 + 0))
        End Get
    End Property

    Public ReadOnly Property DialogCLSID() As UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get

            Return Nothing

        End Get
    End Property

    Public Function GetRenderer(ByVal pParam As IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
        Return Nothing
    End Function

    Public Function IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        ET = New etgw_100_92.ETGW_Core
        ' Reports licensed only when the call returns exactly 101; every other return value
        ' reports unlicensed. An exception here is not caught.
        If (ET.ET_Torbi(552988)) = 101 Then Return True
        Return False
    End Function

    ''' <summary>
    ''' The array is built anew on every read, so Validate keeps its own copy in pParams. The order
    ''' of the Add calls below fixes indices 0 to 4, which Validate and Execute rely on.
    ''' </summary>
    Public ReadOnly Property ParameterInfo() As IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            'BUILD ARRAY
            Dim pUID As UID 'CLASSID extension For the control that your parameter uses In Validate as IGPUI 
            ' Control class id attached only to the first parameter, the value table.
            pUID = New UID
            Try


                pUID.Value = (ResourceText.GetText(67127 + 0))

                Dim parameterArray As IArray
                parameterArray = New ESRI.ArcGIS.esriSystem.Array

                Dim pVTType As IGPValueTableType
                pVTType = New GPValueTableType()

                Dim pDEFeatureClassType As IGPDataType
                pDEFeatureClassType = New GPFeatureLayerType()

                ' The value table gets a single feature-layer column, which is why Execute reads
                ' column 0 of each row.
                pVTType.AddDataType(pDEFeatureClassType, (ResourceText.GetText(67204 + 0)), 100, Nothing)


                Dim pParam As IGPParameterEdit
                pParam = New GPParameter()
                pParam.DataType = pVTType
                Dim pVT As IGPValueTable
                pVT = New GPValueTable
                ' Gives the default value the same single column as the declared type.
                pVT.AddDataType(pDEFeatureClassType)
                pParam.Value = pVT
                pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParam.DisplayName = (ResourceText.GetText(67215 + 0))
                pParam.Enabled = True
                pParam.Name = (ResourceText.GetText(67242 + 0))
                pParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pParam.ControlCLSID = pUID
                parameterArray.Add(pParam)


                Dim pFCDomain As IGPFeatureClassDomain
                pParam = New GPParameter
                pFCDomain = New GPFeatureClassDomain()
                ' The domain admits only polygon layers for the second input.
                pFCDomain.AddType(esriGeometryType.esriGeometryPolygon)
                pParam.DataType = New GPFeatureLayerType
                pParam.Domain = pFCDomain
                pParam.Value = New GPFeatureLayer()
                pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParam.DisplayName = (ResourceText.GetText(79547 + 0))
                pParam.Enabled = True
                pParam.Name = (ResourceText.GetText(79574 + 0))
                pParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                parameterArray.Add(pParam)

                ' Index 2: workspace input, required.
                pParam = New GPParameter
                pParam.DataType = New DEWorkspaceType
                pParam.Value = New DEWorkspace
                pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParam.DisplayName = (ResourceText.GetText(67269 + 0))
                pParam.Enabled = True
                pParam.Name = (ResourceText.GetText(67302 + 0))
                pParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                parameterArray.Add(pParam)

                ' Index 3: optional string input.
                pParam = New GPParameter
                pParam.DataType = New GPStringType()
                pParam.Value = New GPString()
                pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParam.DisplayName = (ResourceText.GetText(67329 + 0))
                pParam.Enabled = True
                pParam.Name = (ResourceText.GetText(67342 + 0))
                pParam.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                parameterArray.Add(pParam)

                ' Index 4: optional double. Execute substitutes 0.000000001 when its text is not
                ' numeric.
                pParam = New GPParameter
                pParam.DataType = New GPDoubleType()
                pParam.Value = New GPDouble()
                pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParam.DisplayName = (ResourceText.GetText(79446 + 0))
                pParam.Enabled = True
                pParam.Name = (ResourceText.GetText(79477 + 0))
                pParam.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                parameterArray.Add(pParam)

                Return parameterArray

            Catch
                Return Nothing
            End Try

        End Get
    End Property


    Public Function Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate
        Dim iMsgs As IGPMessages = New GPMessages()
        Try

            ' Cached on the first call so that repeated validations reuse the same parameter
            ' definitions.
            If pParams Is Nothing Then
                pParams = Me.ParameterInfo
            End If
            ' Standard checks run first. The loop below then refines the message at the same index
            ' as each parameter, so messages and parameters must stay aligned one to one.
            iMsgs = pGPUtilities.InternalValidate(pParams, paramvalues, updateValues, True, envMgr)

            Dim i As Integer
            For i = 0 To pParams.Count - 1
                Dim pParameter As IGPParameter = pParams.Element(i)
                Dim pParameter2 As IGPParameter = paramvalues.Element(i)
                Me.IETGPValue = Me.pGPUtilities.UnpackGPValue(pParameter2)

                Dim AMessage As IGPMessage = iMsgs.GetMessage(i)
                ' Empty values keep whatever message internal validation produced, so checks for
                ' missing required values are left to it.
                If Me.IETGPValue.IsEmpty Then Continue For
                Select Case i

                    Case 0

                    Case 1
                        If pGPUtilities.Exists(Me.IETGPValue) Then
                            Dim aValue As String
                            aValue = Me.IETGPValue.GetAsText()
                            ' When the text contains the resource-defined marker, it is stripped
                            ' with RemoveQuotes and written back into the value with SetAsText.
                            If (aValue.Contains(ResourceText.GetText(41678 + 0))) Then
                                aValue = RemoveQuotes(aValue)
                                Dim vae As IGPMessage = IETGPValue.SetAsText(aValue)
                            End If

                        End If

                    Case 2

                        Dim m_strWorkspace As String = IETGPValue.GetAsText()

                        If (m_strWorkspace.Contains(ResourceText.GetText(41678 + 0))) Then
                            m_strWorkspace = RemoveQuotes(m_strWorkspace)
                        End If

                        ' Error code 725 on this parameter's message makes Validate invoke a
                        ' method, named by resource text, on the messages collection through late
                        ' binding with CallByName.
                        If AMessage.ErrorCode = 725 Then
                            CallByName(iMsgs.Messages, (ResourceText.GetText(79601 + 0)), CallType.Method)
                        End If
                    Case 3

                    Case 4
                        ' The text is compared to 0 through implicit string-to-number conversion;
                        ' for example, "-5" becomes -5, which is below 0, so the message at index
                        ' 4 is replaced by an error with code 2 naming the parameter. Non-numeric
                        ' text would throw and land in the Catch below.
                        If IETGPValue.GetAsText() < 0 Then
                            iMsgs.ReplaceError(i, 2, pParameter.DisplayName & (ResourceText.GetText(72892 + 0)))
                        End If

                End Select
            Next

            Return iMsgs
        Catch
            ' Returns the messages gathered so far plus one error that wraps Err.Description
            ' between two resource strings.
            iMsgs.AddError(2, (ResourceText.GetText(67432 + 0)) & Err.Description & (ResourceText.GetText(67439 + 0)))
            Return iMsgs
        End Try
    End Function


    ''' <summary>
    ''' Reads the five parameters by the positions fixed in ParameterInfo, unpacking each one
    ''' through UnpackGPValue when it arrives as a variable.
    ''' </summary>
    Public Sub Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute
        Dim dInvisibleBuffer As Double

        Dim InFeat() As IFeatureClass
        Dim EraseFeat As IFeatureClass
        Dim pFeatClass As IFeatureClass

        Dim InFeatAnnoFCName As String
        pFeatClass = Nothing
        EraseFeat = Nothing
        Try
            Me.ET = New etgw_100_92.ETGW_CoreClass
            Dim pParams As IArray = paramvalues

            Dim pParameter As IGPParameter = pParams.Element(0)
            Me.IETGPValue = pParameter.Value


            ' A variable wraps the real value table, so it is unpacked before the cast below.
            Dim pVar As IGPVariable = TryCast(IETGPValue, IGPVariable)
            If Not pVar Is Nothing Then
                Me.IETGPValue = Me.pGPUtilities.UnpackGPValue(IETGPValue)
            End If

            Dim pFLDEs As IGPValueTable = IETGPValue

            ' Sized from the row count. Rows whose value is empty or does not exist leave their
            ' slot Nothing.
            ReDim InFeat(pFLDEs.RecordCount)
            'extract values from parameters
            For i As Integer = 0 To pFLDEs.RecordCount - 1
                Dim pGPValue As IGPValue = pFLDEs.GetValue(i, 0)

                If Not pGPValue.IsEmpty Then
                    If Me.pGPUtilities.Exists(pGPValue) Then
                        Dim pFLDE As IGPValue = pGPValue
                        Dim m_Qfilter As IQueryFilter = Nothing
                        ' DecodeFeatureLayer fills pFeatClass by reference, and that feature class
                        ' is then stored for row i.
                        Me.pGPUtilities.DecodeFeatureLayer(pFLDE, pFeatClass, m_Qfilter)
                        InFeat(i) = pFeatClass

                    End If
                End If
            Next

            pParameter = pParams.Element(1)
            Me.IETGPValue = pParameter.Value

            If TypeOf IETGPValue Is IGPVariable Then
                Me.IETGPValue = Me.pGPUtilities.UnpackGPValue(IETGPValue)
            End If

            Dim pQuery As IQueryFilter = Nothing
            ' The erase layer is decoded into EraseFeat in the same way as the input rows.
            Me.pGPUtilities.DecodeFeatureLayer(IETGPValue, EraseFeat, pQuery)


            pParameter = pParams.Element(2)
            Me.IETGPValue = pParameter.Value

            If TypeOf IETGPValue Is IGPVariable Then
                Me.IETGPValue = Me.pGPUtilities.UnpackGPValue(IETGPValue)
            End If

            ' Read as plain text and passed to BatchErase unchanged.
            InFeatAnnoFCName = Me.IETGPValue.GetAsText()

            pParameter = pParams.Element(3)
            Me.IETGPValue = pParameter.Value

            If TypeOf IETGPValue Is IGPVariable Then
                Me.IETGPValue = Me.pGPUtilities.UnpackGPValue(IETGPValue)
            End If

            Dim m_strWorkspace As String
            m_strWorkspace = Me.IETGPValue.GetAsText()

            pParameter = pParams.Element(4)
            Me.IETGPValue = pParameter.Value

            If TypeOf IETGPValue Is IGPVariable Then
                Me.IETGPValue = Me.pGPUtilities.UnpackGPValue(IETGPValue)
            End If
            ' Numeric text converts implicitly, so "2.5" becomes 2.5. Any other text falls back to
            ' 0.000000001.
            If IsNumeric(Me.IETGPValue.GetAsText) Then
                dInvisibleBuffer = Me.IETGPValue.GetAsText
            Else : dInvisibleBuffer = 0.000000001
            End If

            Dim objErr As String = String.Empty


            ' A False result becomes an error message suffixed with objErr and ends the run. A
            ' True result adds no message.
            Dim boolRes As Boolean = ET.BatchErase(InFeat, EraseFeat, InFeatAnnoFCName, dInvisibleBuffer, m_strWorkspace, objErr)

            If Not boolRes Then
                message.AddError(2, (ResourceText.GetText(79612 + 0)) + objErr)
                Exit Sub
            End If

        Catch
            ' Exceptions from any step are reported as a code-2 error carrying Err.Description
            ' rather than rethrown, so the tool fails through its messages.
            message.AddError(2, (ResourceText.GetText(79689 + 0)) & Err.Description)
        End Try
    End Sub


#End Region


End Class
End Namespace
