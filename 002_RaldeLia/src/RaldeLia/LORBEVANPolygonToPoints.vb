' Adds an ArcGIS geoprocessing tool that turns a polygon feature layer into a point feature class,
' handing the conversion itself to the ETGW core object's PolygonToPoint. ParameterInfo defines
' four parameters in a fixed order: input polygon layer, output feature class, a scale picked from
' four coded values, and an optional boolean. Validate checks the current values against those
' definitions, and for the output it builds a point-shaped schema from a copy of the input's
' fields. Execute unpacks the same four values by index and calls the core. m_pTaskArgs is shared
' by Validate and Execute, and Execute clears it on exit.
Imports System.Data.OleDb
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Editor
Imports NorlaTro
Imports ETGW = etgw_100_92
Namespace RaldeLia
''' <summary>
''' Implements IGPFunction so the geoprocessing framework can list, validate and run the tool;
''' indices 0 to 3 in Validate and Execute must follow the order in which ParameterInfo adds
''' parameters.
''' </summary>
Public Class LORBEVANPolygonToPoints
    Implements ESRI.ArcGIS.Geoprocessing.IGPFunction

#Region "Class Members"

    ''' <summary>
    ''' Scratch slot for whichever parameter value is being handled; every step in Validate and
    ''' Execute overwrites it, so it carries nothing from one call to the next.
    ''' </summary>
    Private m_val As IGPValue
    ''' <summary>
    ''' Holds the parameter definitions once Validate has filled it, holds the run's values while
    ''' Execute is running, and is Nothing after Execute returns.
    ''' </summary>
    Private m_pTaskArgs As IArray
    Private m_pGPUtilities As GPUtilities
    ''' <summary>
    ''' Created in IsLicensed and created again at the start of Execute, so Execute does not depend
    ''' on an earlier IsLicensed call.
    ''' </summary>
    Private m_VelriVan As ETGW.ETGW_Core
    ''' <summary>
    ''' Scale text such as "1:500", captured in Validate, where it decides whether the three extra
    ''' scale fields go into the output schema; Execute reads the scale straight from parameter 2
    ''' instead.
    ''' </summary>
    Private m_Category As String

#End Region

#Region "Class Constructor"
    Public Sub New()
        m_pGPUtilities = New GPUtilities
        m_Category = String.Empty
    End Sub
#End Region

