' Implements a geoprocessing tool that passes an input feature layer, an output file path, a mode
' string and a flag to an external core object's Ungenerate call. The framework reads the
' descriptive properties and ParameterInfo to build four parameters. Validate checks entered
' values against those definitions. Execute reads the same four positions, decodes the layer into
' a feature class and filter, and makes the call. Validate and Execute both address parameters by
' position 0 to 3, so reordering ParameterInfo means changing both methods.
Imports System
Imports System.IO
Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Imports System.Windows.Forms

Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Editor


Imports Geom = ESRI.ArcGIS.Geometry
Imports System.Security
Imports System.Configuration.Install
Imports System.Xml
Imports System.Data.OleDb
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.DataSourcesGDB

Imports NorlaTro
Imports ESRI.ArcGIS.esriSystem

Namespace RaldeLia
<CLSCompliant(False)> _
<Guid("E7136E7D-9B55-4EB0-A48D-20695926E948")> _
Public Class LORBEVANUngenerate
    Implements ESRI.ArcGIS.Geoprocessing.IGPFunction

    ''' <summary>
    ''' Scratch holder for whichever parameter value is being examined; Validate and Execute
    ''' overwrite it at every position, so it carries nothing meaningful from one call to the next.
    ''' </summary>
    Private pVar As ESRI.ArcGIS.Geodatabase.IGPValue
    ''' <summary>
    ''' Validate fills this with the parameter definitions when it is still Nothing. Execute
    ''' replaces it with the run's values and clears it when it finishes.
    ''' </summary>
    Private pParams As IArray
    ''' <summary>
    ''' A single utilities instance, shared by Validate and Execute, handles validation, unpacking,
    ''' existence checks and layer decoding.
    ''' </summary>
    Private pGPUtils As ESRI.ArcGIS.Geoprocessing.GPUtilities = New ESRI.ArcGIS.Geoprocessing.GPUtilitiesClass
    ''' <summary>
    ''' Created anew in IsLicensed and again in Execute, so Execute does not rely on IsLicensed
    ''' having run first.
    ''' </summary>
    Private ETW As etgw_100_92.ETGW_Core


    Private ReadOnly Property IGPFunction_DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            Return "4. Delete Supplemental Geometry *PREMIUM*"
        End Get
    End Property
    Private ReadOnly Property IGPFunction_FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            ' The name object is looked up through GPHelper by a fixed number rather than built
            ' here.
            Return CType(GPHelper.GetFunctionName(83), IName)
        End Get
    End Property
    Private ReadOnly Property IGPFunction_HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            Return 6230
        End Get
    End Property
    Private ReadOnly Property IGPFunction_HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            ' The help file is resolved against the assembly's own directory, so it is looked for
            ' beside the installed assembly.
            Return My.Application.Info.DirectoryPath & "\ET_GeoWizards10.chm"
        End Get
    End Property
    Private ReadOnly Property IGPFunction_MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            Return "etgw_ungenerate.xml"
        End Get
    End Property
    Private ReadOnly Property IGPFunction_Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            Return "LORBEVANUngenerate"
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


    ''' <summary>
    ''' Only the exact value 101 returned by the core call makes the tool licensed; every other
    ''' return value gives False.
    ''' </summary>
    Private Function IGPFunction_IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        ETW = New etgw_100_92.ETGW_CoreClass
        Select Case ETW.ET_Torbi(552988)
            Case Is = 101
                Return True
            Case Else
                Return False
        End Select
    End Function
    ''' <summary>
    ''' A new array is built on every read, and the order of the Add calls fixes the positions
    ''' Validate and Execute use. If building fails, the Catch returns Nothing instead of a partial
    ''' list.
    ''' </summary>
    Private ReadOnly Property IGPFunction_ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            Try
                Dim parameterArray As IArray = New ESRI.ArcGIS.esriSystem.Array
                '---------------------------------------------------------------------
                Dim parameter1 As IGPParameterEdit = New ESRI.ArcGIS.Geoprocessing.GPParameter
                With parameter1
                    .DataType = New ESRI.ArcGIS.Geoprocessing.GPFeatureLayerType
                    .Value = New ESRI.ArcGIS.Geoprocessing.GPFeatureLayer
                    .Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    .DisplayName = "CAD_Polygon_Layer"
                    .Name = "CAD_Polygon_Layer"
                    .Enabled = True
                    .ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                End With
                parameterArray.Add(parameter1)
                '---------------------------------------------------------------------
                Dim parameter2 As IGPParameterEdit = New ESRI.ArcGIS.Geoprocessing.GPParameter
                With parameter2
                    .DataType = New ESRI.ArcGIS.DataSourcesFile.DEFileType
                    .Value = New ESRI.ArcGIS.DataSourcesFile.DEFile
                    .Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                    .DisplayName = "Output_File"
                    .Enabled = True
                    .Name = "Output_File"
                    .ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                End With
                parameterArray.Add(parameter2)
                '----------------------------------------------------------------------
                Dim parameter3 As IGPParameterEdit = New ESRI.ArcGIS.Geoprocessing.GPParameter
                With parameter3
                    .DataType = New ESRI.ArcGIS.Geoprocessing.GPStringType
                    .Value = New ESRI.ArcGIS.Geoprocessing.GPString
                    .Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    .DisplayName = "Mode"
                    .Enabled = True
                    .Name = "Mode"
                    .ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                    ' The coded value domain limits Mode to three strings; Execute passes the
                    ' chosen text to Ungenerate unchanged.
                    Dim domain As IGPCodedValueDomain = New ESRI.ArcGIS.Geoprocessing.GPCodedValueDomain
                    domain.AddStringCode("C&COS", "C&COS")
                    domain.AddStringCode("Centre_Line", "Centre_Line")
                    domain.AddStringCode("Power_Line", "Power_Line")
                    .Domain = domain
                End With
                parameterArray.Add(parameter3)
                Dim parameter4 As IGPParameterEdit = New ESRI.ArcGIS.Geoprocessing.GPParameter
                With parameter4
                    .DataType = New ESRI.ArcGIS.Geoprocessing.GPBooleanType
                    .Value = New ESRI.ArcGIS.Geoprocessing.GPBoolean
                    .Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    .DisplayName = "Supplemental (Selected) Records Only"
                    .Enabled = True
                    .Name = "Supplemental_Only"
                    ' Optional parameter; in Execute its value becomes the CRC flag given to
                    ' Ungenerate.
                    .ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                End With
                parameterArray.Add(parameter4)
                Return parameterArray
            Catch
                Return Nothing
            End Try
        End Get
    End Property
    Private Function IGPFunction_Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate

        Try
            ' Initialize the validation messages, array of parameters, and the utilities object.
            Dim gpParameter As IGPParameter
            ' Cleared so a value left over from an earlier call is never inspected.
            pVar = Nothing
            If (pParams Is Nothing) Then
                pParams = Me.IGPFunction_ParameterInfo
            End If
            Dim Validate_msgs As IGPMessages = New GPMessages()
            Dim nativepath As String = String.Empty
            ' Have the GPUtilities object check inputs and schema locks, and generate any automatic warning and error messages.
            Validate_msgs = pGPUtils.InternalValidate(pParams, paramvalues, updateValues, True, envMgr)
            For i As Integer = 0 To pParams.Count - 1
                Dim gpParam As IGPParameter = CType(pParams.Element(i), IGPParameter)
                ' Assumes paramvalues holds the same number of entries in the same order as
                ' pParams.
                gpParameter = CType(paramvalues.Element(i), IGPParameter)
                pVar = pGPUtils.UnpackGPValue(gpParameter)
                Dim getMsg As IGPMessage = Validate_msgs.GetMessage(i)
                ' Empty values get none of the custom checks below; any messages about them come
                ' only from InternalValidate.
                If pVar.IsEmpty() Then Continue For
                Select Case i
                    Case 0
                        Dim pInputfeatureClass As IFeatureClass = Nothing
                        Dim pQueryFilter As IQueryFilter = Nothing
                        ' A missing input is left to whatever InternalValidate already reported.
                        If Not pGPUtils.Exists(pVar) Then Continue For
                        Dim Path As String = pVar.GetAsText
                        ' Only a path ending in ".gdb" is cut back to its parent. A feature class
                        ' inside it, such as "data.gdb\Parcels", is kept whole.
                        If Path.EndsWith(".gdb", StringComparison.OrdinalIgnoreCase) Then
                            ' For example, "C:\data\work.gdb" becomes "C:\data", which SetAsText
                            ' then writes back into the value.
                            Path = System.IO.Path.GetDirectoryName(Path)
                            Dim Replace As IGPMessage = (pVar.SetAsText(Path))
                        End If
                        ' Decodes the layer into a feature class and filter, the same step Execute
                        ' performs before calling Ungenerate.
                        pGPUtils.DecodeFeatureLayer(pVar, pInputfeatureClass, pQueryFilter)
                    Case 1
                        If pGPUtils.Exists(pVar) Then
                            ' Overwrites the framework's message for the output parameter with a
                            ' warning; validation still passes.
                            Validate_msgs.ReplaceWarning(i, gpParam.DisplayName & " will be overwritten.")
                        End If
                    Case 2
                    Case 3
                    Case Else
                End Select
            Next
            Return Validate_msgs
        Catch ex As Exception
            ' Any exception discards the framework's messages and returns a single error with code
            ' 2.
            Dim Validate_msgs As IGPMessages
            Validate_msgs = New GPMessages()
            Validate_msgs.AddError(2, "Error in edit helper check " & Err.Description & ", see help.")
            Return Validate_msgs
        End Try
    End Function
    ''' <summary>
    ''' Reads the four parameters in ParameterInfo order. It unpacks each one, makes one Ungenerate
    ''' call and reports failure through the messages object. It never throws to the caller.
    ''' </summary>
    Private Sub IGPFunction_Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute

        Try
            Dim CRC As Boolean
            Dim ArcMap As IGPBoolean
            ETW = New etgw_100_92.ETGW_CoreClass
            Dim InputFeature As IFeatureClass = Nothing
            Dim InputFilter As IQueryFilter = Nothing

            ' Holds the run's values while the method runs; the Finally clears it so the next
            ' Validate rebuilds the definitions.
            pParams = paramvalues
            Dim gpParam As IGPParameter = CType(pParams.Element(0), IGPParameter)
            pVar = gpParam.Value
            ' Values can arrive wrapped as variables, for example from a model; unpacking yields
            ' the actual value before it is read.
            If TypeOf pVar Is IGPVariable Then
                pVar = pGPUtils.UnpackGPValue(pVar)
            End If
            ' Fills InputFeature and InputFilter from the layer value; these are the feature class
            ' and filter used below.
            pGPUtils.DecodeFeatureLayer(pVar, InputFeature, InputFilter)
            gpParam = CType(pParams.Element(1), IGPParameter)
            pVar = gpParam.Value
            If TypeOf pVar Is IGPVariable Then
                pVar = pGPUtils.UnpackGPValue(pVar)
            End If
            Dim OutputTable As String = pVar.GetAsText
            If pGPUtils.Exists(pVar) Then
                ' Only a warning is added, and execution continues.
                message.AddWarning(OutputTable & " will be overwritten.")
            End If
            gpParam = CType(pParams.Element(2), IGPParameter)
            pVar = gpParam.Value
            If TypeOf pVar Is IGPVariable Then
                pVar = pGPUtils.UnpackGPValue(pVar)
            End If
            Dim Mode As String = pVar.GetAsText
            gpParam = CType(pParams.Element(3), IGPParameter)
            pVar = gpParam.Value
            If TypeOf pVar Is IGPVariable Then
                pVar = pGPUtils.UnpackGPValue(pVar)
            End If
            ' If the value is not a boolean, this cast throws and control goes to the Catch, which
            ' reports it as an error.
            ArcMap = CType(pVar, IGPBoolean)
            CRC = ArcMap.Value
            Dim nativepath As String = String.Empty
            ' nativepath starts empty; its text after the call is appended to the failure message.
            Dim Generate As String = ETW.Ungenerate(InputFeature, OutputTable, CRC, Mode, nativepath)
            ' An empty or all-space result counts as failure; for example " " trims to length 0,
            ' and Trim of Nothing also gives length 0. Any other result is treated as success and
            ' adds no message.
            If Len(Trim(Generate)) = 0 Then
                message.AddError(2, "Failed, check running instance of ArcMap is not in edit session & C & COS annotation - " & nativepath)
            End If

        Catch
            ' Every exception in Execute, including failed casts or unpacking, is reported as an
            ' error with code 2 plus the error description.
            message.AddError(2, "Error checking edit sessions in edit_helper " & Err.Description)
        Finally
            ' Runs on both success and failure, so pParams never keeps run values once Execute
            ' returns.
            pParams = Nothing
        End Try

    End Sub

End Class
End Namespace
