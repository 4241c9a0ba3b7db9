' Defines a one-parameter geoprocessing tool whose run does a single thing: it calls
' core.ReleaseLicense. The tool reports an error message when that call returns False or throws.
' Validate gives its single feature-layer parameter only the standard checks from GPUtilities.
' pArr is filled by the first Validate and kept for later calls.
Imports ESRI.ArcGIS.Geodatabase
Imports System.Collections.Generic
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.esriSystem

Namespace RaldeLia
Public Class LORBEVANReleaseLicense
    Implements IGPFunction

    ''' <summary>
    ''' Holds the value of the parameter that Validate is looking at at the moment.
    ''' </summary>
    Private m_pGPValue As IGPValue
    Private pArr As IArray
    Private pUtil As GPUtilities = New GPUtilities
    ''' <summary>
    ''' Assigned a new instance in IsLicensed and again in Execute, so the release uses a fresh core
    ''' object.
    ''' </summary>
    Private core As etgw_100_92.ETGW_Core

#Region " IGPFunction implementation "
    'Catalog name
    Private ReadOnly Property IGPFunction_DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            IGPFunction_DisplayName = ET_Language.english_language_array(10710)
        End Get
    End Property
    'Name and alias
    Private ReadOnly Property IGPFunction_Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            IGPFunction_Name = ET_Language.english_language_array(6064)
        End Get
    End Property
    'Full name and category
    Private ReadOnly Property IGPFunction_FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            Dim pFName As IFunctionName
            ' Entry 107 of the wizard helper places this tool in its toolbox.
            pFName = LORBEVAN_Wizard.ETGPFName(107)
            IGPFunction_FullName = CType(pFName, ESRI.ArcGIS.esriSystem.IName)
        End Get
    End Property
    Private ReadOnly Property IGPFunction_HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            IGPFunction_HelpContext = 2050
        End Get
    End Property
    Private ReadOnly Property IGPFunction_HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            IGPFunction_HelpFile = My.Application.Info.DirectoryPath + ""
        End Get
    End Property
    Private ReadOnly Property IGPFunction_MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            IGPFunction_MetadataFile = ""
        End Get
    End Property
    Private ReadOnly Property IGPFunction_DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            Return Nothing
        End Get
    End Property
    ''' <summary>
    ''' Availability follows the same ET_Torbi check as the other tools: only a return value of 101
    ''' counts as licensed.
    ''' </summary>
    Private Function IGPFunction_IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        core = New etgw_100_92.ETGW_Core
        If core.ET_Torbi(552988) = 101 Then
            Return True
        End If
        Return False
    End Function
    'Parameter definition
    Private ReadOnly Property IGPFunction_ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            ' Any failure while building the parameter makes the property return Nothing, which
            ' Validate then reports through its Catch block.
            Try
                ' get the parameter list
                Dim pParamArray As IArray = New ESRI.ArcGIS.esriSystem.Array
                Dim pParam As IGPParameterEdit

                'Input layer
                pParam = New GPParameter
                ' No domain is set, so any feature layer geometry is accepted here.
                pParam.DataType = New GPFeatureLayerType
                pParam.Value = New GPFeatureLayer
                pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                '--------------------------------------------------------------------------------
                pParam.DisplayName = ET_Language.english_language_array(7735)
                pParam.Name = ET_Language.english_language_array(174)
                pParam.Enabled = True
                pParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pParamArray.Add(pParam)

                IGPFunction_ParameterInfo = pParamArray
            Catch
                IGPFunction_ParameterInfo = Nothing
            End Try
        End Get
    End Property

    '  checks on information consistency and add appropriate error message if needed
    Private Function IGPFunction_Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate
        Dim pInputFClass As IFeatureClass = Nothing
        Dim p_GpParam As IGPParameter
        Dim p_param As IGPParameter
        Dim pGPmessage As IGPMessage
        Dim LabelText As String = String.Empty

        Dim pMessages As IGPMessages = New GPMessages

        Try
            ' Get the parameter list
            If pArr Is Nothing Then
                ' Built only once; later calls reuse the same definitions.
                pArr = IGPFunction_ParameterInfo
            End If

            ' Validate the user's input - default first pass
            pMessages = pUtil.InternalValidate(pArr, paramvalues, updateValues, True, envMgr)

            ' in this function, you can do custom validation of the parameters
            ' each parameters' properties can be updated here (e.g. valid selection lists)
            Dim i As Integer
            For i = 0 To pArr.Count - 1
                p_GpParam = pArr.Element(i)  'gp parameter from param info
                p_param = paramvalues.Element(i)  'gp parameter sent as input

                m_pGPValue = pUtil.UnpackGPValue(p_param)
                pGPmessage = pMessages.GetMessage(i)
                ' Empty and filled values end the same way, since no case adds or replaces a
                ' message.
                If (m_pGPValue.IsEmpty = False) Then
                    Select Case i

                        Case 0 'Input layer

                    End Select

                End If
            Next i
            ' update output params procedure
            IGPFunction_Validate = pMessages

        Catch ex As Exception
            'handle unexpected error here
            pMessages.AddError(2, ET_Language.english_language_array(6156) + Err.Description + ET_Language.english_language_array(49))
            ' An exception during validation still returns a message list, now with the added
            ' error.
            IGPFunction_Validate = pMessages
        End Try

    End Function

    'The main execution function
    Private Sub IGPFunction_Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute

        Dim retBool As Boolean
        Dim pInputFClass As IFeatureClass = Nothing
        ' error handling
        Try
            ' get the input values now
            core = New etgw_100_92.ETGW_Core
            Dim calcStr As String = String.Empty
            ' The whole run rests on this Boolean; False is turned into an error message.
            retBool = core.ReleaseLicense()
            If retBool = False Then
                ' calcStr is always empty at this point, so the error text is only the
                ' language-table entry.
                message.AddError(2, ET_Language.english_language_array(10820) + calcStr)
                Exit Sub
            End If
        Catch ex As Exception
            ' Exceptions from creating the core or releasing the license become a tool error
            ' instead of escaping Execute.
            message.AddError(2, ET_Language.english_language_array(10870) + Err.Description)
        End Try


    End Sub

    Private Function IGPFunction_GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
        Return Nothing
    End Function

#End Region

End Class
End Namespace
