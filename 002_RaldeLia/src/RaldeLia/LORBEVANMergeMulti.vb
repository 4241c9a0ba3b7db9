' Defines a geoprocessing tool that merges one input feature layer with a table of further feature
' layers into a new output feature class, handing the merge itself to ETGW_Core.MergeMulti.
' ParameterInfo fixes three parameters in this order: input layer, layer table, output class.
' Validate and Execute both read paramvalues at positions 0, 1 and 2. Validate runs the standard
' GPUtilities checks, compares each table entry's ET_MinName with the input's, and builds the
' output schema from the input's fields plus two extra fields. Execute decodes the same three
' values, clears or rejects an existing output according to the overwrite setting, and reports
' failures through the message object rather than throwing.
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Framework

Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geoprocessing
Imports VelriVan.BaseTools



Namespace RaldeLia
''' <summary>
''' Geoprocessing function whose parameter definitions, validation and execution all rely on the
''' same fixed parameter positions.
''' </summary>
Public Class LORBEVANMergeMulti
    Implements ESRI.ArcGIS.Geoprocessing.IGPFunction

    ''' <summary>
    ''' Holds whichever parameter value Validate or Execute is handling at the moment; each assigns
    ''' it before reading it, so no value carries over between calls.
    ''' </summary>
    Private pInVal As ESRI.ArcGIS.Geodatabase.IGPValue
    ''' <summary>
    ''' Parameter definitions that Validate fills from ParameterInfo on its first call and reuses
    ''' afterwards, so the definitions are built once per instance.
    ''' </summary>
    Private pParamArray As ESRI.ArcGIS.esriSystem.IArray
    Private pGPUtilities As ESRI.ArcGIS.Geoprocessing.GPUtilities = New ESRI.ArcGIS.Geoprocessing.GPUtilities
    ''' <summary>
    ''' Recreated by both IsLicensed and Execute, so Execute does not depend on IsLicensed having
    ''' run first.
    ''' </summary>
    Private objETGW_Core As etgw_100_92.ETGW_Core

    Public ReadOnly Property DisplayName As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            Return ResourceText.GetText("aully1")
        End Get
    End Property

    Public ReadOnly Property FullName As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            Return GPFunction(53)
        End Get
    End Property

    Public ReadOnly Property HelpContext As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            Return 4040
        End Get
    End Property

    Public ReadOnly Property HelpFile As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            ' Plain string concatenation, so any separator between the application folder and the
            ' file name has to come from the resource text.
            Return My.Application.Info.DirectoryPath + ResourceText.GetText("pass3")
        End Get
    End Property

    Public ReadOnly Property MetadataFile As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            Return ResourceText.GetText("mulp1")
        End Get
    End Property

    Public ReadOnly Property Name As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            Return ResourceText.GetText("MUlP1")
        End Get
    End Property

    Public ReadOnly Property DialogCLSID As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            Return Nothing
        End Get
    End Property

    Public Function GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
        Return Nothing
    End Function

    Public Function IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        objETGW_Core = New etgw_100_92.ETGW_Core
        ' Returns True only when ET_Torbi(552988) yields exactly 101; any other result reports the
        ' tool as unlicensed.
        If objETGW_Core.ET_Torbi(552988) = 101 Then Return True 'checklicence
        Return False
    End Function

    Public ReadOnly Property ParameterInfo As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            Dim uida As New ESRI.ArcGIS.esriSystem.UID
            Try
                ' This UID becomes the ControlCLSID of the layer-table parameter below.
                uida.Value = ResourceText.GetText("mulp2")
                Dim [ParamArray] As New ESRI.ArcGIS.esriSystem.Array

                ' Parameter 0 is the required input feature layer. Validate uses its ET_MinName as
                ' the reference name and its fields as the template for the output schema.
                Dim Param0 As ESRI.ArcGIS.Geoprocessing.IGPParameterEdit
                Param0 = New ESRI.ArcGIS.Geoprocessing.GPParameter
                Param0.DataType = New ESRI.ArcGIS.Geoprocessing.GPFeatureLayerType
                Param0.Value = New ESRI.ArcGIS.Geoprocessing.GPFeatureLayer
                Param0.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                Param0.DisplayName = ResourceText.GetText("EMT1")
                Param0.Enabled = True
                Param0.Name = ResourceText.GetText("mulp3")
                Param0.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeRequired
                [ParamArray].Add(Param0)

                Dim Param1 As ESRI.ArcGIS.Geoprocessing.IGPParameterEdit
                ' Parameter 1 is a value table with a single feature-layer column, whose header
                ' text comes from a resource and whose width is 100. Execute reads only column 0
                ' of each row.
                Dim fcNameValueTabletype As ESRI.ArcGIS.Geoprocessing.IGPValueTableType
                fcNameValueTabletype = New ESRI.ArcGIS.Geoprocessing.GPValueTableType

                Dim fFeatureLayerType As ESRI.ArcGIS.Geodatabase.IGPDataType
                fFeatureLayerType = New ESRI.ArcGIS.Geoprocessing.GPFeatureLayerType
                fcNameValueTabletype.AddDataType(fFeatureLayerType, ResourceText.GetText("baty27"), 100, Nothing)
                Param1 = New ESRI.ArcGIS.Geoprocessing.GPParameter
                Param1.DataType = fcNameValueTabletype

                ' The initial value gets the same feature-layer column, so the empty table starts
                ' with the layout declared above.
                Dim pValueTable As IGPValueTable
                pValueTable = New GPValueTable
                pValueTable.AddDataType(fFeatureLayerType)
                Param1.Value = pValueTable

                Param1.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                Param1.DisplayName = ResourceText.GetText("EMT2")
                Param1.Enabled = True
                Param1.Name = ResourceText.GetText("mulp4")
                Param1.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeRequired
                Param1.ControlCLSID = uida
                [ParamArray].Add(Param1)

                ' Parameter 2 is the required output feature class. Validate replaces its value
                ' with a clone that carries the derived shape type and fields.
                Dim Param2 As ESRI.ArcGIS.Geoprocessing.IGPParameterEdit
                Param2 = New ESRI.ArcGIS.Geoprocessing.GPParameter
                Param2.DataType = New ESRI.ArcGIS.Geodatabase.DEFeatureClassType
                Param2.Value = New ESRI.ArcGIS.Geodatabase.DEFeatureClass
                ' 'This is the the output
                Param2.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionOutput
                Param2.DisplayName = ResourceText.GetText("ulp7")
                Param2.Enabled = True
                Param2.Name = ResourceText.GetText("mulp8")
                Param2.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeRequired
                [ParamArray].Add(Param2)
                Return [ParamArray]
            Catch
                ' Any failure while building the definitions yields Nothing instead of a partial
                ' array.
                Return Nothing
            End Try
        End Get
    End Property

    Public Function Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate

        Dim i As Integer

        Dim myOutWS As ESRI.ArcGIS.Geodatabase.IFeatureClass = Nothing
        Dim myOutWS1 As ESRI.ArcGIS.Geodatabase.IFeatureClass = Nothing
        Dim FCval As ESRI.ArcGIS.Geodatabase.IGPMessage
        Dim FCErrs As ESRI.ArcGIS.Geodatabase.IGPMessages = New ESRI.ArcGIS.Geodatabase.GPMessages

        Dim pGPParameter2 As ESRI.ArcGIS.Geoprocessing.IGPParameter
        Dim pGPParameter As ESRI.ArcGIS.Geoprocessing.IGPParameter
        Dim onom As String = String.Empty

        Dim onom1 As String = String.Empty
        Try
            If pParamArray Is Nothing Then pParamArray = ParameterInfo

            ' The standard checks run first. The custom checks below only replace the message at
            ' index i, so messages stay aligned with parameters by position.
            FCErrs = pGPUtilities.InternalValidate(pParamArray, paramvalues, updateValues, True, envMgr)

            ' Order matters here: parameter 0 is handled before parameter 1, so onom already holds
            ' the input's ET_MinName when the table entries are compared.
            For i = 0 To pParamArray.Count - 1

                pGPParameter = pParamArray.Element(i)
                pGPParameter2 = paramvalues.Element(i)
                pInVal = pGPUtilities.UnpackGPValue(pGPParameter2)
                FCval = FCErrs.GetMessage(i)

                ' Empty values get no custom check and keep whatever message InternalValidate
                ' produced.
                If Not pInVal.IsEmpty Then
                    If i = 0 Then 'make sure inputfc does exit
                        ' For the input, existence is tested on the raw text. Text containing the
                        ' pass26 resource string is decoded with ET_Decode and written back only
                        ' afterwards.
                        If pGPUtilities.Exists(pInVal) = True Then
                            Dim tmps As String = pInVal.GetAsText
                            If tmps.Contains(ResourceText.GetText("pass26")) = True Then 'indexplan
                                tmps = ET_Extension.VelriVan.ET_BASE.Base.ET_Decode(tmps)
                                pInVal.SetAsText(tmps)
                            End If
                            Dim pQueryFilter As ESRI.ArcGIS.Geodatabase.IQueryFilter = Nothing
                            pGPUtilities.DecodeFeatureLayer(pInVal, myOutWS, pQueryFilter)
                            ' If the input does not exist, onom stays String.Empty. The comparison
                            ' below then flags every existing table entry whose ET_MinName is not
                            ' empty.
                            onom = ET_Extension.VelriVan.ET_BASE.Base.ET_MinName(myOutWS)
                        End If
                    ElseIf i = 1 Then 'make sue input table (can be fcmulti) list is corrct
                        Dim oTable As ESRI.ArcGIS.Geoprocessing.IGPValueTable
                        oTable = pInVal
                        Dim FCs(0 To oTable.RecordCount) As ESRI.ArcGIS.Geodatabase.IFeatureClass
                        For k = 0 To oTable.RecordCount - 1
                            Dim OneValue As IGPValue = oTable.GetValue(k, 0)
                            onom1 = OneValue.GetAsText
                            ' Unlike the input, each table entry is decoded before its existence
                            ' test, so an encoded entry is checked in its decoded form.
                            If onom1.Contains(ResourceText.GetText("pass26")) = True Then 'indexplan
                                onom1 = ET_Extension.VelriVan.ET_BASE.Base.ET_Decode(onom1)
                                OneValue.SetAsText(onom1)

                            End If
                            If Not OneValue.IsEmpty AndAlso pGPUtilities.Exists(OneValue) Then
                                Dim pQueryFilter As ESRI.ArcGIS.Geodatabase.IQueryFilter = Nothing
                                pGPUtilities.DecodeFeatureLayer(OneValue, myOutWS1, pQueryFilter)
                                Dim onom2 As String = ET_Extension.VelriVan.ET_BASE.Base.ET_MinName(myOutWS1)
                                ' Example: with input name "A" and entries yielding "A" and "B",
                                ' only the "B" entry sets an error on parameter 1. Each mismatch
                                ' replaces the previous message, so only the last one is shown.
                                If onom2 <> onom Then FCErrs.ReplaceError(i, 2, OneValue.GetAsText + ResourceText.GetText("asssafe12"))
                            End If
                        Next k
                    ElseIf i = 2 Then ' output path must contains a path to a workspace that exist
                        Dim onom11 As String = pInVal.GetAsText
                        If onom11.Contains(ResourceText.GetText("pass26")) = True Then 'indexplan
                            onom11 = ET_Extension.VelriVan.ET_BASE.Base.ET_Decode(onom11)
                        End If
                        Dim PathName As String = ET_Extension.VelriVan.ET_BASE.Base.ET_MinPathNameFromName(onom11)
                        ' Without a recognisable path there is nothing to derive, and the output
                        ' keeps its InternalValidate message.
                        If PathName = String.Empty Then Continue For

                        Dim DEWS As ESRI.ArcGIS.Geodatabase.IGPValue
                        Dim pGPParameter5 As ESRI.ArcGIS.Geoprocessing.IGPParameter
                        ' The schema comes from parameter 0, which is read again from paramvalues
                        ' and decoded as a DE table. If that decode fails, the loop ends with no
                        ' output schema set.
                        pGPParameter5 = paramvalues.Element(0)
                        DEWS = pGPUtilities.UnpackGPValue(pGPParameter5)
                        Dim pDEWS As ESRI.ArcGIS.Geodatabase.IDETable
                        pDEWS = pGPUtilities.DecodeDETable(DEWS)
                        If pDEWS Is Nothing Then Exit For
                        Dim pDEFeatureClas As ESRI.ArcGIS.Geodatabase.IDEFeatureClass = pDEWS
                        Dim pFieldsEdit As ESRI.ArcGIS.Geodatabase.IFieldsEdit = pDEWS.Fields
                        Dim pClone As ESRI.ArcGIS.esriSystem.IClone
                        pClone = pFieldsEdit
                        ' The fields are cloned so that adding fields below leaves the input's own
                        ' field collection unchanged.
                        Dim pFieldsEdit1 As ESRI.ArcGIS.Geodatabase.IFieldsEdit = pClone.Clone
                        Dim pFields1 As ESRI.ArcGIS.Geodatabase.IFields = Nothing
                        ' The path kind returned by ET_MinPathNameFromName picks the field
                        ' conversion. Any other kind becomes an error on the output and ends the
                        ' loop.
                        Select Case PathName 'validate output path
                            Case ResourceText.GetText("FDBCMu4") ' FileGD
                                pFields1 = ET_Gen.FLBGetFields(pFieldsEdit1)
                            Case ResourceText.GetText("shcmu5") 'ShapeFile
                                pFields1 = ET_ADO.ADOGetFields(pFieldsEdit1)
                            Case Else
                                FCErrs.ReplaceError(i, 2, pGPParameter.DisplayName + ResourceText.GetText("asd12")) ' output is not a valid format for this function
                                Exit For
                        End Select
                        ' A converter that returns Nothing leaves the unconverted clone in use.
                        If Not pFields1 Is Nothing Then
                            pFieldsEdit1 = pFields1
                        End If
                        Dim fieldindex As Long
                        ' Each of the two extra fields is added only when it is absent, so an
                        ' input that already has them never gets duplicates.
                        fieldindex = pFieldsEdit1.FindField(ResourceText.GetText("mulp24"))
                        If fieldindex = -1 Then
                            Dim pFieldEdit As IFieldEdit
                            pFieldEdit = New Field
                            pFieldEdit.Name = ResourceText.GetText("mulp24")
                            pFieldEdit.Type = esriFieldType.esriFieldTypeInteger
                            pFieldsEdit1.AddField(pFieldEdit)
                        End If
                        fieldindex = pFieldsEdit1.FindField(ResourceText.GetText("mulp10"))
                        If fieldindex = -1 Then
                            Dim pFieldEdit As IFieldEdit
                            pFieldEdit = New Field
                            pFieldEdit.Name = ResourceText.GetText("mulp10")
                            pFieldEdit.Type = esriFieldType.esriFieldTypeString
                            pFieldsEdit1.AddField(pFieldEdit)
                        End If
                        Dim newWorkspace As ESRI.ArcGIS.Geodatabase.IGPValue
                        ' The output value is cloned and filled, then packed back into parameter
                        ' 2's value. Later reads of that parameter therefore see the input's shape
                        ' type and the extended field list.
                        Dim pClone1 As ESRI.ArcGIS.esriSystem.IClone = pInVal
                        newWorkspace = pClone1.Clone
                        Dim myOutWS3 As ESRI.ArcGIS.Geodatabase.IDEFeatureClass = newWorkspace

                        myOutWS3.ShapeType = pDEFeatureClas.ShapeType

                        Dim pIDETable1 As ESRI.ArcGIS.Geodatabase.IDETable = CType(myOutWS3, ESRI.ArcGIS.Geodatabase.IDETable)
                        pIDETable1.Fields = pFieldsEdit1

                        newWorkspace = pIDETable1
                        pGPUtilities.PackGPValue(newWorkspace, pGPParameter2)

                    End If
                End If
            Next i
            Validate = FCErrs

        Catch
            ' Any exception adds one error built from resource text and Err.Description, then
            ' returns the messages collected so far.
            FCErrs.AddError(2, ResourceText.GetText("asd53") + Err.Description + "')")
            Return FCErrs
        End Try
    End Function

    Public Sub Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute

        Dim myInWS As ESRI.ArcGIS.Geodatabase.IFeatureClass = Nothing
        Dim myOutWS As ESRI.ArcGIS.Geodatabase.IFeatureClass = Nothing

        Dim pGPParameter As ESRI.ArcGIS.Geoprocessing.IGPParameter

        Try
            objETGW_Core = New etgw_100_92.ETGW_Core

            ' This local shadows the cached field, so Execute works only on the values passed in
            ' and leaves Validate's cached definitions untouched.
            Dim pParamArray As ESRI.ArcGIS.esriSystem.IArray = paramvalues
            pGPParameter = pParamArray.Element(0)
            pInVal = pGPParameter.Value
            ' A value that arrives as a geoprocessing variable is unpacked to its underlying value
            ' first; the same step repeats for each parameter.
            Dim Info As ESRI.ArcGIS.Geodatabase.IGPVariable = TryCast(pInVal, ESRI.ArcGIS.Geodatabase.IGPVariable)
            If Not Info Is Nothing Then
                pInVal = pGPUtilities.UnpackGPValue(pInVal)
            End If
            Dim pQueryFilter As ESRI.ArcGIS.Geodatabase.IQueryFilter = Nothing
            pGPUtilities.DecodeFeatureLayer(pInVal, myInWS, pQueryFilter)
            pGPParameter = pParamArray.Element(1)

            pInVal = pGPParameter.Value
            Info = TryCast(pInVal, ESRI.ArcGIS.Geodatabase.IGPVariable)
            If Not Info Is Nothing Then
                pInVal = pGPUtilities.UnpackGPValue(pInVal)
            End If

            Dim oTable As IGPValueTable
            oTable = pInVal

            ' FCs is indexed by table row, so FCs(k) belongs to row k. Rows that are empty or
            ' missing stay Nothing, and the extra slot past the last row is always Nothing.
            Dim FCs(0 To oTable.RecordCount) As IFeatureClass
            For k = 0 To oTable.RecordCount - 1
                Dim OneValue As IGPValue = oTable.GetValue(k, 0)
                If Not OneValue.IsEmpty AndAlso pGPUtilities.Exists(OneValue) Then
                    ' The filter is reset so that each decode starts from Nothing; only the
                    ' decoded feature class is kept.
                    pQueryFilter = Nothing
                    pGPUtilities.DecodeFeatureLayer(OneValue, myOutWS, pQueryFilter)
                    FCs(k) = myOutWS
                End If
            Next k
            pGPParameter = pParamArray.Element(2)

            pInVal = pGPParameter.Value
            Info = TryCast(pInVal, ESRI.ArcGIS.Geodatabase.IGPVariable)
            If Not Info Is Nothing Then
                pInVal = pGPUtilities.UnpackGPValue(pInVal)
            End If
            Dim outName As String = pInVal.GetAsText
            Dim geoprocessor As ESRI.ArcGIS.Geoprocessing.IGeoProcessorSettings = envMgr
            ' An existing output is deleted with a warning only when the overwrite setting is on.
            ' Otherwise the tool stops with an error before MergeMulti runs.
            If pGPUtilities.Exists(pInVal) Then
                If geoprocessor.OverwriteOutput = True Then
                    message.AddWarning(outName + ResourceText.GetText("asd204"))
                    pGPUtilities.Delete(pInVal)
                Else
                    message.AddError(2, outName + ResourceText.GetText("asd205"))
                    Exit Sub
                End If
            End If
            Dim ErrSt As String = String.Empty

            ' MergeMulti receives the input feature class, the row-aligned FCs array and the
            ' output text. A Nothing result counts as failure, with ErrSt supplying the reason.
            myOutWS = objETGW_Core.MergeMulti(myInWS, FCs, outName, ErrSt)

            If myOutWS Is Nothing Then
                message.AddError(2, ResourceText.GetText("asd202") + ErrSt)
                Exit Sub
            End If
        Catch
            ' Any exception is reported as an error carrying Err.Description and ends the run
            ' without rethrowing, so the host learns of the failure only through message.
            message.AddError(2, ResourceText.GetText("LORBEVANMergeMulti.Execute") + Err.Description)
            Return
        End Try
    End Sub
End Class
End Namespace
