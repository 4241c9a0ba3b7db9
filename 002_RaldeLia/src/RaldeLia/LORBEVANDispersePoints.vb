' Implements a geoprocessing tool that takes a point feature layer, an output feature class path
' and a minimum distance, and passes them to a core library object that writes the dispersed
' points. The framework reads ParameterInfo to learn the three parameters, whose order (input,
' output, distance) is the index that Validate and Execute both rely on. Validate checks each
' value, cleans apostrophes out of paths and builds the output schema from the input's fields.
' Execute unpacks the same three values, deletes an existing output only when overwrite is on, and
' reports core failures as messages. The core object is created in IsLicensed and again in
' Execute.
Imports System.Runtime.InteropServices

Imports ESRI.ArcGIS
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Editor

Namespace RaldeLia
Public Class LORBEVANDispersePoints
    Implements IGPFunction

    ''' <summary>
    ''' Scratch slot for the value most recently unpacked; Validate and Execute both overwrite it
    ''' for each parameter in turn, so it holds no lasting state between calls.
    ''' </summary>
    Private pInputLayer As ESRI.ArcGIS.Geodatabase.IGPValue
    ''' <summary>
    ''' Parameter definitions cached on the first Validate call and reused by later calls, so
    ''' ParameterInfo is only rebuilt while this is Nothing.
    ''' </summary>
    Private pParamArray As ESRI.ArcGIS.esriSystem.IArray
    Private pGPUtilities As ESRI.ArcGIS.Geoprocessing.IGPUtilities = New ESRI.ArcGIS.Geoprocessing.GPUtilitiesClass
    ''' <summary>
    ''' Core object created in IsLicensed and again at the start of Execute, so Execute never
    ''' depends on an earlier licensing call.
    ''' </summary>
    Private pCore As etgw_100_92.ETGW_Core


    ' Properties ******************************************************************************************
    Private ReadOnly Property DisplayName() As String Implements Geoprocessing.IGPFunction.DisplayName
        Get
            ' Text the geoprocessing dialog shows as the tool title.
            DisplayName = "ET GeoWizards Disperse Points"
        End Get
    End Property

    Private ReadOnly Property FullName() As esriSystem.IName Implements Geoprocessing.IGPFunction.FullName
        Get
            ' Resolved through the shared standard-name lookup instead of being built here, so the
            ' tool's name object stays consistent with the rest of the package.
            Return CType(ETSystemFunctions.GetStdName(ETStdNames.LORBEVANDispersePoints), ESRI.ArcGIS.esriSystem.IName)
        End Get
    End Property

    Private ReadOnly Property HelpContext() As Integer Implements Geoprocessing.IGPFunction.HelpContext
        Get
            HelpContext = 6210
        End Get
    End Property

    Private ReadOnly Property HelpFile() As String Implements Geoprocessing.IGPFunction.HelpFile
        Get
            ' The help file path is built from the extension's install directory each time it is
            ' read, so it follows wherever the extension is installed.
            HelpFile = ETModGlobals.pExtension.Info.DirectoryPath & "\ETHelp10.chm"
        End Get
    End Property

    Private ReadOnly Property MetadataFile() As String Implements Geoprocessing.IGPFunction.MetadataFile
        Get
            MetadataFile = "/metadata/gp/LORBEVANDispersePoints.xml"
        End Get
    End Property

    Private ReadOnly Property Name() As String Implements Geoprocessing.IGPFunction.Name
        Get
            ' Identifier the geoprocessing framework uses for the tool; it differs from the class
            ' name and the display name, so scripts must use this string.
            Name = "VelriVanDispersePoints"
        End Get
    End Property

    Private ReadOnly Property DialogCLSID() As esriSystem.UID Implements Geoprocessing.IGPFunction.DialogCLSID
        Get
            ' Nothing means the framework builds its standard dialog from ParameterInfo.
            DialogCLSID = Nothing
        End Get
    End Property

    Private Function IGPFunction_GetRenderer(ByVal pParam As Geoprocessing.IGPParameter) As Object Implements Geoprocessing.IGPFunction.GetRenderer

        ' No custom renderer is supplied for any parameter.
        IGPFunction_GetRenderer = Nothing

    End Function

    Private Function IGPFunction_IsLicensed() As Boolean Implements Geoprocessing.IGPFunction.IsLicensed

        pCore = New etgw_100_92.ETGW_Core

        ' The tool counts as licensed only when the core call returns the expected value; any
        ' other result disables it.
        If pCore.ET_Torbi(552988) = 101 Then
            IGPFunction_IsLicensed = True
        Else
            IGPFunction_IsLicensed = False
            Return IGPFunction_IsLicensed
        End If

    End Function

    ''' <summary>
    ''' Builds a fresh array on each read; the order in which parameters are added fixes the indexes
    ''' 0, 1 and 2 used by Validate and Execute.
    ''' </summary>
    Private ReadOnly Property ParameterInfo() As esriSystem.IArray Implements Geoprocessing.IGPFunction.ParameterInfo
        Get

        Try
            Dim pArray As esriSystem.IArray
            pArray = New ESRI.ArcGIS.esriSystem.ArrayClass

