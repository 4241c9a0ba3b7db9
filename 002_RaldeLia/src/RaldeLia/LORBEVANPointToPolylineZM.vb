' Defines a geoprocessing tool that turns a point feature layer into a new polyline feature class,
' which can carry Z values, M values or both. The parameter property declares eight parameters in
' a fixed order, and every other member reads them by that index. Validate rebuilds the output's
' schema and geometry flags from the input whenever the output parameter has a value. It also
' reports an error for each optional field that the chosen geometry type or the clockwise flag
' makes necessary. Execute reads the same indexes, handles an existing output, checks the needed
' fields and hands the work to ETGW_Core.PointToPolylineZM.
Imports System.Text.RegularExpressions
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.SystemUI
Imports etgw_100_92
Imports ET_AddIn_10_9_2.ET_AddinModul
Imports ET_AddIn_10_9_2

Namespace RaldeLia
Public Class LORBEVANPointToPolylineZM
    Implements ESRI.ArcGIS.Geoprocessing.IGPFunction


    ''' <summary>
    ''' Shared scratch value: Validate and Execute each overwrite it with the current parameter's
    ''' unpacked value, so it only means something right after the step that set it.
    ''' </summary>
    Private LORBEVANParam As ESRI.ArcGIS.Geodatabase.IGPValue
    ''' <summary>
    ''' Cached parameter definitions, filled on the first Validate call; if the parameter property
    ''' failed and returned Nothing, the cache stays empty and the next validation builds it again.
    ''' </summary>
    Private m_parameterInfos As ESRI.ArcGIS.esriSystem.IArray


    ''' <summary>
    ''' Used for all unpacking, packing, existence checks, deletion and decoding of parameter
    ''' values.
    ''' </summary>
    Private m_GPUtilities As ESRI.ArcGIS.Geoprocessing.GPUtilities

    ''' <summary>
    ''' Replaced by a new instance in isLicensed and again at the start of every Execute, so no
    ''' state carries over between the two.
    ''' </summary>
    Dim ET_PoltoPolZM As ETGW_Core


    Public Sub New()

        ' The utilities object must exist before Validate or Execute runs, since both call it
        ' without a null check.
        m_GPUtilities = New ESRI.ArcGIS.Geoprocessing.GPUtilities

    End Sub


    ''' <summary>
    ''' Localized text shown as the tool's title.
    ''' </summary>
    Private ReadOnly Property displayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName

        Get

            Return Localize_ET.LS_ET_PointToPolylineZM

        End Get

    End Property


    ''' <summary>
    ''' The name object comes from the toolbox manager, looked up by the index passed here.
    ''' </summary>
    Private ReadOnly Property fullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName

        Get

            Return CType(LORBEVAN_Tbx_Manager.ET_GetGPFunctionName(28), ESRI.ArcGIS.esriSystem.IName)

        End Get

    End Property


    Private ReadOnly Property helpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext

        Get

            ' Context number inside the help file returned by helpFile.
            Return 2320

        End Get

    End Property


    Private ReadOnly Property helpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile

        Get

            ' The add-in directory and the help constant are joined directly, with no separator
            ' inserted between them.
            Return My.Application.Info.DirectoryPath & ET_AddinModul.LS_ET_ToolsHelp

        End Get

    End Property


    Private ReadOnly Property metadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile

        Get

            ' Unlike the help file, this value is returned without the add-in directory in front
            ' of it.
            Return ET_AddinModul.LS_ET_ToolsMetaData

        End Get

    End Property


    Private ReadOnly Property name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name

        Get

            ' Internal tool name, distinct from the localized display name.
            Return ET_AddinModul.ET_PointToPolylineZM

        End Get

    End Property


    Private ReadOnly Property dialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID

        Get

            ' Nothing means the standard geoprocessing dialog is used instead of a custom one.
            Return Nothing
        End Get

    End Property


    Private Function getRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer

        ' No custom renderer is supplied for any parameter.
        Return Nothing

    End Function

    ''' <summary>
    ''' Reports the tool as licensed only when ET_Torbi returns exactly 101 for the argument passed;
    ''' any other result returns False.
    ''' </summary>
    Function isLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed

        ' Assigns the shared core field; Execute later creates its own instance instead of reusing
        ' this one.
        ET_PoltoPolZM = New ETGW_Core

        With ET_PoltoPolZM

            If .ET_Torbi(552988) <> 101 Then Return False

        End With

        Return True

    End Function

    ''' <summary>
    ''' Builds a new array of eight parameter definitions on every access; Validate and Execute
    ''' depend on their order (0 input, 1 output, 2 field, 3 geometry type, 4 and 5 optional fields,
    ''' 6 flag, 7 field).
    ''' </summary>
    Private ReadOnly Property parameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo

        Get


            ' One UID shared by the field parameters 2, 4, 5 and 7, so all four use the same
            ' custom control.
            Dim cls_ID As New ESRI.ArcGIS.esriSystem.UID

            ' Any exception while building makes the property return Nothing instead of a partial
            ' array.
            Try
                cls_ID.Value = ET_AddinModul.LORBEVAN_Tool_Box_CLSID


                '--------------------------------------------------------------



                Dim parameterArray As ESRI.ArcGIS.esriSystem.IArray = New ESRI.ArcGIS.esriSystem.ArrayClass
                Dim parameter As ESRI.ArcGIS.Geoprocessing.IGPParameterEdit
                Dim quellFC As ESRI.ArcGIS.Geoprocessing.IGPFeatureClassDomain

                '----------------------------------------------------------

                '0 - INPUT
                parameter = New ESRI.ArcGIS.Geoprocessing.GPParameterClass

                quellFC = New ESRI.ArcGIS.Geoprocessing.GPFeatureClassDomainClass
                ' The domain admits only point geometry, so line or polygon layers are rejected as
                ' input.
                quellFC.AddType((ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPoint))

                parameter.DataType = New ESRI.ArcGIS.Geoprocessing.GPFeatureLayerTypeClass
                parameter.Domain = quellFC

                parameter.Value = New ESRI.ArcGIS.Geoprocessing.GPFeatureLayerClass
                parameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                parameter.DisplayName = LS_ET_Input_Features
                ' Fields depend on this name through AddDependency, which fills their lists from
                ' this layer's fields; renaming it without updating those calls breaks the lists.
                parameter.Name = Fc_Input_
                parameter.Enabled = True
                parameter.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeRequired
                parameterArray.Add(parameter)

                '--------------------------
                '1 - OUTPUT
                parameter = New ESRI.ArcGIS.Geoprocessing.GPParameterClass
                ' A data-element feature class, so Validate can later set its shape type, Z/M
                ' flags and fields before the tool runs.
                parameter.DataType = New ESRI.ArcGIS.Geodatabase.DEFeatureClassTypeClass
                parameter.Value = New ESRI.ArcGIS.Geodatabase.DEFeatureClass

                parameter.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionOutput
                parameter.DisplayName = LS_Output_Polylines
                parameter.Enabled = True
                parameter.Name = ET_PolylineZZ
                parameter.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeRequired
                parameterArray.Add(parameter)
                '------------------------------

                '2 - Input Field for Z Value 
                parameter = New ESRI.ArcGIS.Geoprocessing.GPParameterClass
                parameter.DataType = New ESRI.ArcGIS.Geodatabase.FieldTypeClass
                Dim ET_Pol_To_Pol_ZM_Zwert_Feld As ESRI.ArcGIS.Geoprocessing.IGPFieldDomain = New ESRI.ArcGIS.Geoprocessing.GPFieldDomainClass
                ' Parameter 2 also accepts string fields, which parameters 4, 5 and 7 do not.
                ET_Pol_To_Pol_ZM_Zwert_Feld.AddType(esriFieldType.esriFieldTypeSmallInteger)
                ET_Pol_To_Pol_ZM_Zwert_Feld.AddType(esriFieldType.esriFieldTypeInteger)
                ET_Pol_To_Pol_ZM_Zwert_Feld.AddType(esriFieldType.esriFieldTypeSingle)
                ET_Pol_To_Pol_ZM_Zwert_Feld.AddType(esriFieldType.esriFieldTypeDouble)
                ET_Pol_To_Pol_ZM_Zwert_Feld.AddType(esriFieldType.esriFieldTypeString)

                parameter.Domain = ET_Pol_To_Pol_ZM_Zwert_Feld
                parameter.Value = New ESRI.ArcGIS.Geodatabase.Field
                parameter.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                parameter.DisplayName = LS_Z_Value_Field
                parameter.Enabled = True
                ' The field list of this parameter is filled from the input layer named in
                ' parameter 0.
                parameter.AddDependency(Fc_Input_)
                parameter.Name = ET_Fc_Input_ZZ
                parameter.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeRequired

                parameter.ControlCLSID = cls_ID
                parameterArray.Add(parameter)

                '---------------------
                Dim ET_Pol_To_Pol_ZM_OutPut_Coord_System As ESRI.ArcGIS.Geodatabase.IGPCodedValueDomain

                '3 - Geometry Ouput 

                parameter = New ESRI.ArcGIS.Geoprocessing.GPParameterClass
                ' A plain string whose allowed values come from the coded domain set below.
                parameter.DataType = New ESRI.ArcGIS.Geoprocessing.GPStringTypeClass
                parameter.Value = New ESRI.ArcGIS.Geoprocessing.GPStringClass
                parameter.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                parameter.DisplayName = LS_GeometryType
                parameter.Enabled = True
                parameter.Name = ET_Fc_Input_Geo
                parameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired

                ET_Pol_To_Pol_ZM_OutPut_Coord_System = New ESRI.ArcGIS.Geoprocessing.GPCodedValueDomainClass
                ' Code and display text are the same string, so GetAsText yields the exact text
                ' that Validate and Execute compare with LS_PolylineZ, LS_PolylineM and
                ' LS_PolylineZM.
                ET_Pol_To_Pol_ZM_OutPut_Coord_System.AddStringCode(LS_PolylineZ, LS_PolylineZ)
                ET_Pol_To_Pol_ZM_OutPut_Coord_System.AddStringCode(LS_PolylineM, LS_PolylineM)
                ET_Pol_To_Pol_ZM_OutPut_Coord_System.AddStringCode(LS_PolylineZM, LS_PolylineZM)

                parameter.Domain = ET_Pol_To_Pol_ZM_OutPut_Coord_System
                parameterArray.Add(parameter)

                '4 - M - Wert Field

                parameter = New ESRI.ArcGIS.Geoprocessing.GPParameterClass
                parameter.DataType = New ESRI.ArcGIS.Geodatabase.FieldTypeClass
                Dim ET_Pol_To_Pol_M_Wert As ESRI.ArcGIS.Geoprocessing.IGPFieldDomain = New ESRI.ArcGIS.Geoprocessing.GPFieldDomainClass
                ET_Pol_To_Pol_M_Wert.AddType(esriFieldType.esriFieldTypeSmallInteger)
                ET_Pol_To_Pol_M_Wert.AddType(esriFieldType.esriFieldTypeInteger)
                ET_Pol_To_Pol_M_Wert.AddType(esriFieldType.esriFieldTypeSingle)
                ET_Pol_To_Pol_M_Wert.AddType(esriFieldType.esriFieldTypeDouble)

                parameter.Domain = ET_Pol_To_Pol_M_Wert
                parameter.Value = New ESRI.ArcGIS.Geodatabase.Field
                parameter.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                parameter.DisplayName = LS_M_Value_Field
                parameter.Enabled = True
                parameter.AddDependency(Fc_Input_)
                parameter.Name = ET_FC_Input_M_Field
                ' Optional here, but Validate reports an error when it is empty and parameter 3 is
                ' Z or ZM, and Execute requires it to exist as a field in those cases.
                parameter.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeOptional
                parameter.ControlCLSID = cls_ID

                parameterArray.Add(parameter)

                '5 - Für Hemisphäre Group - Break Line Feature auswählen

                parameter = New ESRI.ArcGIS.Geoprocessing.GPParameterClass
                parameter.DataType = New ESRI.ArcGIS.Geodatabase.FieldTypeClass
                Dim ET_Pol_To_Pol_Group_Feld As ESRI.ArcGIS.Geoprocessing.IGPFieldDomain = New ESRI.ArcGIS.Geoprocessing.GPFieldDomainClass
                ET_Pol_To_Pol_Group_Feld.AddType(esriFieldType.esriFieldTypeSmallInteger)
                ET_Pol_To_Pol_Group_Feld.AddType(esriFieldType.esriFieldTypeInteger)
                ET_Pol_To_Pol_Group_Feld.AddType(esriFieldType.esriFieldTypeSingle)
                ET_Pol_To_Pol_Group_Feld.AddType(esriFieldType.esriFieldTypeDouble)

                parameter.Domain = ET_Pol_To_Pol_Group_Feld
                parameter.Value = New ESRI.ArcGIS.Geodatabase.Field
                parameter.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                parameter.DisplayName = LS_Grouping_Break_Feature
                parameter.Enabled = True
                parameter.AddDependency(Fc_Input_)
                parameter.Name = ET_Fc_Input_BreakLine
                ' Optional here, but Validate reports an error when it is empty and parameter 3 is
                ' M or ZM; Execute uses its text as the M-related field name.
                parameter.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeOptional

                parameter.ControlCLSID = cls_ID
                parameterArray.Add(parameter)

                '6 - Geometry in Deklaration (Punkte im Uhrzeigersinn oder gegen den Uhrzeigersinn)

                parameter = New ESRI.ArcGIS.Geoprocessing.GPParameterClass
                parameter.DataType = New ESRI.ArcGIS.Geoprocessing.GPBooleanTypeClass
                parameter.Value = New ESRI.ArcGIS.Geoprocessing.GPBooleanClass
                parameter.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                parameter.DisplayName = LS_ClockWise
                parameter.Enabled = True
                parameter.Name = LORBEVANClockWise
                ' Optional boolean; when it is True, Validate requires parameter 7.
                parameter.ParameterType = esriGPParameterType.esriGPParameterTypeOptional

                parameterArray.Add(parameter)
                ''--------------------------------------------

                ' 7- ID - Field

                parameter = New ESRI.ArcGIS.Geoprocessing.GPParameterClass
                parameter.DataType = New ESRI.ArcGIS.Geodatabase.FieldTypeClass
                Dim ET_Pol_To_Pol_ID_Feld As ESRI.ArcGIS.Geoprocessing.IGPFieldDomain = New ESRI.ArcGIS.Geoprocessing.GPFieldDomainClass
                ET_Pol_To_Pol_ID_Feld.AddType(esriFieldType.esriFieldTypeSmallInteger)
                ET_Pol_To_Pol_ID_Feld.AddType(esriFieldType.esriFieldTypeInteger)
                ET_Pol_To_Pol_ID_Feld.AddType(esriFieldType.esriFieldTypeSingle)
                ET_Pol_To_Pol_ID_Feld.AddType(esriFieldType.esriFieldTypeDouble)

                parameter.Domain = ET_Pol_To_Pol_ID_Feld
                parameter.Value = New ESRI.ArcGIS.Geodatabase.Field
                parameter.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                parameter.DisplayName = LS_ID_Field
                parameter.Enabled = True
                parameter.AddDependency(Fc_Input_)
                parameter.Name = ET_Fc_Input_ID
                ' Optional, but Validate reports an error when it is empty while parameter 6 is
                ' True.
                parameter.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeOptional

                parameter.ControlCLSID = cls_ID
                parameterArray.Add(parameter)

                Return parameterArray


            Catch
                ' Callers receive Nothing here; Validate stores it and fails on the next member
                ' access, which its own Catch turns into an error message.
                Return Nothing
            End Try

        End Get

    End Property


    ''' <summary>
    ''' Runs the framework's standard checks first, then walks each parameter by index to adjust
    ''' values or replace messages; the returned messages line up with the parameter indexes.
    ''' </summary>
    Private Function validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate

        Dim LSPrjFeatureClass As IFeatureClass = Nothing
        Dim LSPrjclass As ESRI.ArcGIS.Geodatabase.IGPMessage
        Dim gpMessages As ESRI.ArcGIS.Geodatabase.IGPMessages = New ESRI.ArcGIS.Geodatabase.GPMessagesClass
        Dim IGPParam0, IGPParam1, IGPParam2 As ESRI.ArcGIS.Geoprocessing.IGPParameter
        Dim xkv As String = String.Empty

        Try

            ' The parameter list is built on the first validation and reused afterwards.
            If Me.m_parameterInfos Is Nothing Then
                ' Lazy initialisation: the definitions are built once per instance and reused on
                ' later validations.
                Me.m_parameterInfos = Me.parameterInfo
            End If

            ' Standard checks (required values, domains, dependencies) produce one message per
            ' parameter; the loop below overwrites individual entries with ReplaceError.
            gpMessages = Me.m_GPUtilities.InternalValidate(Me.m_parameterInfos, paramvalues, updateValues, True, envMgr)

            Dim n As Integer
            ' The same index n addresses the cached definition, the incoming value and the
            ' message.
            For n = 0 To Me.m_parameterInfos.Count - 1

                Dim updatedParameter As ESRI.ArcGIS.Geoprocessing.IGPParameter = Me.m_parameterInfos.Element(n)
                Dim inputParameter As ESRI.ArcGIS.Geoprocessing.IGPParameter = paramvalues.Element(n)
                ' Unwraps variables so the checks below see the actual value, whatever form it was
                ' supplied in.
                Me.LORBEVANParam = Me.m_GPUtilities.UnpackGPValue(inputParameter)
                Dim cxz As String
                Dim edcFieldName As String

                LSPrjclass = gpMessages.GetMessage(n)

                ' Non-empty values are refined here; the Else branch only reports conditional
                ' requirements for empty optional parameters.
                If Me.LORBEVANParam.IsEmpty = False Then

                    Select Case n

                        Case (0)

                            If (Me.m_GPUtilities.Exists(Me.LORBEVANParam)) Then

                                ' Only an input that exists is rewritten; a missing dataset is
                                ' left to the standard messages.
                                cxz = Me.LORBEVANParam.GetAsText

                                ' A path containing the file-geodatabase separator constant is
                                ' passed through ET_SteuerungsString and the result is written
                                ' back into parameter 0's value.
                                If cxz.Contains(ET_AddinModul.LS_PfadTrennzeichen_FGDB) = True Then

                                    cxz = ET_SteuerungsString(cxz)

                                    With Me.LORBEVANParam

                                        LSPrjclass = .SetAsText(cxz)

                                    End With

                                End If

                            End If

                        Case (1)

                            'check filename
                            cxz = Me.LORBEVANParam.GetAsText

                            If cxz.Contains(ET_AddinModul.LS_PfadTrennzeichen_FGDB) = True Then

                                ' The output path gets the same rewrite as the input path before a
                                ' name is taken from it.
                                cxz = ET_SteuerungsString(cxz)

                            End If

                            ' The returned name decides which field helper applies below; an empty
                            ' result ends the checks for this parameter without touching the
                            ' output.
                            edcFieldName = LORBEVAN_FName(cxz)

                            If (edcFieldName = String.Empty) Then Exit Select

                            Dim xc As IGPParameter = paramvalues.Element(0)
                            Dim inputParameter_1 As IGPValue = Me.m_GPUtilities.UnpackGPValue(xc)
                            ' The input layer is decoded as a data-element table so its field list
                            ' can serve as the template for the output schema.
                            Dim ET_PTPZM_Test_GPInput_DE_Table As IDETable = Me.m_GPUtilities.DecodeDETable(inputParameter_1)

                            If ET_PTPZM_Test_GPInput_DE_Table Is Nothing Then

                                ' Returning here skips the per-parameter checks for indexes 2 to 7
                                ' in this pass, not just for the output.
                                Return gpMessages

                            End If

                            Dim etPTPZM_GP_InputTable As IDEFeatureClass = CType(ET_PTPZM_Test_GPInput_DE_Table, ESRI.ArcGIS.Geodatabase.IDEFeatureClass)

                            Dim ET_PointToPolZM_FieldsEdit_1 As IFieldsEdit = CType(ET_PTPZM_Test_GPInput_DE_Table.Fields, ESRI.ArcGIS.Geodatabase.IFieldsEdit)
                            Dim ET_PointToPolZM_Fields_Clone As IClone = CType(ET_PointToPolZM_FieldsEdit_1, ESRI.ArcGIS.esriSystem.IClone)
                            ' The field list is cloned so later edits (helper results, added M
                            ' field) never change the input's own schema.
                            Dim ET_Pointtopolyline_ZM_FieldsEdit As IFieldsEdit = CType(ET_PointToPolZM_Fields_Clone.Clone, ESRI.ArcGIS.Geodatabase.IFieldsEdit)
                            Dim ET_Pol_To_Pol_ZM_IsFieldCheck As IFields = Nothing

                            Select Case edcFieldName

                                ' Only the two names FN_ShapeName and FN_Meterage are accepted;
                                ' any other name gets the error below.
                                Case (ET_AddinModul.FN_ShapeName)

                                    ET_Pol_To_Pol_ZM_IsFieldCheck = IsShapeField(CType(ET_Pointtopolyline_ZM_FieldsEdit, IFields))

                                Case (ET_AddinModul.FN_Meterage)

                                    ET_Pol_To_Pol_ZM_IsFieldCheck = ETIsMeterageField(CType(ET_Pointtopolyline_ZM_FieldsEdit, IFields))

                                Case Else

                                    gpMessages.ReplaceError(n, ESRI.ArcGIS.Geodatabase.esriGPMessageType.esriGPMessageTypeError, updatedParameter.DisplayName & ET_AddinModul.LS_NurShapeFields)
                                    ' Returns at once with an error on parameter 1, so parameters
                                    ' 2 to 7 get no custom checks in this pass.
                                    Return gpMessages

                            End Select

                            ' A helper that returns Nothing leaves the cloned fields in place;
                            ' otherwise its result replaces them.
                            If Not ET_Pol_To_Pol_ZM_IsFieldCheck Is Nothing Then

                                ET_Pointtopolyline_ZM_FieldsEdit = CType(ET_Pol_To_Pol_ZM_IsFieldCheck, IFieldsEdit)

                            End If

                            'Pruefe ob ET_ShapeM - Feld existiert
                            Dim ET_Pointtopolyline_ZM_ET_ShapeM_Field_Index As Long = ET_Pointtopolyline_ZM_FieldsEdit.FindField(ET_AddinModul.FN_ShapeMName)

                            ' FindField returns -1 when the name is absent, so the integer field
                            ' FN_ShapeMName is added at most once, however often validation runs.
                            If ET_Pointtopolyline_ZM_ET_ShapeM_Field_Index = -1 Then

                                Dim ET_Pol_To_Pol_ZM_MField As IFieldEdit

                                ET_Pol_To_Pol_ZM_MField = New ESRI.ArcGIS.Geodatabase.Field

                                ET_Pol_To_Pol_ZM_MField.Name = ET_AddinModul.FN_ShapeMName
                                ET_Pol_To_Pol_ZM_MField.Type = esriFieldType.esriFieldTypeInteger
                                ET_Pointtopolyline_ZM_FieldsEdit.AddField(ET_Pol_To_Pol_ZM_MField)

                            End If


                            '-------------------------------------------------------------------------
                            Dim etPointtopolylineZM_M_Gp_InputParameter As IGPParameter = paramvalues.Element(3)

                            ' Parameter 3 is read here because it decides the output's Z and M
                            ' flags; an empty value gives text that matches no case below.
                            Dim etPointtopolylineZM_M_GP_InputValue As IGPValue = Me.m_GPUtilities.UnpackGPValue(etPointtopolylineZM_M_Gp_InputParameter)

                            Dim ET_PointToPolylineZM_OutPut_Coordinate_System As String = etPointtopolylineZM_M_GP_InputValue.GetAsText

                            Dim xczOrg As IClone = CType(Me.LORBEVANParam, ESRI.ArcGIS.esriSystem.IClone)
                            ' A clone of parameter 1's value is edited and packed back, so the
                            ' edits are applied by PackGPValue.
                            Dim ETPointToPolyOutZM_IGPVal_Org As IGPValue = CType(xczOrg.Clone, ESRI.ArcGIS.Geodatabase.IGPValue)

                            Dim ET_Pointtopolyline_ZM_OutPut_Feature As ESRI.ArcGIS.Geodatabase.IDEFeatureClass = CType(ETPointToPolyOutZM_IGPVal_Org, ESRI.ArcGIS.Geodatabase.IDEFeatureClass)

                            ' Both flags are cleared first, so switching, for example, from ZM to
                            ' M on a later validation also turns Z off.
                            ET_Pointtopolyline_ZM_OutPut_Feature.ShapeType = esriGeometryType.esriGeometryPolyline
                            ET_Pointtopolyline_ZM_OutPut_Feature.HasZ = False
                            ET_Pointtopolyline_ZM_OutPut_Feature.HasM = False

                            ' The texts compared here must equal the codes in the parameter 3
                            ' domain. Text that matches none of them leaves both flags
                            ' cleared.
                            Select Case ET_PointToPolylineZM_OutPut_Coordinate_System

                                Case (LS_PolylineZ)

                                    ' For LS_PolylineZ only HasZ is set.
                                    ET_Pointtopolyline_ZM_OutPut_Feature.HasZ = True

                                Case (LS_PolylineM)

                                    ET_Pointtopolyline_ZM_OutPut_Feature.HasM = True

                                Case (LS_PolylineZM)

                                    ET_Pointtopolyline_ZM_OutPut_Feature.HasZ = True
                                    ET_Pointtopolyline_ZM_OutPut_Feature.HasM = True

                            End Select

                            ET_PTPZM_Test_GPInput_DE_Table = CType(ET_Pointtopolyline_ZM_OutPut_Feature, ESRI.ArcGIS.Geodatabase.IDETable)
                            ' The cloned input fields, including the added FN_ShapeMName field,
                            ' become the schema shown for the output.
                            ET_PTPZM_Test_GPInput_DE_Table.Fields = CType(ET_Pointtopolyline_ZM_FieldsEdit, ESRI.ArcGIS.Geodatabase.IFields)

                            ETPointToPolyOutZM_IGPVal_Org = CType(ET_PTPZM_Test_GPInput_DE_Table, ESRI.ArcGIS.Geodatabase.IGPValue)

                            ' Writes the edited feature class back into the incoming parameter 1,
                            ' so the dialog and later tools see the derived schema and geometry.
                            m_GPUtilities.PackGPValue(ETPointToPolyOutZM_IGPVal_Org, inputParameter)

                        ' Non-empty values for indexes 2 to 7 need no extra checks beyond the
                        ' standard ones.
                        Case (2)

                        Case (3)

                        Case (4)

                        Case (5)

                        Case (6)

                        Case (7)

                        Case Else

                    End Select

                Else

                    Select Case n

                        Case (4)

                            ' Index 3 holds the geometry type, read here to decide whether the
                            ' empty parameter 4 is required.
                            Dim ET_Pointtopolylinezm_SelectMField As IGPParameter = paramvalues.Element(3) 'Typ 

                            Dim ET_Pointtopolylinezm_inputValue As IGPValue = Me.m_GPUtilities.UnpackGPValue(ET_Pointtopolylinezm_SelectMField)

                            Dim ET_Pointtopolylinezm_Pointtype As String = ET_Pointtopolylinezm_inputValue.GetAsText

                            ' Example: parameter 3 set to LS_PolylineZM and parameter 4 left empty
                            ' gives an error on parameter 4; with LS_PolylineM no error is raised
                            ' here.
                            If ET_Pointtopolylinezm_Pointtype = LS_PolylineZ Or ET_Pointtopolylinezm_Pointtype = LS_PolylineZM Then

                                gpMessages.ReplaceError(n, ESRI.ArcGIS.Geodatabase.esriGPMessageType.esriGPMessageTypeError, updatedParameter.DisplayName & ET_AddinModul.LS_WrongGeometryType)

                            End If

                        Case (5)
                            '-----------------------------

                            Dim ET_Pointtopolylinezm_SelectMField As IGPParameter = paramvalues.Element(3) 'Typ 

                            Dim ET_Pointtopolylinezm_inputValue As IGPValue = Me.m_GPUtilities.UnpackGPValue(ET_Pointtopolylinezm_SelectMField)
                            Dim ET_Pointtopolylinezm_Pointtype As String = ET_Pointtopolylinezm_inputValue.GetAsText

                            ' Mirrors the previous case: parameter 5 is required for M and ZM, and
                            ' not required for Z.
                            If ET_Pointtopolylinezm_Pointtype = LS_PolylineM Or ET_Pointtopolylinezm_Pointtype = LS_PolylineZM Then

                                gpMessages.ReplaceError(n, ESRI.ArcGIS.Geodatabase.esriGPMessageType.esriGPMessageTypeError, updatedParameter.DisplayName & ET_AddinModul.LS_WrongGeometryType)

                            End If

                        Case (7)

                            Dim XCval As IGPParameter = paramvalues.Element(6)
                            Dim ET_pointtopolyZM_inputValue As IGPValue = Me.m_GPUtilities.UnpackGPValue(XCval)
                            ' Parameter 6 is cast to a boolean; when it is True, the empty
                            ' parameter 7 is reported as an error.
                            Dim ET_PointToPolylineZM_Decl_Geometry As IGPBoolean = CType(ET_pointtopolyZM_inputValue, IGPBoolean)

                            Dim ET_PointToPolylineZM_Uhrzeigersinn As Boolean = ET_PointToPolylineZM_Decl_Geometry.Value

                            If ET_PointToPolylineZM_Uhrzeigersinn = True Then

                                gpMessages.ReplaceError(n, ESRI.ArcGIS.Geodatabase.esriGPMessageType.esriGPMessageTypeError, updatedParameter.DisplayName & ET_AddinModul.LS_WrongGeometryType)

                            End If

                    End Select

                End If
            Next

            Return gpMessages

        Catch

            ' Any exception during validation becomes one error message that holds the exception
            ' text; messages added before the failure are kept.
            gpMessages.AddError(2, LS_ET_Error & Err.Description & "' " & " ID: " & "[-1]")

            Return gpMessages

        End Try

    End Function

    ''' <summary>
    ''' Reads all eight parameters by index, handles an existing output, checks the fields the
    ''' geometry type needs, builds the selection string and calls the core converter; every failure
    ''' is reported through message.
    ''' </summary>
    Private Sub execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute

        Dim etBool As IGPBoolean
        Dim LSPrjFeatureClass As IFeatureClass = Nothing
        Dim Erg_LSPrjFeatureClass As IFeatureClass
        Dim LORBEVANParam As IGPParameter
        Dim GP_Input_Features As String = String.Empty
        Dim GP_Output_Features As String
        Dim GP_PointToPolylineZM_ZValueField As String = String.Empty
        Dim ET_Fc_Input_Geo As String
        Dim ET_FC_Input_M_Field As String
        Dim GPFieldLErg As Integer
        Dim GPFieldMErg As Integer
        Dim GP_PointToPolylineZM_BreakLineField As String
        Dim GP_PointToPolylineZM_ClockWise As Boolean
        Dim GP_PointToPolylineZM_Select_String As String = String.Empty
        Dim ET_PointToPolZM_OutPut_Message As String


        Try
            ' A fresh core object for every run, independent of the one created by isLicensed.
            ET_PoltoPolZM = New ETGW_Core

            ' This local shadows the cached field of the same name and holds the run's actual
            ' values, not the definitions.
            Dim m_parameterInfos As ESRI.ArcGIS.esriSystem.IArray = paramvalues


            ' The local LORBEVANParam is the parameter object, while Me.LORBEVANParam is the class
            ' field that receives its value; the two names are easy to confuse.
            LORBEVANParam = CType(m_parameterInfos.Element(0), ESRI.ArcGIS.Geoprocessing.IGPParameter)

            Me.LORBEVANParam = LORBEVANParam.Value

            ' Each parameter may arrive as a variable, so it is unwrapped before use; the same
            ' step repeats for every index below.
            If TypeOf Me.LORBEVANParam Is ESRI.ArcGIS.Geodatabase.IGPVariable Then Me.LORBEVANParam = Me.m_GPUtilities.UnpackGPValue(Me.LORBEVANParam)

            Dim ET_QueryFilter As IQueryFilter = Nothing
            ' Fills LSPrjFeatureClass and ET_QueryFilter from the input layer value; only the
            ' feature class is used further.
            Me.m_GPUtilities.DecodeFeatureLayer(Me.LORBEVANParam, LSPrjFeatureClass, ET_QueryFilter)
            '''''''''''''''''''''''''''''''''''''''''

            LORBEVANParam = CType(m_parameterInfos.Element(1), ESRI.ArcGIS.Geoprocessing.IGPParameter)

            Me.LORBEVANParam = LORBEVANParam.Value

            If TypeOf Me.LORBEVANParam Is ESRI.ArcGIS.Geodatabase.IGPVariable Then Me.LORBEVANParam = Me.m_GPUtilities.UnpackGPValue(Me.LORBEVANParam)

            ' The output's full path text, used in messages and passed to the converter.
            GP_Output_Features = Me.LORBEVANParam.GetAsText
            ''''''''''''''''''''''''''''''''''''''''''''''''''

            Dim envMgr_New As IGeoProcessorSettings

            envMgr_New = CType(envMgr, ESRI.ArcGIS.Geoprocessing.IGeoProcessorSettings)

            'Pruefen ob Feature Class fuer GP export schon existiert
            Dim exist As Boolean = m_GPUtilities.Exists(Me.LORBEVANParam)

            ' An existing output is deleted only when the overwrite setting is on; otherwise the
            ' run stops with an error before any work is done.
            If exist Then
                'Overwrite if Overwrite set to true/checked
                If (envMgr_New.OverwriteOutput = True) Then
                    ' The warning is added before the delete, so it is still reported if the
                    ' delete fails and the Catch below takes over.
                    message.AddWarning(GP_Output_Features & ET_AddinModul.LS_GPTestExists_present)
                    m_GPUtilities.Delete(Me.LORBEVANParam)
                Else
                    'else return without doing anything
                    message.AddError(2, GP_Output_Features & ET_AddinModul.LS_GPTestExists)
                    Return
                End If
            End If

            ''''''''''''''''''''''''''''''''''''''''''''''''''''

            LORBEVANParam = CType(m_parameterInfos.Element(2), ESRI.ArcGIS.Geoprocessing.IGPParameter)

            Me.LORBEVANParam = LORBEVANParam.Value

            If TypeOf Me.LORBEVANParam Is ESRI.ArcGIS.Geodatabase.IGPVariable Then Me.LORBEVANParam = Me.m_GPUtilities.UnpackGPValue(Me.LORBEVANParam)

            ' Parameter 2 is passed to the converter as given; Execute does not check that this
            ' field exists.
            GP_PointToPolylineZM_ZValueField = Me.LORBEVANParam.GetAsText

            '''''''''''''''''''''''''''''''''''''''''''''''''''
            LORBEVANParam = CType(m_parameterInfos.Element(3), ESRI.ArcGIS.Geoprocessing.IGPParameter)

            Me.LORBEVANParam = LORBEVANParam.Value

            If TypeOf Me.LORBEVANParam Is ESRI.ArcGIS.Geodatabase.IGPVariable Then Me.LORBEVANParam = Me.m_GPUtilities.UnpackGPValue(Me.LORBEVANParam)

            ' Must be one of the three coded texts; any other text matches no case below and
            ' leaves the selection string empty.
            ET_Fc_Input_Geo = Me.LORBEVANParam.GetAsText
            '''''''''''''''''''''''''''''''''''''''''''''''''''
            LORBEVANParam = CType(m_parameterInfos.Element(4), ESRI.ArcGIS.Geoprocessing.IGPParameter)

            Me.LORBEVANParam = LORBEVANParam.Value

            If TypeOf Me.LORBEVANParam Is ESRI.ArcGIS.Geodatabase.IGPVariable Then Me.LORBEVANParam = Me.m_GPUtilities.UnpackGPValue(Me.LORBEVANParam)

            ' Parameter 4 text, used for the Z and ZM cases below.
            ET_FC_Input_M_Field = Me.LORBEVANParam.GetAsText
            '''''''''''''''''''''''''''''''''''''''''''''''''''
            LORBEVANParam = CType(m_parameterInfos.Element(5), ESRI.ArcGIS.Geoprocessing.IGPParameter)

            Me.LORBEVANParam = LORBEVANParam.Value

            If TypeOf Me.LORBEVANParam Is ESRI.ArcGIS.Geodatabase.IGPVariable Then Me.LORBEVANParam = Me.m_GPUtilities.UnpackGPValue(Me.LORBEVANParam)

            ' Parameter 5 text, used for the M and ZM cases below, despite the local's name.
            GP_Input_Features = Me.LORBEVANParam.GetAsText
            ''''''''''''''''''''''''''''''''''''''''''''''''''
            'Test Feldtype

            Select Case ET_Fc_Input_Geo

                Case (LS_PolylineZM)

                    ' FindField returns -1 for a name not in the input class; an empty parameter
                    ' also yields -1 here.
                    GPFieldLErg = LSPrjFeatureClass.FindField(ET_FC_Input_M_Field)
                    GPFieldMErg = LSPrjFeatureClass.FindField(GP_Input_Features)

                    ' Or evaluates both lookups, which have no side effects; either missing field
                    ' aborts with LS_A850.
                    If (GPFieldLErg = -1 Or GPFieldMErg = -1) Then
                        message.AddError(2, LS_A850)
                        Return
                    End If

                    ' Example: parameter 4 "A" and parameter 5 "B" give "A:B"; the Z and M cases
                    ' below pass a single name without the colon.
                    GP_PointToPolylineZM_Select_String = ET_FC_Input_M_Field & ":" & GP_Input_Features

                Case (LS_PolylineZ)

                    GPFieldLErg = LSPrjFeatureClass.FindField(ET_FC_Input_M_Field)

                    If (GPFieldLErg = -1) Then
                        message.AddError(2, LS_A850)
                        Return
                    End If

                    GP_PointToPolylineZM_Select_String = ET_FC_Input_M_Field

                Case (LS_PolylineM)

                    GPFieldMErg = LSPrjFeatureClass.FindField(GP_Input_Features)

                    If (GPFieldMErg = -1) Then
                        message.AddError(2, LS_A850)
                        Return
                    End If

                    GP_PointToPolylineZM_Select_String = GP_Input_Features

            End Select

            ''''''''''''''''''''''''''''''''''''''''''''''''

            LORBEVANParam = CType(m_parameterInfos.Element(6), ESRI.ArcGIS.Geoprocessing.IGPParameter)

            Me.LORBEVANParam = LORBEVANParam.Value

            If TypeOf Me.LORBEVANParam Is ESRI.ArcGIS.Geodatabase.IGPVariable Then Me.LORBEVANParam = Me.m_GPUtilities.UnpackGPValue(Me.LORBEVANParam)

            ' The value of parameter 6 is cast directly to a boolean; a value of any other type
            ' would throw and be reported by the Catch.
            etBool = CType(Me.LORBEVANParam, ESRI.ArcGIS.Geoprocessing.IGPBoolean)

            GP_PointToPolylineZM_ClockWise = etBool.Value
            '''''''''''''''''''''''''
            LORBEVANParam = CType(m_parameterInfos.Element(7), ESRI.ArcGIS.Geoprocessing.IGPParameter)

            Me.LORBEVANParam = LORBEVANParam.Value

            If TypeOf Me.LORBEVANParam Is ESRI.ArcGIS.Geodatabase.IGPVariable Then Me.LORBEVANParam = Me.m_GPUtilities.UnpackGPValue(Me.LORBEVANParam)

            ' Parameter 7 text goes into the converter's break-line position.
            GP_PointToPolylineZM_BreakLineField = Me.LORBEVANParam.GetAsText

            ' Starts empty, so any text the converter leaves in it after a failed call is appended
            ' to the error.
            ET_PointToPolZM_OutPut_Message = String.Empty
            ' Argument order matters: input class, output path, parameter 2 field, clockwise flag,
            ' parameter 7 field, selection string, geometry text, message text.
            Erg_LSPrjFeatureClass = ET_PoltoPolZM.PointToPolylineZM(LSPrjFeatureClass, GP_Output_Features, _
                                        GP_PointToPolylineZM_ZValueField, GP_PointToPolylineZM_ClockWise, GP_PointToPolylineZM_BreakLineField, _
                                       GP_PointToPolylineZM_Select_String, ET_Fc_Input_Geo, ET_PointToPolZM_OutPut_Message)

            ' A Nothing result counts as failure; a non-Nothing result finishes the run without
            ' adding any message.
            If Erg_LSPrjFeatureClass Is Nothing Then
                message.AddError(2, LS_PointToPolylineZM_Failed & ET_PointToPolZM_OutPut_Message)
                Exit Sub
            End If

        Catch

            ' Any exception, including one from the converter, ends the run with LS_A849 followed
            ' by the exception text.
            message.AddError(2, LS_A849 & Err.Description)

        End Try

        Exit Sub

    End Sub

End Class

End Namespace
