' Defines a geoprocessing tool that takes a polygon feature layer and an optional precision, and
' hands the polygon characteristics work to ETGW_Core. ParameterInfo builds three parameters in a
' fixed order: the required polygon layer, a precision, and a derived output feature class.
' Validate runs the standard checks first. It then copies the input's table description into the
' output parameter with four Double fields added, so later tools see the extended schema. Execute
' unpacks the layer and the precision, calls PolygonCharacteristicsSameFC on the input feature
' class, and reports any failure through the message object. IsLicensed gates the tool through
' ETGW_Core.
Imports etgw_100_92

Namespace RaldeLia
Public Class LORBEVANPolygonCharacteristics : Implements ESRI.ArcGIS.Geoprocessing.IGPFunction

    ''' <summary>
    ''' Scratch holder for the unpacked value of the parameter being handled. Validate and Execute
    ''' each overwrite it before reading it, so it carries nothing useful between calls.
    ''' </summary>
    Dim pValueIn As ESRI.ArcGIS.Geodatabase.IGPValue
    ''' <summary>
    ''' Parameter definitions cached by Validate on its first run. Execute declares a local with the
    ''' same name and never touches this field.
    ''' </summary>
    Dim pEParamArr As ESRI.ArcGIS.esriSystem.IArray
    Dim pGPUtiliti As New ESRI.ArcGIS.Geoprocessing.GPUtilities
    ''' <summary>
    ''' Replaced with a new ETGW_Core in IsLicensed and again at the start of Execute.
    ''' </summary>
    Dim pETGWCore As ETGW_Core

    Public ReadOnly Property DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            Return "ET GP Y Polygon Characteristics"
        End Get
    End Property

    Public ReadOnly Property FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            ' The name object comes from Processing_Torbi with a fixed argument. CType throws at
            ' run time if the returned object does not implement IName.
            Return CType(Processing_Torbi(89), ESRI.ArcGIS.esriSystem.IName)
        End Get
    End Property

    Public ReadOnly Property HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            Return 6130
        End Get
    End Property

    Public ReadOnly Property HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            ' The help file is looked up in the directory of the running application.
            Return My.Application.Info.DirectoryPath & "\GpHelp.chm"
        End Get
    End Property

    Public ReadOnly Property MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            Return "ET Geo Wizards.xml"
        End Get
    End Property

    Public ReadOnly Property Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            Return "GP Y Polygon Characteristics"
        End Get
    End Property

    Public ReadOnly Property DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            Return Nothing
        End Get
    End Property

    Public Function GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
        Return Nothing
    End Function

    Public Function IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        pETGWCore = New ETGW_Core
        ' A new core object is created on every call, and the tool counts as licensed only when
        ' ET_Torbi returns exactly 101 for the fixed argument.
        If pETGWCore.ET_Torbi(552988) = 101 Then
            Return True
        Else
            Return False
        End If
    End Function

    Public ReadOnly Property ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            Try
                ' The order of Add calls fixes the indexes that Validate and Execute read: 0 is
                ' the input layer, 1 is the precision and 2 is the output.
                Dim pParamArr As ESRI.ArcGIS.esriSystem.IArray = New ESRI.ArcGIS.esriSystem.Array
                Dim pPolyFC As ESRI.ArcGIS.Geoprocessing.IGPFeatureClassDomain
                Dim pEParam As ESRI.ArcGIS.Geoprocessing.IGPParameterEdit = New ESRI.ArcGIS.Geoprocessing.GPParameter
                pPolyFC = New ESRI.ArcGIS.Geoprocessing.GPFeatureClassDomain
                ' The domain admits only polygon layers, so the standard validation rejects layers
                ' of other geometry types.
                pPolyFC.AddType(ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPolygon)
                pEParam.DataType = New ESRI.ArcGIS.Geoprocessing.GPFeatureLayerType
                pEParam.Domain = pPolyFC
                pEParam.Value = New ESRI.ArcGIS.Geoprocessing.GPFeatureLayer
                pEParam.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                pEParam.DisplayName = "Input Polygon Feature Layer"
                pEParam.Name = "Input_Polygon_Feature_Layer"
                pEParam.Enabled = True
                pEParam.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeRequired
                pParamArr.Add(pEParam)

                pEParam = New ESRI.ArcGIS.Geoprocessing.GPParameter
                pEParam.DataType = New ESRI.ArcGIS.Geoprocessing.GPLongType
                pEParam.Value = New ESRI.ArcGIS.Geoprocessing.GPLong
                pEParam.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                pEParam.DisplayName = "Precision"
                pEParam.Enabled = True
                pEParam.Name = "Precision"
                ' Optional; when it is left blank, Execute substitutes 2.
                pEParam.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeOptional
                Dim pNumDomain As ESRI.ArcGIS.Geoprocessing.IGPNumericDomain = New ESRI.ArcGIS.Geoprocessing.GPNumericDomain
                pNumDomain.AllowEmpty = False
                pNumDomain.LowLimit = 0
                pNumDomain.LowLimitInclusive = True
                ' Together with the inclusive low limit of 0, this accepts values from 0 through
                ' 8, both ends included.
                pNumDomain.SetHighLimit(True, 8)
                pEParam.Domain = pNumDomain
                pParamArr.Add(pEParam)

                pEParam = New ESRI.ArcGIS.Geoprocessing.GPParameter
                pEParam.DataType = New ESRI.ArcGIS.Geodatabase.DEFeatureClassType
                pEParam.Value = New ESRI.ArcGIS.Geodatabase.DEFeatureClass
                pEParam.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionOutput
                pEParam.DisplayName = "Output_Feature_Class"
                pEParam.Name = "Output_Feature_Class"
                pEParam.Enabled = True
                ' Derived, so the user never supplies it; Validate fills its value from the input
                ' schema.
                pEParam.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeDerived
                pParamArr.Add(pEParam)

                Return pParamArr

            Catch
                ' Any failure while building the parameters yields Nothing instead of a partly
                ' filled array.
                Return Nothing
            End Try
        End Get
    End Property

    Public Function Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate

        Dim pPolygonFC As ESRI.ArcGIS.Geodatabase.IFeatureClass = Nothing
        Dim pTableFC As ESRI.ArcGIS.Geodatabase.IFeatureClass = Nothing

        Dim pGPMessages As ESRI.ArcGIS.Geodatabase.IGPMessages = New ESRI.ArcGIS.Geodatabase.GPMessages
        Try
            Dim pEParam As ESRI.ArcGIS.Geoprocessing.IGPParameter
            Dim pValue As ESRI.ArcGIS.Geoprocessing.IGPParameter

            ' The parameter definitions are built once and kept.
            If pEParamArr Is Nothing Then
                pEParamArr = Me.ParameterInfo
            End If

            ' The standard checks run first. The returned messages are indexed like the
            ' parameters, so GetMessage(i) below pairs with parameter i.
            pGPMessages = pGPUtiliti.InternalValidate(pEParamArr, paramvalues, updateValues, True, envMgr) 'check user input against the defined parameters array

            'Additional Checking Code
            For i As Integer = 0 To pEParamArr.Count - 1

                pEParam = pEParamArr.Element(i)
                pValue = paramvalues.Element(i)
                ' A parameter may hold a variable, so it is unpacked to its underlying value
                ' before the empty test and the decoding.
                pValueIn = pGPUtiliti.UnpackGPValue(pValue)
                Dim pGPMessage As ESRI.ArcGIS.Geodatabase.IGPMessage = pGPMessages.GetMessage(i)

                ' Empty parameters get no extra checks, and cases 1 and 2 below add nothing
                ' either.
                If pValueIn.IsEmpty = True Then
                Else
                    Select Case i
                        Case 0
                            If pGPUtiliti.Exists(pValueIn) Then
                                Dim InputName As String = pValueIn.GetAsText
                                ' Only text containing a backslash, as a path does, is passed
                                ' through ReverseString and written back into the value before the
                                ' layer is decoded.
                                If InputName.Contains("\") Then
                                    InputName = NorlaTro2.Module1.ReverseString(InputName)
                                    pValueIn.SetAsText(InputName)
                                End If
                                pGPUtiliti.DecodeFeatureLayer(pValueIn, pPolygonFC, Nothing)
                            End If

                            Dim pDEFieldName As ESRI.ArcGIS.esriSystem.IClone = pValueIn
                            ' The input value is cloned, so the fields added below change the copy
                            ' that becomes the output and not the description of the user's input.
                            Dim pValueOut As ESRI.ArcGIS.Geodatabase.IGPValue = pDEFieldName.Clone
                            Dim pTable As ESRI.ArcGIS.Geodatabase.IDETable = pGPUtiliti.DecodeDETable(pValueOut)
                            If Not (pTable Is Nothing) Then
                                Dim pTableFields As ESRI.ArcGIS.Geodatabase.IFieldsEdit = pTable.Fields
                                Dim fldsIndx As Long
                                Dim pFldEd As ESRI.ArcGIS.Geodatabase.IFieldEdit

                                ' Each field is added only when FindField returns -1. Validating
                                ' again therefore does not duplicate fields, and an input that
                                ' already has a field of that name keeps its own definition.
                                fldsIndx = pTableFields.FindField("Area_Hectare")
                                If fldsIndx = -1 Then
                                    pFldEd = New ESRI.ArcGIS.Geodatabase.FieldClass
                                    pFldEd.Name = "Area_Hectare"
                                    pFldEd.Type = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeDouble
                                    pTableFields.AddField(pFldEd)
                                End If

                                fldsIndx = pTableFields.FindField("Length_Kilometer")
                                If fldsIndx = -1 Then
                                    pFldEd = New ESRI.ArcGIS.Geodatabase.FieldClass
                                    pFldEd.Name = "Length_Kilometer"
                                    pFldEd.Type = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeDouble
                                    pTableFields.AddField(pFldEd)
                                End If

                                fldsIndx = pTableFields.FindField("Perimeter_Kilometer")
                                If fldsIndx = -1 Then
                                    pFldEd = New ESRI.ArcGIS.Geodatabase.FieldClass
                                    pFldEd.Name = "Perimeter_Kilometer"
                                    pFldEd.Type = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeDouble
                                    pTableFields.AddField(pFldEd)
                                End If

                                fldsIndx = pTableFields.FindField("Coordinates")
                                If fldsIndx = -1 Then
                                    pFldEd = New ESRI.ArcGIS.Geodatabase.FieldClass
                                    pFldEd.Name = "Coordinates"
                                    pFldEd.Type = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeDouble
                                    pTableFields.AddField(pFldEd)
                                End If

                                ' The edited field collection is assigned back to the cloned table
                                ' description before that description is packed.
                                pTable.Fields = pTableFields

                                ' Index 2 is the derived output feature class defined in
                                ' ParameterInfo, and it receives the extended description.
                                Dim pOutParam As ESRI.ArcGIS.Geoprocessing.IGPParameter = paramvalues.Element(2)
                                pGPUtiliti.PackGPValue(pValueOut, pOutParam)
                            End If
                        Case 1
                        Case 2
                    End Select
                End If

            Next

            Return pGPMessages
        Catch
            ' Any exception adds an error that carries Err.Description, and the same messages
            ' object is still returned to the framework.
            pGPMessages.AddError(2, "Cannot validate coordinate system: " & Err.Description & "...")
            Return pGPMessages
        End Try


    End Function

    Public Sub Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute

        Dim pFCIn As ESRI.ArcGIS.Geodatabase.IFeatureClass = Nothing


        Try

            pETGWCore = New ETGW_Core
            ' This local hides the field of the same name and is simply the array of incoming
            ' values.
            Dim pEParamArr As ESRI.ArcGIS.esriSystem.IArray = paramvalues
            Dim pGPParam As ESRI.ArcGIS.Geoprocessing.IGPParameter

            'Open FC IN
            '----------------------------------------------------------
            pGPParam = pEParamArr.Element(0)
            pValueIn = pGPParam.Value
            ' The input may be a model variable, so it is unpacked to its value before the layer
            ' is decoded into pFCIn.
            Dim pVar As ESRI.ArcGIS.Geodatabase.IGPVariable = TryCast(pValueIn, ESRI.ArcGIS.Geodatabase.IGPVariable)
            If Not (pVar Is Nothing) Then
                pValueIn = pGPUtiliti.UnpackGPValue(pValueIn)
            End If
            pGPUtiliti.DecodeFeatureLayer(pValueIn, pFCIn, Nothing)

            Dim Precision As Integer
            Dim Sys As String

            pGPParam = pEParamArr.Element(1)
            pValueIn = pGPParam.Value
            If TypeOf pValueIn Is ESRI.ArcGIS.Geodatabase.IGPVariable Then
                pValueIn = pGPUtiliti.UnpackGPValue(pValueIn)
            End If
            ' Blank precision falls back to 2. Otherwise the text is converted implicitly, so "3"
            ' gives 3, which is then narrowed to Short for the core call.
            If Len(pValueIn.GetAsText) = 0 Then
                Precision = 2
            Else : Precision = pValueIn.GetAsText
            End If

            ' Sys starts empty and is appended to the error text when processing returns False.
            Sys = ""

            ' The core is given the input feature class itself, and Execute never reads parameter
            ' 2.
            If pETGWCore.PolygonCharacteristicsSameFC(pFCIn, CShort(Precision), Sys) = False Then
                message.AddError(2, "Unable to process FC : " & Sys)
                Exit Sub
            End If


        Catch
            ' Exceptions are turned into an error message rather than rethrown, so Execute always
            ' returns normally to its caller.
            message.AddError(2, "Cannot execute: " & Err.Description)
            Exit Sub
        End Try


    End Sub
End Class
End Namespace
