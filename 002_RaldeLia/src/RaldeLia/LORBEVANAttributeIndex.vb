' Registers a geoprocessing tool that adds an attribute index to the feature class behind a chosen
' layer, using a field name and two optional flags for uniqueness and ascending order.
' ParameterInfo defines five parameters in a fixed order, and both Validate and Execute reach them
' by the hard-coded positions 0 to 4, so those positions must stay in step. Validate caches the
' parameter definitions, resolves the layer, fills the derived output from a clone of the input
' and then checks the chosen field. Execute unpacks the same values and hands them to an ETGW_Core
' instance, which does the indexing and reports success and a message text.
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.Geodatabase
Imports System.Windows.Forms
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geometry


Namespace RaldeLia
Public Class LORBEVANAttributeIndex


    Implements ESRI.ArcGIS.Geoprocessing.IGPFunction


    ''' <summary>
    ''' Scratch holder reused for whichever parameter value is being examined in Validate and
    ''' Execute; it does not keep the input layer between steps.
    ''' </summary>
    Private _InputFClass As IGPValue
    ''' <summary>
    ''' Parameter definitions cached on the first Validate call and reused on later calls.
    ''' </summary>
    Private _paraValues As IArray
    Private GPUtils As GPUtilities = New GPUtilitiesClass

    Private ETGW As etgw_100_92.ETGW_Core


#Region "IGPFunction Member"

    Private ReadOnly Property IGPFunction_DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            Return "LORBEVANAttributeIndex"
        End Get
    End Property

    Private ReadOnly Property IGPFunction_FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            Return CType(GPFunctionNames.CreateFunctionName(31), IName)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            Return 2050
        End Get
    End Property

    Private ReadOnly Property IGPFunction_HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            ' The help file is looked up in the directory the application runs from.
            Return My.Application.Info.DirectoryPath & "\NorlaTros.chm"
        End Get
    End Property

    Private ReadOnly Property IGPFunction_MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            Return "LORBEVANAttributeIndizes.xml"
        End Get
    End Property

    Private ReadOnly Property IGPFunction_Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            Return "LORBEVANAttributeIndex"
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
        Return True
    End Function

    Private ReadOnly Property IGPFunction_ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get

            Dim uid As New UID

            ' On any exception the property returns Nothing instead of a parameter array.
            Try
                uid.Value = "{FBF8C3FB-0480-11D2-8D21-080009EE4E51}"


                ' Parameters are added in the order layer, field, unique flag, ascending flag,
                ' output; Validate and Execute index them by this order.
                Dim parameterArray As IArray = New ArrayClass()

                Dim parameter As IGPParameterEdit = New GPParameterClass

                parameter.DataType = New GPFeatureLayerTypeClass
                parameter.Value = New GPFeatureLayerClass
                parameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                parameter.DisplayName = "Input feature layer"
                parameter.Name = "Input_Feature_Layer_Name"
                parameter.Enabled = True
                parameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                parameterArray.Add(parameter)

                ' Field parameter at position 1; the dependency on the layer parameter's name ties
                ' its field choices to the selected layer, so that name must match the one set for
                ' position 0.
                parameter = New GPParameterClass
                parameter.DataType = New FieldTypeClass
                parameter.Value = New FieldClass
                parameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                parameter.DisplayName = "Attribute field"
                parameter.Enabled = True
                parameter.AddDependency("Input_Feature_Layer_Name")
                parameter.Name = "Attribute_field"
                parameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                parameter.ControlCLSID = uid
                parameterArray.Add(parameter)

                parameter = New GPParameterClass
                parameter.DataType = New GPBooleanTypeClass
                parameter.Value = New GPBooleanClass
                parameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                parameter.DisplayName = "Unique Index"
                parameter.Enabled = True
                parameter.Name = "Unique_Index"
                parameter.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                parameterArray.Add(parameter)

                parameter = New GPParameterClass
                parameter.DataType = New GPBooleanTypeClass
                parameter.Value = New GPBooleanClass
                parameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                parameter.DisplayName = "Sorted ascending"
                parameter.Enabled = True
                parameter.Name = "Sorted_ascending"
                parameter.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                parameterArray.Add(parameter)


                ' Derived output at position 4; it is not entered by the user but filled in by
                ' Validate from a clone of the input layer value.
                parameter = New GPParameterClass
                parameter.DataType = New DEFeatureClassTypeClass
                parameter.Value = New DEFeatureClassClass
                parameter.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                parameter.DisplayName = "Output Feature Class"
                parameter.Enabled = True
                parameter.Name = "Feature_class"
                parameter.ParameterType = esriGPParameterType.esriGPParameterTypeDerived
                parameterArray.Add(parameter)


                Return parameterArray

            Catch ex As Exception
                Return Nothing
            End Try
        End Get
    End Property

    Private Function IGPFunction_Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate

        Dim i As Integer

        Dim iFeatureClass As IFeatureClass = Nothing
        Dim pError As IGPMessage
        Dim pGPMessages As IGPMessages = New GPMessagesClass
        Dim pGPParam, pGPval As IGPParameter
        Dim Ausgabepfad As String = String.Empty

        Dim pval As IGPMessage
        Dim ipCloneable As IClone
        Dim test As IGPValue
        Dim pDETABLE As IDETable
        Dim pOutParam As IGPParameter
        Dim iFields As Integer
        Dim pField As IField


        Try

            If _paraValues Is Nothing Then
                _paraValues = IGPFunction_ParameterInfo
            End If

            ' InternalValidate performs the standard checks, and the resulting messages are read
            ' and replaced by the same index as the parameters below.
            pGPMessages = GPUtils.InternalValidate(_paraValues, paramvalues, updateValues, True, envMgr)

            For i = 0 To _paraValues.Count - 1

                pGPParam = _paraValues.Element(i)
                pGPval = paramvalues.Element(i)

                ' Variables are unpacked to their underlying value before any check.
                _InputFClass = GPUtils.UnpackGPValue(pGPval)

                pError = pGPMessages.GetMessage(i)

                If Not _InputFClass.IsEmpty Then

                    Select Case i

                        Case 0

                            ' A layer that does not exist is left to the standard messages and
                            ' gets no further checks.
                            If Not GPUtils.Exists(_InputFClass) Then Exit Select

                            Dim ETVal As String

                            ETVal = _InputFClass.GetAsText

                            ' Semicolons in the layer text are turned into commas and written
                            ' back, e.g. "a;b" becomes "a,b".
                            If ETVal.Contains(";") = True Then
                                ETVal = ETVal.Replace(";", ",")
                                pval = _InputFClass.SetAsText(ETVal)
                            End If

                            Dim IQFilter As IQueryFilter = Nothing
                            ' Fills iFeatureClass by reference; case 1 depends on this because the
                            ' loop visits position 0 before position 1.
                            GPUtils.DecodeFeatureLayer(_InputFClass, iFeatureClass, IQFilter)

                            ' The output parameter receives a clone, so it does not share the
                            ' input's value object.
                            ipCloneable = _InputFClass
                            test = ipCloneable.Clone

                            pDETABLE = GPUtils.DecodeDETable(test)

                            ' If the value cannot be read as a table, the output parameter is left
                            ' unchanged.
                            If pDETABLE Is Nothing Then Exit Select

                            pOutParam = paramvalues.Element(4)
                            GPUtils.PackGPValue(test, pOutParam)


                        Case 1

                            Ausgabepfad = _InputFClass.GetAsText

                            ' When no feature class was resolved at position 0, the field checks
                            ' are skipped.
                            If iFeatureClass Is Nothing Then Exit Select

                            iFields = iFeatureClass.Fields.FindField(Ausgabepfad)

                            ' FindField returns -1 when the name is not in the field collection,
                            ' including when nothing has been chosen yet.
                            If iFields = -1 Then
                                ' Replaces this parameter's message with an error, so the tool
                                ' cannot run until a valid field is chosen.
                                pGPMessages.ReplaceError(i, 2, "Feld entweder nicht vorhanden oder nicht ausgewählt.")
                                Exit Select
                            End If

                            pField = iFeatureClass.Fields.Field(iFields)

                            If pField.Type = esriFieldType.esriFieldTypeGeometry Then
                                pGPMessages.ReplaceError(i, 2, "Geometry Feld wählen.")
                                Exit Select
                            End If

                            ' Only lengths above 80 are flagged; a field of length 80 passes, one
                            ' of length 100 gets an error.
                            If pField.Length > 80 Then
                                pGPMessages.ReplaceError(i, 2, "String zu lang.")
                            End If

                        ' The flags and the output get no checks beyond the standard validation.
                        Case 2, 3

                        Case 4

                    End Select
                End If

            Next


            Return pGPMessages
        Catch
            ' Any exception during validation adds one error with its description, returned
            ' together with the messages gathered so far.
            pGPMessages.AddError(2, "Fehler in Validate: " & Err.Description & "!!")
            Return pGPMessages
        End Try


    End Function

    Private Sub IGPFunction_Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute

        Dim geschäft As Boolean

        Dim boo_unique As Boolean
        Dim boo_ascending As Boolean
        Dim Feature As IGPBoolean

        Dim pInputClass As IFeatureClass = Nothing

        Dim Index_Column As String

        Try
            ' A new core object is created on every run.
            ETGW = New etgw_100_92.ETGW_CoreClass

            ' This local variable refers to the values passed in, not to the cached definitions in
            ' the field of the same name.
            Dim _paraValues As IArray = paramvalues

            Dim pGPparam As IGPParameter = _paraValues.Element(0)

            _InputFClass = pGPparam.Value

            ' Each parameter value may arrive as a variable; it is unpacked to the underlying
            ' value before use, and the same pattern is repeated for positions 1 to 3.
            Dim var As IGPVariable = TryCast(_InputFClass, IGPVariable)
            If Not var Is Nothing Then

                _InputFClass = GPUtils.UnpackGPValue(_InputFClass)

            End If

            Dim pQueryFilter As IQueryFilter = Nothing
            ' Resolves the layer into its feature class, which is the object that receives the
            ' index.
            GPUtils.DecodeFeatureLayer(_InputFClass, pInputClass, pQueryFilter)

            pGPparam = _paraValues.Element(1)
            _InputFClass = pGPparam.Value
            var = TryCast(_InputFClass, IGPVariable)

            If Not var Is Nothing Then

                _InputFClass = GPUtils.UnpackGPValue(_InputFClass)

            End If

            ' The field is passed to the core object by its name in text form.
            Index_Column = _InputFClass.GetAsText



            pGPparam = _paraValues.Element(2)
            _InputFClass = pGPparam.Value
            var = TryCast(_InputFClass, IGPVariable)


            If Not var Is Nothing Then

                _InputFClass = GPUtils.UnpackGPValue(_InputFClass)

            End If

            ' The flag parameters are read as Boolean values through IGPBoolean.
            Feature = _InputFClass
            boo_unique = Feature.Value

            pGPparam = _paraValues.Element(3)
            _InputFClass = pGPparam.Value
            var = TryCast(_InputFClass, IGPVariable)

            If Not var Is Nothing Then

                _InputFClass = GPUtils.UnpackGPValue(_InputFClass)

            End If

            Feature = _InputFClass
            boo_ascending = Feature.Value

            Dim Ausgabewert As String = String.Empty


            ' The core call returns whether it succeeded and writes its message text into
            ' Ausgabewert.
            geschäft = ETGW.AddAttributeIndex(pInputClass, Index_Column, boo_unique, boo_ascending, Ausgabewert)


            If geschäft = False Then

                ' On failure the core message is added after a carriage return, so it appears on
                ' its own line under the tool's error text.
                message.AddError(2, "Fehler in: LORBEVANAttributeIndizes..." & Chr(13) & Ausgabewert)

                Exit Sub

            End If


        Catch
            ' Exceptions while unpacking parameters or calling the core object are reported as a
            ' single error that carries the exception description.
            message.AddError(2, "Fehler in ex LORBEVANAttributeIndizes..." & Err.Description)
        End Try
    End Sub

#End Region


End Class
End Namespace
