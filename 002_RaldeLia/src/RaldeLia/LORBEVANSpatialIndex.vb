' Adds a spatial index to the feature class behind a feature layer, as a geoprocessing tool. The
' framework reads ParameterInfo for the parameter definitions: index 0 is the input layer and
' index 1 is a derived output feature class. Validate copies the input into that output, and
' Execute hands the decoded feature class to ETGW_Core.AddSpatialIndex. Both methods share the
' mv_GPParameters cache and the pGPValue field. Execute clears the cache when it ends, so the next
' Validate rebuilds the definitions from ParameterInfo.
Imports System.IO
Imports System.ComponentModel

Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Framework
Imports System.Xml.Serialization
Imports ESRI.ArcGIS.Geoprocessing
Imports etgw_100_92

Namespace RaldeLia
Public Class LORBEVANSpatialIndex
    Implements IGPFunction
    ' Implement GP function interface
    Dim pGPValue As IGPValue
    ''' <summary>
    ''' Parameter definitions, built on first Validate from ParameterInfo, then replaced by the
    ''' runtime values in Execute, which clears it when it finishes.
    ''' </summary>
    Private mv_GPParameters As IArray

#Region "IGPFunction Membres"
    Public ReadOnly Property DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            Return ET.Solution_Term.mn_GP_SI_Name
        End Get
    End Property
    Public ReadOnly Property FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            Return CType(ET.GPTools.CreateFunctionName(32), ESRI.ArcGIS.esriSystem.IName)
        End Get
    End Property
    Public ReadOnly Property HelpContext() As Integer Implements IGPFunction.HelpContext
        Get
            Return 2440
        End Get
    End Property
    Public ReadOnly Property HelpFile() As String Implements IGPFunction.HelpFile
        Get
            ' The help file path is built from the folder the assembly runs from, so the help file
            ' has to sit beside it.
            Return My.Application.Info.DirectoryPath & ET.Solution_Term.mn_GP_HELPFILE
        End Get
    End Property
    Public ReadOnly Property MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            Return ET.Solution_Term.mn_GP_SI_Metadata
        End Get
    End Property
    Public ReadOnly Property Name() As String Implements IGPFunction.Name
        Get
            Return ET.Solution_Term.mn_GP_SI_CommandName
        End Get
    End Property
    Public ReadOnly Property DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            ' Returning Nothing leaves the framework to use its standard tool dialog.
            Return Nothing
        End Get
    End Property

    Public Function GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
        Return Nothing
    End Function
    Public Function IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        ' No licence check is made, so the tool is always reported as available.
        Return True
    End Function

    ''' <summary>
    ''' Builds a new array on every read, and its order matters: Validate and Execute address the
    ''' input as element 0 and the output as element 1. Any exception while building makes the
    ''' property return Nothing.
    ''' </summary>
    Public ReadOnly Property ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            Try
                Dim pGPparams As IArray = New ESRI.ArcGIS.esriSystem.Array
                Dim pGPparam As IGPParameterEdit
                ' 0 Feature Layer Input File **********************************
                pGPparam = New GPParameter
                With pGPparam
                    .DataType = New GPFeatureLayerType
                    .Value = New GPFeatureLayer
                    .Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                    .DisplayName = ET.Solution_Term.mn_GP_FeatureClass_Name
                    .Name = ET.Solution_Term.mn_GP_FeatureClass_Code
                    .Enabled = True
                    .ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                    'Add the parameter to outgoing IArray
                    pGPparams.Add(pGPparam)
                End With
                ' 1 Derived Output FeatureClass *******************************
                pGPparam = New GPParameter
                With pGPparam
                    .DataType = New DEFeatureClassType
                    .Value = New DEFeatureClass
                    .Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                    .DisplayName = ET.Solution_Term.mn_GP_Entity_Name
                    .Enabled = True
                    .Name = ET.Solution_Term.mn_GP_Entity_Code
                    ' Derived means the user never supplies this value; Validate fills it from the
                    ' input layer.
                    .ParameterType = esriGPParameterType.esriGPParameterTypeDerived
                    'Add the parameter to outgoing IArray
                    pGPparams.Add(pGPparam)
                End With
                Return pGPparams
            Catch
                Return Nothing
            End Try
        End Get
    End Property

    ''' <summary>
    ''' InternalValidate runs the standard checks and yields one message per parameter. The loop
    ''' then fills the derived output from the input, and any exception is turned into an error
    ''' message instead of being raised.
    ''' </summary>
    Public Function Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate
        Dim pGPMessages As ESRI.ArcGIS.Geodatabase.IGPMessages = New ESRI.ArcGIS.Geodatabase.GPMessages
        Dim pFResult As IFeatureClass = Nothing
        Dim pGPMessage As IGPMessage
        Try
            ' The definitions are read only once and then reused until Execute clears them.
            If mv_GPParameters Is Nothing Then
                mv_GPParameters = Me.ParameterInfo
            End If
            pGPMessages = m_GPUtilities.InternalValidate(mv_GPParameters, paramvalues, updateValues, True, envMgr)

            Dim i As Integer
            Dim pGPParameter As IGPParameter, pEditInputParam As IGPParameter
            Dim lyrName As String
            ' The count comes from the definitions, but paramvalues and the messages are indexed
            ' with the same i, so all three must keep the definition order.
            For i = 0 To mv_GPParameters.Count - 1
                pGPParameter = CType(Me.mv_GPParameters.Element(i), IGPParameter)
                pEditInputParam = CType(paramvalues.Element(i), IGPParameter)
                pGPValue = CType(m_GPUtilities.UnpackGPValue(pEditInputParam), IGPValue)
                pGPMessage = pGPMessages.GetMessage(i)
                Select Case pGPValue.IsEmpty()
                    ' *** Check if the Input Feature FC Layer has a valid data path set ***
                    Case False
                        Select Case i
                            Case 0
                                If m_GPUtilities.Exists(pGPValue) Then
                                    lyrName = pGPValue.GetAsText
                                    ' When the text carries the layer path marker, the prefix is
                                    ' removed and written back, so the decode below works on the
                                    ' bare layer name.
                                    If lyrName.Contains(ET.Solution_Term.mc_LayerPath) Then
                                        lyrName = ET.GeodatabaseTools.RemovePrefixFeatureLayerName(lyrName)
                                        pGPValue.SetAsText(lyrName)
                                    End If
                                    m_GPUtilities.DecodeFeatureLayer(pGPValue, pFResult, Nothing)
                                    ' The value is cloned so the output parameter receives its own
                                    ' copy and not the input parameter's object.
                                    Dim pCloneValue As IClone = CType(pGPValue, IClone)
                                    Dim pCloneGPI As IGPValue = CType(pCloneValue.Clone(), IGPValue)
                                    Dim pInFC As IDETable = m_GPUtilities.DecodeDETable(pCloneGPI)
                                    ' If the value cannot be decoded as a table, the output is
                                    ' left unchanged; Exit Select leaves only the inner Select, so
                                    ' the loop goes on.
                                    If pInFC Is Nothing Then Exit Select

                                    Dim pGPOutFC As IGPParameter = CType(paramvalues.Element(1), IGPParameter)
                                    ' Packs the clone into the derived output, so the output names
                                    ' the same feature class as the input.
                                    m_GPUtilities.PackGPValue(pCloneGPI, pGPOutFC)
                                End If
                        End Select
                End Select
            Next
            Return pGPMessages
        Catch
            ' Messages already gathered are kept, and this error is added with code 2 and the
            ' exception text.
            pGPMessages.AddError(2, ET.Solution_Term.mc_GP_SI_Error & Err.Description & vbCrLf)
            Return pGPMessages
        End Try
    End Function

    Public Sub Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute
        Dim bResult As Boolean
        Dim pFClass As IFeatureClass = Nothing
        Try
            ' A new core object is created for each run.
            pETGW_Core = New ETGW_Core
            ' Runtime values replace the cached definitions for the length of the run; the Finally
            ' block resets the cache on every path.
            mv_GPParameters = paramvalues
            Dim pGPParameter As IGPParameter = CType(mv_GPParameters.Element(0), IGPParameter)
            pGPValue = pGPParameter.Value
            ' A value that arrives wrapped as a variable is unpacked to reach the layer it holds.
            If TypeOf pGPValue Is IGPVariable Then
                pGPValue = m_GPUtilities.UnpackGPValue(pGPValue)
            End If
            Dim sMessage As String
            m_GPUtilities.DecodeFeatureLayer(pGPValue, pFClass, Nothing)
            sMessage = String.Empty
            ' sMessage starts empty and is appended to the failure text when the call reports
            ' False.
            bResult = pETGW_Core.AddSpatialIndex(pFClass, sMessage)
            ' On failure the error is logged and the sub exits; the Finally block still clears the
            ' cache.
            If Not bResult Then
                message.AddError(2, ET.Solution_Term.mc_GP_SI_ExecuteFailed & sMessage)
                Exit Sub
            End If
        Catch
            message.AddError(2, ET.Solution_Term.mc_GP_SI_ExecuteError & Err.Description)
        Finally
            mv_GPParameters = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Created with each instance and shared by Validate and Execute.
    ''' </summary>
    Dim m_GPUtilities As GPUtilities = New GPUtilitiesClass
    ''' <summary>
    ''' Assigned anew at the start of each Execute.
    ''' </summary>
    Dim pETGW_Core As ETGW_Core
#End Region
End Class
End Namespace