#Region "Parameters"

            'Input Point Layer - Parameter 0
            Dim pParamInputLayer As ESRI.ArcGIS.Geoprocessing.IGPParameterEdit
            Dim pFCDomainInputLayer As ESRI.ArcGIS.Geoprocessing.IGPFeatureClassDomain

            pParamInputLayer = New ESRI.ArcGIS.Geoprocessing.GPParameterClass
            pFCDomainInputLayer = New ESRI.ArcGIS.Geoprocessing.GPFeatureClassDomainClass
            ' The input domain admits point feature classes.
            pFCDomainInputLayer.AddType(esriGeometryType.esriGeometryPoint)
            pParamInputLayer.DataType = New ESRI.ArcGIS.Geoprocessing.GPFeatureLayerTypeClass
            pParamInputLayer.Domain = CType(pFCDomainInputLayer, ESRI.ArcGIS.Geodatabase.IGPDomain)
            ' An empty layer value gives the dialog a typed placeholder until the user picks a
            ' layer.
            pParamInputLayer.Value = New ESRI.ArcGIS.Geoprocessing.GPFeatureLayerClass
            pParamInputLayer.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
            pParamInputLayer.DisplayName = "Input Points Layer"
            pParamInputLayer.Name = "InputPointLayer"
            pParamInputLayer.Enabled = True
            pParamInputLayer.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeRequired

            pArray.Add(pParamInputLayer)

            'Output Point Layer - Parameter 1
            Dim pParamPointLayer As ESRI.ArcGIS.Geoprocessing.IGPParameterEdit = New ESRI.ArcGIS.Geoprocessing.GPParameterClass

            ' The output is a data-element feature class, so Validate can attach a schema to it
            ' before anything is written.
            pParamPointLayer.DataType = New ESRI.ArcGIS.Geodatabase.DEFeatureClassTypeClass
            pParamPointLayer.Value = New ESRI.ArcGIS.Geodatabase.DEFeatureClassClass
            pParamPointLayer.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionOutput
            pParamPointLayer.DisplayName = "Output Point Feature Class"
            pParamPointLayer.Enabled = True
            pParamPointLayer.Name = "OutputPointFeatureClass"
            pParamPointLayer.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeRequired

            pArray.Add(pParamPointLayer)

            'Minimum Distance - Parameter 2
            Dim pParamMinDistance As ESRI.ArcGIS.Geoprocessing.IGPParameterEdit = New ESRI.ArcGIS.Geoprocessing.GPParameterClass

            ' Stored as a double; Validate rejects negative values, and zero passes.
            pParamMinDistance.DataType = New ESRI.ArcGIS.Geoprocessing.GPDoubleTypeClass
            pParamMinDistance.Value = New ESRI.ArcGIS.Geoprocessing.GPDoubleClass
            pParamMinDistance.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
            pParamMinDistance.DisplayName = "Minimum Distance (m)"
            pParamMinDistance.Enabled = True
            pParamMinDistance.Name = "MinimumDistance"
            pParamMinDistance.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeRequired

            pArray.Add(pParamMinDistance)