#Region "IGPFunction Interface Members"

    Private ReadOnly Property IGPFunction_DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            Return "Poligon oblastinän üldsünink anarduar"
        End Get
    End Property

    Private ReadOnly Property IGPFunction_FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            Return CType(LORBEVANFunctions.GetFunctionName(16), ESRI.ArcGIS.esriSystem.IName)
        End Get
    End Property

    ReadOnly Property IGPFunction_HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            Return 2340
        End Get
    End Property

    ReadOnly Property IGPFunction_HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            ' Resolved against the directory of the running application assembly, so the help file
            ' is looked up beside it.
            Return My.Application.Info.DirectoryPath & "\VelriVan.chm"
        End Get
    End Property


    Private ReadOnly Property IGPFunction_MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            Return "LORBEVANPolygonToPoints.xml"
        End Get
    End Property

    Private ReadOnly Property IGPFunction_Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            Return "LORBEVANPolygonToPoints"
        End Get
    End Property

    Private ReadOnly Property IGPFunction_DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            ' Returning Nothing leaves the framework to show its default parameter dialog.
            Return Nothing
        End Get
    End Property

    Private Function IGPFunction_GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
        Return Nothing
    End Function

    Private Function IGPFunction_IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        m_VelriVan = New ETGW.ETGW_CoreClass
        ' The tool counts as licensed only when ET_Torbi returns exactly 101 for this argument;
        ' any other result disables it, and exceptions from creating the core or from the call are
        ' not caught here.
        If m_VelriVan.ET_Torbi(552988) = 101 Then
            Return True
        Else
            Return False
        End If
    End Function

    Private ReadOnly Property IGPFunction_ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            Dim uidValue As UID = New UIDClass
            ' Any exception while the definitions are being built gives the caller Nothing instead
            ' of a partially filled array.
            Try
                Dim pArray As IArray = New ArrayClass

                '0
                Dim pParam As IGPParameterEdit = New GPParameterClass
                Dim pFLayerDom As IGPFeatureClassDomain = New GPFeatureClassDomainClass
                ' The input is restricted to polygon layers, so the point output derived later
                ' always comes from polygon features.
                pFLayerDom.AddType(esriGeometryType.esriGeometryPolygon)
                pParam.DataType = New GPFeatureLayerTypeClass
                pParam.Domain = pFLayerDom
                pParam.Value = New GPFeatureLayerClass
                pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParam.DisplayName = "Sisesdatav töötletav Landuse kiht (poligonikiht)"
                pParam.Name = "Input_Feature_Class"
                pParam.Enabled = True
                pParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pArray.Add(pParam)

                '1
                pParam = New GPParameterClass
                ' The output is declared as a data-element feature class; Validate later replaces
                ' its value with a point-shaped clone that carries the derived fields, which lets
                ' later tools see the output schema before Execute runs.
                pParam.DataType = New DEFeatureClassType
                pParam.Value = New DEFeatureClass
                pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                pParam.DisplayName = "Prognoositav tulemuslik gdb Landuse kiht (punktikiht)"
                pParam.Enabled = True
                pParam.Name = "Output_Feature_Class"
                pParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pArray.Add(pParam)

                '2
                pParam = New GPParameterClass
                pParam.DataType = New GPStringType
                pParam.Value = New GPString
                pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParam.DisplayName = "Tasõsitüüp"
                pParam.Enabled = True
                pParam.Name = "Scale"
                pParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                ' Each code equals its name, so GetAsText returns strings such as "1:500", and
                ' Validate compares against that exact text.
                Dim pCoded As IGPCodedValueDomain = New GPCodedValueDomainClass
                pCoded.AddStringCode("1:500", "1:500")
                pCoded.AddStringCode("1:1000", "1:1000")
                pCoded.AddStringCode("1:2000", "1:2000")
                pCoded.AddStringCode("1:5000", "1:5000")
                pParam.Domain = pCoded
                pArray.Add(pParam)

                '3  
                pParam = New GPParameterClass
                pParam.DataType = New GPBooleanType
                pParam.Value = New GPBoolean
                pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParam.DisplayName = "Kui väljund LandUse kiht on olemas, kirjutada üle"
                pParam.Enabled = True
                pParam.Name = "Overwrite_the_output"
                ' Optional, so an empty value is skipped in Validate, while Execute still casts
                ' whatever value it holds to IGPBoolean.
                pParam.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                pArray.Add(pParam)

                Return pArray
            Catch
                Return Nothing
            End Try
        End Get
    End Property

    Private Function IGPFunction_Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate

        Dim pGPMsg As IGPMessage
        Dim pInputFC As IFeatureClass = Nothing
        Dim pGPMessages As IGPMessages = New GPMessagesClass
        Try

            ' The definitions are built on first use; because Execute clears the field, the first
            ' Validate after a run builds them again.
            If (IsNothing(m_pTaskArgs)) Then
                m_pTaskArgs = Me.IGPFunction_ParameterInfo
            End If

            ' InternalValidate checks the values against the definitions and returns one message
            ' per parameter, which is why GetMessage(i) and ReplaceError(i, ...) below line up
            ' with index i.
            pGPMessages = m_pGPUtilities.InternalValidate(m_pTaskArgs, paramvalues, updateValues, True, envMgr)


            For i As Integer = 0 To (m_pTaskArgs.Count - 1)
                Dim pExpectedDataType As IGPParameter = m_pTaskArgs.Element(i)
                Dim pParam As IGPParameter = paramvalues.Element(i)
                Me.m_val = Me.m_pGPUtilities.UnpackGPValue(pParam)

                pGPMsg = pGPMessages.GetMessage(i)
                ' Empty values get no further checks here; whether an empty required value is
                ' reported is left to the message InternalValidate produced.
                If Me.m_val.IsEmpty Then
                    Continue For
                Else
                    ' An input that does not exist yet is skipped; for one that exists, text
                    ' containing a backslash is passed through ET_StringRight and the result is
                    ' stored back into the value.
                    If (i = 0) AndAlso Not Me.m_pGPUtilities.Exists(m_val) Then
                        Continue For
                    ElseIf i = 0 Then
                        Dim valGeodatabase As String = m_val.GetAsText
                        If valGeodatabase.Contains("\") Then
                            valGeodatabase = ET_Basic.ET_StringRight(valGeodatabase)
                            m_val.SetAsText(valGeodatabase)
                        End If
                        Continue For
                    End If

                    ' For the output parameter, the input's fields are copied, adapted and given
                    ' point geometry, so the output schema follows whatever input is currently
                    ' chosen.
                    If i = 1 Then
                        Dim valGeodatabase As String = m_val.GetAsText
                        If valGeodatabase.Contains("\") Then valGeodatabase = ET_Basic.ET_StringRight(valGeodatabase)
                        Dim ValFilename As String = ET_Basic.ET_StringFilename(valGeodatabase)
                        ' An empty file name from ET_StringFilename leaves nothing to check, so
                        ' the output is left as it is.
                        If ValFilename = String.Empty Then Continue For
                        Dim pInputGPValue As IGPParameter = paramvalues.Element(0)
                        Dim pinputFCgp As IGPValue = Me.m_pGPUtilities.UnpackGPValue(pInputGPValue)
                        Dim FeaturesClasse As IDETable = Me.m_pGPUtilities.DecodeDETable(pinputFCgp)

                        ' If the input cannot be decoded, the loop ends here, and parameters 2 and
                        ' 3 get no checks of their own in this pass.
                        If FeaturesClasse Is Nothing Then Exit For

                        Dim IDEFeatures As IDEFeatureClass = CType(FeaturesClasse, IDEFeatureClass)

                        Dim pFieldsEdit01 As IFieldsEdit = FeaturesClasse.Fields
                        Dim pClone1 As IClone = pFieldsEdit01

                        ' Clones the field set so that adding fields below does not change the
                        ' input's own data element.
                        Dim pFieldsEdit02 As IFieldsEdit = pClone1.Clone
                        Dim pFields As IFields = Nothing


                        ' Only the names "psDistricts" and "psCounties" are accepted, and each
                        ' picks its own template builder; any other name replaces parameter 1's
                        ' message with an error and ends the loop.
                        If ValFilename = "psDistricts" Then
                            pFields = ET_Basic.ET_DistrictsTemplateFields(CType(pFieldsEdit02, IFields))
                        ElseIf ValFilename = "psCounties" Then
                            pFields = ET_Basic.ET_CountiesTemplateFields(CType(pFieldsEdit02, IFields))
                        Else
                            pGPMessages.ReplaceError(i, 2, pExpectedDataType.DisplayName & " input has not a correct filename, ...")
                            Exit For
                        End If

                        ' The template result replaces the clone only when it is not Nothing;
                        ' otherwise the cloned input fields are used unchanged.
                        If Not pFields Is Nothing Then pFieldsEdit02 = pFields

                        ' Each field is added only when FindField returns -1, so repeated Validate
                        ' calls never duplicate it; for example, an input that already has
                        ' KY_KORDAJA keeps its existing definition, and only LU_PUU_KASV and
                        ' LU_RAIE are appended.
                        Dim index As Long = pFieldsEdit02.FindField("KY_KORDAJA")
                        If index = -1 Then
                            Dim FieldTmp As IFieldEdit = New FieldClass
                            FieldTmp.Name = "KY_KORDAJA"
                            FieldTmp.Type = esriFieldType.esriFieldTypeDouble
                            pFieldsEdit02.AddField(CType(FieldTmp, IField))
                        End If

                        index = pFieldsEdit02.FindField("LU_PUU_KASV")
                        If index = -1 Then
                            Dim FieldTmp As IFieldEdit = New FieldClass
                            FieldTmp.Name = "LU_PUU_KASV"
                            FieldTmp.Type = esriFieldType.esriFieldTypeDouble
                            pFieldsEdit02.AddField(CType(FieldTmp, IField))
                        End If

                        index = pFieldsEdit02.FindField("LU_RAIE")
                        If index = -1 Then
                            Dim FieldTmp As IFieldEdit = New FieldClass
                            FieldTmp.Name = "LU_RAIE"
                            FieldTmp.Type = esriFieldType.esriFieldTypeInteger
                            pFieldsEdit02.AddField(CType(FieldTmp, IField))
                        End If

                        ' Index 2 is only reached after this one, so the scale is read here
                        ' from parameter 2 before the test.
                        m_Category = Me.m_pGPUtilities.UnpackGPValue(paramvalues.Element(2)).GetAsText
                        ' Only an exact "1:500" adds AL, KRUNT and JK_NR; with "1:1000", "1:2000"
                        ' or "1:5000" the output gets just the three common fields.
                        If m_Category = "1:500" Then
                            index = pFieldsEdit02.FindField("AL")
                            If index = -1 Then
                                Dim FieldTmp As IFieldEdit = New FieldClass
                                FieldTmp.Name = "AL"
                                FieldTmp.Type = esriFieldType.esriFieldTypeDouble
                                pFieldsEdit02.AddField(CType(FieldTmp, IField))
                            End If

                            index = pFieldsEdit02.FindField("KRUNT")
                            If index = -1 Then
                                Dim FieldTmp As IFieldEdit = New FieldClass
                                FieldTmp.Name = "KRUNT"
                                FieldTmp.Type = esriFieldType.esriFieldTypeInteger
                                pFieldsEdit02.AddField(CType(FieldTmp, IField))
                            End If


                            index = pFieldsEdit02.FindField("JK_NR")
                            If index = -1 Then
                                Dim FieldTmp As IFieldEdit = New FieldClass
                                FieldTmp.Name = "JK_NR"
                                FieldTmp.Type = esriFieldType.esriFieldTypeInteger
                                pFieldsEdit02.AddField(CType(FieldTmp, IField))

                            End If

                        End If

                        ' The user's output value is cloned so the edit happens on a copy; the
                        ' copy gets point geometry and the adapted fields before it is packed
                        ' back.
                        Dim pClone2 As IClone = m_val
                        Dim pForDefClass As IGPValue = pClone2.Clone
                        Dim pDEFeatureClass As IDEFeatureClass = CType(pForDefClass, IDEFeatureClass)
                        pDEFeatureClass.ShapeType = esriGeometryType.esriGeometryPoint
                        Dim valDETable As IDETable = CType(pDEFeatureClass, IDETable)
                        valDETable.Fields = CType(pFieldsEdit02, IFields)
                        pForDefClass = valDETable

                        ' Writes the edited copy into parameter 1 (pParam here is
                        ' paramvalues.Element(1)), replacing the output value the framework shows.
                        Me.m_pGPUtilities.PackGPValue(pForDefClass, pParam)

                        Continue For


                    ElseIf i = 2 Then
                        ' Reached only when the loop gets this far; it stores the same text the
                        ' output branch already read from parameter 2.
                        m_Category = Me.m_val.GetAsText
                        Continue For
                    ElseIf i = 3 Then

                        Continue For
                    End If
                End If
            Next

            Return pGPMessages

        Catch
            ' Any exception adds one error built from Err.Description, and the messages gathered
            ' before the exception are returned with it.
            pGPMessages.AddError(2, "Unable to validate" & Err.Description & ", ...")
            Return pGPMessages


        End Try
    End Function

    Private Sub IGPFunction_Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute
        Dim pInputFC As IFeatureClass = Nothing
        Dim pOutputFC As IFeatureClass
        Dim BoBoolean As IGPBoolean
        Dim pParamVal As IGPParameter
        Dim StrOutputFeature As String = String.Empty
        Try

            ' A fresh core object for each run.
            m_VelriVan = New ETGW.ETGW_CoreClass
            ' From here until Execute returns, m_pTaskArgs holds this run's values rather than the
            ' definitions built by ParameterInfo.
            m_pTaskArgs = paramvalues


            pParamVal = m_pTaskArgs.Element(0)
            m_val = pParamVal.Value
            If TypeOf m_val Is IGPVariable Then m_val = Me.m_pGPUtilities.UnpackGPValue(m_val)
            Dim pQueryFilter As IQueryFilter = Nothing
            ' Fills pInputFC, and a query filter, by reference from the input layer value.
            m_pGPUtilities.DecodeFeatureLayer(m_val, pInputFC, pQueryFilter)

            pParamVal = m_pTaskArgs.Element(1)
            m_val = pParamVal.Value
            If TypeOf m_val Is IGPVariable Then m_val = Me.m_pGPUtilities.UnpackGPValue(m_val)
            Dim StrOutputFeatureClass As String = m_val.GetAsText

            Dim gpSets As IGeoProcessorSettings = envMgr

            ' An existing output is deleted only when the environment's OverwriteOutput setting is
            ' on; otherwise the run reports an error and returns without calling the core, and
            ' Finally still clears m_pTaskArgs.
            If Me.m_pGPUtilities.Exists(m_val) Then
                If gpSets.OverwriteOutput Then
                    message.AddWarning(StrOutputFeatureClass & "asendatud väljundandmed asendatakse vanade samanimeliste andmetega, ...")
                    Me.m_pGPUtilities.Delete(m_val)
                Else
                    message.AddError(2, StrOutputFeatureClass & " väljundandmestik on antud asukohas olemas. Kontrollige Geoprocessing internatsiooniliste seadistuste dialoogis Overwrite  Output valiku olekut,..")
                    Exit Sub
                End If
            End If

            pParamVal = m_pTaskArgs.Element(2)
            m_val = pParamVal.Value
            If TypeOf m_val Is IGPVariable Then m_val = Me.m_pGPUtilities.UnpackGPValue(m_val)
            ' Despite its name, StrOutputFeature holds the scale text from parameter 2, which is
            ' passed to PolygonToPoint as its third argument.
            StrOutputFeature = m_val.GetAsText


            pParamVal = m_pTaskArgs.Element(3)
            m_val = pParamVal.Value
            If TypeOf m_val Is IGPVariable Then m_val = Me.m_pGPUtilities.UnpackGPValue(m_val)
            ' The fourth value is cast to IGPBoolean, and its Value is passed on as the last flag
            ' before StrMs1.
            BoBoolean = m_val
            Dim Boverwrite As Boolean = BoBoolean.Value

            Dim StrMs1 As String = String.Empty
            ' PolygonToPoint gets the input class, the output text, the scale text and the flag; a
            ' Nothing result is treated as failure, and StrMs1 is appended to the error message.
            pOutputFC = Me.m_VelriVan.PolygonToPoint(pInputFC, StrOutputFeatureClass, StrOutputFeature, Boverwrite, StrMs1)
            If pOutputFC Is Nothing Then
                message.AddError(2, "Antud geomeetriatüüp on vales, ... " & StrMs1)
                Exit Sub
            End If

        Catch
            ' Any exception during the run becomes a single error carrying Err.Description.
            message.AddError(2, "Geoprocessing lõppes ebaõnnestumisega , .... " & Err.Description)
        Finally
            ' Runs on every exit, including both Exit Sub paths, so the next Validate rebuilds the
            ' definitions instead of reading this run's values.
            m_pTaskArgs = Nothing
        End Try
    End Sub

#End Region

End Class
End Namespace
