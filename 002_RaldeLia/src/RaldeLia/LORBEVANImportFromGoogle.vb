' Provides a geoprocessing tool that takes an input file and an output workspace and passes them
' to ImportFromGoogleWizard for the import. The framework uses ParameterInfo to define the two
' parameters. It then calls Validate to check them and Execute to run the import, and both read
' the parameters by index, so 0 is the input file and 1 is the output workspace. Validate and
' Execute share the field m_value as scratch space, and Validate fills m_paramvalues the first
' time it runs. Execute sorts the output workspace into a kind string and hands the import itself
' to the wizard.
Imports System.Windows.Forms


Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.Display

Namespace RaldeLia
''' <summary>
''' Every member is Private and implements IGPFunction, so the geoprocessing framework reaches them
''' only through that interface.
''' </summary>
Public Class LORBEVANImportFromGoogle
    Implements ESRI.ArcGIS.Geoprocessing.IGPFunction

    ''' <summary>
    ''' Holds whichever parameter value was unpacked last. Validate and Execute overwrite it for
    ''' each parameter, so it carries no meaning between calls.
    ''' </summary>
    Private m_value As ESRI.ArcGIS.Geodatabase.IGPValue
    ''' <summary>
    ''' Cached parameter definitions, filled on the first Validate call. Execute declares a local
    ''' variable with the same name and never reads this field.
    ''' </summary>
    Private m_paramvalues As ESRI.ArcGIS.esriSystem.IArray

    ''' <summary>
    ''' Used to run the standard validation, unpack variable values and check that data exists.
    ''' </summary>
    Private m_LORBEVANUtilities As ESRI.ArcGIS.Geoprocessing.GPUtilities = New GPUtilitiesClass

    ''' <summary>
    ''' Assigned again on every IsLicensed call, and read only there.
    ''' </summary>
    Dim ETGW_Core As etgw_100_92.ETGW_Core
    ''' <summary>
    ''' Replaced with a new wizard instance on every Execute call.
    ''' </summary>
    Dim fIGW As ImportFromGoogleWizard

#Region "IGPFunction Members"

    Private ReadOnly Property IGPFunction_DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            Return "Import From Google (ET GeoWizards)"
        End Get
    End Property

    Private ReadOnly Property IGPFunction_FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName

        Get
            ' The name object comes from a shared helper, which is called with the number 85.
            Return GlobalFunctions.GetGPFunctionName(85)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            ' Help topic number for this tool, used together with the HelpFile path.
            Return 6200
        End Get
    End Property

    Private ReadOnly Property IGPFunction_HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            Return My.Application.Info.DirectoryPath & ""
        End Get
    End Property

    Private ReadOnly Property IGPFunction_MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            Return ""
        End Get
    End Property

    Private ReadOnly Property IGPFunction_Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            Return ""
        End Get
    End Property

    Private ReadOnly Property IGPFunction_DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            Return Nothing
        End Get
    End Property

    Private Function IGPFunction_GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer

        Return Nothing

    End Function

    Private Function IGPFunction_IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        ' The IsLicensed method indicates whether there is a valid license to use the function. 

        ETGW_Core = New etgw_100_92.ETGW_CoreClass
        ' Only 101, the licensed code, enables the tool, as in the other tools. A new core object is
        ' created on each call.
        If ETGW_Core.ET_Torbi(552988) = 101 Then
            IGPFunction_IsLicensed = True
        Else
            IGPFunction_IsLicensed = False
        End If

    End Function

    Private ReadOnly Property IGPFunction_ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            Try
                Dim array As ESRI.ArcGIS.esriSystem.IArray = New ESRI.ArcGIS.esriSystem.ArrayClass
                Dim parameter As ESRI.ArcGIS.Geoprocessing.IGPParameterEdit = New ESRI.ArcGIS.Geoprocessing.GPParameterClass

                ' The parameters are added in this order, and that order fixes the indices
                ' Validate and Execute rely on. The first parameter uses the file data type, so
                ' any file can be chosen, and its extension is checked later in Validate.
                With parameter
                    .DataType = New ESRI.ArcGIS.DataSourcesFile.DEFileType
                    .Value = New ESRI.ArcGIS.DataSourcesFile.DEFile
                    .Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                    .DisplayName = "Google Spreadsheet Key"
                    .Enabled = True
                    .Name = "Google_Spreadsheet_Key"
                    .ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeRequired
                End With
                array.Add(parameter)

                parameter = New ESRI.ArcGIS.Geoprocessing.GPParameterClass
                With parameter
                    ' The second parameter is an output workspace, and Validate and Execute both
                    ' read it through its catalog path and data type name.
                    .DataType = New ESRI.ArcGIS.Geodatabase.DEWorkspaceType
                    .Value = New ESRI.ArcGIS.Geodatabase.DEWorkspace

                    .Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionOutput
                    .DisplayName = "Output Location (Geodb/Coverage)"
                    .Enabled = True
                    .Name = "Output_Loc"
                    .ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeRequired
                End With
                array.Add(parameter)

                IGPFunction_ParameterInfo = array
            Catch
                ' If building either parameter fails, the property returns Nothing instead of a
                ' partial array.
                IGPFunction_ParameterInfo = Nothing
            End Try

        End Get
    End Property

    Private Function IGPFunction_Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate

        Dim i As Integer
        Dim pFC As ESRI.ArcGIS.Geodatabase.IFeatureClass = Nothing

        Dim pMsg As ESRI.ArcGIS.Geodatabase.IGPMessage
        Dim pMsgs As ESRI.ArcGIS.Geodatabase.IGPMessages = New GPMessages
        Dim pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter
        Dim errMsg As String = ""
        Try

            ' This is filled lazily from ParameterInfo.
            If m_paramvalues Is Nothing Then m_paramvalues = IGPFunction_ParameterInfo
            ' InternalValidate gives one message for each parameter, so pMsgs.GetMessage(i) below
            ' is the message for parameter i.
            pMsgs = m_LORBEVANUtilities.InternalValidate(m_paramvalues, paramvalues, updateValues, True, envMgr)

            'Loop through parameters and check for values in each
            Dim pGPParam As ESRI.ArcGIS.Geoprocessing.IGPParameter
            For i = 0 To m_paramvalues.Count - 1
                pGPParam = m_paramvalues.Element(i)
                pParam = paramvalues.Element(i)
                m_value = m_LORBEVANUtilities.UnpackGPValue(pParam)

                pMsg = pMsgs.GetMessage(i)

                ' Empty values are left alone here, and only parameters that have a value get the
                ' extra checks.
                If Not m_value.IsEmpty Then
                    Select Case i
                        Case 0

                            If Not m_LORBEVANUtilities.Exists(m_value) = True Then
                                ' ReplaceError overwrites the message for parameter i with error
                                ' code 2 and the given text.
                                pMsgs.ReplaceError(i, 2, pGPParam.DisplayName & " does not exist.")
                            Else
                                ' The last three characters are compared in upper case, so
                                ' "data.xls" passes as "XLS" and "data.xlsx" fails as "LSX".
                                If Not (UCase(Right(m_value.GetAsText, 3)) = "XLS" Or UCase(Right(m_value.GetAsText, 3)) = "XLT") Then
                                    pMsgs.ReplaceError(i, 2, "Check the file name extension.")
                                Else
                                End If
                            End If
                            Exit Select

                        Case 1
                            If Not m_LORBEVANUtilities.Exists(m_value) = True Then pMsgs.ReplaceError(i, 2, pGPParam.Name & " does not exist.")
                            ' The value is treated as a data element so that its full catalog path
                            ' can be read.
                            Dim pGXDataset As IDataElement = m_value
                            Dim sPath As String = pGXDataset.CatalogPath
                            ' A File Geodatabase Workspace passes directly. A plain Workspace
                            ' passes only when its path ends in .MDB or .GDB, for example
                            ' "C:\out.gdb", and any other type or path gets an error.
                            If m_value.DataType.Name = "File Geodatabase Workspace" Then
                                Dim wherefrom As String = "GEODB"
                            ElseIf m_value.DataType.Name = "Workspace" Then
                                Select Case UCase(Right(sPath, 4))
                                    Case ".MDB", ".GDB"
                                        Dim wherefrom As String = "PGDB_OR_SDE"
                                        Exit Select
                                    Case Else
                                        pMsgs.ReplaceError(i, 2, pGPParam.Name & " is not a shapefile based workspace.")
                                        Exit Select
                                End Select
                            Else
                                pMsgs.ReplaceError(i, 2, pGPParam.Name & " is not a shapefile based workspace.")
                            End If

                            ' This runs after the checks above. If the framework's message for
                            ' this parameter contains "Partial", its text is replaced with a
                            ' custom one.
                            If pMsg.Description.Contains("Partial") Then
                                pMsgs.ReplaceMessage(i, "You can not import to a table that is different to Ground Control Point!!")
                            End If
                            Exit Select
                        Case Else
                    End Select
                End If
            Next

            Return pMsgs

        Catch ex As Exception
            ' Any exception in the loop ends validation early, and the messages gathered so far
            ' are returned along with a general error.
            pMsgs.AddError(2, "Unknown error" + Err.Description + "Message from Validate function")
            Return pMsgs
        End Try

    End Function

    Private Sub IGPFunction_Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute

        Dim pFC As ESRI.ArcGIS.Geodatabase.IFeatureClass = Nothing

        Try
            fIGW = New ImportFromGoogleWizard
            ' This local shadows the field, so Execute uses only the values the framework passes
            ' in.
            Dim m_paramvalues As ESRI.ArcGIS.esriSystem.IArray = paramvalues

            Dim pGPParam As ESRI.ArcGIS.Geoprocessing.IGPParameter = m_paramvalues.Element(0)

            m_value = pGPParam.Value

            ' A value held in a variable (for example, one supplied by a model) is unpacked to its
            ' underlying value before its text is read.
            Dim GPVar As IGPVariable = TryCast(m_value, IGPVariable)
            If GPVar Is Nothing Then
            Else
                m_value = m_LORBEVANUtilities.UnpackGPValue(m_value)
            End If
            ' RZK is the text of the first parameter, and it is passed to the wizard unchanged.
            Dim RZK As String = m_value.GetAsText

            pGPParam = m_paramvalues.Element(1)
            m_value = pGPParam.Value


            If TypeOf m_value Is IGPVariable Then m_value = m_LORBEVANUtilities.UnpackGPValue(m_value)
            Dim OutputLoc As String = m_value.GetAsText

            Dim wherefrom As String = String.Empty

            Dim pGXDataset As IDataElement = m_value
            Dim sPath As String = pGXDataset.CatalogPath

            ' Uses the same workspace classification as Validate. If neither case matches,
            ' wherefrom stays String.Empty and is passed on as it is.
            Select Case m_value.DataType.Name
                Case "File Geodatabase Workspace"
                    wherefrom = "GEODB"
                Case "Workspace"
                    Select Case UCase(Right(sPath, 4))
                        Case ".MDB"
                            wherefrom = "PGDB_OR_SDE"
                            Exit Select
                        Case ".GDB"
                            wherefrom = "PGDB_OR_SDE"
                            Exit Select
                    End Select
            End Select

            Dim changelog As String = String.Empty


            Dim formresult As Boolean
            ' The wizard does the import. Its Boolean result is the only success signal Execute
            ' checks, and the last two arguments are always False and Nothing.
            formresult = fIGW.ImportToWorkspaceKind(RZK, OutputLoc, wherefrom, False, Nothing)

            If formresult = False Then
                ' A False result adds error code 2 to the tool's messages, and Execute returns
                ' without raising an exception.
                message.AddError(2, "Error happens during executing. Please check all of your inputs." + changelog)
                Exit Sub
            Else
            End If

        Catch ex As Exception

            ' Exceptions from unpacking, casting or the wizard are reported as tool errors and are
            ' not thrown back to the framework.
            message.AddError(2, "Unknown error: " + Err.Description)

        End Try

    End Sub

#End Region


End Class
End Namespace
