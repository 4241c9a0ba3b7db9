' Implements an ArcGIS geoprocessing tool that places station points along railway centerline
' polylines at a user-given interval. The framework reads ParameterInfo to build a four-parameter
' dialog: input polyline layer, output point feature class, interval and an optional coordinate
' system. It then calls Validate repeatedly while the dialog is filled, and Execute once the user
' confirms. Validate and Execute both address parameters purely by position 0 to 3, so the order
' built in ParameterInfo must not change. Execute unpacks the values, applies the overwrite
' setting, resolves the output spatial reference and passes the work to the StationPoints method
' of the p_ETGW core.
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geometry
Imports System.Windows.Forms
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.Geoprocessing

Namespace RaldeLia
Public Class LORBEVANStationPoints
    Implements ESRI.ArcGIS.Geoprocessing.IGPFunction

    ''' <summary>
    ''' Holds the most recently unpacked parameter value. Validate and Execute overwrite it for each
    ''' parameter in turn, so its content only means something right after the assignment that set
    ''' it.
    ''' </summary>
    Private p_igpID As IGPValue
    ''' <summary>
    ''' Validate caches the parameter definitions from ParameterInfo here. Execute replaces them
    ''' with runtime values and clears the field in Finally, so the next Validate rebuilds the
    ''' definitions.
    ''' </summary>
    Private p_iarParameters As IArray
    Private p_gputility As ESRI.ArcGIS.Geoprocessing.GPUtilities = New ESRI.ArcGIS.Geoprocessing.GPUtilities
    ''' <summary>
    ''' Created anew in both IsLicensed and Execute rather than once per instance.
    ''' </summary>
    Private p_ETGW As etgw_100_92.ETGW_Core

    Public ReadOnly Property DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            Return "Station Points"
        End Get
    End Property

    Public ReadOnly Property FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            ' Delegates to the GPFunctionNames factory with a fixed index, so the name object is
            ' whatever that factory builds for it.
            Return CType(GPFunctionNames.CreateFunctionName(57), IName)
        End Get
    End Property
    Public ReadOnly Property HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            Return 4080
        End Get
    End Property
    Public ReadOnly Property HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            ' The help file is expected in the directory reported by the global gavADF Info
            ' object, under the fixed file name appended here.
            Return velriVan.etgGlobals.gavADF.Info.DirectoryPath & "\velriVan.chm"
        End Get
    End Property
    Public ReadOnly Property MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            Return "ET_GPXMetaData.xml"
        End Get
    End Property
    Public ReadOnly Property Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            Return "LorbeVanStationPoints"
        End Get
    End Property
    Public ReadOnly Property DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            ' Returning Nothing leaves the framework to build its default dialog from
            ' ParameterInfo.
            Return Nothing
        End Get
    End Property

    Public Function GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
        Return Nothing
    End Function
    ''' <summary>
    ''' Licensed only when ET_Torbi, called with the fixed argument, returns exactly 101; any other
    ''' result reports unlicensed.
    ''' </summary>
    Public Function IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        p_ETGW = New etgw_100_92.ETGW_Core
        If p_ETGW.ET_Torbi(552988) = 101 Then
            Return True
        End If
        Return False
    End Function
    Public ReadOnly Property ParameterInfo() As IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            Try

                ' A new array is built on every read, and any exception while building it returns
                ' Nothing instead of a partial array.
                Dim parameterArray As IArray = New ESRI.ArcGIS.esriSystem.Array
                Dim pType As IGPParameterEdit = Nothing
                Dim pFilter As IGPFeatureClassDomain = Nothing

                'In theory there is no reason why the filter and value are different GPFeatureLayer objects!
                'However, because there are two by the time we reach here, we must set "pFilter" again.
                ' Input polyline centerline feature class
                pType = New ESRI.ArcGIS.Geoprocessing.GPParameterClass
                pFilter = New ESRI.ArcGIS.Geoprocessing.GPFeatureClassDomainClass
                ' Restricting the domain to polylines makes the dialog reject point or polygon
                ' layers for the centerline input.
                pFilter.AddType(esriGeometryType.esriGeometryPolyline)

                pType.DataType = New ESRI.ArcGIS.Geoprocessing.GPFeatureLayerTypeClass
                pType.Domain = CType(pFilter, ESRI.ArcGIS.Geodatabase.IGPDomain)
                ' The value  is a GPFeatureLayer
                pType.Value = New ESRI.ArcGIS.Geoprocessing.GPFeatureLayerClass
                ' All remaining properties are the same as for a gpParameter variable
                pType.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                pType.DisplayName = "Input Railway Centerline Feature Class"
                pType.Name = "Input_Line_Features"
                pType.Enabled = True
                pType.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeRequired
                parameterArray.Add(pType)

                'Output point feature class
                pType = New ESRI.ArcGIS.Geoprocessing.GPParameterClass
                ' The output is a data-element feature class, so Validate can give it fields and a
                ' point shape before it exists on disk.
                pType.DataType = New ESRI.ArcGIS.Geodatabase.DEFeatureClassTypeClass
                ' The value is a feature class
                pType.Value = New ESRI.ArcGIS.Geodatabase.DEFeatureClassClass
                ' All remaining properties are the same as for a gpParameter variable
                pType.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionOutput
                pType.DisplayName = "Output Station Points"
                pType.Enabled = True
                pType.Name = "Output_Point_Feature_Class"
                pType.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeRequired
                parameterArray.Add(pType)

                'Interval
                pType = New ESRI.ArcGIS.Geoprocessing.GPParameterClass
                ' Execute reads this double back through its text form and CDbl.
                pType.DataType = New ESRI.ArcGIS.Geoprocessing.GPDoubleTypeClass
                'The value is a double
                pType.Value = New ESRI.ArcGIS.Geoprocessing.GPDoubleClass
                'All remaining properties are the same as for a gpParameter variable
                pType.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                pType.DisplayName = "Interval"
                pType.Enabled = True
                pType.Name = "Interval"
                pType.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeRequired
                parameterArray.Add(pType)

                'Optional Coordinate System
                pType = New ESRI.ArcGIS.Geoprocessing.GPParameterClass
                pType.DataType = New ESRI.ArcGIS.Geoprocessing.GPSpatialReferenceTypeClass
                'The value is a spatial reference
                pType.Value = New ESRI.ArcGIS.Geoprocessing.GPSpatialReferenceClass
                'All remaining properties are the same as for a gpParameter variable
                pType.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                pType.DisplayName = "Optional Cordinate system"
                pType.Enabled = True
                pType.Name = "optional_Coordinate_system"
                ' Optional, so an empty value is allowed; Execute then falls back to the input
                ' layer's spatial reference.
                pType.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeOptional
                parameterArray.Add(pType)


                Return parameterArray

            Catch
                Return Nothing
            End Try
        End Get
    End Property

    'This function executes after the user clicks OK on the tool's dialog and parameters
    'have been checked for validity. Use this function to check the values of parameters 
    'beyond what can be done with the dialog.
    'This function is not required.
    '
    'uiControl is only needed to support properties in the interface and will return
    ' values that have functions attached to them. These values will be returned in the
    'tool properties.

    Public Function Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate

        Dim i As Integer
        Dim tempString As String
        Dim pFeatCls As IFeatureClass = Nothing
        Dim pGPMessage As ESRI.ArcGIS.Geodatabase.IGPMessage
        Dim pGPMessages As ESRI.ArcGIS.Geodatabase.IGPMessages
        Dim pGPParameter As IGPParameter
        Dim pInputParameter As IGPParameter
        Dim tDeFeatureClass As IFeatureClass = Nothing
        pGPMessages = New ESRI.ArcGIS.Geodatabase.GPMessagesClass

        Try
            ' The definitions are cached so that repeated validation during dialog editing does
            ' not rebuild them each time.
            If p_iarParameters Is Nothing Then p_iarParameters = ParameterInfo
            ' InternalValidate performs the standard type and required-value checks and yields
            ' messages indexed by the same positions the loop walks.
            pGPMessages = p_gputility.InternalValidate(p_iarParameters, paramvalues, updateValues, True, envMgr)

            For i = 0 To p_iarParameters.Count - 1
                pGPParameter = p_iarParameters.Element(i)
                pInputParameter = paramvalues.Element(i)
                p_igpID = p_gputility.UnpackGPValue(pInputParameter)
                pGPMessage = pGPMessages.GetMessage(i)

                ' An empty value skips every custom check, so a blank optional coordinate system
                ' produces no warning.
                If p_igpID.IsEmpty = True Then Continue For

                'Set the feature layer
                If i = 0 Then
                    ' The input layer is decoded into pFeatCls only when it exists. The position 3
                    ' check relies on this having run first in the loop, and skips when pFeatCls
                    ' stays Nothing.
                    If p_gputility.Exists(p_igpID) = False Then Continue For
                    Dim pQueryFilter As IQueryFilter = Nothing
                    p_gputility.DecodeFeatureLayer(p_igpID, pFeatCls, pQueryFilter)
                    Continue For
                End If

                'Set the output feature class
                If i = 1 Then
                    'Try to create a new designated output feature layer so that it can be passed to future parameters during dialog filling
                    tempString = p_igpID.GetAsText
                    ' The folder name taken from the output path selects a field template below;
                    ' an empty folder name skips building the output schema for this pass.
                    If tempString.Contains("\") Then
                        tempString = ETShared.cETShared.getParentString(tempString)
                    End If
                    Dim folderName As String = ETShared.cETShared.getLastFolder(tempString)
                    If folderName = String.Empty Then
                        Continue For
                    End If

                    Dim pDETableValue As IGPValue
                    Dim fcParam As IGPParameter = paramvalues.Element(0)
                    pDETableValue = p_gputility.UnpackGPValue(fcParam)
                    ' The output schema starts from the input layer's table. If that cannot be
                    ' decoded, Exit For ends the whole loop, so the coordinate system check is
                    ' also skipped on this pass.
                    Dim pTable As IDETable = p_gputility.DecodeDETable(pDETableValue)
                    If pTable Is Nothing Then Exit For

                    Dim pDEFeatureClass As IDEFeatureClass = CType(pTable, IDEFeatureClass)

                    Dim pFieldsEdit As IFieldsEdit = CType(pTable.Fields, IFieldsEdit)
                    ' Cloning the fields leaves the input layer's own field collection untouched
                    ' while fields are added below.
                    Dim clone As IClone = CType(pFieldsEdit, IClone)

                    'Create the final fields
                    Dim newFields As IFieldsEdit = CType(clone.Clone, IFieldsEdit)

                    Dim pFields As IFields
                    pFields = Nothing
                    ' Only these two folder names select a dedicated field set built from the
                    ' clone. For any other name, or when a template returns Nothing, the plain
                    ' clone is kept.
                    If folderName = "Point_2_22" Then
                        pFields = ETShared.cETShared.getFieldsPoints222(CType(newFields, IFields))
                    ElseIf folderName = "Point_3_12" Then
                        pFields = ETShared.cETShared.getFieldsPoints312(CType(newFields, IFields))
                    End If

                    If Not pFields Is Nothing Then
                        newFields = CType(pFields, IFieldsEdit)
                    End If

                    Dim field As IFieldEdit
                    ' Each of the five double fields (Easting, IP_X, IP_Y, Northing, Chainage) is
                    ' appended only when FindField returns -1. A field the template or input
                    ' already has is therefore not added twice.
                    Dim index As Long = newFields.FindField("Easting")
                    If index = -1 Then
                        field = New ESRI.ArcGIS.Geodatabase.Field
                        field.Name = "Easting"
                        field.Type = esriFieldType.esriFieldTypeDouble
                        newFields.AddField(field)
                    End If
                    index = newFields.FindField("IP_X")
                    If index = -1 Then
                        field = New ESRI.ArcGIS.Geodatabase.Field
                        field.Name = "IP_X"
                        field.Type = esriFieldType.esriFieldTypeDouble
                        newFields.AddField(field)
                    End If
                    index = newFields.FindField("IP_Y")
                    If index = -1 Then
                        field = New ESRI.ArcGIS.Geodatabase.Field
                        field.Name = "IP_Y"
                        field.Type = esriFieldType.esriFieldTypeDouble
                        newFields.AddField(field)
                    End If
                    index = newFields.FindField("Northing")
                    If index = -1 Then
                        field = New ESRI.ArcGIS.Geodatabase.Field
                        field.Name = "Northing"
                        field.Type = esriFieldType.esriFieldTypeDouble
                        newFields.AddField(field)
                    End If
                    index = newFields.FindField("Chainage")
                    If index = -1 Then
                        field = New ESRI.ArcGIS.Geodatabase.Field
                        field.Name = "Chainage"
                        field.Type = esriFieldType.esriFieldTypeDouble
                        newFields.AddField(field)
                    End If
                    ' to be set the geometry type of the output feature class
                    Dim pClone As ESRI.ArcGIS.esriSystem.IClone = CType(p_igpID, IClone)
                    ' The output value is cloned before editing, so the parameter's current value
                    ' is not changed in place; the edited clone is packed back below.
                    Dim outputFC As ESRI.ArcGIS.Geodatabase.IGPValue = CType(pClone.Clone, IGPValue)
                    Dim pOutFeatureClass As IDEFeatureClass = CType(outputFC, IDEFeatureClass)

                    ' The output keeps the input's fields but gets point geometry instead of the
                    ' input's polylines.
                    pOutFeatureClass.ShapeType = esriGeometryType.esriGeometryPoint

                    pTable = CType(pOutFeatureClass, IDETable)
                    pTable.Fields = newFields
                    outputFC = CType(pTable, IGPValue)

                    ' Packing the edited value into the parameter makes the prepared output schema
                    ' visible to later stages of the dialog.
                    p_gputility.PackGPValue(outputFC, pInputParameter)
                    Continue For
                End If

                If i = 3 Then  ' Coordinate System
                    Dim pVari As IGPVariable = TryCast(p_igpID, IGPVariable)

                    ' The coordinate system may still arrive wrapped in a variable, so it is
                    ' unpacked once more before the cast.
                    If Not pVari Is Nothing Then p_igpID = p_gputility.UnpackGPValue(p_igpID)

                    Dim pSpatRef As IGPSpatialReference = CType(p_igpID, IGPSpatialReference)
                    Dim outspatialRef As ISpatialReference = pSpatRef.SpatialReference

                    If pFeatCls Is Nothing Then Continue For

                    Dim pGeoDataset As IGeoDataset = CType(pFeatCls, IGeoDataset)
                    Dim inSpaRef As ISpatialReference = pGeoDataset.SpatialReference

                    ' A compatible system leaves the InternalValidate message for this position as
                    ' it was. Otherwise it is replaced with a warning, which informs the user but
                    ' does not stop the tool from running.
                    If ETShared.cSpatialReference.isCompatible(inSpaRef, outspatialRef) Then Continue For
                    pGPMessages.ReplaceWarning(i, "Coordinate system of the polyline feature class is different from the output coordinate system, Projection is to be implemented")
                End If
            Next
            Return pGPMessages
        Catch
            ' Any exception becomes a single error built from the VB Err description. It is added
            ' to whatever messages were gathered before the failure.
            Dim msg As String = "Validate Failed: " & Err.Description & "."
            pGPMessages.AddError(2, msg)
            Return pGPMessages
        End Try
    End Function

    ''' <summary>
    ''' Runs the tool. It reads the four parameters by position, applies the overwrite setting,
    ''' picks the output spatial reference and calls StationPoints, reporting every failure through
    ''' message rather than throwing.
    ''' </summary>
    Public Sub Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute

        Dim interval As Double
        Dim outSpatialReference As ISpatialReference = Nothing
        Dim inFeatCls As IFeatureClass = Nothing
        Dim outFeatCls As IFeatureClass
        Dim igpCS As IGPSpatialReference
        Dim pGPParameter As IGPParameter

        Dim outString As String
        Dim inputString As String
        Dim pCreateDotMap As IGeoDataset
        Dim pSpatReference As ISpatialReference

        Try
            ' Create new core
            p_ETGW = New etgw_100_92.ETGW_Core
            ' Runtime values replace any cached definitions; Finally clears them again on every
            ' exit.
            p_iarParameters = paramvalues

            pGPParameter = p_iarParameters.Element(0)     ' input polyline feature class
            p_igpID = pGPParameter.Value
            ' A value may come wrapped in an IGPVariable; unpacking yields the underlying value,
            ' otherwise the value is used as is. The same step repeats for each parameter below.
            If TypeOf p_igpID Is ESRI.ArcGIS.Geodatabase.IGPVariable Then p_igpID = p_gputility.UnpackGPValue(p_igpID)
            Dim pQueryFilter As IQueryFilter = Nothing
            ' DecodeFeatureLayer fills inFeatCls through its reference argument; the query filter
            ' it returns is not used afterwards.
            p_gputility.DecodeFeatureLayer(p_igpID, inFeatCls, pQueryFilter)

            pGPParameter = p_iarParameters.Element(1)         ' output point feature class
            p_igpID = pGPParameter.Value
            If TypeOf p_igpID Is ESRI.ArcGIS.Geodatabase.IGPVariable Then p_igpID = p_gputility.UnpackGPValue(p_igpID)
            ' The text form of the output is both the path given to StationPoints and the name
            ' shown in messages.
            outString = p_igpID.GetAsText

            ' Overwrite output test
            Dim pGPSettings As IGeoProcessorSettings
            pGPSettings = CType(envMgr, IGeoProcessorSettings)
            ' If the output exists and overwrite is on, it is deleted after a warning. If
            ' overwrite is off, an error is added and Execute returns before any work is done.
            If p_gputility.Exists(p_igpID) Then
                If pGPSettings.OverwriteOutput = True Then
                    message.AddWarning(outString & " already exists: it will be overwritten.")
                    p_gputility.Delete(p_igpID)
                Else
                    message.AddError(1, outString & " already exists. Tool failed." & _
                    "  Overwrite the output dataset or change the name of the output dataset.")
                    Exit Sub
                End If
            End If

            pGPParameter = p_iarParameters.Element(2)    ' interval
            p_igpID = pGPParameter.Value
            If TypeOf p_igpID Is ESRI.ArcGIS.Geodatabase.IGPVariable Then p_igpID = p_gputility.UnpackGPValue(p_igpID)
            ' CDbl parses the text with the current culture; for example, "25" gives an interval
            ' of 25.0, and non-numeric text throws into the Catch below.
            interval = CDbl(p_igpID.GetAsText)

            pGPParameter = p_iarParameters.Element(3)    ' optional coordinate system
            p_igpID = pGPParameter.Value
            If TypeOf p_igpID Is ESRI.ArcGIS.Geodatabase.IGPVariable Then p_igpID = p_gputility.UnpackGPValue(p_igpID)

            pCreateDotMap = CType(inFeatCls, IGeoDataset)
            ' The input's spatial reference is the default, and it is also the fallback for an
            ' unusable request.
            pSpatReference = pCreateDotMap.SpatialReference
            ' Three outcomes: empty leaves the input reference; a compatible choice keeps the
            ' chosen reference; an incompatible choice warns and falls back to the input
            ' reference. So only a compatible requested system ever reaches StationPoints.
            If p_igpID.IsEmpty = False Then
                igpCS = CType(p_igpID, IGPSpatialReference)
                outSpatialReference = igpCS.SpatialReference
                If ETShared.cSpatialReference.isCompatible(pSpatReference, outSpatialReference) = False Then
                    message.AddWarning("Output Coordinate System is different from the input spatial reference system: projection is to be used")
                    outSpatialReference = pSpatReference
                End If
            Else
                outSpatialReference = pSpatReference
            End If

            ' inputString starts empty, and whatever text it holds after StationPoints returns is
            ' appended to the failure message.
            inputString = String.Empty
            outFeatCls = p_ETGW.StationPoints(inFeatCls, outString, interval, True, outSpatialReference, inputString)
            ' Only a Nothing result is treated as failure; a returned feature class is not used
            ' further here.
            If outFeatCls Is Nothing Then
                message.AddError(2, "Creating Waypoint Feature Class Unsuccessful" & inputString)
                Exit Sub
            End If

        Catch
            ' Any exception, including a failed interval conversion or a failed cast of the
            ' inputs, is reported as an error with the Err description instead of propagating.
            message.AddError(2, "Execute Failed" & Err.Description)
        Finally
            ' Runs on every exit path, including the early Exit Sub returns, so a later Validate
            ' reloads the definitions from ParameterInfo.
            p_iarParameters = Nothing
        End Try

    End Sub
End Class
End Namespace
