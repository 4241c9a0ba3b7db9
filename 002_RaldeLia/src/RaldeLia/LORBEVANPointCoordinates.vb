' Defines a geoprocessing tool that takes a point feature layer and passes it to
' LORBEVAN.Construct_PointCoordList, together with an output file type, a coordinate format and a
' Boolean flag. ParameterInfo fixes five parameters in a set order, and both Validate and Execute
' read them by that index, so the order must stay as it is. Validate caches the parameter
' definitions and lets GPUtilities check the entered values. It then clones the input as the
' derived output and adds coordinate fields that depend on the chosen type. Execute reads
' parameters 0 to 3 through the shared m_FeatureClass field, applies defaults for blank values,
' and reports failures as error messages instead of throwing.
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Geometry


Namespace RaldeLia
''' <summary>
''' Implements IGPFunction so the geoprocessing framework can list, validate and run the tool; the
''' framework gets ParameterInfo and calls Validate before it calls Execute.
''' </summary>
Public Class LORBEVANPointCoordinates
    Implements IGPFunction


    '#########################################################################################################################################
    '      PROPERTIES OF THE CLASS MODULE
    '#########################################################################################################################################
#Region "Properties of the Class LORBEVANPointCoordinates"

    'Properties
    Private m_FeatureClass As IGPValue
    ''' <summary>
    ''' Built from ParameterInfo on the first Validate. Execute leaves it as it is.
    ''' </summary>
    Private m_GPParameters As IArray
    ''' <summary>
    ''' One GPUtilities instance serves every Validate and Execute call on this object, for
    ''' unpacking, decoding and packing parameter values.
    ''' </summary>
    Private m_GPUtilities As GPUtilities = New GPUtilities

    ''' <summary>
    ''' Created anew at the start of each Execute, replacing any instance from an earlier run.
    ''' </summary>
    Private m_ET_GWObj As etgw_100_92.ETGW_Core

#End Region


    '#########################################################################################################################################
    '      CONSTRUCTOR OF THE GP FUNCTION CLASS
    '#########################################################################################################################################