#End Region

            ParameterInfo = pArray


        Catch
            ' On any exception the property yields Nothing in place of a partial list.
            ParameterInfo = Nothing

        End Try

        End Get
    End Property

    Private Function IGPFunction_Validate(ByVal paramvalues As esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As Geoprocessing.IGPEnvironmentManager) As Geodatabase.IGPMessages Implements Geoprocessing.IGPFunction.Validate
        Dim pValidateMessages As ESRI.ArcGIS.Geodatabase.IGPMessages = New ESRI.ArcGIS.Geodatabase.GPMessagesClass

        Dim i As Integer
        Dim pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter

        Try
            'The  variable used to initialize the parameter info
            If pParamArray Is Nothing Then
                ' Parameter info is built once and then reused.
                pParamArray = ParameterInfo
            End If

            'Call internal validate brings parameters in line with how Error provider validates
            pValidateMessages = pGPUtilities.InternalValidate(pParamArray, paramvalues, updateValues, True, envMgr)

            'Parameter specific validation code
            For i = 0 To pParamArray.Count - 1

                'Set the working parameter and its value
                pParam = pParamArray.Element(i)
                ' Assumes paramvalues is in the same order as the cached definitions, so index i
                ' names the same parameter in both arrays.
                Dim pGPparam As ESRI.ArcGIS.Geoprocessing.IGPParameter = paramvalues.Element(i)
                ' Unpacking resolves model variables to their underlying value before any checks
                ' run.
                pInputLayer = pGPUtilities.UnpackGPValue(pGPparam)
                'Set the message for the current parameter
                Dim pMessage As ESRI.ArcGIS.Geodatabase.IGPMessage = pValidateMessages.GetMessage(i)

                'Apply your special handling here for the specific parameters (i)
                'All code here MUST check current value validity before applying changes

                'Check to see if a value has been entered into the pInputLayer
                If pInputLayer.IsEmpty Then Continue For

                ' Only indexes 0 to 2 get specific handling; anything else falls through to the
                ' final Continue For.
                If i = 0 Then
                    'Input Layer check to ensure that the layer exists
                    If Not pGPUtilities.Exists(pInputLayer) Then Continue For

                    Dim sPath As String = pInputLayer.GetAsText
                    ' Chr(39) is the apostrophe; a path containing one is cleaned and written back
                    ' into the input value.
                    If ((sPath.Contains(Chr(39)))) Then
                        sPath = LORBEVANTools.CleanString(sPath)
                        Dim pReplaceMessage As IGPMessage = pInputLayer.SetAsText(sPath)
                    End If

                ElseIf i = 1 Then

                    Dim sPath As String = pInputLayer.GetAsText()
                    If (sPath.Contains(Chr(39))) Then
                        sPath = LORBEVANTools.CleanString(sPath)
                    End If

                    ' An output path with no name part yields an empty string, and the schema is
                    ' not built until a name exists.
                    Dim sName As String = LORBEVANTools.GetNameFromPath(sPath)
                    If sName = String.Empty Then Continue For
                    Dim pFirstParam As ESRI.ArcGIS.Geoprocessing.IGPParameter = paramvalues.Element(0)
                    Dim pFL As ESRI.ArcGIS.Geodatabase.IGPValue = pGPUtilities.UnpackGPValue(pFirstParam)
                    ' The output schema is derived from parameter 0, so the input layer must be
                    ' decodable first.
                    Dim pDETable As ESRI.ArcGIS.Geodatabase.IDETable = pGPUtilities.DecodeDETable(pFL)

                    ' Returning here ends validation early, so the distance parameter is not
                    ' checked on this pass.
                    If pDETable Is Nothing Then Return pValidateMessages

                    Dim pDEFC As ESRI.ArcGIS.Geodatabase.IDEFeatureClass = CType(pDETable, ESRI.ArcGIS.Geodatabase.IDEFeatureClass)
                    Dim pFieldsEdit As ESRI.ArcGIS.Geodatabase.IFieldsEdit = CType(pDETable.Fields, ESRI.ArcGIS.Geodatabase.IFieldsEdit)
                    Dim pClone As esriSystem.IClone = CType(pFieldsEdit, esriSystem.IClone)

                    ' The field collection is cloned so adding fields for the output never edits
                    ' the input's schema.
                    Dim pNewFieldsEdit As ESRI.ArcGIS.Geodatabase.IFieldsEdit = CType(pClone.Clone, ESRI.ArcGIS.Geodatabase.IFieldsEdit)

                    Dim pFields As ESRI.ArcGIS.Geodatabase.IFields = Nothing
                    Dim pInFields As ESRI.ArcGIS.Geodatabase.IFields

                    ' The input geometry type must be point or multipoint. Each picks its own
                    ' field list builder, and any other type is reported as an error on this
                    ' parameter.
                    If pDEFC.ShapeType = esriGeometryType.esriGeometryPoint Then

                        pInFields = pNewFieldsEdit
                        ' Point input: the output field list is built from the cloned input
                        ' fields.
                        pFields = LORBEVANTools.CreateGPDispersePointsFieldList(pInFields)

                    ElseIf pDEFC.ShapeType = esriGeometryType.esriGeometryMultipoint Then

                        pInFields = pNewFieldsEdit
                        ' Multipoint input uses the second builder; the output shape is still
                        ' forced to point below, so each multipoint becomes several point records.
                        pFields = LORBEVANTools.CreateGPDispersePointsFieldList2(pInFields)

                    Else
                        pValidateMessages.ReplaceError(i, 2, pParam.DisplayName & ": Invalid Feature Class. Only Points or MultiPoint types are supported.")
                        Return pValidateMessages
                    End If

                    ' When a builder returns Nothing, the plain cloned fields are kept as the
                    ' output schema.
                    If Not pFields Is Nothing Then
                        pNewFieldsEdit = CType(pFields, ESRI.ArcGIS.Geodatabase.IFieldsEdit)
                    End If

                    ' FindField returns -1 when absent, so OID_ is added only once even if the
                    ' input or builder already has it.
                    Dim lOIDFieldIndex As Int64 = pNewFieldsEdit.FindField("OID_")
                    Dim pFieldEdit As ESRI.ArcGIS.Geodatabase.IFieldEdit

                    If lOIDFieldIndex = -1 Then
                        pFieldEdit = New ESRI.ArcGIS.Geodatabase.FieldClass
                        pFieldEdit.Name = "OID_"
                        pFieldEdit.Type = esriFieldType.esriFieldTypeInteger
                        pNewFieldsEdit.AddField(CType(pFieldEdit, ESRI.ArcGIS.Geodatabase.IField))
                    End If

                    ' The same index variable is reused to check for InputID, added as an integer
                    ' field when absent.
                    lOIDFieldIndex = pNewFieldsEdit.FindField("InputID")

                    If lOIDFieldIndex = -1 Then
                        pFieldEdit = New ESRI.ArcGIS.Geodatabase.FieldClass
                        pFieldEdit.Name = "InputID"
                        pFieldEdit.Type = esriFieldType.esriFieldTypeInteger
                        pNewFieldsEdit.AddField(CType(pFieldEdit, ESRI.ArcGIS.Geodatabase.IField))
                    End If

                    ' The output parameter's current value is cloned and edited, not the layer, so
                    ' the user's chosen path is kept.
                    pClone = CType(pInputLayer, esriSystem.IClone)
                    Dim pTmpFC As ESRI.ArcGIS.Geodatabase.IGPValue = CType(pClone.Clone, ESRI.ArcGIS.Geodatabase.IGPValue)
                    pDEFC = CType(pTmpFC, ESRI.ArcGIS.Geodatabase.IDEFeatureClass)
                    ' Whatever the input shape, the described output is a point feature class; for
                    ' example multipoint input still yields esriGeometryPoint here.
                    pDEFC.ShapeType = ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPoint
                    pDETable = CType(pDEFC, ESRI.ArcGIS.Geodatabase.IDETable)
                    ' The output gets the cloned input fields plus OID_ and InputID, so the dialog
                    ' and downstream model tools see the final schema before Execute runs.
                    pDETable.Fields = pNewFieldsEdit
                    pTmpFC = CType(pDETable, ESRI.ArcGIS.Geodatabase.IGPValue)

                    ' Packing writes the edited description back into the parameter so the
                    ' framework sees the new schema.
                    pGPUtilities.PackGPValue(pTmpFC, pGPparam)

                ElseIf i = 2 Then

                    ' The text is converted to Double; text that cannot convert raises an
                    ' exception that the outer Catch turns into an error message.
                    Dim dBufferDistance As Double = CType(pInputLayer.GetAsText, Double)

                    ' For example -5 becomes -5.0 and sets an error on parameter 2, while 0 or
                    ' 12.5 pass.
                    If dBufferDistance < 0 Then pValidateMessages.ReplaceError(i, 2, pParam.DisplayName & ": Invalid Buffer distance specified")

                Else
                    Continue For
                End If

            Next i

            'Return the errors and warnings
            IGPFunction_Validate = pValidateMessages

        Catch ex As Exception

            ' Err.Description carries the same text as the caught exception, so any failure in any
            ' parameter becomes one error message.
            pValidateMessages.AddError(2, "(IGPFunction_Validate): " & Err.Description & " ")
            IGPFunction_Validate = pValidateMessages

        End Try

    End Function

    Private Sub IGPFunction_Execute(ByVal paramvalues As esriSystem.IArray, ByVal trackcancel As esriSystem.ITrackCancel, ByVal envMgr As Geoprocessing.IGPEnvironmentManager, ByVal message As Geodatabase.IGPMessages) Implements Geoprocessing.IGPFunction.Execute

        Dim pInputFeatureLayer As ESRI.ArcGIS.Geodatabase.IFeatureClass = Nothing
        Dim pOutputFeatureClass As ESRI.ArcGIS.Geodatabase.IFeatureClass

        Try
            ' A fresh core object per run, independent of the one IsLicensed created.
            pCore = New etgw_100_92.ETGW_Core

            ' A local: the field of this name keeps the definitions that Validate caches.
            Dim pParamArray As ESRI.ArcGIS.esriSystem.IArray = paramvalues
            'Make string variables for each parameter
            ' It's always a good idea to put your params in meaningful variables

            'Read input parameters
            'Get Input Layer
            Dim pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter = pParamArray.Element(0)
            ' Parameter values may arrive as model variables; they are unpacked before being
            ' decoded.
            pInputLayer = pParam.Value
            Dim pV As ESRI.ArcGIS.Geodatabase.IGPVariable = TryCast(pInputLayer, ESRI.ArcGIS.Geodatabase.IGPVariable)

            If pV IsNot Nothing Then pInputLayer = pGPUtilities.UnpackGPValue(pInputLayer)

            Dim pQueryFilter As ESRI.ArcGIS.Geodatabase.IQueryFilter = Nothing
            ' DecodeFeatureLayer fills the feature class and query filter through ByRef arguments.
            pGPUtilities.DecodeFeatureLayer(pInputLayer, pInputFeatureLayer, pQueryFilter)
            'Get OutputLayer
            pParam = pParamArray.Element(1)
            pInputLayer = pParam.Value
            If TypeOf pInputLayer Is ESRI.ArcGIS.Geodatabase.IGPVariable Then
                pInputLayer = pGPUtilities.UnpackGPValue(pInputLayer)
            End If

            ' The output path text is passed to the core as a string, not as a data-element
            ' object.
            Dim sOutputFeatureClass As String = pInputLayer.GetAsText
            Dim pEnvMgr As ESRI.ArcGIS.Geoprocessing.IGeoProcessorSettings = CType(envMgr, ESRI.ArcGIS.Geoprocessing.IGeoProcessorSettings)
            'Delete the output feature class if it exists only if overwrite output is on
            If pGPUtilities.Exists(pInputLayer) Then
                If pEnvMgr.OverwriteOutput Then
                    message.AddWarning(sOutputFeatureClass & ": Output Feature class already exists. It will be overwritten.")
                    pGPUtilities.Delete(pInputLayer)
                Else
                    message.AddError(2, sOutputFeatureClass & ": Output Feature class already exists and Overwrite option is not enabled.")
                    Return
                End If
            End If
            'Get Parameter
            pParam = pParamArray.Element(2)
            pInputLayer = pParam.Value
            Dim pVar As ESRI.ArcGIS.Geodatabase.IGPVariable = TryCast(pInputLayer, ESRI.ArcGIS.Geodatabase.IGPVariable)
            If pVar IsNot Nothing Then pInputLayer = pGPUtilities.UnpackGPValue(pInputLayer)

            ' Validate has already rejected negative distances, but the text is converted again
            ' here from the current parameter value.
            Dim dMinimumDistance As Double = CType(pInputLayer.GetAsText, Double)
            Dim sReturnMessage As String = String.Empty

            ' The core writes the output and returns its feature class, or Nothing with the reason
            ' placed in sReturnMessage.
            pOutputFeatureClass = pCore.DispersePoints(pInputFeatureLayer, sOutputFeatureClass, dMinimumDistance, sReturnMessage)

            ' A Nothing result is the core's failure signal; its message is reported and the run
            ' ends.
            If pOutputFeatureClass Is Nothing Then
                message.AddError(2, "(IGPFunction_Execute): " & sReturnMessage)
                Return
            End If

        Catch ex As Exception

            ' Any exception, including a failed distance conversion or delete, ends the run as one
            ' error message instead of propagating to the framework.
            message.AddError(2, "(IGPFunction_Execute): " & Err.Description)

        End Try

    End Sub

End Class
End Namespace
