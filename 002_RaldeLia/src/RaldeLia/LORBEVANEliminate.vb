' Defines a geoprocessing tool that takes a polygon feature layer, an output feature class path,
' an option, a criterion, an SQL expression, a numeric limit and a field, then passes them to
' ETGW_Core.Eliminate2 to write the output. ParameterInfo builds the seven parameters in a fixed
' order, and both Validate and Execute read them by position 0 to 6, so that order must stay in
' step across all three members. Validate caches the parameter definitions, runs the framework's
' internal validation, resolves paths, and gives the output a schema copied from the input plus
' one added string field. Execute unpacks each value, handles overwriting an existing output,
' checks the limit and field, and reports any failure as a message.
Imports System.Runtime.InteropServices
Imports System.Security.Cryptography
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto

Imports ESRI.ArcGIS.Geoprocessing

Imports etgw_100_92


Namespace RaldeLia
    Public Class LORBEVANEliminate
        Implements IGPFunction
        ''' <summary>
        ''' Scratch holder for the parameter value currently being read; Validate and Execute both
        ''' overwrite it on every step, so it carries no state between calls.
        ''' </summary>
        Private pParam As IGPValue
        ''' <summary>
        ''' Parameter definitions that Validate fills on its first call and reuses after that;
        ''' Execute declares a local of the same name and leaves this field untouched.
        ''' </summary>
        Private p_pParamArray As IArray
        ''' <summary>
        ''' Created once in the constructor and used by Validate and Execute to unpack, pack,
        ''' decode, check and delete geoprocessing values.
        ''' </summary>
        Private p_pGPUtilities As GPUtilities
        ''' <summary>
        ''' Replaced with a new ETGW_Core in both IsLicensed and Execute, so no instance is kept
        ''' from one call to the next.
        ''' </summary>
        Private p_pETGW_Core As ETGW_Core

        Public Sub New()
            p_pGPUtilities = New GPUtilities
        End Sub

