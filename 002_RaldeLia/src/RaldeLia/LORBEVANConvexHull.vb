' Exposes a geoprocessing tool that reads an input feature layer and writes a polygon feature
' class produced by the ETGW_Core ConvexHull routine. ParameterInfo defines two parameters by
' position: the input layer at 0 and the output feature class at 1. Validate and Execute both
' address the parameters by those indexes. Validate runs the framework's own checks, then prepares
' the output's polygon schema from the input's fields, choosing required fields by the target
' geodatabase kind. Execute unpacks both values, deals with an existing output according to the
' overwrite setting, and then calls the core routine. Failures are reported through the message
' collection rather than thrown.
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.DataSourcesFile
Imports System.Windows.Forms
Imports System.IO

Namespace RaldeLia
	''' <summary>
	''' Implements IGPFunction, so the geoprocessing framework reads the identity properties below
	''' and calls Validate while parameters are edited and Execute once per run.
	''' </summary>
	Public Class LORBEVANConvexHull
		Implements IGPFunction 

#Region "Member Variables"

        ''' <summary>
        ''' Scratch slot for the most recently unpacked parameter value, overwritten on every
        ''' Validate loop pass and twice in Execute, so it carries nothing meaningful between calls.
        ''' </summary>
        Private m_pGPValue As IGPValue
		''' <summary>
		''' Parameter definitions taken from ParameterInfo on the first Validate and reused
		''' afterwards; their order matches paramvalues.
		''' </summary>
		Private m_pArgArray As IArray
		''' <summary>
		''' Shared helper created in the constructor; every unpack, pack, decode, exists and delete
		''' call goes through it.
		''' </summary>
		Private m_gp As GPUtilities
        ''' <summary>
        ''' Replaced by a fresh core object in both IsLicensed and Execute rather than kept between
        ''' them.
        ''' </summary>
        Private m_ETGW As etgw_100_92.ETGW_Core

#End Region

#Region "Constructor"
		Public Sub New()
			m_gp = New GPUtilities
        End Sub

#End Region

