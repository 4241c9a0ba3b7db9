' Provides a geoprocessing tool that turns a polygon feature layer, including Z/M-aware polygons,
' into a new point feature class; the conversion itself is done by PolygonZMToPoint on an
' etgw.ETGW_Core instance. ParameterInfo defines two parameters in a fixed order: the input
' polygon layer at index 0 and the output feature class at index 1. Validate and Execute both read
' paramvalues by those indexes. Validate runs the standard internal checks and rejects input that
' is not polygon. Once an output path is given, it builds a point-typed output schema from the
' input's fields plus a set of ET_ fields. Execute decodes both parameters, handles an output that
' already exists according to the overwrite setting, and then calls the conversion.
Imports System.Runtime.InteropServices
Imports etw = NorlaTro
Imports etgw = etgw_100_92
Imports System.IO
Imports System.Windows.Forms
Imports System.Xml
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geoprocessing

Namespace RaldeLia
Public Class LORBEVANPolygonZMToPoints
    Implements IGPFunction
    ''' <summary>
    ''' Holds whichever parameter value is being handled at the moment, not only the input: Validate
    ''' and Execute both reassign it to the output value at index 1, so its content depends on the
    ''' last step that set it.
    ''' </summary>
    Private gp_value_InputFeatures As IGPValue
    ''' <summary>
    ''' Parameter definitions are filled lazily by the first Validate call and reused afterwards, so
    ''' Validate compares every later call against the same two definitions.
    ''' </summary>
    Private pGPParameterArray As IArray
    Private GPUtildistance As ESRI.ArcGIS.Geoprocessing.GPUtilities = New GPUtilitiesClass
    ''' <summary>
    ''' Created anew in IsLicensed and in Execute, so each of those calls works with a fresh core
    ''' object rather than one left over from an earlier call.
    ''' </summary>
    Private newVelriVan As etgw.ETGW_Core

    Public ReadOnly Property DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            Return ("Polygone in Punkte umwandeln")
        End Get
    End Property

    Public ReadOnly Property FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            ' CType raises InvalidCastException if GetToolName returns an object that is not an
            ' IName.
            Return CType(GetToolName(26), IName)
        End Get
    End Property

    Public ReadOnly Property HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            Return 2360
        End Get
    End Property

    Public ReadOnly Property HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            ' The help file is looked up in the directory of the running application, so it has to
            ' be installed beside the executable.
            Return My.Application.Info.DirectoryPath + "\VelriVan.chm"
        End Get
    End Property

    Public ReadOnly Property MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            Return ("PolygonZMToPoint_Metadata.xml")
        End Get
    End Property

    Public ReadOnly Property Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            Return ("ETPolygonZMToPoint")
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
        ' The licence state is decided by the result of a single ET_Torbi call on a fresh core
        ' object; any result other than 101 makes the tool report itself as unlicensed.
        newVelriVan = New etgw.ETGW_Core
        If newVelriVan.ET_Torbi(552988) <> 101 Then
            Return False
        End If
        Return True
    End Function

    Public ReadOnly Property ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            Try
                'array ist ein IArray
                Dim [paramArray] As IArray = New ArrayClass()
                ' par is reused for both parameters, so a new GPParameterClass must be created
                ' before the second one is filled in; otherwise the first entry in the array would
                ' be overwritten.
                Dim par As IGPParameterEdit = New GPParameterClass
                Dim geomType As IGPFeatureClassDomain = New GPFeatureClassDomainClass
                ' Restricting the domain to polygon geometry makes the standard validation reject
                ' point and line layers before the tool's own checks run.
                geomType.AddType(esriGeometryType.esriGeometryPolygon)
                ' Input Feature class
                par.DataType = New GPFeatureLayerTypeClass
                par.Domain = geomType
                ' The order of Add calls fixes the indexes: input is element 0 and output is
                ' element 1, which Validate and Execute rely on.
                par.Value = New GPFeatureLayerClass
                par.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                par.DisplayName = ("Eingabefläche")
                par.Name = "input_feature"
                par.Enabled = True
                par.ParameterType = esriGPParameterType.esriGPParameterTypeRequired

                [paramArray].Add(par)

                par = New GPParameterClass
                par.DataType = New DEFeatureClassTypeClass
                par.Value = New DEFeatureClassClass
                par.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                par.DisplayName = ("Ausgabepunkteklasse")
                par.Enabled = True
                par.Name = ("output_class")
                par.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                [paramArray].Add(par)

                Return [paramArray]
            Catch
            End Try

            ' Reached only when building the definitions throws; callers then get Nothing, and
            ' Validate would fail on pGPParameterArray.Count and fall into its Catch.
            Return Nothing
        End Get
    End Property

    Public Function Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, _
                          ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate
        Dim i As Integer
        Dim inputFclass As IFeatureClass = Nothing
        Dim newComponentGPMessage As IGPMessage
        Dim Messages As IGPMessages = New GPMessagesClass
        Try
            ' Parameter definitions are built once and then reused.
            If Me.pGPParameterArray Is Nothing Then
                Me.pGPParameterArray = Me.ParameterInfo
            End If
            ' InternalValidate fills one message per parameter in index order. The loop below
            ' edits those messages by the same index i with ReplaceError, so the two arrays must
            ' stay aligned.
            Messages = Me.GPUtildistance.InternalValidate(Me.pGPParameterArray, paramvalues, updateValues, True, envMgr)

            ' perform individual parameter checks.
            For i = 0 To Me.pGPParameterArray.Count - 1
                With CType(Me.pGPParameterArray.Element(i), IGPParameter)
                    Dim valueGPParameter = CType(paramvalues.Element(i), IGPParameter)
                    ' Each iteration overwrites the shared field, so after the loop it holds the
                    ' output value, not the input.
                    Me.gp_value_InputFeatures = GPUtildistance.UnpackGPValue(valueGPParameter)
                    newComponentGPMessage = Messages.GetMessage(i) ' check current parameter's GP message

                    If Not Me.gp_value_InputFeatures.IsEmpty AndAlso i = 0 Then ' Eingabe vorhanden?
                        If GPUtildistance.Exists(Me.gp_value_InputFeatures) Then

                            'inur nicht in INMEMORY verschieben!!
                            Dim gpValueString = Me.gp_value_InputFeatures.GetAsText()
                            ' A path containing "memory\" is passed through RemoveMemory and
                            ' written back into the parameter value, so the later decoding and the
                            ' user's parameter both see the rewritten path.
                            If gpValueString.Contains("memory\") Then
                                gpValueString = clsETWGeneral.RemoveMemory(gpValueString)
                                Me.gp_value_InputFeatures.SetAsText(gpValueString)
                            End If

                            Dim queryFilter As IQueryFilter = Nothing
                            GPUtildistance.DecodeFeatureLayer(Me.gp_value_InputFeatures, inputFclass, queryFilter)
                            ' Or evaluates both checks, and either one being true is enough. If
                            ' inputFclass is neither kind, the error replaces the input
                            ' parameter's message and Exit For skips building the output schema.
                            If Not (clsETWFeatureClassCheck.IsPolygonFClass(inputFclass) Or clsETWFeatureClassCheck.isZMPolygonFClass(inputFclass)) Then
                                Messages.ReplaceError(i, 2, .DisplayName + ": Eingabepunkt-Featureklasse ist keine Polygon-Featureklasse")
                                Exit For
                            End If
                        End If

                    ElseIf Not Me.gp_value_InputFeatures.IsEmpty AndAlso i = 1 Then 'Ausgabetabelle 
                        ' The rewritten path is used only to find the workspace type here; unlike
                        ' the input branch, it is not written back to the output value.
                        Dim gpValueString As String = Me.gp_value_InputFeatures.GetAsText
                        If gpValueString.Contains("memory\") Then
                            gpValueString = clsETWGeneral.RemoveMemory(gpValueString)
                        End If
                        ' The workspace type selects which shape-field removal routine runs; an
                        ' empty result means no schema is built and the output parameter is left
                        ' as entered.
                        Dim gp_Value_workspace As String = clsETWGeneral.ExtractWorkspace(gpValueString)

                        If Not gp_Value_workspace = String.Empty Then
                            ' The schema is based on the input at index 0, so the output's
                            ' attribute fields follow whatever the input feature class has.
                            Dim valueTargetGPPArameter = CType(paramvalues.Element(0), IGPParameter)
                            Dim targetPoints As IDETable
                            Dim pTargetFeatureClass As IDEFeatureClass
                            Dim TargetFields As IFieldsEdit
                            Dim pNewTargetFields As IFieldsEdit
                            Dim cleanedFields As IFields
                            Dim targetFCGPValue As IGPValue
                            Dim pFields As IFields
                            Dim pField As IFieldEdit
                            Dim lngField As Long

                            'work normally with target featureclass:
                            Dim targetPointsGPValue = Me.GPUtildistance.UnpackGPValue(valueTargetGPPArameter)
                            targetPoints = GPUtildistance.DecodeDETable(targetPointsGPValue)
                            ' Exit For leaves the loop without an error message, so an input that
                            ' cannot be decoded as a table only stops schema building.
                            If targetPoints Is Nothing Then Exit For

                            pTargetFeatureClass = targetPoints
                            TargetFields = targetPoints.Fields

                            ' The fields are cloned so that removing shape fields and adding ET_
                            ' fields changes only the new schema, not the input's field
                            ' collection.
                            Dim pClone As IClone = TargetFields
                            pNewTargetFields = pClone.Clone
                            cleanedFields = Nothing

                            If gp_Value_workspace = "File" Then
                                pFields = pNewTargetFields
                                cleanedFields = clsETWGeneral.RemoveShapeFields(pFields)
                            ElseIf gp_Value_workspace = "Geodatabase" Then
                                pFields = pNewTargetFields
                                cleanedFields = clsETWGeneral.RemoveShapeFieldsGdb(pFields)
                            Else
                                ' Any workspace type other than "File" or "Geodatabase" gets this
                                ' error on the output parameter and no schema.
                                Messages.ReplaceError(i, 2, .DisplayName + ": Ausgabe-Workspace wird nicht unterstützt")
                                Exit For
                            End If

                            ' If the removal routine returns Nothing, the clone is used unchanged,
                            ' shape fields included.
                            If cleanedFields IsNot Nothing Then
                                pNewTargetFields = cleanedFields
                            End If

                            ' Each ET_ field is added only when FindField returns -1. For example,
                            ' if the input already has ET_X, FindField gives its index (0 or
                            ' more), nothing is added, and the existing field keeps its type.
                            ' ET_Area, ET_Perimeter and ET_Hoch are integer fields; the others are
                            ' double.
                            lngField = pNewTargetFields.FindField("ET_Area")
                            Select Case lngField
                                Case -1
                                    pField = New FieldClass
                                    pField.Name = "ET_Area"
                                    pField.Type = esriFieldType.esriFieldTypeInteger
                                    pNewTargetFields.AddField(pField)
                            End Select

                            lngField = pNewTargetFields.FindField("ET_X")
                            Select Case lngField
                                Case -1
                                    pField = New FieldClass
                                    pField.Name = "ET_X"
                                    pField.Type = esriFieldType.esriFieldTypeDouble
                                    pNewTargetFields.AddField(pField)
                            End Select

                            lngField = pNewTargetFields.FindField("ET_Y")
                            Select Case lngField
                                Case -1
                                    pField = New FieldClass
                                    pField.Name = "ET_Y"
                                    pField.Type = esriFieldType.esriFieldTypeDouble
                                    pNewTargetFields.AddField(pField)
                            End Select

                            lngField = pNewTargetFields.FindField("ET_Z")
                            Select Case lngField
                                Case -1
                                    pField = New FieldClass
                                    pField.Name = "ET_Z"
                                    pField.Type = esriFieldType.esriFieldTypeDouble
                                    pNewTargetFields.AddField(pField)
                            End Select

                            lngField = pNewTargetFields.FindField("ET_Perimeter")
                            Select Case lngField
                                Case -1
                                    pField = New FieldClass
                                    pField.Name = "ET_Perimeter"
                                    pField.Type = esriFieldType.esriFieldTypeInteger
                                    pNewTargetFields.AddField(pField)
                            End Select

                            lngField = pNewTargetFields.FindField("ET_Hoch")
                            Select Case lngField
                                Case -1
                                    pField = New FieldClass
                                    pField.Name = "ET_Hoch"
                                    pField.Type = esriFieldType.esriFieldTypeInteger
                                    pNewTargetFields.AddField(pField)
                            End Select

                            lngField = pNewTargetFields.FindField("ET_Field7")
                            Select Case lngField
                                Case -1
                                    pField = New FieldClass
                                    pField.Name = "ET_Field7"
                                    pField.Type = esriFieldType.esriFieldTypeDouble
                                    pNewTargetFields.AddField(pField)
                            End Select

                            lngField = pNewTargetFields.FindField("ET_Field8")
                            ' Same absence test as the Select Case blocks above, written as an If.
                            If lngField = -1 Then
                                pField = New FieldClass
                                pField.Name = "ET_Field8"
                                pField.Type = esriFieldType.esriFieldTypeDouble
                                pNewTargetFields.AddField(pField)
                            End If

                            ' At this point gp_value_InputFeatures holds the output value, so the
                            ' clone starts from the output's own DE feature class. Only its shape
                            ' type and fields are changed.
                            pClone = Me.gp_value_InputFeatures
                            targetFCGPValue = pClone.Clone
                            pTargetFeatureClass = targetFCGPValue
                            ' Setting the shape type to point before attaching the fields makes
                            ' the packed schema describe a point class, although the input is
                            ' polygon.
                            pTargetFeatureClass.ShapeType = esriGeometryType.esriGeometryPoint
                            targetPoints = pTargetFeatureClass
                            targetPoints.Fields = pNewTargetFields
                            targetFCGPValue = targetPoints
                            ' Packing the edited clone into the output parameter is how the new
                            ' schema reaches the geoprocessing framework; without it the output
                            ' would keep its default description.
                            GPUtildistance.PackGPValue(targetFCGPValue, valueGPParameter)
                        End If
                    End If
                End With
            Next
            Validate = Messages

        Catch ex As Exception
            ' Any exception in validation is turned into an error message that includes
            ' Err.Description, so Validate always returns a message set instead of throwing.
            Messages.AddError(2, "Unable to access GPTool log file. " & Err.Description & ".")
            Validate = Messages
        End Try
    End Function

    Public Sub Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute
        Dim inputFClass As IFeatureClass = Nothing
        Try
            newVelriVan = New etgw.ETGW_Core

            Dim gpParameterInputFeatures As IGPParameter
            gpParameterInputFeatures = CType(paramvalues.Element(0), IGPParameter)
            ' A value given as a GP variable is unpacked to its underlying value before decoding;
            ' a plain value is used as it is.
            Me.gp_value_InputFeatures = gpParameterInputFeatures.Value

            If TypeOf Me.gp_value_InputFeatures Is IGPVariable Then
                Me.gp_value_InputFeatures = Me.GPUtildistance.UnpackGPValue(Me.gp_value_InputFeatures)
            End If

            Dim queryFilter As IQueryFilter = Nothing
            ' DecodeFeatureLayer fills inputFClass through its arguments. The query filter is
            ' received but not passed on, so the conversion gets only the feature class.
            Me.GPUtildistance.DecodeFeatureLayer(Me.gp_value_InputFeatures, inputFClass, queryFilter)

            Dim gpParameterNeighFClass As IGPParameter = CType(paramvalues.Element(1), IGPParameter)
            Me.gp_value_InputFeatures = gpParameterNeighFClass.Value
            If TypeOf Me.gp_value_InputFeatures Is IGPVariable Then
                Me.gp_value_InputFeatures = Me.GPUtildistance.UnpackGPValue(Me.gp_value_InputFeatures)
            End If
            ' The output is handed to the conversion as the text of its path, not as a feature
            ' class object.
            Dim pOutputFeatureClassName As String = Me.gp_value_InputFeatures.GetAsText

            Dim pGeoprocSett As IGeoProcessorSettings = envMgr
            ' An output that already exists is deleted, with a warning, only when the environment
            ' allows overwriting. Otherwise an error is added and Execute stops before any
            ' conversion.
            If Me.GPUtildistance.Exists(Me.gp_value_InputFeatures) Then
                If pGeoprocSett.OverwriteOutput Then
                    message.AddWarning(pOutputFeatureClassName + ": wird überschrieben!")
                    Me.GPUtildistance.Delete(Me.gp_value_InputFeatures)
                Else
                    message.AddError(2, pOutputFeatureClassName + ": existiert bereits!")
                    Exit Sub
                End If
            End If

            Dim gpapath As String = String.Empty
            ' gpapath starts empty and is passed to the conversion; a Nothing result means
            ' failure, and the error message then includes whatever text gpapath holds.
            Dim newFeatureClass As IFeatureClass = newVelriVan.PolygonZMToPoint(inputFClass, pOutputFeatureClassName, gpapath)
            If newFeatureClass Is Nothing Then
                message.AddError(2, "Fehler bei Polygone in Punkte umwandeln: Ursache: " & gpapath)
                Exit Sub
            End If
        Catch
            ' Any exception in Execute becomes a single error message using Err.Description, so
            ' the caller receives no exception.
            message.AddError(2, "Fehler bei Polygone in Punkte umwandeln: Ursache: " & Err.Description)
        End Try
    End Sub


End Class
End Namespace