#Region " IGPFunction Members"

        Private ReadOnly Property IGPFunction_DisplayName() As String Implements IGPFunction.DisplayName
            Get
                Return ET_Language.ReadLangString(20232)
            End Get

        End Property
        Private ReadOnly Property IGPFunction_FullName() As IName Implements IGPFunction.FullName
            Get
                ' The returned name object comes from a helper given the fixed argument 47.
                Return ET_GW_FromGPArray_GetNameObject(47)
            End Get
        End Property

        Private ReadOnly Property IGPFunction_HelpContext() As Integer Implements IGPFunction.HelpContext
            Get
                Return 3020
            End Get
        End Property

        Private ReadOnly Property IGPFunction_HelpFile() As String Implements IGPFunction.HelpFile
            Get
                Return pApp.Info.DirectoryPath & ET_Language.ReadLangString(46447)
            End Get
        End Property
        Private ReadOnly Property IGPFunction_MetadataFile() As String Implements IGPFunction.MetadataFile
            Get
                Return ET_Language.ReadLangString(99000)
            End Get
        End Property

        Private ReadOnly Property IGPFunction_Name() As String Implements IGPFunction.Name
            Get
                Return ET_Language.ReadLangString(3554)
            End Get
        End Property

        ''' <summary>
        ''' Returning Nothing means the tool supplies no dialog class of its own.
        ''' </summary>
        Private ReadOnly Property IGPFunction_DialogCLSID() As UID Implements IGPFunction.DialogCLSID
            Get
                Return Nothing
            End Get
        End Property

        Private Function IGPFunction_GetRenderer(ByVal pParam As IGPParameter) As Object Implements IGPFunction.GetRenderer
            Return Nothing
        End Function

        ''' <summary>
        ''' Result is True only when ET_Torbi returns 101 for the argument 552988 (427987 + 125001);
        ''' any other return value gives False.
        ''' </summary>
        Private Function IGPFunction_IsLicensed() As Boolean Implements IGPFunction.IsLicensed

            p_pETGW_Core = New ETGW_Core
            If p_pETGW_Core.ET_Torbi(427987 + 125001) = 101 Then

                Return True

            End If

            Return False

        End Function
        ''' <summary>
        ''' Builds a new array on each read, in the order input layer, output, option, criteria,
        ''' selector, limit, field; Validate and Execute index these as 0 through 6, so the order
        ''' must not change.
        ''' </summary>
        Private ReadOnly Property IGPFunction_ParameterInfo() As IArray Implements IGPFunction.ParameterInfo
            Get
                Dim pUID As UID
                Dim pArray As IArray
                Dim pParamArray As IArray
                Dim pPram As IGPParameterEdit
                Dim pGPFeatureClassDomain As IGPFeatureClassDomain
                Dim pGPFieldDomain As IGPFieldDomain
                pUID = New UID
                Try
                    ' This UID is later assigned as the custom control class of the field
                    ' parameter only.
                    pUID.Value = ET_Language.ReadLangString(69631)
                    pArray = New ESRI.ArcGIS.esriSystem.Array
                    'input layer
                    pPram = New GPParameter
                    ' Restricting the domain to polygon geometry means the tool rejects point and
                    ' line layers.
                    pGPFeatureClassDomain = New GPFeatureClassDomain
                    pGPFeatureClassDomain.AddType(esriGeometryType.esriGeometryPolygon)
                    pPram.DataType = New GPFeatureLayerType
                    pPram.Domain = pGPFeatureClassDomain
                    pPram.Value = New GPFeatureLayer
                    pPram.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    pPram.DisplayName = ET_Language.ReadLangString(67215)
                    pPram.Name = ET_Language.ReadLangString(67242)
                    pPram.Enabled = True
                    pPram.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                    pArray.Add(pPram)
                    'output feature class
                    pPram = New GPParameter
                    pPram.DataType = New DEFeatureClassType
                    pPram.Value = New DEFeatureClass
                    pPram.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                    pPram.DisplayName = ET_Language.ReadLangString(67611)
                    pPram.Name = ET_Language.ReadLangString(67652)
                    pPram.Enabled = True
                    pPram.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                    pArray.Add(pPram)
                    'option
                    pPram = New GPParameter
                    pPram.DataType = New GPStringType
                    pPram.Value = New GPString
                    pPram.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    pPram.DisplayName = ET_Language.ReadLangString(99037)
                    pPram.Enabled = True
                    pPram.Name = ET_Language.ReadLangString(99070)
                    pPram.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                    Dim pGpCodedValueII As IGPCodedValueDomain
                    pGpCodedValueII = (New GPCodedValueDomain)
                    ' Each option code uses the same localized string as both its value and its
                    ' label; Validate and Execute compare against string 99103, so that code
                    ' switches off the numeric limit check.
                    pGpCodedValueII.AddStringCode(ET_Language.ReadLangString(99103), ET_Language.ReadLangString(99103))
                    pGpCodedValueII.AddStringCode(ET_Language.ReadLangString(99116), ET_Language.ReadLangString(99116))
                    pGpCodedValueII.AddStringCode(ET_Language.ReadLangString(99135), ET_Language.ReadLangString(99135))
                    pPram.Domain = pGpCodedValueII
                    pArray.Add(pPram)
                    'criteria
                    pPram = New GPParameter
                    pPram.DataType = New GPStringType
                    pPram.Value = New GPString
                    pPram.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    pPram.DisplayName = ET_Language.ReadLangString(99158)
                    pPram.Enabled = True
                    pPram.Name = ET_Language.ReadLangString(99195)
                    pPram.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                    Dim pGpCodedVal As IGPCodedValueDomain
                    pGpCodedVal = (New GPCodedValueDomain)
                    ' Five criteria codes, again with value equal to label; Execute checks the
                    ' field parameter only when the fifth code, 99292, is chosen.
                    pGpCodedVal.AddStringCode(ET_Language.ReadLangString(99232), ET_Language.ReadLangString(99232))
                    pGpCodedVal.AddStringCode(ET_Language.ReadLangString(99249), ET_Language.ReadLangString(99249))
                    pGpCodedVal.AddStringCode(ET_Language.ReadLangString(99262), ET_Language.ReadLangString(99262))
                    pGpCodedVal.AddStringCode(ET_Language.ReadLangString(99277), ET_Language.ReadLangString(99277))
                    pGpCodedVal.AddStringCode(ET_Language.ReadLangString(99292), ET_Language.ReadLangString(99292))
                    pPram.Domain = pGpCodedVal
                    pArray.Add(pPram)
                    'selector
                    pPram = New GPParameter
                    pPram.DataType = New GPSQLExpressionType
                    pPram.Value = New GPString
                    pPram.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    pPram.DisplayName = ET_Language.ReadLangString(81388)
                    pPram.Enabled = True
                    ' The dependency name is the same string as the input layer's Name, so the SQL
                    ' expression editor works against that layer's fields.
                    pPram.AddDependency(ET_Language.ReadLangString(67242))
                    pPram.Name = ET_Language.ReadLangString(99313)
                    pPram.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                    pArray.Add(pPram)
                    'Area or Point Limit
                    pPram = New GPParameter
                    pPram.DataType = New GPDoubleType
                    pPram.Value = New GPDouble
                    pPram.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    pPram.DisplayName = ET_Language.ReadLangString(99342)
                    pPram.Enabled = True
                    pPram.Name = ET_Language.ReadLangString(99474)
                    pPram.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                    Dim pGPNumericDomain As IGPNumericDomain
                    pGPNumericDomain = New GPNumericDomain
                    ' Accepts an empty value or a number from 0 to 1 with both ends included, for
                    ' example 0, 0.5 or 1; Validate and Execute still require a number unless the
                    ' option is 99103.
                    pGPNumericDomain.AllowEmpty = True
                    pGPNumericDomain.LowLimit = 0
                    pGPNumericDomain.LowLimitInclusive = True
                    pGPNumericDomain.SetHighLimit(True, 1)
                    pPram.Domain = pGPNumericDomain
                    pArray.Add(pPram)
                    'field
                    pPram = New GPParameter
                    pPram.DataType = New FieldType
                    pGPFieldDomain = New GPFieldDomain
                    ' Only numeric and string fields of the input layer can be picked.
                    pGPFieldDomain.AddType(esriFieldType.esriFieldTypeSmallInteger)
                    pGPFieldDomain.AddType(esriFieldType.esriFieldTypeInteger)
                    pGPFieldDomain.AddType(esriFieldType.esriFieldTypeSingle)
                    pGPFieldDomain.AddType(esriFieldType.esriFieldTypeDouble)
                    pGPFieldDomain.AddType(esriFieldType.esriFieldTypeString)

                    pPram.Domain = pGPFieldDomain
                    pPram.Value = New Field
                    pPram.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    pPram.DisplayName = ET_Language.ReadLangString(99529)
                    pPram.Enabled = True
                    ' Like the selector, the field parameter depends on the input layer so its
                    ' choices follow that layer's fields.
                    pPram.AddDependency(ET_Language.ReadLangString(67242))
                    pPram.Name = ET_Language.ReadLangString(99550)
                    pPram.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                    pPram.ControlCLSID = pUID
                    pArray.Add(pPram)
                    pParamArray = pArray
                    Return pParamArray
                Catch
                    Return Nothing
                End Try
            End Get
        End Property

        ''' <summary>
        ''' Returns messages in the same order as the parameters, so that an error for parameter i
        ''' can replace message i; with updateValues set, it also rewrites the output parameter's
        ''' schema.
        ''' </summary>
        Private Function IGPFunction_Validate(ByVal paramvalues As IArray, _
                             ByVal updateValues As Boolean, _
                             ByVal envMgr As IGPEnvironmentManager) _
                             As IGPMessages Implements IGPFunction.Validate


            Dim pDataset As IFeatureClass = Nothing
            Dim pMessages As IGPMessages
            pMessages = New GPMessages
            Dim pParamvar As IGPParameter
            Dim pParameter As IGPParameter

            Dim pMessage As IGPMessage
            Dim strQueryType As String = String.Empty
            Dim strWhere As String = String.Empty
            Dim strOut As String = String.Empty


            ' The parameter definitions are cached on first use so that later validations do not
            ' rebuild them; InternalValidate then produces one message per parameter, which the
            ' loop below refines.
            Try
                'do internal validate first

                If p_pParamArray Is Nothing Then p_pParamArray = IGPFunction_ParameterInfo
                pMessages = p_pGPUtilities.InternalValidate(p_pParamArray, paramvalues, updateValues, True, envMgr)

                ' The loop runs in parameter order, and this matters: the option text is captured
                ' at index 2 before indexes 4 and 5 use it, so moving those cases would leave
                ' strQueryType empty.
                For i As Integer = 0 To p_pParamArray.Count - 1
                    pParamvar = p_pParamArray.Element(i)
                    pParameter = paramvalues.Element(i)

                    ' Each value is unpacked so that variables and direct values are handled the
                    ' same way.
                    pParam = p_pGPUtilities.UnpackGPValue(pParameter)
                    pMessage = pMessages.GetMessage(i)

                    If pParam.IsEmpty = False Then

                        Select Case i
                            Case 0
                                ' For an existing input whose text contains string 41678, the path
                                ' is resolved and written back; the message returned by SetAsText
                                ' is not checked.
                                If p_pGPUtilities.Exists(pParam) Then
                                    Dim pathx As String
                                    pathx = pParam.GetAsText

                                    If pathx.Contains(ET_Language.ReadLangString(41678)) Then
                                        pathx = LORBEVAN_Tools.ET_ResolvePath(pathx)
                                        Dim pGPMessage8 As IGPMessage
                                        pGPMessage8 = pParam.SetAsText(pathx)
                                    End If
                                End If

                            Case 1
                                Dim strdataset As String
                                strdataset = pParam.GetAsText


                                ' The output path is resolved the same way before its workspace
                                ' type is taken from it.
                                If strdataset.Contains(ET_Language.ReadLangString(41678)) Then
                                    strdataset = LORBEVAN_Tools.ET_ResolvePath(strdataset)
                                End If

                                Dim strWorkspace As String = LORBEVAN_Tools.ET_GetWorkspace(strdataset)

                                ' An empty workspace result skips the schema update altogether, so
                                ' an output path that is not yet valid simply keeps its current
                                ' schema.
                                If strWorkspace <> String.Empty Then
                                    Dim pParam0 As IGPParameter
                                    Dim pGPVal0 As IGPValue
                                    pParam0 = paramvalues.Element(0)
                                    pGPVal0 = p_pGPUtilities.UnpackGPValue(pParam0)
                                    Dim pTable As IDETable
                                    ' The input value is decoded as a table; when that fails,
                                    ' validation stops here and the remaining parameters get only
                                    ' the internal checks.
                                    pTable = p_pGPUtilities.DecodeDETable(pGPVal0)
                                    If pTable Is Nothing Then
                                        Return pMessages
                                    End If

                                    'add zoneid
                                    Dim pDeFeature As IDEFeatureClass = pTable
                                    Dim pField As IFieldEdit
                                    Dim pFieldsEdit As IFieldsEdit
                                    Dim pFieldsEditx As IFieldsEdit

                                    ' The input fields are cloned so that the edits below never
                                    ' change the input layer's own field set.
                                    pFieldsEdit = pTable.Fields
                                    Dim pClone As IClone = pFieldsEdit
                                    pFieldsEditx = pClone.Clone
                                    Dim pfields As IFields = Nothing
                                    ' The workspace kind chooses how the cloned fields are
                                    ' converted: string 41110 uses table fields, 41129 uses DBF
                                    ' fields, and any other kind ends validation with an error on
                                    ' the output parameter.
                                    Select Case strWorkspace
                                        Case ET_Language.ReadLangString(41110)
                                            pfields = LORBEVAN_Tools.CreateTableFields(pFieldsEditx)

                                        Case ET_Language.ReadLangString(41129)
                                            pfields = LORBEVAN_Tools.CreateDBFFields(pFieldsEditx)
                                        Case Else
                                            ' The error text is the parameter's display name
                                            ' followed by a fixed localized suffix, with severity
                                            ' code 2.
                                            pMessages.ReplaceError(i, 2, pParamvar.DisplayName + ET_Language.ReadLangString(68409))
                                            Return pMessages
                                    End Select

                                    ' When the conversion helper returns Nothing, the unconverted
                                    ' clone is kept.
                                    If Not (pfields Is Nothing) Then
                                        pFieldsEditx = pfields
                                    End If
                                    Dim idx As Long
                                    ' The string field named 99571 is added only when missing, so
                                    ' repeated validations do not add it twice.
                                    idx = pFieldsEditx.FindField(ET_Language.ReadLangString(99571))
                                    If idx = -1 Then
                                        pField = New Field
                                        pField.Name = ET_Language.ReadLangString(99571)
                                        pField.Type = esriFieldType.esriFieldTypeString
                                        pFieldsEditx.AddField(pField)
                                    End If
                                    ' The output value is cloned, typed as polygon and given the
                                    ' new field set, then packed back, so tools further on see the
                                    ' output's schema before the tool runs.
                                    Dim pClone2 As IClone = pParam
                                    Dim pGPVal1 As IGPValue
                                    pGPVal1 = pClone2.Clone
                                    Dim pDeFeat As IDEFeatureClass
                                    pDeFeat = pGPVal1
                                    pDeFeat.ShapeType = esriGeometryType.esriGeometryPolygon

                                    pTable = pDeFeat
                                    pTable.Fields = pFieldsEditx
                                    pGPVal1 = pTable
                                    p_pGPUtilities.PackGPValue(pGPVal1, pParameter)
                                End If
                            ' The option and criteria texts are stored for use by the checks at
                            ' the later indexes.
                            Case 2
                                strQueryType = pParam.GetAsText()

                            Case 3
                                strWhere = pParam.GetAsText()
                            Case 4
                            Case 5
                            Case 6

                        End Select
                    Else
                        ' These checks run only for empty values, after the framework's own
                        ' checks, and they replace the message at the same index.
                        Select Case i
                            Case 4
                                ' With option 99103 the expression is treated as needed, so an
                                ' empty expression gives error 99588.
                                If strQueryType = ET_Language.ReadLangString(99103) Then
                                    strOut = pParam.GetAsText()
                                    If Len(strOut) = 0 Then
                                        pMessages.ReplaceError(i, 2, ET_Language.ReadLangString(99588))
                                    End If
                                End If
                            Case 5
                                ' With any other option the limit must parse as a number; an empty
                                ' limit fails IsNumeric and gives error 99655.
                                If (strQueryType <> ET_Language.ReadLangString(99103)) Then
                                    If IsNumeric(pParam.GetAsText) = False Then
                                        pMessages.ReplaceError(i, 2, ET_Language.ReadLangString(99655))
                                    End If
                                End If
                        End Select
                    End If

                Next

                Return pMessages

            Catch
                ' Any exception adds an error built from the exception text between two localized
                ' strings, added to whatever messages were already collected.
                pMessages.AddError(2, ET_Language.ReadLangString(67432) + Err.Description + ET_Language.ReadLangString(67439))
                Return pMessages

            End Try

        End Function


        ''' <summary>
        ''' Reads the parameters by the same positions as ParameterInfo, stops at the first problem
        ''' after adding an error to message, and otherwise leaves the writing of the output to
        ''' Eliminate2.
        ''' </summary>
        Private Sub IGPFunction_Execute(ByVal paramvalues As IArray, _
                 ByVal trackcancel As ITrackCancel, _
                 ByVal envMgr As IGPEnvironmentManager, _
                 ByVal message As IGPMessages) Implements IGPFunction.Execute

            Dim pFeatClass As IFeatureClass = Nothing
            Dim pParameter As IGPParameter
            Try
                p_pETGW_Core = New ETGW_Core
                ' This local hides the cached field of the same name, so Execute works only on the
                ' values it was given.
                Dim p_pParamArray As IArray = paramvalues
                'in
                pParameter = p_pParamArray.Element(0)
                pParam = pParameter.Value

                ' A value given as a variable is unpacked before use; each parameter below repeats
                ' this step.
                If TypeOf pParam Is IGPVariable Then
                    pParam = p_pGPUtilities.UnpackGPValue(pParam)
                End If
                ' Decoding fills pFeatClass with the input layer's feature class.
                p_pGPUtilities.DecodeFeatureLayer(pParam, pFeatClass, Nothing)

                ' out put dataset
                pParameter = p_pParamArray.Element(1)
                pParam = pParameter.Value
                Dim pInGeoDataset2 As IGPVariable
                pInGeoDataset2 = TryCast(pParam, IGPVariable)
                If pInGeoDataset2 IsNot Nothing Then
                    pParam = p_pGPUtilities.UnpackGPValue(pParam)
                End If
                Dim strOut As String
                strOut = pParam.GetAsText
                ' The output path is resolved as in Validate, and the resolved text is set back so
                ' that the Exists and Delete calls act on it.
                If strOut.Contains(ET_Language.ReadLangString(41678)) Then
                    strOut = LORBEVAN_Tools.ET_ResolvePath(strOut)
                    Dim pGPMessageOut As IGPMessage
                    pGPMessageOut = pParam.SetAsText(strOut)
                End If
                Dim psettings As IGeoProcessorSettings
                ' The environment manager is cast to the settings interface to read the overwrite
                ' flag.
                psettings = envMgr
                If p_pGPUtilities.Exists(pParam) Then
                    ' With overwrite on, an existing output is deleted after a warning; with it
                    ' off, the tool stops with an error and nothing is written.
                    If psettings.OverwriteOutput = True Then
                        message.AddWarning(strOut & ET_Language.ReadLangString(68571))
                        p_pGPUtilities.Delete(pParam)
                    Else
                        message.AddError(2, strOut & ET_Language.ReadLangString(68634))
                        Exit Sub
                    End If
                End If
                ' strOption
                pParameter = p_pParamArray.Element(2)
                pParam = pParameter.Value
                Dim strOption As String
                If TypeOf pParam Is IGPVariable Then
                    pParam = p_pGPUtilities.UnpackGPValue(pParam)
                End If
                strOption = pParam.GetAsText
                ' method
                pParameter = p_pParamArray.Element(3)
                pParam = pParameter.Value
                Dim pInGeoDataset As IGPVariable
                pInGeoDataset = TryCast(pParam, IGPVariable)
                If pInGeoDataset IsNot Nothing Then
                    pParam = p_pGPUtilities.UnpackGPValue(pParam)
                End If
                Dim method As String
                method = pParam.GetAsText

                ' expression
                pParameter = p_pParamArray.Element(4)
                pParam = pParameter.Value

                If TypeOf pParam Is IGPVariable Then
                    pParam = p_pGPUtilities.UnpackGPValue(pParam)
                End If
                Dim strExpr As String
                strExpr = pParam.GetAsText
                Dim pX As Double
                pParameter = p_pParamArray.Element(5)
                pParam = pParameter.Value
                Dim pInGeoDataset3 As IGPVariable
                pInGeoDataset3 = TryCast(pParam, IGPVariable)
                If pInGeoDataset3 IsNot Nothing Then
                    pParam = p_pGPUtilities.UnpackGPValue(pParam)
                End If
                ' Option 99103 forces the limit to 0; any other option needs numeric text, for
                ' example "0.25" gives pX = 0.25 while "abc" ends the run with error 99655.
                If strOption <> ET_Language.ReadLangString(99103) Then
                    If Not IsNumeric(pParam.GetAsText) Then
                        message.AddError(2, ET_Language.ReadLangString(99655))
                        Exit Sub
                    Else
                        pX = CDbl(pParam.GetAsText)

                    End If
                Else
                    pX = 0
                End If
                pParameter = p_pParamArray.Element(6)
                pParam = pParameter.Value
                Dim pInGeoDataset4 As IGPVariable
                pInGeoDataset4 = TryCast(pParam, IGPVariable)
                If pInGeoDataset4 IsNot Nothing Then
                    pParam = p_pGPUtilities.UnpackGPValue(pParam)
                End If
                Dim strField As String
                strField = pParam.GetAsText
                ' The field must exist on the input only for criterion 99292; for other criteria
                ' an empty or unknown field name is passed through unchecked.
                If method = ET_Language.ReadLangString(99292) Then
                    Dim idx As Integer
                    idx = pFeatClass.FindField(strField)
                    If idx = -1 Then
                        message.AddError(2, ET_Language.ReadLangString(99738))
                        Exit Sub
                    End If
                End If

                Dim strerror As String = String.Empty
                Dim pOutput As IFeatureClass

                ' Eliminate2 gets every value read above and reports failure by returning Nothing,
                ' with any detail it gives left in strerror.
                pOutput = p_pETGW_Core.Eliminate2(pFeatClass, strOut, strOption, pX, method, strExpr, strField, strerror)

                ' A Nothing result becomes an error made of a localized prefix and strerror; a
                ' successful result needs no further step here.
                If pOutput Is Nothing Then
                    message.AddError(2, ET_Language.ReadLangString(99859) & strerror)
                    Exit Sub
                End If


            Catch ex As Exception
                ' Any exception, including a failure inside Eliminate2, is reported as an error
                ' message instead of being thrown back to the framework.
                message.AddError(2, ET_Language.ReadLangString(99950) & Err.Description)
            End Try
        End Sub

#End Region
    End Class
End Namespace