#Region "IGPFunction Interface Implementations"

        Private ReadOnly Property DisplayName() As String Implements IGPFunction.DisplayName
			Get
                Return My.Resources.str25465
			End Get
		End Property

        Private ReadOnly Property FullName() As IName Implements IGPFunction.FullName
			Get
				' The tool name object is looked up from GPToolNames by this tool's fixed index.
				Return CType(GPToolNames.GetToolName(69), IName)
			End Get
		End Property

        Private ReadOnly Property HelpContext() As Integer Implements IGPFunction.HelpContext
            Get
                Return 6000
            End Get
        End Property

        Private ReadOnly Property HelpFile() As String Implements IGPFunction.HelpFile
            Get
                ' The resource text is appended directly to the application directory, with no
                ' separator added here.
                Return My.Application.Info.DirectoryPath & My.Resources.str69419
            End Get
        End Property

        Private ReadOnly Property MetadataFile() As String Implements IGPFunction.MetadataFile
			Get
                Return My.Resources.str82164
			End Get
		End Property

        Private ReadOnly Property Name() As String Implements IGPFunction.Name
			Get
                Return My.Resources.str26622
			End Get
		End Property

        Private ReadOnly Property DialogCLSID() As UID Implements IGPFunction.DialogCLSID
            Get
                Return Nothing
            End Get
        End Property

        Private Function GetRenderer(ByVal pParam As IGPParameter) As Object Implements IGPFunction.GetRenderer
            Return Nothing
        End Function

        Private Function IsLicensed() As Boolean Implements IGPFunction.IsLicensed
            ' Licensed only when ET_Torbi returns 101 for the fixed argument; any other result, or
            ' any exception, including failure to create the core object, yields False.
            Try
                'Check license if needed
                m_ETGW = New etgw_100_92.ETGW_Core
                Select Case m_ETGW.ET_Torbi(552988)
                    ' An empty branch, so a result of 101 drops out of the Select and reaches
                    ' Return True.
                    Case 101
                    Case Else
                        Return False
                End Select
            Catch
                Return False
            End Try
            Return True
        End Function

        Private ReadOnly Property ParameterInfo() As IArray Implements IGPFunction.ParameterInfo
            Get
                ' A new array is built on each read, and any exception while building it returns
                ' Nothing.
                Try
                    Dim [paramArray] As IArray = New Array

                    'Input feature layer
                    Dim param As IGPParameterEdit = New GPParameter
                    With param
                        .DataType = New GPFeatureLayerType
                        .Value = New GPFeatureLayer
                        .Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                        .DisplayName = My.Resources.str26623
                        .Name = My.Resources.str26624 
                        .Enabled = True
                        .ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                    End With
                    [paramArray].Add(param)

                    'Output feature class
                    param = New GPParameter
                    With param
                        .DataType = New DEFeatureClassType
                        .Value = New DEFeatureClass
                        .Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                        .DisplayName = My.Resources.str26648
                        .Name = My.Resources.str26649
                        .Enabled = True
                        .ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                    End With
                    [paramArray].Add(param)

                    ParameterInfo = [paramArray]
                Catch
                    ParameterInfo = Nothing
                End Try
            End Get
        End Property

        ''' <summary>
        ''' Messages come back one per parameter, in the same order as the parameters, so later
        ''' steps can replace a specific parameter's message by its index.
        ''' </summary>
        Private Function Validate(ByVal paramvalues As IArray, ByVal updateValues As Boolean, ByVal envMgr As IGPEnvironmentManager) As IGPMessages Implements IGPFunction.Validate
            Dim gpParam As IGPParameter
            Dim gpParamPrevios As IGPParameter
            Dim pFC As IFeatureClass = Nothing
            Dim pGPMessage As IGPMessage
            Dim pGPMessages As IGPMessages = New GPMessages
            Try
                ' Lazily caches the definitions so later passes reuse the same array.
                If m_pArgArray Is Nothing Then m_pArgArray = ParameterInfo
                pGPMessages = m_gp.InternalValidate(m_pArgArray, paramvalues, updateValues, True, envMgr)

                For pIndex As Integer = 0 To m_pArgArray.Count - 1
                    gpParam = m_pArgArray.Element(pIndex)
                    gpParamPrevios = paramvalues.Element(pIndex)
                    ' Unpacks the value the user supplied, not the definition, which is what gets
                    ' checked and, for the output, rewritten.
                    m_pGPValue = m_gp.UnpackGPValue(gpParamPrevios)
                    pGPMessage = pGPMessages.GetMessage(pIndex)

                    If Not m_pGPValue.IsEmpty Then
                        Select Case pIndex
                            Case 0
                                If m_gp.Exists(m_pGPValue) Then
                                    Dim pGPParamText As String = m_pGPValue.GetAsText
                                    ' Only when the text contains the resource marker is it
                                    ' reduced with Path.GetFileName, e.g. "C:\data\roads" becomes
                                    ' "roads".
                                    If pGPParamText.Contains(My.Resources.str26652) Then pGPParamText = System.IO.Path.GetFileName(pGPParamText)
                                    Dim pGPMsg As IGPMessage = m_pGPValue.SetAsText(pGPParamText)
                                End If
                            Case 1
                                Dim pGPParamText As String = m_pGPValue.GetAsText
                                If pGPParamText.Contains(My.Resources.str26652) Then pGPParamText = System.IO.Path.GetFileName(pGPParamText)
                                ' The geodatabase kind is derived from the reduced output name; an
                                ' empty result means no output schema is prepared on this pass.
                                Dim workspaceName As String = VelriVan.gExtension.GetGeodatabaseNameFromTableOrFCName(pGPParamText)
                                If Not workspaceName = String.Empty Then
                                    Dim gpValue As IGPValue
                                    Dim pInpParam As IGPParameter
                                    pInpParam = paramvalues.Element(0)
                                    gpValue = m_gp.UnpackGPValue(pInpParam)
                                    Dim inputTable As IDETable = m_gp.DecodeDETable(gpValue)

                                    ' If the input cannot be decoded as a table the loop ends,
                                    ' leaving the output's schema untouched.
                                    If inputTable Is Nothing Then Exit For
                                    Dim pFeatureClass As IDEFeatureClass
                                    pFeatureClass = inputTable
                                    Dim pFields As IFieldsEdit
                                    pFields = inputTable.Fields
                                    ' Cloning the fields lets ReturnRequiredFields work on a copy,
                                    ' so the input's own field description is not edited.
                                    Dim Fld As IClone = pFields 'Cast the fields collection into a IClone type
                                    Dim pClone As IFieldsEdit = Fld.Clone
                                    Dim pTabFields As IFields = Nothing
                                    ' The name is compared with two resource strings to pick a
                                    ' remote or a local database workspace; any other name
                                    ' replaces this parameter's message with error code 2 and
                                    ' stops the loop.
                                    Select Case workspaceName
                                        Case My.Resources.str26663
                                            pTabFields = VelriVan.pGeodatabaseUtilities.ReturnRequiredFields(pClone, pFeatureClass.ShapeType, esriWorkspaceType.esriRemoteDatabaseWorkspace)
                                        Case My.Resources.str26664
                                            pTabFields = VelriVan.pGeodatabaseUtilities.ReturnRequiredFields(pClone, pFeatureClass.ShapeType, esriWorkspaceType.esriLocalDatabaseWorkspace)
                                        Case Else
                                            pGPMessages.ReplaceError(pIndex, 2, gpParam.DisplayName & My.Resources.str26665)
                                            Exit For
                                    End Select
                                    Dim pFieldsVal As IFields
                                    ' Falls back to the cloned input fields when the helper
                                    ' returns Nothing.
                                    If pTabFields IsNot Nothing Then
                                        pFieldsVal = pTabFields
                                    Else
                                        pFieldsVal = pClone
                                    End If

                                    'Set output variable
                                    Dim gpValueClone As IGPValue
                                    Dim gpOutFeature As IDEFeatureClass
                                    Dim gpOutTable As IDETable
                                    Dim ObjClass As IClone

                                    ' The output value is cloned before its shape type and fields
                                    ' change, then packed back into the caller's parameter so the
                                    ' framework shows the prepared schema.
                                    ObjClass = m_pGPValue
                                    gpValueClone = ObjClass.Clone
                                    gpOutFeature = gpValueClone
                                    ' Declares the output as polygon regardless of the input
                                    ' layer's shape type.
                                    gpOutFeature.ShapeType = esriGeometryType.esriGeometryPolygon

                                    gpOutTable = gpOutFeature
                                    gpOutTable.Fields = pFieldsVal
                                    gpValueClone = gpOutTable
                                    m_gp.PackGPValue(gpValueClone, gpParamPrevios)
                                End If
                        End Select
                    End If
                Next
                Return pGPMessages

            Catch ex As Exception
                ' Any exception is appended as error code 2, with Err.Description between two
                ' resource strings, and the messages gathered so far are still returned.
                pGPMessages.AddError(2, My.Resources.str26666 & Err.Description & My.Resources.str26667)
                Return pGPMessages
            End Try

        End Function

        Private Sub Execute(ByVal paramvalues As IArray, ByVal trackcancel As ITrackCancel, ByVal envMgr As IGPEnvironmentManager, ByVal message As IGPMessages) Implements IGPFunction.Execute
            Dim pFC As IFeatureClass = Nothing
            Dim pGPParam As IGPParameter
            Dim pRetFeatCls As IFeatureClass
            Dim strOutPath As String
            Dim geoProcessor As IGeoProcessorSettings
            Try
                m_ETGW = New etgw_100_92.ETGW_CoreClass
                Dim m_pArgArray As IArray = paramvalues

                pGPParam = m_pArgArray.Element(0)
                m_pGPValue = pGPParam.Value
                ' A value may arrive wrapped in a variable; unpacking yields the concrete value
                ' that the decode and exists checks need.
                If TypeOf m_pGPValue Is IGPVariable Then m_pGPValue = m_gp.UnpackGPValue(m_pGPValue)

                ' DecodeFeatureLayer fills pFC by reference.
                m_gp.DecodeFeatureLayer(m_pGPValue, pFC, Nothing)

                pGPParam = m_pArgArray.Element(1)
                m_pGPValue = pGPParam.Value
                If TypeOf m_pGPValue Is IGPVariable Then m_pGPValue = m_gp.UnpackGPValue(m_pGPValue)
                strOutPath = m_pGPValue.GetAsText
                ' The environment manager is cast to read the user's overwrite setting.
                geoProcessor = CType(envMgr, IGeoProcessorSettings)

                ' An existing output is deleted, with a warning, only when overwrite is on;
                ' otherwise the run stops with an error before any hull is computed.
                If m_gp.Exists(m_pGPValue) Then
                    If geoProcessor.OverwriteOutput Then
                        message.AddWarning(strOutPath & " " & My.Resources.str26653)
                        m_gp.Delete(m_pGPValue)
                    Else
                        message.AddError(2, strOutPath & " " & My.Resources.str26654)
                        Exit Sub
                    End If
                End If

                Dim pFCName As String = String.Empty
                ' pFCName starts empty and is appended to the error text when no feature class
                ' comes back.
                pRetFeatCls = m_ETGW.ConvexHull(pFC, strOutPath, pFCName)
                If pRetFeatCls Is Nothing Then
                    message.AddError(2, My.Resources.str26655 & pFCName)
                    Exit Sub
                End If
            Catch ex As Exception
                ' Exceptions are not rethrown; the run ends with this error message added instead.
                message.AddError(2, My.Resources.str26672 & Err.Description)
            End Try
		End Sub

#End Region

	End Class
End Namespace
