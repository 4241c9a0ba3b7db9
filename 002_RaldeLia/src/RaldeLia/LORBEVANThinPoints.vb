' Defines a geoprocessing tool that thins a point feature class into a new output feature class,
' passing the actual work to a core object's ThinPoints call. The framework reads ParameterInfo to
' learn four parameters: an input point layer, an output feature class, a non-negative tolerance
' and an optional numeric reference field. It then calls Validate while the user edits them, and
' finally Execute. Validate caches the parameter definitions in m_paramvalues and rewrites the
' output parameter's schema. Execute temporarily swaps that cache for the runtime values and
' clears it in Finally. m_value is shared scratch state for both methods.
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.Geometry
Imports System.Runtime.InteropServices

Namespace RaldeLia
''' <summary>
''' The fixed GUID registers the tool with COM, and ClassInterfaceType.None exposes only the
''' implemented interfaces, such as IGPFunction.
''' </summary>
<Guid("4281321B-BB74-419b-8F98-1849006C553D"), ClassInterface(ClassInterfaceType.None)> _
Public Class LORBEVANThinPoints
    Implements IGPFunction
    ''' <summary>
    ''' Scratch holder for whichever parameter value is being unpacked. Each step overwrites it, so
    ''' its contents are only meaningful right after they are assigned.
    ''' </summary>
    Private m_value As IGPValue

    ''' <summary>
    ''' Parameter definitions are filled lazily from ParameterInfo by Validate, replaced by runtime
    ''' values during Execute, and reset to Nothing in Execute's Finally, so the next Validate
    ''' rebuilds them.
    ''' </summary>
    Private m_paramvalues As IArray
    Private m_GPUtilities As IGPUtilities
    ''' <summary>
    ''' Created in IsLicensed and again in Execute, so Execute does not depend on IsLicensed having
    ''' run on the same instance.
    ''' </summary>
    Private m_ETCore As etgw_100_92.ETGW_Core

    Sub New()
        ' One GPUtilities instance per tool object serves all unpacking, validating, packing,
        ' existence checks and deletes below.
        m_GPUtilities = New GPUtilities
    End Sub

#Region "IGPFunction Members"

    Private ReadOnly Property ESRIGPFunction_DisplayName() As String Implements IGPFunction.DisplayName
        Get
            Return s_basedeletPub + s_basedeletPriv
        End Get
    End Property

    Private ReadOnly Property ESRIGPFunction_FullName() As IName Implements IGPFunction.FullName
        Get
            ' The fixed index selects this tool's entry from GPFunctionNames; a different index
            ' makes FullName resolve to another entry.
            Return DirectCast(GPFunctionNames.GetFunctionName(72), IName)
        End Get
    End Property

    Private ReadOnly Property ESRIGPFunction_HelpContext() As Integer Implements IGPFunction.HelpContext
        Get
            Return 6010
        End Get
    End Property

    Private ReadOnly Property ESRIGPFunction_HelpFile() As String Implements IGPFunction.HelpFile
        Get
            ' The help path is built from the add-in's install directory, so it follows the add-in
            ' wherever it is deployed.
            Return NorlaTroAddInClass.Instance.Info.DirectoryPath + c_backupdirpath + "gp.pdf"
        End Get
    End Property

    Private ReadOnly Property ESRIGPFunction_MetadataFile() As String Implements IGPFunction.MetadataFile
        Get
            Return "ETW_ThinPoints.xml"
        End Get
    End Property

    Private ReadOnly Property ESRIGPFunction_Name() As String Implements IGPFunction.Name
        Get
            Return "ET_ThinPoints"
        End Get
    End Property

    Private ReadOnly Property ESRIGPFunction_DialogCLSID() As UID Implements IGPFunction.DialogCLSID
        Get
            ' Returning Nothing leaves the framework to show its default parameter dialog.
            Return Nothing
        End Get
    End Property

    Private Function ESRIGPFunction_GetRenderer(ByVal pParam As IGPParameter) As Object Implements IGPFunction.GetRenderer
        Return Nothing
    End Function

    ''' <summary>
    ''' Creates the core object and asks it for a status with a fixed argument; only a result of 101
    ''' reports the tool as licensed, and any other value disables it.
    ''' </summary>
    Private Function ESRIGPFunction_IsLicensed() As Boolean Implements IGPFunction.IsLicensed
        m_ETCore = New etgw_100_92.ETGW_CoreClass
        Dim state As Integer = m_ETCore.ET_Torbi(552988)
        If state = 101 Then
            Return True
        Else
            Return False
        End If
    End Function

    Private ReadOnly Property ESRIGPFunction_ParameterInfo() As IArray Implements IGPFunction.ParameterInfo
        Get
            'Add the input Feature Class
            Dim CLSID As New UID
            ' Builds a new array on each call. The parameter order matters because Validate and
            ' Execute address parameters by index 0 to 3. Any exception during construction makes
            ' the property return Nothing.
            Try
                CLSID.Value = basedeletPriv
                Dim ESRIparameterInfo As IArray = New ESRI.ArcGIS.esriSystem.Array
                Dim ESRIparameter As IGPParameterEdit = New GPParameter
                Dim ESRIgpDomain As IGPFeatureClassDomain = New GPFeatureClassDomain
                ' Parameter 0 accepts only point feature layers.
                ESRIgpDomain.AddType(ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPoint)
                ESRIparameter.DataType = New GPFeatureLayerType
                ESRIparameter.Domain = ESRIgpDomain
                ESRIparameter.Value = New GPFeatureLayer
                ESRIparameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                ESRIparameter.DisplayName = basedeletPriv + basedeletPub
                ESRIparameter.Name = basedeletPub + basedeletPriv
                ESRIparameter.Enabled = True
                ESRIparameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                ESRIparameterInfo.Add(DirectCast(ESRIparameter, IGPParameter))

                'Output Feature Class
                ESRIparameter = New GPParameter
                ' Parameter 1 is a data-element feature class; Validate later fills in its shape
                ' type and fields.
                ESRIparameter.DataType = New ESRI.ArcGIS.Geodatabase.DEFeatureClassType
                ESRIparameter.Value = New DEFeatureClass
                ESRIparameter.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                ESRIparameter.DisplayName = basedeletPriv + basedeletPub + c_semicar
                ESRIparameter.Enabled = True
                ESRIparameter.Name = basedeletPriv + basedeletPub + basedeletPriv
                ESRIparameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                ESRIparameterInfo.Add(DirectCast(ESRIparameter, IGPParameter))

                'Cluster Tolerance
                ESRIparameter = New GPParameter
                ' Parameter 2 is a required double; Validate rejects negative values.
                ESRIparameter.DataType = New GPDoubleType
                ESRIparameter.Value = New GPDouble
                ESRIparameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                ESRIparameter.DisplayName = basedeletPriv + basedeletPub + c_creadeletPub
                ESRIparameter.Enabled = True
                ESRIparameter.Name = basedeletPriv + basedeletPub + basedeletPub
                ESRIparameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                ESRIparameterInfo.Add(DirectCast(ESRIparameter, IGPParameter))

                'Reference Field
                ESRIparameter = New GPParameter
                ESRIparameter.DataType = New FieldType
                Dim gpDomain As IGPFieldDomain = New GPFieldDomain
                ' Only the four numeric field types are offered for the reference field.
                gpDomain.AddType(esriFieldType.esriFieldTypeSmallInteger)
                gpDomain.AddType(esriFieldType.esriFieldTypeInteger)
                gpDomain.AddType(esriFieldType.esriFieldTypeSingle)
                gpDomain.AddType(esriFieldType.esriFieldTypeDouble)

                ESRIparameter.Domain = gpDomain
                ESRIparameter.Value = New Field
                ESRIparameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                ESRIparameter.DisplayName = basedeletPriv + c_backupdirreplace + c_assembfolder + basedeletPub + c_replacestr
                ESRIparameter.Enabled = True
                ' The dependency name equals the Name given to parameter 0, so the field list is
                ' drawn from the chosen input layer.
                ESRIparameter.AddDependency(basedeletPub + basedeletPriv)
                ESRIparameter.Name = basedeletPriv + basedeletPub + basedeletPub + c_creadeletPub
                ' Optional; when left empty, Execute passes String.Empty to ThinPoints.
                ESRIparameter.ParameterType = esriGPParameterType.esriGPParameterTypeOptional

                ESRIparameter.ControlCLSID = CLSID
                ESRIparameterInfo.Add(DirectCast(ESRIparameter, IGPParameter))

                Return ESRIparameterInfo
            Catch
                Return Nothing
            End Try
        End Get
    End Property

    Private Function ESRIGPFunction_Validate(ByVal paramvalues As IArray, ByVal updateValues As Boolean, ByVal envMgr As IGPEnvironmentManager) As IGPMessages Implements IGPFunction.Validate
        Dim GPMsgs As IGPMessages = New GPMessages
        Try
            Dim parameter As IGPParameter

            ' Lazily fills the definition cache on the first call or after Execute has cleared it.
            If m_paramvalues Is Nothing Then
                m_paramvalues = ESRIGPFunction_ParameterInfo
            End If
            ' InternalValidate performs the standard checks and yields one message per parameter,
            ' which is why GetMessage(i) can be read by index below.
            GPMsgs = m_GPUtilities.InternalValidate(m_paramvalues, paramvalues, updateValues, True, envMgr)
            For i As Integer = 0 To m_paramvalues.Count - 1
                parameter = DirectCast(m_paramvalues.Element(i), IGPParameter)
                Dim gpParameter As IGPParameter = DirectCast(paramvalues.Element(i), IGPParameter)
                m_value = m_GPUtilities.UnpackGPValue(gpParameter)
                Dim GPMSg As IGPMessage = GPMsgs.GetMessage(i)
                ' Empty values are skipped here; missing required values are left to
                ' InternalValidate.
                If m_value.IsEmpty = False Then
                    If i = 0 Then
                        If m_GPUtilities.Exists(m_value) Then
                            Dim tPath As String = m_value.GetAsText
                            ' When the input path text contains c_backupdirreplace, it is
                            ' rewritten by c_backupdir2replace and written back into the value.
                            If tPath.Contains(c_backupdirreplace) Then
                                tPath = c_backupdir2replace(tPath)
                                m_value.SetAsText(tPath)
                            End If
                            Continue For
                        End If
                    ElseIf i = 1 Then
                        Dim tPath As String = m_value.GetAsText
                        ' The output path is rewritten only in the local copy used to derive the
                        ' drive value; the stored value keeps its original text.
                        If tPath.Contains(c_backupdirreplace) Then
                            tPath = c_backupdir2replace(tPath)
                        End If
                        Dim drive As String = c_backupdir1replace(tPath)
                        ' An empty result from c_backupdir1replace skips the schema work for the
                        ' output.
                        If drive = String.Empty Then
                            Continue For
                        End If
                        ' Reads parameter 0 from the user's values to base the output schema on
                        ' the input. If it cannot be decoded as a table, the loop stops and the
                        ' tolerance check is not reached.
                        Dim pVal As IGPParameter = paramvalues.Element(0)
                        Dim gpval As IGPValue = m_GPUtilities.UnpackGPValue(pVal)
                        Dim dedataset As IDETable = m_GPUtilities.DecodeDETable(gpval)
                        If dedataset Is Nothing Then
                            Exit For
                        End If
                        Dim feacl As IDEFeatureClass = DirectCast(dedataset, IDEFeatureClass)
                        Dim dFields As IFieldsEdit = dedataset.Fields
                        ' The field collection is cloned so that trimming and adding fields does
                        ' not alter the input dataset's own field collection.
                        Dim clone As IClone = dFields
                        Dim dFields2 As IFieldsEdit = clone.Clone
                        Dim fields As IFields = Nothing
                        ' The trimming routine is chosen by the derived drive value; any other
                        ' value puts an error on the output parameter and stops the loop.
                        If drive = features1replace Then
                            fields = delFields(dFields2)
                        ElseIf drive = features2replace Then
                            fields = delFieldsTab(dFields2)
                        Else
                            GPMsgs.ReplaceError(i, 2, parameter.DisplayName + "")
                            Exit For
                        End If

                        ' If the routine returns Nothing, the untrimmed clone is kept.
                        If fields IsNot Nothing Then
                            dFields2 = DirectCast(fields, IFieldsEdit)
                        End If
                        ' The integer field c_c is added only when it is missing, so repeated
                        ' validation never duplicates it.
                        Dim lIndex As Long = dFields2.FindField(c_c)
                        If lIndex = -1 Then
                            Dim field As IFieldEdit = New Field
                            field.Name_2 = c_c
                            field.Type_2 = esriFieldType.esriFieldTypeInteger
                            dFields2.AddField(field)
                        End If
                        ' Clones the output value, copies the input's shape type, attaches the
                        ' prepared fields and packs the result back into the user's parameter, so
                        ' later tools can see the expected schema.
                        clone = DirectCast(m_value, IClone)
                        Dim output As IGPValue = DirectCast(clone.Clone, IGPValue)
                        Dim outFeacl As IDEFeatureClass = DirectCast(output, IDEFeatureClass)
                        outFeacl.ShapeType = feacl.ShapeType
                        dedataset = DirectCast(outFeacl, IDETable)
                        dedataset.Fields = dFields2
                        output = DirectCast(dedataset, IGPValue)
                        m_GPUtilities.PackGPValue(output, gpParameter)
                    ElseIf i = 2 Then
                        ' The text is parsed with CDbl; for example, -0.5 is flagged, while 0
                        ' passes.
                        If CDbl(m_value.GetAsText) < 0 Then
                            GPMsgs.ReplaceError(i, 2, parameter.DisplayName + wiadomosci_g6n)
                        End If
                    End If
                End If
            Next
            Return GPMsgs
        Catch
            ' Any exception during validation becomes a single error that includes
            ' Err.Description.
            GPMsgs.AddError(2, wiadomosci_g69 + Err.Description + wiadomosci_g6a)
            Return GPMsgs
        End Try
    End Function

    Private Sub ESRIGPFunction_Execute(ByVal paramvalues As IArray, ByVal trackcancel As ITrackCancel, ByVal envMgr As IGPEnvironmentManager, ByVal message As IGPMessages) Implements IGPFunction.Execute
        'Get Parameters and execute tool

        Dim inputFeatureClass As IFeatureClass = Nothing
        Dim outputClass As IFeatureClass
        Dim clusterTolerance As Double
        Dim referenceField As String = String.Empty

        Dim outFeatureClass As String
        Dim parameter As IGPParameter

        Try
            m_ETCore = New etgw_100_92.ETGW_CoreClass

            ' The runtime values replace the cached definitions until Execute finishes.
            m_paramvalues = paramvalues

            'Shape
            parameter = DirectCast(m_paramvalues.Element(0), IGPParameter)
            m_value = parameter.Value
            ' A model variable is unpacked to its underlying value before decoding.
            If TypeOf (m_value) Is IGPVariable Then
                m_value = m_GPUtilities.UnpackGPValue(m_value)
            End If
            Dim queryFilter As IQueryFilter = Nothing
            ' DecodeFeatureLayer fills inputFeatureClass through its ByRef argument.
            m_GPUtilities.DecodeFeatureLayer(m_value, inputFeatureClass, queryFilter)

            'Outshape
            parameter = DirectCast(m_paramvalues.Element(1), IGPParameter)
            m_value = parameter.Value
            Dim gpParameter As IGPVariable = TryCast(m_value, IGPVariable)
            ' Runs at most once because of Exit While, so it acts as a single If.
            While gpParameter IsNot Nothing
                m_value = m_GPUtilities.UnpackGPValue(m_value)
                Exit While
            End While
            ' The output path text is the name handed to ThinPoints.
            outFeatureClass = m_value.GetAsText

            Dim gpenvMgr As IGeoProcessorSettings = DirectCast(envMgr, IGeoProcessorSettings)

            ' For an existing output, the overwrite setting decides: with overwrite on, a warning
            ' is added and the dataset is deleted; otherwise an error is added and the method
            ' returns before any thinning.
            If m_GPUtilities.Exists(m_value) Then
                If gpenvMgr.OverwriteOutput Then
                    message.AddWarning(outFeatureClass & wiadomosci_g6b)
                    m_GPUtilities.Delete(m_value)
                Else
                    message.AddError(2, outFeatureClass & wiadomosci_g6c)
                    Return
                End If
            End If

            'Cluster tolerance
            parameter = DirectCast(m_paramvalues.Element(2), IGPParameter)
            m_value = parameter.Value
            Dim gpParameter1 As IGPVariable = TryCast(m_value, IGPVariable)
            While gpParameter1 IsNot Nothing
                m_value = m_GPUtilities.UnpackGPValue(m_value)
                Exit While
            End While
            ' Parsed from text; Validate has already rejected negative values.
            clusterTolerance = CDbl(m_value.GetAsText)

            'Reference Field
            parameter = DirectCast(m_paramvalues.Element(3), IGPParameter)
            m_value = parameter.Value
            Dim gpParameter2 As IGPVariable = TryCast(m_value, IGPVariable)
            While gpParameter2 IsNot Nothing
                m_value = m_GPUtilities.UnpackGPValue(m_value)
                Exit While
            End While
            ' An unset reference field leaves referenceField as String.Empty.
            If m_value.IsEmpty = False Then
                referenceField = m_value.GetAsText
            End If

            Dim sTableName As String = String.Empty
            ' When no class comes back, whatever sTableName holds after the call is appended to
            ' the error text.
            outputClass = m_ETCore.ThinPoints(inputFeatureClass, outFeatureClass, clusterTolerance, referenceField, sTableName)

            If outputClass Is Nothing Then
                message.AddError(2, wiadomosci_g6d & sTableName)
                Return
            End If

        Catch
            ' Any exception, including a failure inside ThinPoints, is reported as an error with
            ' Err.Description.
            message.AddError(2, wiadomosci_g6e + Err.Description)
        Finally
            ' Runs even after the early Returns, so the next Validate always rebuilds the
            ' definitions from ParameterInfo.
            m_paramvalues = Nothing
        End Try


    End Sub


#End Region

End Class
End Namespace
