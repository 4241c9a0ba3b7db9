' Defines a geoprocessing tool that takes a polyline feature layer and writes a new feature class
' through the Renode call of an etgw_100_92.ETGW_Core object. ParameterInfo declares the two
' parameters by position: index 0 is the input and index 1 is the output. Validate and Execute
' both read the parameters by those indexes. Validate runs the framework's default checks, trims
' the paths, and pre-packs an output schema so later steps see the output's shape and fields.
' Execute decodes both parameters, applies the overwrite setting, and then calls Renode. The two
' methods share the parameterInfoArray and inOutValue fields, so a call to either one overwrites
' what the other left in them.
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Geometry

Namespace RaldeLia
''' <summary>
''' Summary description for LORBEVANRenode.
''' </summary>
Public Class LORBEVANRenode
    Implements ESRI.ArcGIS.Geoprocessing.IGPFunction
#Region "private variables"
    ''' <summary>
    ''' Working value shared by Validate and Execute; each parameter step overwrites it, so it holds
    ''' nothing between calls that later code relies on.
    ''' </summary>
    Private inOutValue As IGPValue
    ''' <summary>
    ''' Validate fills this lazily from ParameterInfo when it is Nothing. Execute points it at the
    ''' runtime values and resets it to Nothing in its Finally block, so the next Validate rebuilds
    ''' it.
    ''' </summary>
    Private parameterInfoArray As IArray
    ''' <summary>
    ''' Created once per tool instance and used by both Validate and Execute for unpacking,
    ''' decoding, existence checks and deletion.
    ''' </summary>
    Private m_gpUtilities As GPUtilities = New GPUtilitiesClass()
    ''' <summary>
    ''' Replaced with a new core object on each IsLicensed and Execute call.
    ''' </summary>
    Dim pETGWCore As etgw_100_92.ETGW_Core
#End Region
#Region "IGPFunction Members"

    Private ReadOnly Property DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            Return ET.nameret(22276)
        End Get
    End Property

    Private ReadOnly Property FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            Return ETFunctions.GetFullName(56)

        End Get

    End Property

    Private ReadOnly Property HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            Return 4070
        End Get
    End Property

    Private ReadOnly Property HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            Return My.Application.Info.DirectoryPath & ET.nameret(46447)
        End Get
    End Property

    Private ReadOnly Property MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            Return ET.nameret(103948)
        End Get
    End Property

    Private ReadOnly Property Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            Return ET.nameret(3865)
        End Get
    End Property

    Private ReadOnly Property DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            Return Nothing
        End Get
    End Property

    Private Function GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
        ' No custom renderer is supplied for any parameter.
        Return Nothing
    End Function

    Private Function IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed

        ' A fresh core object is made here, replacing any one left from an earlier call.
        pETGWCore = New etgw_100_92.ETGW_Core
        ' The check passes only when ET_Torbi returns exactly 101 for this fixed argument; any
        ' other result reports the tool as unlicensed.
        If pETGWCore.ET_Torbi(552988) = 101 Then
            Return True
        Else
            Return False
        End If

    End Function

    ' This function is not called from ArcMap dynamically.  The GP UI calls this when it
    ' requires a Parameter object, typically when it generates a Dialog Box.
    ' This is where you set:
    ' 1. data type - data types supported are listed in the .Net help documentation on 
    '    the esriGeoprocessing.GPDataType enumeration
    ' 2. parameter type
    ' 3. other options
    Private ReadOnly Property ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            Try
                ' The order of the Add calls fixes the parameter indexes that Validate and Execute
                ' use, so reordering them would swap input and output in both methods.
                Dim pArray As IArray = New ArrayClass()

                'Param 0: Input Feature Layer
                Dim pInFeatureClassPrm As IGPParameterEdit = New ESRI.ArcGIS.Geoprocessing.GPParameterClass
                ' The domain accepts polyline feature classes only, so layers of other geometry
                ' types fail the default validation.
                Dim pFDom As IGPFeatureClassDomain = New ESRI.ArcGIS.Geoprocessing.GPFeatureClassDomainClass
                pFDom.AddType(esriGeometryType.esriGeometryPolyline)
                pInFeatureClassPrm.DataType = New ESRI.ArcGIS.Geoprocessing.GPFeatureLayerType
                pInFeatureClassPrm.Domain = pFDom
                ' An empty feature layer value is set so the parameter starts with a typed but
                ' unset value.
                pInFeatureClassPrm.Value = New ESRI.ArcGIS.Geoprocessing.GPFeatureLayer
                pInFeatureClassPrm.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pInFeatureClassPrm.DisplayName = ET.nameret(67215)
                pInFeatureClassPrm.Name = ET.nameret(67242)
                pInFeatureClassPrm.Enabled = True
                pInFeatureClassPrm.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pArray.Add(pInFeatureClassPrm)

                'Param 1: Output Feature class
                Dim pOutFeatureClassPrm As IGPParameterEdit = New ESRI.ArcGIS.Geoprocessing.GPParameterClass
                pOutFeatureClassPrm.DataType = New ESRI.ArcGIS.Geodatabase.DEFeatureClassType
                ' The output starts as an empty DEFeatureClass; Validate later replaces it with a
                ' clone that has a point shape and its own field list.
                pOutFeatureClassPrm.Value = New ESRI.ArcGIS.Geodatabase.DEFeatureClass
                pOutFeatureClassPrm.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                pOutFeatureClassPrm.DisplayName = ET.nameret(103979)
                pOutFeatureClassPrm.Enabled = True
                pOutFeatureClassPrm.Name = ET.nameret(104018)
                pOutFeatureClassPrm.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pArray.Add(pOutFeatureClassPrm)

                Return pArray
            Catch ex As Exception

                ' Any failure while building the parameters yields Nothing; Validate's Count call
                ' then throws, and its Catch block turns that into an error message.
                Return Nothing
            End Try
        End Get
    End Property

    Private Function Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate

        ' This method will be called as a validation step for the function
        ' It provides a way for geoprocessing tasks to indicate both warning and informative messages
        '         ' Get the messages returned by this method are created from the parameter information returned be the 'GetParameterInfo' method
        ' Get the array of messages from the utilities object that is created from the parameter info
        ' call the utilities objects default validation functionality

        Dim intIndex As Integer
        Dim tmpParamval As IGPParameter
        Dim pFeatureParamVar As IGPParameter
        Dim paramVar As IGPParameter
        Dim inOrigFieldsName, inOrigFields, tmpInputfile As String
        Dim retval As IGPMessage
        Dim returnMessages As IGPMessages = New GPMessagesClass()
        Try
            ' The array is built only once and then reused across validations, until Execute
            ' clears it.
            If parameterInfoArray Is Nothing Then parameterInfoArray = Me.ParameterInfo
            ' Get the messages returned by this method are created from the parameter information returned be the 'GetParameterInfo' method
            ' Get the array of messages from the utilities object that is created from the parameter info
            ' call the utilities objects default validation functionality
            returnMessages = m_gpUtilities.InternalValidate(parameterInfoArray, paramvalues, updateValues, True, envMgr)
            ' The loop walks the declared parameters and reads paramvalues at the same index, so
            ' both arrays must keep the same order.
            For intIndex = 0 To parameterInfoArray.Count - 1
                tmpParamval = CType(parameterInfoArray.Element(intIndex), IGPParameter)
                paramVar = CType(paramvalues.Element(intIndex), IGPParameter)
                ' The value is unpacked first so a model variable is read as its underlying value
                ' rather than as the variable.
                inOutValue = m_gpUtilities.UnpackGPValue(paramVar)
                retval = returnMessages.GetMessage(intIndex)
                ' An empty value is left to the default validation
                If (inOutValue.IsEmpty() = True) Then
                    ' An empty value is left to the default validation.
                    Continue For
                Else
                    If intIndex = 0 Then
                        ' The trimming runs only for an existing input whose text contains the
                        ' looked-up string. The trimmed text is written back into the same value,
                        ' so later steps see the shortened path.
                        If (m_gpUtilities.Exists(inOutValue) = True) Then
                            tmpInputfile = inOutValue.GetAsText
                            If tmpInputfile.Contains(ET.nameret(41678)) = True Then
                                tmpInputfile = ETUtilities.RemovesLastFolderSeparator(tmpInputfile)
                                retval = inOutValue.SetAsText(tmpInputfile)
                            End If

                        End If
                    ElseIf intIndex = 1 Then
                        ' The output path is trimmed the same way as the input, but only in a
                        ' local copy used to derive the class name; the parameter's value itself
                        ' is not changed here.
                        inOrigFields = inOutValue.GetAsText
                        If (inOrigFields.Contains(ET.nameret(41678)) = True) Then
                            inOrigFields = ETUtilities.RemovesLastFolderSeparator(inOrigFields)
                        End If
                        inOrigFieldsName = ETUtilities.GetFeatureClassName(inOrigFields)
                        ' An empty derived name skips the whole schema step, leaving the output
                        ' parameter as it was.
                        If (inOrigFieldsName <> String.Empty) Then
                            Dim fldInput, fldInputClone, outFields As IFieldsEdit
                            Dim fldout As IFields
                            Dim fout As IFieldEdit
                            Dim clone As IClone
                            Dim TmpInputFeatureClass, featureClass As IDEFeatureClass
                            pFeatureParamVar = CType(paramvalues.Element(0), IGPParameter)
                            Dim inputFC As IGPValue = m_gpUtilities.UnpackGPValue(pFeatureParamVar)
                            ' The input is read from parameter 0 even while the loop is at index
                            ' 1, so the output schema depends on the input having a decodable
                            ' table.
                            Dim table As IDETable = m_gpUtilities.DecodeDETable(inputFC)
                            ' If the input cannot be decoded as a table, validation ends here with
                            ' the default messages.
                            If table Is Nothing Then Return returnMessages
                            featureClass = CType(table, IDEFeatureClass)
                            fldInput = CType(table.Fields, IFieldsEdit)
                            clone = CType(fldInput, IClone)
                            fldInputClone = CType(clone.Clone, IFieldsEdit)
                            outFields = Nothing
                            fldout = Nothing
                            If inOrigFieldsName = ET.nameret(41110) Then
                                fldout = ETUtilities.clean_fields_n100(CType(fldInputClone, IFields))
                            ElseIf inOrigFieldsName = ET.nameret(41129) Then
                                fldout = ETUtilities.clean_fields_u100(CType(fldInputClone, IFields))
                            Else
                                ' When the derived name matches neither of the two accepted names,
                                ' the output parameter's message is replaced with an error built
                                ' from its display name.
                                returnMessages.ReplaceError(intIndex, 2, tmpParamval.DisplayName & ET.nameret(68409))
                            End If
                            If fldout IsNot Nothing Then
                                fldInputClone = CType(fldout, IFieldsEdit)
                            End If
                            Dim lngAbsID As Long = fldInputClone.FindField(ET.nameret(104057))
                            If lngAbsID = -1 Then
                                fout = New ESRI.ArcGIS.Geodatabase.Field
                                fout.Name = ET.nameret(104057)
                                fout.Type = esriFieldType.esriFieldTypeInteger
                                fldInputClone.AddField(CType(fout, IField))
                            End If
                            lngAbsID = fldInputClone.FindField(ET.nameret(104074))
                            If lngAbsID = -1 Then
                                fout = New ESRI.ArcGIS.Geodatabase.Field
                                fout.Name = ET.nameret(104074)
                                fout.Type = esriFieldType.esriFieldTypeInteger
                                fldInputClone.AddField(CType(fout, IField))
                            End If
                            ' outFields starts empty, so the first FindField always returns -1 and
                            ' the geometry field is always added. The later checks skip a field
                            ' only when its name equals one added earlier.
                            outFields = New FieldsClass()
                            lngAbsID = outFields.FindField(ET.nameret(92235))
                            If lngAbsID = -1 Then
                                fout = New ESRI.ArcGIS.Geodatabase.Field
                                fout.Name = ET.nameret(92235)
                                fout.Type = esriFieldType.esriFieldTypeGeometry
                                outFields.AddField(CType(fout, IField))
                            End If
                            lngAbsID = outFields.FindField(ET.nameret(104091))
                            If lngAbsID = -1 Then
                                fout = New ESRI.ArcGIS.Geodatabase.Field
                                fout.Name = ET.nameret(104091)
                                fout.Type = esriFieldType.esriFieldTypeInteger
                                outFields.AddField(CType(fout, IField))
                            End If
                            lngAbsID = outFields.FindField(ET.nameret(103253))
                            If lngAbsID = -1 Then
                                fout = New ESRI.ArcGIS.Geodatabase.Field
                                fout.Name = ET.nameret(103253)
                                fout.Type = esriFieldType.esriFieldTypeInteger
                                outFields.AddField(CType(fout, IField))
                            End If
                            ' The output value is cloned, so the shape and field changes are made
                            ' on a copy until PackGPValue stores them back into the parameter.
                            clone = CType(inOutValue, IClone)
                            Dim tmpOutputVar As IGPValue = CType(clone.Clone, IGPValue)

                            TmpInputFeatureClass = CType(tmpOutputVar, IDEFeatureClass)
                            ' The output is declared as points, although the input domain allows
                            ' only polylines.
                            TmpInputFeatureClass.ShapeType = esriGeometryType.esriGeometryPoint
                            table = CType(TmpInputFeatureClass, IDETable)
                            ' The output field list is exactly outFields: one geometry field and
                            ' up to two integer fields.
                            table.Fields = outFields
                            tmpOutputVar = CType(table, IGPValue)
                            ' Packing into paramVar writes the new schema into the caller's
                            ' parameter value, so later validation and model steps see the point
                            ' output.
                            m_gpUtilities.PackGPValue(tmpOutputVar, paramVar)
                        End If
                    End If
                End If
            Next
            Return returnMessages
        Catch
            ' Any exception in the loop becomes a single severity-2 error that includes
            ' Err.Description. Messages gathered before the failure stay in the collection.
            returnMessages.AddError(2, ET.nameret(67432) & Err.Description & ET.nameret(67439))
            Return returnMessages
        End Try
    End Function
    ' execution function 
    Private Sub Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute
        Dim inputFeatureClass As IFeatureClass = Nothing
        Dim paramVar As IGPParameter
        Dim outputDataset As String
        Dim geoProcessorSettings As IGeoProcessorSettings
        Dim renodedfc As IFeatureClass
        Try
            ' A new core object is created for each run.
            pETGWCore = New etgw_100_92.ETGW_Core
            ' The runtime values replace the cached parameter info, so Element(0) and Element(1)
            ' below read what the user supplied.
            parameterInfoArray = paramvalues

            ' *****PARAMETER 0 - Input Feature Class
            paramVar = CType(parameterInfoArray.Element(0), IGPParameter)
            inOutValue = paramVar.Value
            ' A model variable is unpacked to its value; a direct value is used as is.
            If TypeOf inOutValue Is IGPVariable Then 'variable
                inOutValue = m_gpUtilities.UnpackGPValue(inOutValue)
            End If

            Dim queryFilter As IQueryFilter = Nothing
            ' DecodeFeatureLayer fills inputFeatureClass and queryFilter through their ByRef
            ' arguments.
            Call Me.m_gpUtilities.DecodeFeatureLayer(inOutValue, inputFeatureClass, queryFilter)
            ' *****PARAMETER 1 - Output  Feature Class
            paramVar = CType(parameterInfoArray.Element(1), IGPParameter)
            inOutValue = paramVar.Value
            If TypeOf inOutValue Is IGPVariable Then 'variable
                inOutValue = m_gpUtilities.UnpackGPValue(inOutValue)
            End If
            ' The output's text form is the dataset path passed to Renode and used in the
            ' messages.
            outputDataset = inOutValue.GetAsText
            geoProcessorSettings = CType(envMgr, IGeoProcessorSettings)
            ' An existing output is deleted with a warning only when the environment allows
            ' overwriting. Otherwise the run stops with an error before Renode is called.
            If m_gpUtilities.Exists(inOutValue) Then
                If geoProcessorSettings.OverwriteOutput Then
                    message.AddWarning(outputDataset & ET.nameret(68571))
                    m_gpUtilities.Delete(inOutValue)
                Else
                    message.AddError(2, outputDataset & ET.nameret(68634))
                    Return
                End If
            End If

            '********Performing renode
            Dim tmpFCName As String = String.Empty
            ' tmpFCName is filled by Renode through its ByRef argument and is used only to build
            ' the failure message.
            renodedfc = pETGWCore.Renode(inputFeatureClass, outputDataset, tmpFCName)
            ' A Nothing result is reported as a severity-2 error naming tmpFCName.
            If renodedfc Is Nothing Then
                message.AddError(2, ET.nameret(94161) & tmpFCName)
                Return
            End If
        Catch 'process function errors 
            ' Any exception becomes a severity-2 error that includes Err.Description.
            message.AddError(2, ET.nameret(94252) & Err.Description)
        Finally
            ' Runs on success, failure and early return alike, so Validate always rebuilds the
            ' parameter info after a run.
            parameterInfoArray = Nothing
        End Try
    End Sub

#End Region
End Class
End Namespace