#Region "Constructor of the GP Function Class ""LORBEVANPointCoordinates"""

    ''' <summary>
    ''' OVERLOADED Class Constructor.
    ''' Creates a new instance of the class. 
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        ' Nothing done here
    End Sub

#End Region


    '#########################################################################################################################################
    '      IMPLEMENTATION OF THE INTERFACE "ESRI.ArcGIS.GeoProcessing.IGPFunction"
    '#########################################################################################################################################

#Region "PROPERTIES & METHODS FOR INTERFACE ESRI.ArcGIS.Geoprocessing.IGPFunction"

    ''' <summary>
    ''' Returns the Display Name of the Function.
    ''' </summary>
    ''' <remarks>The display name is shown in the ArcCatalog when the 
    ''' function is loaded.</remarks>
    Private ReadOnly Property IGPFunction_DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            ' The display text comes entirely from the resource strings, so it changes with the
            ' loaded resources, not with this code.
            Return ResourceStringLoader.s18421
        End Get
    End Property

    Private ReadOnly Property IGPFunction_FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            ' Asks the factory for the name object at index 42 and casts it to IName; which tool
            ' that index stands for is decided inside the factory.
            Return CType(LORBEVANFunctionFactory.GetFunctionName(42), ESRI.ArcGIS.esriSystem.IName)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            Return 3050 ' returns the help context ID.
        End Get
    End Property

    Private ReadOnly Property IGPFunction_HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            ' Built by plain concatenation of the application's directory path and a resource
            ' string, so any path separator must come from the resource string itself.
            Return My.Application.Info.DirectoryPath & ResourceStringLoader.s46447
        End Get
    End Property

    Private ReadOnly Property IGPFunction_MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            Return ResourceStringLoader.s77547
        End Get
    End Property

    ''' <summary>
    ''' Returns the Name of the Function.
    ''' </summary>
    ''' <remarks>The name is shown when accessing the function from the command line.</remarks>
    Private ReadOnly Property IGPFunction_Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            Return ResourceStringLoader.s3347
        End Get
    End Property

    Private ReadOnly Property IGPFunction_DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            ' Returning Nothing leaves the framework to show its default dialog for the tool.
            Return Nothing
        End Get
    End Property

    Private Function IGPFunction_GetRenderer(ByVal param As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
        ' No custom renderer is supplied for any parameter.
        Return Nothing
    End Function

    Private Function IGPFunction_IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        ' Reports the tool as licensed in every case; no licence check is made here.
        Return True
    End Function

#End Region


#Region "METHODS which return the PARAMETERS to the Function"

    ''' <summary>
    ''' This property returns the parameters used in the function. 
    ''' </summary>
    ''' <returns>Returns an IArray of IGPParameters.</returns>
    ''' <remarks>The parameters contain values that are easy to work with.  
    ''' For example, if a feature layer is required, the parameter values can be 
    ''' cast to an IFeatureLayer or IGPFeatureLayer.</remarks>
    Private ReadOnly Property IGPFunction_ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get

            ' Any exception while building the parameters makes the property return Nothing
            ' instead of a partly filled array.
            Try
                ' Parameters are added in a fixed order: 0 input points, 1 file type, 2 coordinate
                ' format, 3 flag, 4 derived output. Validate and Execute address them by these
                ' indexes, so inserting one here shifts all later ones.
                Dim paramArr As IArray = New ESRI.ArcGIS.esriSystem.Array
                Dim fcFilter As IGPFeatureClassDomain

                '-------------------------------------------------------------------------------
                ' Input-Feature Class (the table, def. points feature class that shall be exported 
                ' into a text file
                '-------------------------------------------------------------------------------
                Dim param As IGPParameterEdit = New GPParameter()

                ' All we want is point feature class
                fcFilter = New GPFeatureClassDomain
                ' The domain admits point geometry only, so layers of any other geometry type fail
                ' validation.
                fcFilter.AddType(esriGeometryType.esriGeometryPoint)

                param.DataType = New GPFeatureLayerType()
                param.Domain = fcFilter

                ' Value
                param.Value = New GPFeatureLayer()

                param.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                param.DisplayName = ResourceStringLoader.s67215
                param.Name = ResourceStringLoader.s67242
                param.Enabled = True
                param.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                paramArr.Add(param)


                '-------------------------------------------------------------------------------
                ' Output file type
                '-------------------------------------------------------------------------------
                param = New GPParameter()
                param.DataType = New GPStringType()
                param.Value = New GPString()
                param.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                param.DisplayName = ResourceStringLoader.s74928
                param.Enabled = True
                param.Name = ResourceStringLoader.s74953
                param.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                ' Ties this parameter to the input parameter by name, so it is checked again when
                ' the input changes; the name must match the one set on parameter 0.
                param.AddDependency(ResourceStringLoader.s67242)

                'define a new filter and add it to the geoprocessing parameter object
                Dim cvDomain As IGPCodedValueDomain = New GPCodedValueDomain()
                ' Each code uses the same string as value and name; these are the strings Validate
                ' and Execute compare the chosen type against.
                cvDomain.AddStringCode(ResourceStringLoader.s6353, ResourceStringLoader.s6353)
                cvDomain.AddStringCode(ResourceStringLoader.s6491, ResourceStringLoader.s6491)
                cvDomain.AddStringCode(ResourceStringLoader.s77598, ResourceStringLoader.s77598)
                ' An empty code lets the optional type be left blank; Validate and Execute then
                ' both fall back to the first type.
                cvDomain.AddStringCode(String.Empty, String.Empty)
                param.Domain = cvDomain
                paramArr.Add(param)

                '-------------------------------------------------------------------------------
                ' WK Coordinate format
                '-------------------------------------------------------------------------------
                param = New GPParameter()
                param.DataType = New GPDoubleType()
                param.Value = New GPDouble()
                param.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                param.DisplayName = ResourceStringLoader.s77645
                param.Enabled = True
                param.Name = ResourceStringLoader.s77744
                param.ParameterType = esriGPParameterType.esriGPParameterTypeOptional

                ' Limits the format value to the closed range 0 to 8 and rejects blank values,
                ' although Execute still handles an empty text by using 2.
                Dim dDomain As IGPNumericDomain = New GPNumericDomain()
                dDomain.AllowEmpty = False
                dDomain.LowLimit = 0
                dDomain.LowLimitInclusive = True
                dDomain.SetHighLimit(True, 8)

                param.Domain = dDomain

                paramArr.Add(param)

                '-------------------------------------------------------------------------------
                ' ParamCurObjects
                '-------------------------------------------------------------------------------
                param = New GPParameter()
                ' This flag is passed on unchanged as the Boolean argument of
                ' Construct_PointCoordList.
                param.DataType = New GPBooleanType()
                param.Value = New GPBoolean()
                param.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                param.DisplayName = ResourceStringLoader.s77763
                param.Enabled = True
                param.Name = ResourceStringLoader.s77876
                param.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                paramArr.Add(param)

                '-------------------------------------------------------------------------------
                ' Output Featureclass
                '   Derived from Parameter 0
                '-------------------------------------------------------------------------------
                param = New GPParameter()
                param.DataType = New GPFeatureLayerType()

                ' Value
                param.Value = New GPFeatureLayer()
                param.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                param.DisplayName = ResourceStringLoader.s67611
                param.Enabled = True
                param.Name = ResourceStringLoader.s67652
                ' As a derived parameter it is not entered by the user; Validate fills it with a
                ' clone of the input that carries the extra fields.
                param.ParameterType = esriGPParameterType.esriGPParameterTypeDerived
                paramArr.Add(param)

                Return paramArr

            Catch
                Return Nothing
            End Try

        End Get
    End Property

#End Region


#Region "Validate"
    ''' <summary>
    ''' Returns the messages from InternalValidate, one per parameter index, and rebuilds the
    ''' derived output each time the input and type are present.
    ''' </summary>
    Private Function IGPFunction_Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate

        Dim msgs As IGPMessages = New GPMessages
        Dim pInTable As IGPValue = Nothing
        Dim pICloneDomain As ESRI.ArcGIS.esriSystem.IClone = Nothing
        Dim pDiTable As IGPValue = Nothing

        Try
            ' The definitions are built once and reused by later calls; Execute reads only
            ' paramvalues and never this field.
            If (m_GPParameters Is Nothing) Then
                m_GPParameters = IGPFunction_ParameterInfo
            End If

            ' InternalValidate checks the entered values against the cached definitions and
            ' returns a message list indexed like the parameters.
            msgs = m_GPUtilities.InternalValidate(m_GPParameters, paramvalues, updateValues, True, envMgr)

            Dim i As Integer
            ' Index 0 must be visited before index 1, because case 1 relies on pDiTable having
            ' been set while case 0 was handled.
            For i = 0 To m_GPParameters.Count - 1

                Dim pGPParameter As IGPParameter = CType(m_GPParameters.Element(i), IGPParameter)

                Dim pEntered_Param As IGPParameter = CType(paramvalues.Element(i), IGPParameter)
                ' m_FeatureClass is reused as a holder for whichever parameter value is current,
                ' so inside case 1 it holds the file type text, not the feature class.
                m_FeatureClass = m_GPUtilities.UnpackGPValue(pEntered_Param)

                Dim returnMessages As IGPMessage = msgs.GetMessage(i)

                Select Case (i)

                    'Spunkt feature class
                    Case 0
                        ' An empty input leaves pDiTable as Nothing, so case 1 then skips building
                        ' the output.
                        If (m_FeatureClass.IsEmpty) Then Exit Select

                        If (m_GPUtilities.Exists(m_FeatureClass)) Then
                            ' Change to UNC name if possible
                            Dim pValueName As String
                            pValueName = m_FeatureClass.GetAsText()
                            ' Only paths containing the resource marker are rewritten through
                            ' ConvertToUNCPath and written back into the value; other paths stay
                            ' as entered.
                            If pValueName.Contains(ResourceStringLoader.s41678) = True Then
                                pValueName = ET_Utils.ConvertToUNCPath(pValueName)
                                Dim msg As IGPMessage = m_FeatureClass.SetAsText(pValueName)
                            End If

                            pInTable = m_FeatureClass

                        End If

                        ' The clone is taken whether or not the data exists, so field edits for
                        ' the output never touch the input value itself.
                        pICloneDomain = CType(m_FeatureClass, ESRI.ArcGIS.esriSystem.IClone)
                        pDiTable = CType(pICloneDomain.Clone(), IGPValue)

                        Exit Select

                    Case 1
                        If (pDiTable Is Nothing) Then Exit Select

                        ' DecodeDETable exposes the field collection of the clone; the fields
                        ' added below go onto this copy only.
                        Dim pTable As IDETable = m_GPUtilities.DecodeDETable(pDiTable)
                        ' Any text other than the three coded types matches no case below, so the
                        ' output then gets no extra fields.
                        Dim strType As String = m_FeatureClass.GetAsText()
                        ' A blank file type falls back to the first type, as in Execute.
                        If Len(strType) = 0 Then strType = ResourceStringLoader.s6353
                        Dim pFieldsE As IFieldsEdit = CType(pTable.Fields, IFieldsEdit)
                        Dim fld As IFieldEdit
                        Dim flt As Integer
                        ' Spunkt feature class to XLS
                        ' or Text File
                        Select Case (strType)
                            ' FindField returns -1 for a missing field, so a field is added only
                            ' when absent and repeated validations never add it twice.
                            Case ResourceStringLoader.s6353

                                flt = pFieldsE.FindField(ResourceStringLoader.s6473)
                                Select Case (flt)

                                    Case -1
                                        fld = New Field
                                        fld.Name = ResourceStringLoader.s6473
                                        fld.Type = esriFieldType.esriFieldTypeDouble
                                        pFieldsE.AddField(fld)
                                End Select

                                flt = pFieldsE.FindField(ResourceStringLoader.s6482)
                                Select Case (flt)
                                    Case -1

                                        fld = New Field
                                        fld.Name = ResourceStringLoader.s6482
                                        fld.Type = esriFieldType.esriFieldTypeDouble
                                        pFieldsE.AddField(fld)
                                End Select

                            ' The second type adds a different pair of double fields, named by
                            ' s6522 and s6535.
                            Case ResourceStringLoader.s6491

                                flt = pFieldsE.FindField(ResourceStringLoader.s6522)
                                If (flt = -1) Then

                                    fld = New Field
                                    fld.Name = ResourceStringLoader.s6522
                                    fld.Type = esriFieldType.esriFieldTypeDouble
                                    pFieldsE.AddField(fld)

                                End If

                                flt = pFieldsE.FindField(ResourceStringLoader.s6535)
                                Select Case (flt)
                                    Case -1

                                        fld = New Field
                                        fld.Name = ResourceStringLoader.s6535
                                        fld.Type = esriFieldType.esriFieldTypeDouble
                                        pFieldsE.AddField(fld)
                                End Select

                                Exit Select

                            ' The third type uses the same field names as the second but as string
                            ' fields; if the input already has them as doubles, they are left as
                            ' they are.
                            Case ResourceStringLoader.s77598

                                flt = pFieldsE.FindField(ResourceStringLoader.s6522)
                                If (flt = -1) Then

                                    fld = New Field
                                    fld.Name = ResourceStringLoader.s6522
                                    fld.Type = esriFieldType.esriFieldTypeString
                                    pFieldsE.AddField(fld)

                                End If

                                flt = pFieldsE.FindField(ResourceStringLoader.s6535)
                                If (flt = -1) Then

                                    fld = New Field
                                    fld.Name = ResourceStringLoader.s6535
                                    fld.Type = esriFieldType.esriFieldTypeString
                                    pFieldsE.AddField(fld)

                                End If

                                Exit Select

                        End Select

                        Dim outputTableParam As IGPParameter
                        ' Index 4 is the derived output parameter, so the edited clone is packed
                        ' there for the framework to see the new field list.
                        outputTableParam = CType(paramvalues.Element(4), IGPParameter)

                        ' The edited field collection is written back to the table description
                        ' before packing, so the packed value carries the added fields.
                        pTable.Fields = pFieldsE

                        m_GPUtilities.PackGPValue(pDiTable, outputTableParam)

                        Exit Select

                    ' Format and flag need no checks here beyond the domain checks already done by
                    ' InternalValidate.
                    Case 2
                        Exit Select

                    Case 3
                        Exit Select

                    Case 4
                        ' Output Feature Class
                End Select

            Next i


            Return msgs

        Catch
            ' Any exception becomes an error with code 2 whose text wraps Err.Description in two
            ' resource strings, and the messages gathered so far are still returned.
            msgs.AddError(2, ResourceStringLoader.s67432 & Err.Description & ResourceStringLoader.s67439)
            Return msgs
        End Try

    End Function

#End Region


#Region "Execute"
    ''' <summary>
    ''' Reads the four input parameters by index from paramvalues, applies defaults to blank ones
    ''' and hands them to the list builder.
    ''' </summary>
    Private Sub IGPFunction_Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute

        Dim inputFeatureClass As IFeatureClass = Nothing

        Try
            m_ET_GWObj = New etgw_100_92.ETGW_Core

            ' This local variable shadows the field of the same name, so the definitions cached by
            ' Validate stay unchanged.
            Dim m_GPParameters As IArray = paramvalues
            Dim pGPParam As IGPParameter = m_GPParameters.Element(0)
            m_FeatureClass = pGPParam.Value
            ' A value may arrive as a variable; UnpackGPValue resolves it to the underlying value
            ' before use, and the same step is repeated for each parameter below.
            If (TypeOf m_FeatureClass Is IGPVariable) Then
                m_FeatureClass = m_GPUtilities.UnpackGPValue(m_FeatureClass)
            End If

            Dim inputQueryFilter As IQueryFilter = Nothing
            ' DecodeFeatureLayer fills both inputFeatureClass and inputQueryFilter by reference
            ' from the layer value.
            m_GPUtilities.DecodeFeatureLayer(m_FeatureClass, inputFeatureClass, inputQueryFilter)


            pGPParam = m_GPParameters.Element(1)
            m_FeatureClass = pGPParam.Value
            If (TypeOf m_FeatureClass Is IGPVariable) Then
                m_FeatureClass = m_GPUtilities.UnpackGPValue(m_FeatureClass)
            End If

            Dim pTableName As String = m_FeatureClass.GetAsText

            ' A blank type falls back to the first coded type, the same default Validate uses, so
            ' an empty string becomes s6353.
            If Len(pTableName) = 0 Then pTableName = ResourceStringLoader.s6353


            pGPParam = m_GPParameters.Element(2)
            m_FeatureClass = pGPParam.Value
            If (TypeOf m_FeatureClass Is IGPVariable) Then
                m_FeatureClass = m_GPUtilities.UnpackGPValue(m_FeatureClass)
            End If

            Dim pCoordFormat As Integer
            ' A blank format gives 2; otherwise the text goes through CInt, so 3 stays 3, a text
            ' such as 4.5 rounds to 4, and non-numeric text throws and ends in the Catch below.
            If Len(m_FeatureClass.GetAsText) = 0 Then
                pCoordFormat = 2
            Else
                pCoordFormat = CInt(m_FeatureClass.GetAsText)
            End If

            pGPParam = m_GPParameters.Element(3)
            Dim CurObj As IGPBoolean
            m_FeatureClass = pGPParam.Value
            If (TypeOf m_FeatureClass Is IGPVariable) Then
                m_FeatureClass = m_GPUtilities.UnpackGPValue(m_FeatureClass)
            End If


            ' The unpacked value is assigned to IGPBoolean; a value of any other type fails this
            ' cast and ends in the Catch below.
            CurObj = m_FeatureClass
            Dim CurrentObject As Boolean = CurObj.Value
            Dim ET_Error As String = String.Empty

            ' Construct_PointCoordList reports failure through its Boolean result and the ET_Error
            ' text, which is appended to a resource-string prefix.
            Dim Result As Boolean = LORBEVAN.Construct_PointCoordList(inputFeatureClass, pTableName, CurrentObject, pCoordFormat, ET_Error)
            If (Result = False) Then
                message.AddError(2, ResourceStringLoader.s77903 & ET_Error)
                Exit Sub
            End If


        Catch
            ' Exceptions become an error on the supplied message list instead of propagating, so
            ' the framework sees a failed run carrying Err.Description.
            message.AddError(2, ResourceStringLoader.s77992 & Err.Description)
        End Try

    End Sub

#End Region


End Class
End Namespace

' ENDCLASS
