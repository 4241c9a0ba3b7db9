' Renames an attribute field of a feature layer's class as a geoprocessing tool. The framework
' calls ParameterInfo to build four parameters: input layer, old field, new name and a derived
' output. Validate checks the chosen fields while the dialog is edited and packs a preview output
' whose schema already carries the new name. Execute reads the same indexes and hands the rename
' to ETGW_Core.RenameField. Both methods share m_pParameterInfo: Validate caches the parameter
' definitions there, while Execute overwrites it with the run's values and clears it again in
' Finally.
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.Geoprocessing
Imports System.Xml
Imports etgw_100_92
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports System.Resources


Namespace RaldeLia
''' <summary>
''' Exposed to COM under a fixed GUID; ClassInterfaceType.None means clients reach it only through
''' the interfaces it implements, here IGPFunction.
''' </summary>
<Guid("11C76068-AA8C-4b73-BF9E-4CC437C73FCD"), ClassInterface(ClassInterfaceType.None)> Public Class LORBEVANRenameField
    Implements IGPFunction
    ''' <summary>
    ''' Scratch holder for the parameter value currently being read; Validate and Execute both
    ''' overwrite it for each index, so it carries no meaning between calls.
    ''' </summary>
    Private g_Flag As IGPValue
    ''' <summary>
    ''' Holds the parameter definitions during Validate, but the run's parameter values during
    ''' Execute; it is Nothing after each Execute.
    ''' </summary>
    Private m_pParameterInfo As IArray
    ''' <summary>
    ''' One utilities instance per tool object, used for internal validation, unpacking variables
    ''' and decoding layers and tables.
    ''' </summary>
    Private m_gpUtilities As IGPUtilities = New GPUtilitiesClass
    ''' <summary>
    ''' Created anew at the start of every Execute and used only there.
    ''' </summary>
    Private m_GeoWizard2 As ETGW_Core


#Region "IGPFunction Members"

    ReadOnly Property DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            DisplayName = "Feld umbenennen"

        End Get
    End Property

    ReadOnly Property FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            Return CType(GPFunctionNames.CreateFunctionName(30), IName)
        End Get
    End Property

    ReadOnly Property HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            HelpContext = 2390
        End Get
    End Property

    ReadOnly Property HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            ' No separator is inserted, because DirectoryPath has no trailing one; the constant
            ' has to supply it.
            HelpFile = My.Application.Info.DirectoryPath & PATH_REF_Dokumentation
        End Get
    End Property

    ReadOnly Property MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            MetadataFile = "LORBEVANRenameField.xml"
        End Get
    End Property

    ReadOnly Property Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            Name = "RenameField"
        End Get
    End Property

    ReadOnly Property DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            ' Returning Nothing lets the framework use its standard tool dialog.
            DialogCLSID = Nothing
        End Get
    End Property

    Function GetRenderer(ByVal pParam As IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
        GetRenderer = Nothing
    End Function

    Function IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        ' No license check is made; the tool is always reported as available.
        IsLicensed = True
    End Function

    ''' <summary>
    ''' Builds a fresh array on every call; the order of the four parameters matters because
    ''' Validate and Execute address them only by index 0 to 3. On any exception the property
    ''' returns Nothing.
    ''' </summary>
    ReadOnly Property ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            Dim pParamArray As IArray
            Dim pParam As IGPParameterEdit

            Dim pUID As UID = New UID
            Dim pFieldMapUID As UID = New UID
            Try
                ' ProgID of the custom control assigned to the old-field parameter below.
                pUID.Value = "DEFineFieldChoice.MyFields"

                pParamArray = New ESRI.ArcGIS.esriSystem.Array


                '1. INPUT PARAMETER
                pParam = New GPParameter
                ' Index 0; the other parameters reference its name "in_Features" through
                ' AddDependency.
                With pParam
                    .DataType = New GPFeatureLayerType
                    .Value = New GPFeatureLayer
                    .Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    .DisplayName = "Eingabe-Objektklasse"
                    .Name = "in_Features"
                    .Enabled = True
                    .ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                End With
                pParamArray.Add(pParam)

                '2.Input Alter Field Name
                pParam = New GPParameter
                With pParam
                    .DataType = New FieldType
                    ' Only the listed field types are offered for selection, so geometry and OID
                    ' fields are not in the domain; Validate still rejects them if they arrive
                    ' anyway.
                    Dim pFieldDomain As IGPFieldDomain = New GPFieldDomain
                    pFieldDomain.AddType(esriFieldType.esriFieldTypeDouble)
                    pFieldDomain.AddType(esriFieldType.esriFieldTypeInteger)
                    pFieldDomain.AddType(esriFieldType.esriFieldTypeSingle)
                    pFieldDomain.AddType(esriFieldType.esriFieldTypeSmallInteger)
                    pFieldDomain.AddType(esriFieldType.esriFieldTypeString)
                    pFieldDomain.AddType(esriFieldType.esriFieldTypeDate)
                    pFieldDomain.AddType(esriFieldType.esriFieldTypeBlob)
                    pFieldDomain.AddType(esriFieldType.esriFieldTypeXML)
                    .Domain = pFieldDomain
                    .Value = New Field
                    .Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    .DisplayName = "Alter Feldname"
                    .Enabled = True
                    ' The dependency makes the field list follow the fields of the chosen input
                    ' layer.
                    .AddDependency("in_Features")
                    .Name = "old_Field_Name"
                    .ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                    .ControlCLSID = pUID
                End With
                pParamArray.Add(pParam)


                '3. New Feldname
                pParam = New GPParameter
                ' Index 2: free text; Validate checks it only against existing field names, not
                ' for allowed characters.
                With pParam
                    .DataType = New GPStringType
                    .Value = New GPString
                    .Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    .DisplayName = "Neuer Feldname"
                    .Enabled = True
                    .Name = "neuer_Feldname"
                    .ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                End With
                pParamArray.Add(pParam)


                '4. Output feature layer
                pParam = New GPParameter
                ' Index 3 is derived, so the user never enters it; Validate packs the renamed
                ' preview into it, letting later steps see the new field name.
                With pParam
                    .DataType = New GPFeatureLayerType
                    .Value = New GPFeatureLayer
                    .Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                    .DisplayName = "Vorschau Zeichnungsobjekte"
                    .Enabled = True
                    .Name = "out_Features"
                    .ParameterType = esriGPParameterType.esriGPParameterTypeDerived
                    .AddDependency("in_Features")

                End With
                pParamArray.Add(pParam)

                Return pParamArray
            Catch


                Return Nothing
            End Try

        End Get
    End Property

    ''' <summary>
    ''' The loop relies on index order: index 0 fills pOutputGPValue and pOutputTable, index 1
    ''' stores the old field name in msg_3, and index 2 uses all three. If index 0 is empty, both
    ''' later indexes are skipped.
    ''' </summary>
    Function Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate

        Dim cFC As IFeatureClass = Nothing
        Dim pTable As IDETable = Nothing
        Dim pMsg As IGPMessage
        Try
            Validate = New GPMessages
            Dim pParam As IGPParameter
            Dim msg_3 As String = String.Empty
            Dim pClone As IClone = Nothing
            Dim pOutputGPValue As IGPValue = Nothing
            Dim pOutputTable As IDETable = Nothing
            ' Rebuilt lazily, for example on the first Validate after an Execute has set the field
            ' to Nothing.
            If m_pParameterInfo Is Nothing Then m_pParameterInfo = Me.ParameterInfo
            ' The framework's own checks produce one message per parameter index, which is why
            ' GetMessage(i) and ReplaceError(i, …) below line up with the loop.
            Validate = m_gpUtilities.InternalValidate(m_pParameterInfo, paramvalues, updateValues, True, envMgr)

            For i As Integer = 0 To m_pParameterInfo.Count - 1
                pParam = m_pParameterInfo.Element(i)

                'A1. Parameter, gegentypiesierung und Auslesen der Werte aus der Dialogmaske
                'm_pFlag auf ein Datenelement setzen und für weitere Bearbeitung unpacken
                g_Flag = m_gpUtilities.UnpackGPValue(paramvalues.Element(i))

                'A2. GPMessage auslesen
                pMsg = Validate.GetMessage(i)

                If g_Flag.IsEmpty Then
                    'no value, nothing to check
                    'A3. Wenn ein Value für den Parameter vorhanden ist
                ElseIf i = 0 Then
                    ' A4. Wenn ein Value für den Parameter vorhanden ist
                    If m_gpUtilities.Exists(g_Flag) Then
                        Dim inputValue As String = g_Flag.GetAsText
                        ' Text containing "#" is passed through clsStrings.GetFullPath and written
                        ' back before the value is decoded.
                        If inputValue.Contains("#") Then
                            inputValue = clsStrings.GetFullPath(inputValue)
                            g_Flag.SetAsText(inputValue)
                        End If
                        'decode the value into a feature layer and query filter
                        m_gpUtilities.DecodeFeatureLayer(g_Flag, cFC, Nothing)
                        'decode the value into a table
                        pTable = m_gpUtilities.DecodeDETable(g_Flag)

                    End If
                    ' The preview is built on a clone of the input value, so the schema edits at
                    ' index 2 go to pOutputGPValue rather than to g_Flag; this runs even when the
                    ' input does not exist.
                    pClone = g_Flag
                    pOutputGPValue = pClone.Clone
                    pOutputTable = m_gpUtilities.DecodeDETable(pOutputGPValue)
                ElseIf i = 1 Then

                    If pOutputTable Is Nothing Then
                        ' Without a decoded table there are no fields to check against.
                        Continue For
                    End If
                    Dim fieldName_1 As String = g_Flag.GetAsText
                    Dim fieldIndex_1 As Integer = pOutputTable.Fields.FindField(fieldName_1)

                    If fieldIndex_1 = -1 Then
                        Validate.ReplaceError(i, 2, "Feldname nicht gefunden")
                        ' Leaving the loop also skips index 2, so no preview is packed while the
                        ' old field name is unknown.
                        Exit For
                    End If

                    Dim pField_1 As IField = pOutputTable.Fields.Field(fieldIndex_1)

                    ' The three checks are independent and ReplaceError overwrites the message for
                    ' this index, so the last failing check wins: a non-editable OID field reports
                    ' the "nicht editierbar" text.
                    If pField_1.Type = esriFieldType.esriFieldTypeGeometry Then
                        Validate.ReplaceError(i, 2, "Das ausgewählte Feld ist eines Geometryfeld.")
                    End If

                    If pField_1.Type = esriFieldType.esriFieldTypeOID Then
                        Validate.ReplaceError(i, 2, "Das ausgewählte Feld ist eines ID Attributsfeld.")
                    End If

                    If Not pField_1.Editable Then
                        Validate.ReplaceError(i, 2, "Das ausgewählte Feld ist nicht editierbar: " & pField_1.Name)
                    End If

                    ' Recorded even when one of the checks above failed; index 2 uses it to locate
                    ' the field to rename.
                    msg_3 = fieldName_1

                    'A5. Wenn ein Value für den Parameter vorhanden ist
                ElseIf i = 2 Then
                    If pOutputGPValue Is Nothing Then
                        Continue For
                    End If

                    ' Decoded again from the cloned value so the new schema is set on the table
                    ' behind pOutputGPValue.
                    pOutputTable = m_gpUtilities.DecodeDETable(pOutputGPValue)

                    Dim fieldName_2 As String = g_Flag.GetAsText
                    Dim fieldIndex_2 As Integer = pOutputTable.Fields.FindField(fieldName_2)

                    If fieldIndex_2 <> -1 Then
                        ' Processing continues after this error, so the preview is still built.
                        Validate.ReplaceError(i, 2, "Neuer Feldname " & fieldName_2 & " bereits vorhanden.")
                    End If

                    ' Rebuilds the whole field list from clones in the original order and renames
                    ' only the matching one. Example: fields OBJECTID, Shape, NAME with old "NAME"
                    ' and new "BEZ" become OBJECTID, Shape, BEZ, each keeping its type.
                    Dim pFieldsEdit As IFieldsEdit = New Fields
                    If msg_3 <> "" Then
                        Dim pClone_2 As IClone = Nothing
                        For j As Integer = 0 To pOutputTable.Fields.FieldCount - 1
                            Dim pField As IField = pOutputTable.Fields.Field(j)
                            If pField.Name = msg_3 Then
                                pClone = pField
                                Dim pFieldEdit As IFieldEdit = pClone.Clone
                                pFieldEdit.Name = fieldName_2
                                pFieldsEdit.AddField(pFieldEdit)
                            Else
                                pClone_2 = pField
                                pFieldsEdit.AddField(pClone_2.Clone)
                            End If
                        Next
                    End If

                    ' The schema is replaced only when index 1 supplied an old field name;
                    ' otherwise the clone keeps the input's fields.
                    If msg_3 <> "" Then pOutputTable.Fields = pFieldsEdit

                    pParam = paramvalues.Element(3)
                    ' Packs the cloned, renamed value into the derived output at index 3 of the
                    ' values, not of the definitions.
                    m_gpUtilities.PackGPValue(pOutputGPValue, pParam)

                End If

            Next

            Return Validate


        Catch ex As Exception
            ' Any exception becomes an error message added to whatever messages were collected so
            ' far, and the method still returns them instead of throwing.
            Validate.AddError(2, "fehler im validate: " & vbNewLine & Err.Description)
            Return Validate
        End Try
    End Function


    ''' <summary>
    ''' Reads the input layer, old name and new name by index from the values, unpacking model
    ''' variables, and performs the rename; the derived output at index 3 is not written here.
    ''' </summary>
    Sub Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute
        Dim success As Boolean
        Dim pFC As IFeatureClass = Nothing
        Try
            m_GeoWizard2 = New ETGW_Core


            ' From here on the field holds values, not definitions; Finally resets it so the next
            ' Validate rebuilds the definitions.
            m_pParameterInfo = paramvalues
            'A1. Parameter, gegentypiesierung und Auslesen der Werte aus der Dialogmaske
            'A1.1 input features
            Dim pParam As IGPParameter = m_pParameterInfo.Element(0)

            g_Flag = pParam.Value
            ' In a model the value may be a variable, which has to be unpacked before it can be
            ' decoded.
            If TypeOf g_Flag Is IGPVariable Then g_Flag = m_gpUtilities.UnpackGPValue(g_Flag)

            ' Only the feature class is needed; no query filter is requested.
            m_gpUtilities.DecodeFeatureLayer(g_Flag, pFC, Nothing)

            ' 1.2 old Feature Name
            pParam = m_pParameterInfo.Element(1)

            g_Flag = pParam.Value
            Dim d_Feld_alt As String

            If TypeOf g_Flag Is IGPVariable Then g_Flag = m_gpUtilities.UnpackGPValue(g_Flag)
            d_Feld_alt = g_Flag.GetAsText

            ' 1.3 new Feature Name
            pParam = m_pParameterInfo.Element(2)

            g_Flag = pParam.Value

            Dim d_Feld_neu As String

            If TypeOf g_Flag Is IGPVariable Then g_Flag = m_gpUtilities.UnpackGPValue(g_Flag)
            d_Feld_neu = g_Flag.GetAsText

            Dim e As String = String.Empty

            ' e starts empty and is appended to the error message only when the call reports
            ' failure.
            success = m_GeoWizard2.RenameField(pFC, d_Feld_alt, d_Feld_neu, e)
            If Not success Then
                message.AddError(2, "Error in RenaField:" & e)
            End If


        Catch
            ' Exceptions are turned into a tool error message rather than passed on to the
            ' framework.
            message.AddError(2, "function General error: " & vbNewLine & Err.Description)

        Finally
            m_pParameterInfo = Nothing
        End Try
    End Sub

#End Region

End Class
End Namespace
