' The names under which the files fetch their hidden strings, each a delegate to the one lookup
' (RaldeLia.ResourceText.GetText): a text by number or key, "" when the project ships none.
Partial Public Module StringLookups
    ''' <summary>
    ''' Each ReadOnly Property here is an auto-property: its initializer calls GetText once and
    ''' keeps the result in a hidden field. The module sets all of these fields together when it is
    ''' first initialized, so every key below is looked up at that moment. A text changed later, or
    ''' a culture set later on My.Resources.Culture, does not reach these values.
    ''' </summary>
    Public ReadOnly Property appPath As String = Global.RaldeLia.ResourceText.GetText("appPath")
    ''' <summary>
    ''' The key passed to GetText is the string literal, not the property name. Renaming a property
    ''' leaves its key as it was, and the resource must carry the name written in the literal.
    ''' </summary>
    Public ReadOnly Property ASK_CLOSE_FORM As String = Global.RaldeLia.ResourceText.GetText("ASK_CLOSE_FORM")
    ''' <summary>
    ''' basedeletPriv and basedeletPub read two separate resources. The s_basedeletPriv and
    ''' s_basedeletPub members further down read two more under keys with the s_ prefix, so all four
    ''' can hold different texts.
    ''' </summary>
    Public ReadOnly Property basedeletPriv As String = Global.RaldeLia.ResourceText.GetText("basedeletPriv")
    Public ReadOnly Property basedeletPub As String = Global.RaldeLia.ResourceText.GetText("basedeletPub")
    Public ReadOnly Property c_assembfolder As String = Global.RaldeLia.ResourceText.GetText("c_assembfolder")
    Public ReadOnly Property c_backupdirpath As String = Global.RaldeLia.ResourceText.GetText("c_backupdirpath")
    ''' <summary>
    ''' c_backupdirreplace is a resource text, while DatasetPathFunctions.c_backupdir1replace and
    ''' c_backupdir2replace are functions over a path. The similar names share no code.
    ''' </summary>
    Public ReadOnly Property c_backupdirreplace As String = Global.RaldeLia.ResourceText.GetText("c_backupdirreplace")
    Public ReadOnly Property c_c As String = Global.RaldeLia.ResourceText.GetText("c_c")
    Public ReadOnly Property c_creadeletPub As String = Global.RaldeLia.ResourceText.GetText("c_creadeletPub")
    Public ReadOnly Property C_DATASET_DATABASE_FR As String = Global.RaldeLia.ResourceText.GetText("C_DATASET_DATABASE_FR")
    ''' <summary>
    ''' The error and information MESSAGE and RESULT members are four separate keys. None of them
    ''' falls back to another when its resource is missing, and each gives "" on its own.
    ''' </summary>
    Public ReadOnly Property C_ERROR_MESSAGE As String = Global.RaldeLia.ResourceText.GetText("C_ERROR_MESSAGE")
    Public ReadOnly Property C_ERROR_RESULT As String = Global.RaldeLia.ResourceText.GetText("C_ERROR_RESULT")
    ''' <summary>
    ''' C_TRUE_FR and C_FALSE_FR are Strings read from resources, not Boolean values. gcTRUE,
    ''' gcFALSE and ET_Constants.cET_strTrue and cET_strFalse read other keys, so these pairs can
    ''' differ in text.
    ''' </summary>
    Public ReadOnly Property C_FALSE_FR As String = Global.RaldeLia.ResourceText.GetText("C_FALSE_FR")
    Public ReadOnly Property C_INFO_MESSAGE As String = Global.RaldeLia.ResourceText.GetText("C_INFO_MESSAGE")
    Public ReadOnly Property C_INFO_RESULT As String = Global.RaldeLia.ResourceText.GetText("C_INFO_RESULT")
    Public ReadOnly Property c_replacestr As String = Global.RaldeLia.ResourceText.GetText("c_replacestr")
    Public ReadOnly Property c_semicar As String = Global.RaldeLia.ResourceText.GetText("c_semicar")
    Public ReadOnly Property C_TITLE_MESSAGE_BOX As String = Global.RaldeLia.ResourceText.GetText("C_TITLE_MESSAGE_BOX")
    Public ReadOnly Property C_TRUE_FR As String = Global.RaldeLia.ResourceText.GetText("C_TRUE_FR")
    Public ReadOnly Property cabWarning As String = Global.RaldeLia.ResourceText.GetText("cabWarning")
    Public ReadOnly Property CalcChangedErrors_RM As String = Global.RaldeLia.ResourceText.GetText("CalcChangedErrors_RM")
    Public ReadOnly Property CategoryHelpFile As String = Global.RaldeLia.ResourceText.GetText("CategoryHelpFile")
    Public ReadOnly Property CCheckBovine As String = Global.RaldeLia.ResourceText.GetText("CCheckBovine")
    Public ReadOnly Property cCHooseAnExistingFieldLabel As String = Global.RaldeLia.ResourceText.GetText("cCHooseAnExistingFieldLabel")
    Public ReadOnly Property cChooseAnExistingFieldName As String = Global.RaldeLia.ResourceText.GetText("cChooseAnExistingFieldName")
    Public ReadOnly Property cETPolylineZMToPoints As String = Global.RaldeLia.ResourceText.GetText("cETPolylineZMToPoints")
    ''' <summary>
    ''' From here on, the Func(Of Object, String) fields hand any key to GetText, which turns it
    ''' into text with CStr before the lookup. For example, CGeneralForm(12) looks up the key "12",
    ''' and CGeneralForm("S1") looks up the same key as the S1 property below. Unlike a property, a
    ''' delegate reads the resources on every call, so it follows later changes to
    ''' My.Resources.Culture.
    ''' </summary>
    Public ReadOnly CGeneralForm As Func(Of Object, String) = AddressOf Global.RaldeLia.ResourceText.GetText
    ''' <summary>
    ''' CGeneralForm and CGeneralFormHelp point at the same method, so a given key gives the same
    ''' text through either name.
    ''' </summary>
    Public ReadOnly CGeneralFormHelp As Func(Of Object, String) = AddressOf Global.RaldeLia.ResourceText.GetText
    ''' <summary>
    ''' Only the listed cidx keys are read (1, 2, 4 and 5), and there is no cidx3 member. Each
    ''' property reads its own resource; none is built from a pattern.
    ''' </summary>
    Public ReadOnly Property cidx1 As String = Global.RaldeLia.ResourceText.GetText("cidx1")
    Public ReadOnly Property cidx2 As String = Global.RaldeLia.ResourceText.GetText("cidx2")
    Public ReadOnly Property cidx4 As String = Global.RaldeLia.ResourceText.GetText("cidx4")
    Public ReadOnly Property cidx5 As String = Global.RaldeLia.ResourceText.GetText("cidx5")
    ''' <summary>
    ''' cKey is a ReadOnly field set once during module initialization, so it cannot be pointed at
    ''' another method afterwards. Calling cKey(x) invokes the delegate and returns GetText(x).
    ''' </summary>
    Public ReadOnly cKey As Func(Of Object, String) = AddressOf Global.RaldeLia.ResourceText.GetText
    ''' <summary>
    ''' The Label and Name keys come in pairs for each geometry kind, multipoint here and point
    ''' further down, and each member of a pair reads its own resource.
    ''' </summary>
    Public ReadOnly Property cMultipointFLabel As String = Global.RaldeLia.ResourceText.GetText("cMultipointFLabel")
    Public ReadOnly Property cMultipointFName As String = Global.RaldeLia.ResourceText.GetText("cMultipointFName")
    ''' <summary>
    ''' cnERR, cnLog and cnSN differ only in name; the caller's argument alone decides which text
    ''' comes back.
    ''' </summary>
    Public ReadOnly cnERR As Func(Of Object, String) = AddressOf Global.RaldeLia.ResourceText.GetText
    Public ReadOnly cnLog As Func(Of Object, String) = AddressOf Global.RaldeLia.ResourceText.GetText
    Public ReadOnly Property cNoNewField As String = Global.RaldeLia.ResourceText.GetText("cNoNewField")
    Public ReadOnly cnSN As Func(Of Object, String) = AddressOf Global.RaldeLia.ResourceText.GetText
    ''' <summary>
    ''' A path held here is just the text the resources store under this key. Nothing resolves it
    ''' against the disk or the application folder, unlike LORBEVAN.ToolboxObj.Info.DirectoryPath,
    ''' which asks My.Application.
    ''' </summary>
    Public ReadOnly Property codget_GeneralPath As String = Global.RaldeLia.ResourceText.GetText("codget_GeneralPath")
    Public ReadOnly Property cOhje As String = Global.RaldeLia.ResourceText.GetText("cOhje")
    Public ReadOnly Property COLREFANGLE As String = Global.RaldeLia.ResourceText.GetText("COLREFANGLE")
    Public ReadOnly Property COLREFSIZEX As String = Global.RaldeLia.ResourceText.GetText("COLREFSIZEX")
    Public ReadOnly Property COLREFSIZEY As String = Global.RaldeLia.ResourceText.GetText("COLREFSIZEY")
    Public ReadOnly Property CommandCaption As String = Global.RaldeLia.ResourceText.GetText("CommandCaption")
    Public ReadOnly Property CommandName As String = Global.RaldeLia.ResourceText.GetText("CommandName")
    ''' <summary>
    ''' CommonMessage1 to CommonMessage5 are five fixed keys, and nothing here builds a key from a
    ''' number. A caller with a number in hand can pass "CommonMessage" &amp; n to one of the Func
    ''' lookups; with n = 3 that reads the same resource as CommonMessage3, but at the time of the
    ''' call.
    ''' </summary>
    Public ReadOnly Property CommonMessage1 As String = Global.RaldeLia.ResourceText.GetText("CommonMessage1")
    Public ReadOnly Property CommonMessage2 As String = Global.RaldeLia.ResourceText.GetText("CommonMessage2")
    Public ReadOnly Property CommonMessage3 As String = Global.RaldeLia.ResourceText.GetText("CommonMessage3")
    Public ReadOnly Property CommonMessage4 As String = Global.RaldeLia.ResourceText.GetText("CommonMessage4")
    Public ReadOnly Property CommonMessage5 As String = Global.RaldeLia.ResourceText.GetText("CommonMessage5")
    Public ReadOnly Property CONFIRM_WIZARD_LEAVE As String = Global.RaldeLia.ResourceText.GetText("CONFIRM_WIZARD_LEAVE")
    Public ReadOnly Property constEstadoOK As String = Global.RaldeLia.ResourceText.GetText("constEstadoOK")
    Public ReadOnly Property cPointFLabel As String = Global.RaldeLia.ResourceText.GetText("cPointFLabel")
    Public ReadOnly Property cPointFName As String = Global.RaldeLia.ResourceText.GetText("cPointFName")
    Public ReadOnly Property cPointID As String = Global.RaldeLia.ResourceText.GetText("cPointID")
    Public ReadOnly Property CReplaceQueryType As String = Global.RaldeLia.ResourceText.GetText("CReplaceQueryType")
    Public ReadOnly Property CRFC As String = Global.RaldeLia.ResourceText.GetText("CRFC")
    Public ReadOnly Property cTableAllowedCharacters As String = Global.RaldeLia.ResourceText.GetText("cTableAllowedCharacters")
    ''' <summary>
    ''' The default output name is read once, when the module is initialized. A caller that changes
    ''' the text it gets builds a new String, and the shared value stays as it was read.
    ''' </summary>
    Public ReadOnly Property DefaultOutputName As String = Global.RaldeLia.ResourceText.GetText("DefaultOutputName")
    Public ReadOnly Property DefPar05CaptionPasDeCouche As String = Global.RaldeLia.ResourceText.GetText("DefPar05CaptionPasDeCouche")
    Public ReadOnly Property DefPar05TextPasDeCouche As String = Global.RaldeLia.ResourceText.GetText("DefPar05TextPasDeCouche")
    ''' <summary>
    ''' The DefTT members read only the numbers listed. Each is an independent resource, and a
    ''' number that is not listed has no member.
    ''' </summary>
    Public ReadOnly Property DefTT25 As String = Global.RaldeLia.ResourceText.GetText("DefTT25")
    Public ReadOnly Property DefTT26 As String = Global.RaldeLia.ResourceText.GetText("DefTT26")
    Public ReadOnly Property DefTT37 As String = Global.RaldeLia.ResourceText.GetText("DefTT37")
    Public ReadOnly Property DefTT42 As String = Global.RaldeLia.ResourceText.GetText("DefTT42")
    Public ReadOnly Property DefTT46 As String = Global.RaldeLia.ResourceText.GetText("DefTT46")
    Public ReadOnly Property DefTT47 As String = Global.RaldeLia.ResourceText.GetText("DefTT47")
    Public ReadOnly Property DefTT51 As String = Global.RaldeLia.ResourceText.GetText("DefTT51")
    Public ReadOnly Property DefTT78 As String = Global.RaldeLia.ResourceText.GetText("DefTT78")
    Public ReadOnly Property DefTT79 As String = Global.RaldeLia.ResourceText.GetText("DefTT79")
    Public ReadOnly Property DefTT80 As String = Global.RaldeLia.ResourceText.GetText("DefTT80")
    Public ReadOnly Property DensifyPolylinesMaxDeviation As String = Global.RaldeLia.ResourceText.GetText("DensifyPolylinesMaxDeviation")
    Public ReadOnly Property DensifyPolylinesMaxDistance As String = Global.RaldeLia.ResourceText.GetText("DensifyPolylinesMaxDistance")
    ''' <summary>
    ''' The spatial-reference messages (this one, gc_SpatialRefNotEqual and
    ''' OUTPUTSPATIALREFERENCE_differs_from_Inputs_Warning) are three separate keys. Filling one of
    ''' them in the resources leaves the other two as they are.
    ''' </summary>
    Public ReadOnly Property DIFFERENT_SPATIALREFERENCE_Message As String = Global.RaldeLia.ResourceText.GetText("DIFFERENT_SPATIALREFERENCE_Message")
    Public ReadOnly Property DOESNT_CONTAIN_LABELFLDS_Error As String = Global.RaldeLia.ResourceText.GetText("DOESNT_CONTAIN_LABELFLDS_Error")
    ''' <summary>
    ''' Unlike the properties, each Const holds its own name as text and reads no resource:
    ''' ELAN_ADDLAYER is the string "ELAN_ADDLAYER" itself. The value is fixed when compiling and
    ''' copied into each caller, so it yields the stored text only when passed to one of the
    ''' lookups, as in GetString(ELAN_ADDLAYER).
    ''' </summary>
    Public Const ELAN_ADDLAYER As String = "ELAN_ADDLAYER"
    Public Const ELAN_CANCELCONTROL As String = "ELAN_CANCELCONTROL"
    ''' <summary>
    ''' ELAN_CANCELCONTROL and ELAN_CANCELCONTROL_HEAD are two keys; the _HEAD form is looked up on
    ''' its own and is not derived from the shorter one.
    ''' </summary>
    Public Const ELAN_CANCELCONTROL_HEAD As String = "ELAN_CANCELCONTROL_HEAD"
    Public Const ELAN_DONE As String = "ELAN_DONE"
    Public Const ELAN_DONE_2 As String = "ELAN_DONE_2"
    Public Const ELAN_ERR_MESSAGE As String = "ELAN_ERR_MESSAGE"
    Public Const ELAN_EXISTGEO As String = "ELAN_EXISTGEO"
    Public Const ELAN_EXISTGEO_1 As String = "ELAN_EXISTGEO_1"
    Public Const ELAN_FINDLAYERS As String = "ELAN_FINDLAYERS"
    Public Const ELAN_FINDLAYERS_HEAD As String = "ELAN_FINDLAYERS_HEAD"
    Public Const ELAN_MESSAGE_1 As String = "ELAN_MESSAGE_1"
    Public Const ELAN_OPENMAP_HEAD As String = "ELAN_OPENMAP_HEAD"
    Public Const ELAN_OPENMAP_MODULE As String = "ELAN_OPENMAP_MODULE"
    Public Const ELAN_OPERATION_NOTFINISH As String = "ELAN_OPERATION_NOTFINISH"
    ''' <summary>
    ''' Enc_String takes a key like the other Func fields and returns the resource text exactly as
    ''' stored; it changes nothing in the text itself.
    ''' </summary>
    Public ReadOnly Enc_String As Func(Of Object, String) = AddressOf Global.RaldeLia.ResourceText.GetText
    Public ReadOnly Property END_MSG_CLASS_ALREADY_EXISTS As String = Global.RaldeLia.ResourceText.GetText("END_MSG_CLASS_ALREADY_EXISTS")
    Public ReadOnly Property END_MSG_CLASS_NOT_CREATED As String = Global.RaldeLia.ResourceText.GetText("END_MSG_CLASS_NOT_CREATED")
    Public ReadOnly Property END_MSG_OUTPUTS_CREATED As String = Global.RaldeLia.ResourceText.GetText("END_MSG_OUTPUTS_CREATED")
    Public ReadOnly Property END_MSG_OUTPUTS_NOT_CREATED As String = Global.RaldeLia.ResourceText.GetText("END_MSG_OUTPUTS_NOT_CREATED")
    Public ReadOnly Property EngineString8 As String = Global.RaldeLia.ResourceText.GetText("EngineString8")
    ''' <summary>
    ''' ENV_IsEmpty is a String holding resource text, not a test of anything.
    ''' </summary>
    Public ReadOnly Property ENV_IsEmpty As String = Global.RaldeLia.ResourceText.GetText("ENV_IsEmpty")
    Public ReadOnly Property ERDESC_GENERATED_LAYER As String = Global.RaldeLia.ResourceText.GetText("ERDESC_GENERATED_LAYER")
    Public ReadOnly Property ERMSG_ANALYSIS_STOPPED As String = Global.RaldeLia.ResourceText.GetText("ERMSG_ANALYSIS_STOPPED")
    Public ReadOnly Property ERMSG_LAYERS_DESELECT As String = Global.RaldeLia.ResourceText.GetText("ERMSG_LAYERS_DESELECT")
    Public ReadOnly Property ERMSG_MAP_WITHOUT_NETWORKS As String = Global.RaldeLia.ResourceText.GetText("ERMSG_MAP_WITHOUT_NETWORKS")
    Public ReadOnly Property ERMSG_SELECTED_OUTPUT_LAYER As String = Global.RaldeLia.ResourceText.GetText("ERMSG_SELECTED_OUTPUT_LAYER")
    Public ReadOnly Property errOccured As String = Global.RaldeLia.ResourceText.GetText("errOccured")
    Public ReadOnly Property ET_ApplicationPath As String = Global.RaldeLia.ResourceText.GetText("ET_ApplicationPath")
    Public ReadOnly Property ET_ApplicationPath2 As String = Global.RaldeLia.ResourceText.GetText("ET_ApplicationPath2")
    Public ReadOnly Property ET_COL_STR_SHAPE As String = Global.RaldeLia.ResourceText.GetText("ET_COL_STR_SHAPE")
    Public ReadOnly Property ET_COL_STR_SHAPE_LENGTH As String = Global.RaldeLia.ResourceText.GetText("ET_COL_STR_SHAPE_LENGTH")
    Public ReadOnly ET_DBStrings As Func(Of Object, String) = AddressOf Global.RaldeLia.ResourceText.GetText
    ''' <summary>
    ''' Each ET_ERROR key is looked up as the whole literal, so ET_ERROR_10120 and ET_ERROR_10130
    ''' are unrelated resources and not members of a range.
    ''' </summary>
    Public ReadOnly Property ET_ERROR_10120 As String = Global.RaldeLia.ResourceText.GetText("ET_ERROR_10120")
    Public ReadOnly Property ET_ERROR_10130 As String = Global.RaldeLia.ResourceText.GetText("ET_ERROR_10130")
    Public ReadOnly Property ET_ERROR_10140 As String = Global.RaldeLia.ResourceText.GetText("ET_ERROR_10140")
    Public ReadOnly Property ET_ERROR_10150 As String = Global.RaldeLia.ResourceText.GetText("ET_ERROR_10150")
    Public ReadOnly Property ET_ERROR_10160 As String = Global.RaldeLia.ResourceText.GetText("ET_ERROR_10160")
    Public ReadOnly Property ET_ERROR_10170 As String = Global.RaldeLia.ResourceText.GetText("ET_ERROR_10170")
    Public ReadOnly Property ET_ET_SSSR_Line As String = Global.RaldeLia.ResourceText.GetText("ET_ET_SSSR_Line")
    ''' <summary>
    ''' ET_Fc_Input_BreakLine here and Fc_Input_ further down share part of their names but not a
    ''' key, because resource keys match whole names.
    ''' </summary>
    Public ReadOnly Property ET_Fc_Input_BreakLine As String = Global.RaldeLia.ResourceText.GetText("ET_Fc_Input_BreakLine")
    Public ReadOnly Property ET_Fc_Input_Geo As String = Global.RaldeLia.ResourceText.GetText("ET_Fc_Input_Geo")
    Public ReadOnly Property ET_Fc_Input_ID As String = Global.RaldeLia.ResourceText.GetText("ET_Fc_Input_ID")
    ''' <summary>
    ''' ET_FC_Input_M_Field spells FC in capitals while its neighbours use Fc. Resource names are
    ''' matched case-sensitively by default, so the resource must carry the key exactly as written.
    ''' </summary>
    Public ReadOnly Property ET_FC_Input_M_Field As String = Global.RaldeLia.ResourceText.GetText("ET_FC_Input_M_Field")
    Public ReadOnly Property ET_Fc_Input_ZZ As String = Global.RaldeLia.ResourceText.GetText("ET_Fc_Input_ZZ")
    Public ReadOnly Property ET_FIELD_STR_ANGLE As String = Global.RaldeLia.ResourceText.GetText("ET_FIELD_STR_ANGLE")
    Public ReadOnly Property ET_FIELD_STR_LINE_ID As String = Global.RaldeLia.ResourceText.GetText("ET_FIELD_STR_LINE_ID")
    Public ReadOnly Property ET_FIELD_STR_OFFSETDISTANCE As String = Global.RaldeLia.ResourceText.GetText("ET_FIELD_STR_OFFSETDISTANCE")
    Public ReadOnly Property ET_FIELD_STR_SIDE_ID As String = Global.RaldeLia.ResourceText.GetText("ET_FIELD_STR_SIDE_ID")
    Public ReadOnly Property ET_FIELDS_DISSOLVE_FIELDS_NONE As String = Global.RaldeLia.ResourceText.GetText("ET_FIELDS_DISSOLVE_FIELDS_NONE")
    Public ReadOnly Property ET_FIELDS_DISSOLVE_FIELDS_SEVERAL As String = Global.RaldeLia.ResourceText.GetText("ET_FIELDS_DISSOLVE_FIELDS_SEVERAL")
    Public ReadOnly Property ET_FIELDS_PERPENDICULAR_OFFSET_NONE As String = Global.RaldeLia.ResourceText.GetText("ET_FIELDS_PERPENDICULAR_OFFSET_NONE")
    Public ReadOnly Property ET_LAYERSRCTABLE_1 As String = Global.RaldeLia.ResourceText.GetText("ET_LAYERSRCTABLE_1")
    Public ReadOnly Property ET_METADATA2_NAME As String = Global.RaldeLia.ResourceText.GetText("ET_METADATA2_NAME")
    Public ReadOnly Property ET_Name As String = Global.RaldeLia.ResourceText.GetText("ET_Name")
    Public ReadOnly Property ET_PolylineZZ As String = Global.RaldeLia.ResourceText.GetText("ET_PolylineZZ")
    ''' <summary>
    ''' ET_Selection is a Const among properties, so it reads no resource; its value is its own
    ''' name.
    ''' </summary>
    Public Const ET_Selection As String = "ET_Selection"
    Public ReadOnly Property ET_Support19 As String = Global.RaldeLia.ResourceText.GetText("ET_Support19")
    Public ReadOnly Property ET_Support2 As String = Global.RaldeLia.ResourceText.GetText("ET_Support2")
    Public ReadOnly Property ET_Support20 As String = Global.RaldeLia.ResourceText.GetText("ET_Support20")
    Public ReadOnly Property ET_Support53 As String = Global.RaldeLia.ResourceText.GetText("ET_Support53")
    Public ReadOnly Property ET_Support54 As String = Global.RaldeLia.ResourceText.GetText("ET_Support54")
    Public ReadOnly Property ET_Support55 As String = Global.RaldeLia.ResourceText.GetText("ET_Support55")
    Public ReadOnly Property ET_Support57 As String = Global.RaldeLia.ResourceText.GetText("ET_Support57")
    Public ReadOnly Property ET_Support63 As String = Global.RaldeLia.ResourceText.GetText("ET_Support63")
    Public ReadOnly Property ETGWSepLev1 As String = Global.RaldeLia.ResourceText.GetText("ETGWSepLev1")
    ''' <summary>
    ''' ETPluginUserRsc10 and ETTranslate are two more names for the same single-key lookup.
    ''' </summary>
    Public ReadOnly ETPluginUserRsc10 As Func(Of Object, String) = AddressOf Global.RaldeLia.ResourceText.GetText
    Public ReadOnly ETTranslate As Func(Of Object, String) = AddressOf Global.RaldeLia.ResourceText.GetText
    ''' <summary>
    ''' The ETWZ_ET_SmoothBSpline keys share a prefix, but each suffix is its own resource,
    ''' including the parameter texts.
    ''' </summary>
    Public ReadOnly Property ETWZ_ET_SmoothBSpline_DName As String = Global.RaldeLia.ResourceText.GetText("ETWZ_ET_SmoothBSpline_DName")
    Public ReadOnly Property ETWZ_ET_SmoothBSpline_MetaFile As String = Global.RaldeLia.ResourceText.GetText("ETWZ_ET_SmoothBSpline_MetaFile")
    Public ReadOnly Property ETWZ_ET_SmoothBSpline_Name As String = Global.RaldeLia.ResourceText.GetText("ETWZ_ET_SmoothBSpline_Name")
    Public ReadOnly Property ETWZ_ET_SmoothBSpline_Parameter_DegreeOfPolynomial As String = Global.RaldeLia.ResourceText.GetText("ETWZ_ET_SmoothBSpline_Parameter_DegreeOfPolynomial")
    Public ReadOnly Property ETWZ_ET_SmoothBSpline_Parameter_GenerateAdditionalOutputFields As String = Global.RaldeLia.ResourceText.GetText("ETWZ_ET_SmoothBSpline_Parameter_GenerateAdditionalOutputFields")
    Public ReadOnly Property ETWZ_ET_SmoothBSpline_Parameter_SmoothedOutputLayer As String = Global.RaldeLia.ResourceText.GetText("ETWZ_ET_SmoothBSpline_Parameter_SmoothedOutputLayer")
    Public ReadOnly Property ETWZ_GP_HelpFile As String = Global.RaldeLia.ResourceText.GetText("ETWZ_GP_HelpFile")
    Public ReadOnly Property ETWZ_Messages_Error As String = Global.RaldeLia.ResourceText.GetText("ETWZ_Messages_Error")
    ''' <summary>
    ''' ETWZ_Messages_Exists and ETWZ_Messages_ExistsRecreate are two separate keys; the second is
    ''' not built from the first.
    ''' </summary>
    Public ReadOnly Property ETWZ_Messages_Exists As String = Global.RaldeLia.ResourceText.GetText("ETWZ_Messages_Exists")
    Public ReadOnly Property ETWZ_Messages_ExistsRecreate As String = Global.RaldeLia.ResourceText.GetText("ETWZ_Messages_ExistsRecreate")
    Public ReadOnly Property ETWZ_Messages_Failure As String = Global.RaldeLia.ResourceText.GetText("ETWZ_Messages_Failure")
    Public ReadOnly Property ETWZ_Messages_IsInvalidEx As String = Global.RaldeLia.ResourceText.GetText("ETWZ_Messages_IsInvalidEx")
    Public ReadOnly Property ETWZ_Parameter_InputLineLayer As String = Global.RaldeLia.ResourceText.GetText("ETWZ_Parameter_InputLineLayer")
    ''' <summary>
    ''' ETWZ_Parameter_NO and ETWZ_Parameter_YES are Strings from resources; nothing here maps them
    ''' to Boolean values.
    ''' </summary>
    Public ReadOnly Property ETWZ_Parameter_NO As String = Global.RaldeLia.ResourceText.GetText("ETWZ_Parameter_NO")
    Public ReadOnly Property ETWZ_Parameter_NumberOfOutputVertices As String = Global.RaldeLia.ResourceText.GetText("ETWZ_Parameter_NumberOfOutputVertices")
    Public ReadOnly Property ETWZ_Parameter_YES As String = Global.RaldeLia.ResourceText.GetText("ETWZ_Parameter_YES")
    Public ReadOnly Property Execute_inGP_Error As String = Global.RaldeLia.ResourceText.GetText("Execute_inGP_Error")
    Public ReadOnly Property ExtName As String = Global.RaldeLia.ResourceText.GetText("ExtName")
    Public ReadOnly Property FAILED_JOB As String = Global.RaldeLia.ResourceText.GetText("FAILED_JOB")
    Public ReadOnly Property Fc_Input_ As String = Global.RaldeLia.ResourceText.GetText("Fc_Input_")
    ''' <summary>
    ''' features1replace and features2replace are two resources with no code linking them.
    ''' </summary>
    Public ReadOnly Property features1replace As String = Global.RaldeLia.ResourceText.GetText("features1replace")
    Public ReadOnly Property features2replace As String = Global.RaldeLia.ResourceText.GetText("features2replace")
    Public ReadOnly Property FeaturesToCircles_Error_RM As String = Global.RaldeLia.ResourceText.GetText("FeaturesToCircles_Error_RM")
    Public ReadOnly Property FIELDENDPOINTS_CHAIN As String = Global.RaldeLia.ResourceText.GetText("FIELDENDPOINTS_CHAIN")
    Public ReadOnly Property FIELDENDPOINTS_STERN As String = Global.RaldeLia.ResourceText.GetText("FIELDENDPOINTS_STERN")
    ''' <summary>
    ''' FileGDBFolder and PersonalGDBFolder are resource texts; nothing here creates or checks those
    ''' folders.
    ''' </summary>
    Public ReadOnly Property FileGDBFolder As String = Global.RaldeLia.ResourceText.GetText("FileGDBFolder")
    Public ReadOnly Property FILES_VECTOR As String = Global.RaldeLia.ResourceText.GetText("FILES_VECTOR")
    Public ReadOnly Property finished As String = Global.RaldeLia.ResourceText.GetText("finished")
    Public ReadOnly Property FN_FeaturesToCircles_RadiusCircleField As String = Global.RaldeLia.ResourceText.GetText("FN_FeaturesToCircles_RadiusCircleField")
    Public ReadOnly Property formatTitle As String = Global.RaldeLia.ResourceText.GetText("formatTitle")
    Public ReadOnly Property frmXFormat As String = Global.RaldeLia.ResourceText.GetText("frmXFormat")
    Public ReadOnly Property g_sGeoNorlaTroName As String = Global.RaldeLia.ResourceText.GetText("g_sGeoNorlaTroName")
    Public ReadOnly Property g_strFormat As String = Global.RaldeLia.ResourceText.GetText("g_strFormat")
    Public ReadOnly Property gc_MustBePositive As String = Global.RaldeLia.ResourceText.GetText("gc_MustBePositive")
    Public ReadOnly Property gc_SpatialRefNotEqual As String = Global.RaldeLia.ResourceText.GetText("gc_SpatialRefNotEqual")
    Public ReadOnly Property gc_Unexpected_Field As String = Global.RaldeLia.ResourceText.GetText("gc_Unexpected_Field")
    Public ReadOnly Property gcAZIMUTH As String = Global.RaldeLia.ResourceText.GetText("gcAZIMUTH")
    Public ReadOnly Property gcCOLREF2 As String = Global.RaldeLia.ResourceText.GetText("gcCOLREF2")
    Public ReadOnly Property gcCOLREFCODE As String = Global.RaldeLia.ResourceText.GetText("gcCOLREFCODE")
    Public ReadOnly Property gcCOLREFDSE As String = Global.RaldeLia.ResourceText.GetText("gcCOLREFDSE")
    Public ReadOnly Property gcDEFAULTUNIT As String = Global.RaldeLia.ResourceText.GetText("gcDEFAULTUNIT")
    Public ReadOnly Property gcDEGR As String = Global.RaldeLia.ResourceText.GetText("gcDEGR")
    Public ReadOnly Property gcDMS As String = Global.RaldeLia.ResourceText.GetText("gcDMS")
    Public ReadOnly Property gcERRORDESCR1 As String = Global.RaldeLia.ResourceText.GetText("gcERRORDESCR1")
    Public ReadOnly Property gcERRORDESCR2 As String = Global.RaldeLia.ResourceText.GetText("gcERRORDESCR2")
    Public ReadOnly Property gcFALSE As String = Global.RaldeLia.ResourceText.GetText("gcFALSE")
    ''' <summary>
    ''' gcGPDbColumnDomainGUID is read as a String and is not parsed into a Guid here.
    ''' </summary>
    Public ReadOnly Property gcGPDbColumnDomainGUID As String = Global.RaldeLia.ResourceText.GetText("gcGPDbColumnDomainGUID")
    Public ReadOnly Property gcGRAD As String = Global.RaldeLia.ResourceText.GetText("gcGRAD")
    Public ReadOnly Property gcMILS As String = Global.RaldeLia.ResourceText.GetText("gcMILS")
    ''' <summary>
    ''' gcOUTPUTALREADYEXISTS and gcOUTPUTOVERWRITE are plain texts; no check for an existing output
    ''' happens in this module.
    ''' </summary>
    Public ReadOnly Property gcOUTPUTALREADYEXISTS As String = Global.RaldeLia.ResourceText.GetText("gcOUTPUTALREADYEXISTS")
    Public ReadOnly Property gcOUTPUTOVERWRITE As String = Global.RaldeLia.ResourceText.GetText("gcOUTPUTOVERWRITE")
    Public ReadOnly Property gcPATH As String = Global.RaldeLia.ResourceText.GetText("gcPATH")
    Public ReadOnly Property gcPointToMultipointMetadataFile As String = Global.RaldeLia.ResourceText.GetText("gcPointToMultipointMetadataFile")
    Public ReadOnly Property gcQUADAZIMUTH As String = Global.RaldeLia.ResourceText.GetText("gcQUADAZIMUTH")
    Public ReadOnly Property gcQUADBEARINGE As String = Global.RaldeLia.ResourceText.GetText("gcQUADBEARINGE")
    Public ReadOnly Property gcQUADBEARINGW As String = Global.RaldeLia.ResourceText.GetText("gcQUADBEARINGW")
    Public ReadOnly Property gcRADS As String = Global.RaldeLia.ResourceText.GetText("gcRADS")
    Public ReadOnly Property gcTRUE As String = Global.RaldeLia.ResourceText.GetText("gcTRUE")
    Public ReadOnly Property geenpntlays As String = Global.RaldeLia.ResourceText.GetText("geenpntlays")
    Public ReadOnly Property geoDBhisPath As String = Global.RaldeLia.ResourceText.GetText("geoDBhisPath")
    Public ReadOnly Property gErrFileEventiMinim As String = Global.RaldeLia.ResourceText.GetText("gErrFileEventiMinim")
    ''' <summary>
    ''' GetResourceString, GetResString and GetString are three more names for the same delegate
    ''' target. The Shared GetString fields of the classes below have the same target too, so every
    ''' one of them returns the same text for the same key.
    ''' </summary>
    Public ReadOnly GetResourceString As Func(Of Object, String) = AddressOf Global.RaldeLia.ResourceText.GetText
    Public ReadOnly GetResString As Func(Of Object, String) = AddressOf Global.RaldeLia.ResourceText.GetText
    Public ReadOnly GetString As Func(Of Object, String) = AddressOf Global.RaldeLia.ResourceText.GetText
    ''' <summary>
    ''' Several help-file keys sit side by side (gHelpFile, gStrHelpDoc, HELP_FILE_NAME,
    ''' HelpFileName and others). Each reads its own resource, so setting one of them in the
    ''' resources does not fill the rest.
    ''' </summary>
    Public ReadOnly Property gHelpFile As String = Global.RaldeLia.ResourceText.GetText("gHelpFile")
    ''' <summary>
    ''' gIdLayerLinee and gIdLayerPoligoni are Consts equal to their own names and read nothing.
    ''' </summary>
    Public Const gIdLayerLinee As String = "gIdLayerLinee"
    Public Const gIdLayerPoligoni As String = "gIdLayerPoligoni"
    Public ReadOnly glbHelpString As Func(Of Object, String) = AddressOf Global.RaldeLia.ResourceText.GetText
    Public ReadOnly Property gMNomeLayerEv As String = Global.RaldeLia.ResourceText.GetText("gMNomeLayerEv")
    ''' <summary>
    ''' The gMsg keys carry digits in their names but are looked up as whole strings, not by number.
    ''' </summary>
    Public ReadOnly Property gMsg3005 As String = Global.RaldeLia.ResourceText.GetText("gMsg3005")
    Public ReadOnly Property gMsg3024 As String = Global.RaldeLia.ResourceText.GetText("gMsg3024")
    Public ReadOnly Property gMsg3027 As String = Global.RaldeLia.ResourceText.GetText("gMsg3027")
    Public ReadOnly Property gMsg3028 As String = Global.RaldeLia.ResourceText.GetText("gMsg3028")
    Public ReadOnly Property gMsg3031 As String = Global.RaldeLia.ResourceText.GetText("gMsg3031")
    Public ReadOnly Property gMsg3032 As String = Global.RaldeLia.ResourceText.GetText("gMsg3032")
    Public ReadOnly Property gMsgExitWizard As String = Global.RaldeLia.ResourceText.GetText("gMsgExitWizard")
    Public ReadOnly Property gMsgNoLayerEventi As String = Global.RaldeLia.ResourceText.GetText("gMsgNoLayerEventi")
    ''' <summary>
    ''' gMsgTitle, MSG_TITLE and MsgTitle read three different keys. In VB the last two are distinct
    ''' names only because of the underscore, and the resource lookup treats them as distinct too.
    ''' </summary>
    Public ReadOnly Property gMsgTitle As String = Global.RaldeLia.ResourceText.GetText("gMsgTitle")
    ''' <summary>
    ''' Each GP_FeaturesToCircles key here, and FeaturesToCircles_Error_RM and
    ''' FN_FeaturesToCircles_RadiusCircleField above, is an independent resource sharing part of its
    ''' name.
    ''' </summary>
    Public ReadOnly Property GP_FeaturesToCircles_Inputclass_name As String = Global.RaldeLia.ResourceText.GetText("GP_FeaturesToCircles_Inputclass_name")
    Public ReadOnly Property GP_FeaturesToCircles_InputclassDisplay_RM As String = Global.RaldeLia.ResourceText.GetText("GP_FeaturesToCircles_InputclassDisplay_RM")
    Public ReadOnly Property GP_FeaturesToCircles_metadata As String = Global.RaldeLia.ResourceText.GetText("GP_FeaturesToCircles_metadata")
    Public ReadOnly Property GP_FeaturesToCircles_name As String = Global.RaldeLia.ResourceText.GetText("GP_FeaturesToCircles_name")
    Public ReadOnly Property GP_FeaturesToCircles_OutFC_Name As String = Global.RaldeLia.ResourceText.GetText("GP_FeaturesToCircles_OutFC_Name")
    Public ReadOnly Property GP_FeaturesToCircles_OutFC_RM As String = Global.RaldeLia.ResourceText.GetText("GP_FeaturesToCircles_OutFC_RM")
    Public ReadOnly Property GP_FileExists_RM As String = Global.RaldeLia.ResourceText.GetText("GP_FileExists_RM")
    Public ReadOnly Property GP_InvalidTargetWorkspaceDataType_RM As String = Global.RaldeLia.ResourceText.GetText("GP_InvalidTargetWorkspaceDataType_RM")
    Public ReadOnly Property GP_PreviousDataDeleted_RM As String = Global.RaldeLia.ResourceText.GetText("GP_PreviousDataDeleted_RM")
    Public ReadOnly Property GPHELPFILES As String = Global.RaldeLia.ResourceText.GetText("GPHELPFILES")
    Public ReadOnly Property GPPath As String = Global.RaldeLia.ResourceText.GetText("GPPath")
    Public ReadOnly Property GPSHELP_NAME As String = Global.RaldeLia.ResourceText.GetText("GPSHELP_NAME")
    Public ReadOnly Property GPToolsCategory As String = Global.RaldeLia.ResourceText.GetText("GPToolsCategory")
    Public ReadOnly Property gsTitle As String = Global.RaldeLia.ResourceText.GetText("gsTitle")
    Public ReadOnly Property gStrHelpDoc As String = Global.RaldeLia.ResourceText.GetText("gStrHelpDoc")
    Public ReadOnly Property gTipCreaLayer As String = Global.RaldeLia.ResourceText.GetText("gTipCreaLayer")
    ''' <summary>
    ''' GWTexts has the same target as EngineGeoWizards10.GWTexts, so the bare module name and the
    ''' qualified class name give the same text for a key.
    ''' </summary>
    Public ReadOnly GWTexts As Func(Of Object, String) = AddressOf Global.RaldeLia.ResourceText.GetText
    Public ReadOnly Property HELP_FILE_NAME As String = Global.RaldeLia.ResourceText.GetText("HELP_FILE_NAME")
    Public ReadOnly Property HELPCalibrateRoutes As String = Global.RaldeLia.ResourceText.GetText("HELPCalibrateRoutes")
    Public ReadOnly Property HelpESRIKeyword As String = Global.RaldeLia.ResourceText.GetText("HelpESRIKeyword")
    Public ReadOnly Property HelpFileName As String = Global.RaldeLia.ResourceText.GetText("HelpFileName")
    Public ReadOnly Property hm_Help As String = Global.RaldeLia.ResourceText.GetText("hm_Help")
    ''' <summary>
    ''' i53 is a Const, unlike i100 above it: i53 is the literal "i53" and never touches the
    ''' resources, while i100 holds the resource text.
    ''' </summary>
    Public ReadOnly Property i100 As String = Global.RaldeLia.ResourceText.GetText("i100")
    Public Const i53 As String = "i53"
    Public ReadOnly Property ID_CON_CANC_DIALOG As String = Global.RaldeLia.ResourceText.GetText("ID_CON_CANC_DIALOG")
    Public ReadOnly Property ID_CON_OPER_CANC As String = Global.RaldeLia.ResourceText.GetText("ID_CON_OPER_CANC")
    Public ReadOnly Property ID_HELP_RESULT As String = Global.RaldeLia.ResourceText.GetText("ID_HELP_RESULT")
    Public ReadOnly Property ID_IDH_GUID_CogoInvWiz As String = Global.RaldeLia.ResourceText.GetText("ID_IDH_GUID_CogoInvWiz")
    Public ReadOnly Property ID_LABS0_CogoInverse As String = Global.RaldeLia.ResourceText.GetText("ID_LABS0_CogoInverse")
    ''' <summary>
    ''' ID_LOGFILEEMPTY, ID_LOGFILEFULL and ID_LOGSTART are texts only; no log file is read or
    ''' written here.
    ''' </summary>
    Public ReadOnly Property ID_LOGFILEEMPTY As String = Global.RaldeLia.ResourceText.GetText("ID_LOGFILEEMPTY")
    Public ReadOnly Property ID_LOGFILEFULL As String = Global.RaldeLia.ResourceText.GetText("ID_LOGFILEFULL")
    Public ReadOnly Property ID_LOGSTART As String = Global.RaldeLia.ResourceText.GetText("ID_LOGSTART")
    Public ReadOnly Property ID_NO_ACTION As String = Global.RaldeLia.ResourceText.GetText("ID_NO_ACTION")
    Public ReadOnly Property ID_NO_LINELAYER As String = Global.RaldeLia.ResourceText.GetText("ID_NO_LINELAYER")
    Public ReadOnly Property ID_NO_MANDATORY_OBJECT As String = Global.RaldeLia.ResourceText.GetText("ID_NO_MANDATORY_OBJECT")
    Public ReadOnly Property ID_NO_MANDATORY_OBJECT_TO_MISSFIELDS As String = Global.RaldeLia.ResourceText.GetText("ID_NO_MANDATORY_OBJECT_TO_MISSFIELDS")
    Public ReadOnly Property ID_NO_SHAPE As String = Global.RaldeLia.ResourceText.GetText("ID_NO_SHAPE")
    Public ReadOnly Property ID_ONLYWARNING As String = Global.RaldeLia.ResourceText.GetText("ID_ONLYWARNING")
    Public ReadOnly Property ID_SAVEBACKUP As String = Global.RaldeLia.ResourceText.GetText("ID_SAVEBACKUP")
    Public ReadOnly Property ID_SELECT_CHOOSE_LAYER As String = Global.RaldeLia.ResourceText.GetText("ID_SELECT_CHOOSE_LAYER")
    Public ReadOnly Property ID_UTILITYNETWORKEDITING As String = Global.RaldeLia.ResourceText.GetText("ID_UTILITYNETWORKEDITING")
    ''' <summary>
    ''' The idx keys skip numbers (41 to 44, 46 to 48, then 59), and only these exist as members.
    ''' </summary>
    Public ReadOnly Property idx41 As String = Global.RaldeLia.ResourceText.GetText("idx41")
    Public ReadOnly Property idx42 As String = Global.RaldeLia.ResourceText.GetText("idx42")
    Public ReadOnly Property idx43 As String = Global.RaldeLia.ResourceText.GetText("idx43")
    Public ReadOnly Property idx44 As String = Global.RaldeLia.ResourceText.GetText("idx44")
    Public ReadOnly Property idx46 As String = Global.RaldeLia.ResourceText.GetText("idx46")
    Public ReadOnly Property idx47 As String = Global.RaldeLia.ResourceText.GetText("idx47")
    Public ReadOnly Property idx48 As String = Global.RaldeLia.ResourceText.GetText("idx48")
    Public ReadOnly Property idx59 As String = Global.RaldeLia.ResourceText.GetText("idx59")
    Public ReadOnly Property infoTitle As String = Global.RaldeLia.ResourceText.GetText("infoTitle")
    Public ReadOnly Property KEY_TABLE As String = Global.RaldeLia.ResourceText.GetText("KEY_TABLE")
    Public ReadOnly Property keytipHorizontal As String = Global.RaldeLia.ResourceText.GetText("keytipHorizontal")
    Public ReadOnly Language_File_String As Func(Of Object, String) = AddressOf Global.RaldeLia.ResourceText.GetText
    Public Const LayerLinear As String = "LayerLinear"
    Public ReadOnly Property LengthMustBeZero_Error As String = Global.RaldeLia.ResourceText.GetText("LengthMustBeZero_Error")
    Public ReadOnly Property linee As String = Global.RaldeLia.ResourceText.GetText("linee")
    Public Const ListOfLayer_Point As String = "ListOfLayer_Point"
    Public Const ListOfLayer_PointLine_ As String = "ListOfLayer_PointLine_"
    ''' <summary>
    ''' LoadResString and LoadResStrings differ by one letter, but both take one key and return one
    ''' String; neither returns a list.
    ''' </summary>
    Public ReadOnly LoadResString As Func(Of Object, String) = AddressOf Global.RaldeLia.ResourceText.GetText
    Public ReadOnly LoadResStrings As Func(Of Object, String) = AddressOf Global.RaldeLia.ResourceText.GetText
    Public ReadOnly Property loc_ThinPntHelp As String = Global.RaldeLia.ResourceText.GetText("loc_ThinPntHelp")
    Public ReadOnly Property loc_ThinPointsResult As String = Global.RaldeLia.ResourceText.GetText("loc_ThinPointsResult")
    ''' <summary>
    ''' LocalizeString_Localized has the same target as modETStringLib.LocalizeString_Localized.
    ''' </summary>
    Public ReadOnly LocalizeString_Localized As Func(Of Object, String) = AddressOf Global.RaldeLia.ResourceText.GetText
    Public ReadOnly Property LogFailed As String = Global.RaldeLia.ResourceText.GetText("LogFailed")
    ''' <summary>
    ''' LogResult reads the same key as ResS.LogResult, so the two return equal texts.
    ''' </summary>
    Public ReadOnly Property LogResult As String = Global.RaldeLia.ResourceText.GetText("LogResult")
    Public ReadOnly Property LogSeparator As String = Global.RaldeLia.ResourceText.GetText("LogSeparator")
    Public ReadOnly Property LORBEVANClockWise As String = Global.RaldeLia.ResourceText.GetText("LORBEVANClockWise")
    ''' <summary>
    ''' LORBEVANFeaturesToConvexPolygons_02 and _03 read the same keys as the members of the same
    ''' names in et_resources11, so those pairs return equal texts. _08 and _09 exist only here.
    ''' </summary>
    Public ReadOnly Property LORBEVANFeaturesToConvexPolygons_02 As String = Global.RaldeLia.ResourceText.GetText("LORBEVANFeaturesToConvexPolygons_02")
    Public ReadOnly Property LORBEVANFeaturesToConvexPolygons_03 As String = Global.RaldeLia.ResourceText.GetText("LORBEVANFeaturesToConvexPolygons_03")
    Public ReadOnly Property LORBEVANFeaturesToConvexPolygons_08 As String = Global.RaldeLia.ResourceText.GetText("LORBEVANFeaturesToConvexPolygons_08")
    Public ReadOnly Property LORBEVANFeaturesToConvexPolygons_09 As String = Global.RaldeLia.ResourceText.GetText("LORBEVANFeaturesToConvexPolygons_09")
    ''' <summary>
    ''' LORBEVANMessages and LORBEVANParameterNames each return one text per key; neither holds a
    ''' table of its own.
    ''' </summary>
    Public ReadOnly LORBEVANMessages As Func(Of Object, String) = AddressOf Global.RaldeLia.ResourceText.GetText
    Public ReadOnly LORBEVANParameterNames As Func(Of Object, String) = AddressOf Global.RaldeLia.ResourceText.GetText
    ''' <summary>
    ''' The LORBEVANSpiderDiagram keys are nine separate resources, one for each part of that tool's
    ''' texts.
    ''' </summary>
    Public ReadOnly Property LORBEVANSpiderDiagram_DisplayName As String = Global.RaldeLia.ResourceText.GetText("LORBEVANSpiderDiagram_DisplayName")
    Public ReadOnly Property LORBEVANSpiderDiagram_HelpFile As String = Global.RaldeLia.ResourceText.GetText("LORBEVANSpiderDiagram_HelpFile")
    Public ReadOnly Property LORBEVANSpiderDiagram_inputDistance As String = Global.RaldeLia.ResourceText.GetText("LORBEVANSpiderDiagram_inputDistance")
    Public ReadOnly Property LORBEVANSpiderDiagram_inputFeatures As String = Global.RaldeLia.ResourceText.GetText("LORBEVANSpiderDiagram_inputFeatures")
    Public ReadOnly Property LORBEVANSpiderDiagram_inputfeaturesPoints As String = Global.RaldeLia.ResourceText.GetText("LORBEVANSpiderDiagram_inputfeaturesPoints")
    Public ReadOnly Property LORBEVANSpiderDiagram_MetadataXMLFileName As String = Global.RaldeLia.ResourceText.GetText("LORBEVANSpiderDiagram_MetadataXMLFileName")
    Public ReadOnly Property LORBEVANSpiderDiagram_Name As String = Global.RaldeLia.ResourceText.GetText("LORBEVANSpiderDiagram_Name")
    Public ReadOnly Property LORBEVANSpiderDiagram_outputCoordinateSystem As String = Global.RaldeLia.ResourceText.GetText("LORBEVANSpiderDiagram_outputCoordinateSystem")
    Public ReadOnly Property LORBEVANSpiderDiagram_outputFeatures As String = Global.RaldeLia.ResourceText.GetText("LORBEVANSpiderDiagram_outputFeatures")
    ''' <summary>
    ''' The LS_ keys, including LS_A849 and LS_A850, are looked up as whole names like every other
    ''' key.
    ''' </summary>
    Public ReadOnly Property LS_A849 As String = Global.RaldeLia.ResourceText.GetText("LS_A849")
    Public ReadOnly Property LS_A850 As String = Global.RaldeLia.ResourceText.GetText("LS_A850")
    Public ReadOnly Property LS_ClockWise As String = Global.RaldeLia.ResourceText.GetText("LS_ClockWise")
    Public ReadOnly Property LS_ET_Error As String = Global.RaldeLia.ResourceText.GetText("LS_ET_Error")
    Public ReadOnly Property LS_ET_Input_Features As String = Global.RaldeLia.ResourceText.GetText("LS_ET_Input_Features")
    Public ReadOnly Property LS_GeometryType As String = Global.RaldeLia.ResourceText.GetText("LS_GeometryType")
    Public ReadOnly Property LS_Grouping_Break_Feature As String = Global.RaldeLia.ResourceText.GetText("LS_Grouping_Break_Feature")
    Public ReadOnly Property LS_ID_Field As String = Global.RaldeLia.ResourceText.GetText("LS_ID_Field")
    Public ReadOnly Property LS_M_Value_Field As String = Global.RaldeLia.ResourceText.GetText("LS_M_Value_Field")
    Public ReadOnly Property LS_Output_Polylines As String = Global.RaldeLia.ResourceText.GetText("LS_Output_Polylines")
    Public ReadOnly Property LS_PointToPolylineZM_Failed As String = Global.RaldeLia.ResourceText.GetText("LS_PointToPolylineZM_Failed")
    ''' <summary>
    ''' LS_PolylineM, LS_PolylineZ and LS_PolylineZM are three separate keys, not built from one
    ''' another.
    ''' </summary>
    Public ReadOnly Property LS_PolylineM As String = Global.RaldeLia.ResourceText.GetText("LS_PolylineM")
    Public ReadOnly Property LS_PolylineZ As String = Global.RaldeLia.ResourceText.GetText("LS_PolylineZ")
    Public ReadOnly Property LS_PolylineZM As String = Global.RaldeLia.ResourceText.GetText("LS_PolylineZM")
    Public ReadOnly Property LS_Z_Value_Field As String = Global.RaldeLia.ResourceText.GetText("LS_Z_Value_Field")
    Public Const LyFTC_LINE As String = "LyFTC_LINE"
    ''' <summary>
    ''' The m_s prefix is part of the key text, so the resource must be named m_sCapErr and not
    ''' CapErr.
    ''' </summary>
    Public ReadOnly Property m_sCapErr As String = Global.RaldeLia.ResourceText.GetText("m_sCapErr")
    Public ReadOnly Property m_sFeatLyr05 As String = Global.RaldeLia.ResourceText.GetText("m_sFeatLyr05")
    Public ReadOnly Property m_sHelpPath As String = Global.RaldeLia.ResourceText.GetText("m_sHelpPath")
    Public ReadOnly Property m_sMsgBoxText03 As String = Global.RaldeLia.ResourceText.GetText("m_sMsgBoxText03")
    Public ReadOnly Property m_sMsgBoxText05 As String = Global.RaldeLia.ResourceText.GetText("m_sMsgBoxText05")
    Public ReadOnly Property m_sStdStatusMsg1 As String = Global.RaldeLia.ResourceText.GetText("m_sStdStatusMsg1")
    Public ReadOnly Property m_sWarning05 As String = Global.RaldeLia.ResourceText.GetText("m_sWarning05")
    ''' <summary>
    ''' maxDist is the text stored under that key and is kept as a String. Any number a caller wants
    ''' from it has to be parsed from that text.
    ''' </summary>
    Public ReadOnly Property maxDist As String = Global.RaldeLia.ResourceText.GetText("maxDist")
    Public ReadOnly ModuleMsgText As Func(Of Object, String) = AddressOf Global.RaldeLia.ResourceText.GetText
    Public ReadOnly Property msg20 As String = Global.RaldeLia.ResourceText.GetText("msg20")
    Public ReadOnly Property msg21 As String = Global.RaldeLia.ResourceText.GetText("msg21")
    Public ReadOnly Property msg47 As String = Global.RaldeLia.ResourceText.GetText("msg47")
    Public ReadOnly Property msg5 As String = Global.RaldeLia.ResourceText.GetText("msg5")
    Public ReadOnly Property msg9 As String = Global.RaldeLia.ResourceText.GetText("msg9")
    Public ReadOnly Property MSG_TITLE As String = Global.RaldeLia.ResourceText.GetText("MSG_TITLE")
    Public ReadOnly Property msgAddOverlapsResultShape As String = Global.RaldeLia.ResourceText.GetText("msgAddOverlapsResultShape")
    ''' <summary>
    ''' msgCancel reads the same key as M_Common.msgCancel, so the two return equal texts.
    ''' </summary>
    Public ReadOnly Property msgCancel As String = Global.RaldeLia.ResourceText.GetText("msgCancel")
    Public ReadOnly Property msgChooseInputLayerFeature As String = Global.RaldeLia.ResourceText.GetText("msgChooseInputLayerFeature")
    Public ReadOnly Property msgCleanPolyline As String = Global.RaldeLia.ResourceText.GetText("msgCleanPolyline")
    Public ReadOnly Property msgCleanPolylineOverlap As String = Global.RaldeLia.ResourceText.GetText("msgCleanPolylineOverlap")
    Public ReadOnly Property msgEverythingsFine As String = Global.RaldeLia.ResourceText.GetText("msgEverythingsFine")
    Public ReadOnly Property msgInvalidPath As String = Global.RaldeLia.ResourceText.GetText("msgInvalidPath")
    Public ReadOnly Property msgJobCancelled As String = Global.RaldeLia.ResourceText.GetText("msgJobCancelled")
    Public ReadOnly Property msgLayer As String = Global.RaldeLia.ResourceText.GetText("msgLayer")
    Public ReadOnly Property msgNoFields As String = Global.RaldeLia.ResourceText.GetText("msgNoFields")
    Public ReadOnly Property msgNoFieldsSelected As String = Global.RaldeLia.ResourceText.GetText("msgNoFieldsSelected")
    Public ReadOnly Property msgNoFileCreated As String = Global.RaldeLia.ResourceText.GetText("msgNoFileCreated")
    Public ReadOnly Property msgNoNomenclature As String = Global.RaldeLia.ResourceText.GetText("msgNoNomenclature")
    ''' <summary>
    ''' msgNorlaTro307 and msgNorlaTro308 are looked up as whole names, not by number.
    ''' </summary>
    Public ReadOnly Property msgNorlaTro307 As String = Global.RaldeLia.ResourceText.GetText("msgNorlaTro307")
    Public ReadOnly Property msgNorlaTro308 As String = Global.RaldeLia.ResourceText.GetText("msgNorlaTro308")
    Public ReadOnly Property msgNoSource As String = Global.RaldeLia.ResourceText.GetText("msgNoSource")
    Public ReadOnly Property msgQuitWizard As String = Global.RaldeLia.ResourceText.GetText("msgQuitWizard")
    Public ReadOnly Property msgQuitWizardTitle As String = Global.RaldeLia.ResourceText.GetText("msgQuitWizardTitle")
    Public ReadOnly Property msgResultLayersNone As String = Global.RaldeLia.ResourceText.GetText("msgResultLayersNone")
    Public ReadOnly Property msgResultLayersShape As String = Global.RaldeLia.ResourceText.GetText("msgResultLayersShape")
    Public ReadOnly Property msgResultTitle As String = Global.RaldeLia.ResourceText.GetText("msgResultTitle")
    ''' <summary>
    ''' msgSameDirectory is only text; no directory comparison is made in this module.
    ''' </summary>
    Public ReadOnly Property msgSameDirectory As String = Global.RaldeLia.ResourceText.GetText("msgSameDirectory")
    Public ReadOnly Property MsgTitle As String = Global.RaldeLia.ResourceText.GetText("MsgTitle")
    Public ReadOnly Property MsgTitleCancel As String = Global.RaldeLia.ResourceText.GetText("MsgTitleCancel")
    Public ReadOnly Property msgWarningTitle As String = Global.RaldeLia.ResourceText.GetText("msgWarningTitle")
    Public ReadOnly Property msgZeroLay As String = Global.RaldeLia.ResourceText.GetText("msgZeroLay")
    Public ReadOnly Property myTopicHelpDll As String = Global.RaldeLia.ResourceText.GetText("myTopicHelpDll")
    Public ReadOnly Property nameMsgNoTINLayer As String = Global.RaldeLia.ResourceText.GetText("nameMsgNoTINLayer")
    Public ReadOnly Property nameTagMenuWizardHelp As String = Global.RaldeLia.ResourceText.GetText("nameTagMenuWizardHelp")
    Public ReadOnly Property nameTagThereIsNot As String = Global.RaldeLia.ResourceText.GetText("nameTagThereIsNot")
    ''' <summary>
    ''' nameTinLayerType is a Const equal to its own name and reads nothing.
    ''' </summary>
    Public Const nameTinLayerType As String = "nameTinLayerType"
    Public ReadOnly Property nomErrTitle As String = Global.RaldeLia.ResourceText.GetText("nomErrTitle")
    Public ReadOnly Property nomNotValidName As String = Global.RaldeLia.ResourceText.GetText("nomNotValidName")
    Public ReadOnly Property nomNotValidName1 As String = Global.RaldeLia.ResourceText.GetText("nomNotValidName1")
    Public ReadOnly Property nomSpellingOptions As String = Global.RaldeLia.ResourceText.GetText("nomSpellingOptions")
    ''' <summary>
    ''' OTHE_FUN_15 and OTHE_NAME_16 are Consts equal to their own names and read no resource.
    ''' </summary>
    Public Const OTHE_FUN_15 As String = "OTHE_FUN_15"
    Public Const OTHE_NAME_16 As String = "OTHE_NAME_16"
    Public ReadOnly Property OutputFCExists As String = Global.RaldeLia.ResourceText.GetText("OutputFCExists")
    Public ReadOnly Property OutputResults As String = Global.RaldeLia.ResourceText.GetText("OutputResults")
    Public ReadOnly Property OUTPUTSPATIALREFERENCE_differs_from_Inputs_Warning As String = Global.RaldeLia.ResourceText.GetText("OUTPUTSPATIALREFERENCE_differs_from_Inputs_Warning")
    Public ReadOnly Property Overwriting_File_Warning As String = Global.RaldeLia.ResourceText.GetText("Overwriting_File_Warning")
    Public ReadOnly Property PATH_REF_Dokumentation As String = Global.RaldeLia.ResourceText.GetText("PATH_REF_Dokumentation")
    Public ReadOnly Property PersonalGDBFolder As String = Global.RaldeLia.ResourceText.GetText("PersonalGDBFolder")
    ''' <summary>
    ''' pMsgStrings has the same target as ModWizard.pMsgStrings.
    ''' </summary>
    Public ReadOnly pMsgStrings As Func(Of Object, String) = AddressOf Global.RaldeLia.ResourceText.GetText
    Public ReadOnly Property qrGeometryLine As String = Global.RaldeLia.ResourceText.GetText("qrGeometryLine")
    Public ReadOnly Property qrGeometryPoint As String = Global.RaldeLia.ResourceText.GetText("qrGeometryPoint")
    ''' <summary>
    ''' ReadDictionary reads no dictionary: it is the same single-key lookup as the rest and returns
    ''' one String.
    ''' </summary>
    Public ReadOnly ReadDictionary As Func(Of Object, String) = AddressOf Global.RaldeLia.ResourceText.GetText
    Public ReadOnly Property ReadmeFileStr As String = Global.RaldeLia.ResourceText.GetText("ReadmeFileStr")
    Public ReadOnly ReadResString As Func(Of Object, String) = AddressOf Global.RaldeLia.ResourceText.GetText
    ''' <summary>
    ''' ReturnString has the same target as g_res.ReturnString.
    ''' </summary>
    Public ReadOnly ReturnString As Func(Of Object, String) = AddressOf Global.RaldeLia.ResourceText.GetText
    Public ReadOnly Property rsFailDelete As String = Global.RaldeLia.ResourceText.GetText("rsFailDelete")
    Public ReadOnly Property rsFailDelete1 As String = Global.RaldeLia.ResourceText.GetText("rsFailDelete1")
    Public ReadOnly Property rsHelp3 As String = Global.RaldeLia.ResourceText.GetText("rsHelp3")
    Public ReadOnly Property rsNoLayerSelect As String = Global.RaldeLia.ResourceText.GetText("rsNoLayerSelect")
    Public ReadOnly Property rsQuit As String = Global.RaldeLia.ResourceText.GetText("rsQuit")
    Public ReadOnly Property rsQuitWizard As String = Global.RaldeLia.ResourceText.GetText("rsQuitWizard")
    Public ReadOnly Property rsRes0 As String = Global.RaldeLia.ResourceText.GetText("rsRes0")
    Public ReadOnly Property rsSelFeat As String = Global.RaldeLia.ResourceText.GetText("rsSelFeat")
    Public ReadOnly Property rsSelFeatur As String = Global.RaldeLia.ResourceText.GetText("rsSelFeatur")
    ''' <summary>
    ''' rstr has the same target as the rstr in the RaldeLia namespace's StringLookups module, so
    ''' the two give equal texts for a key.
    ''' </summary>
    Public ReadOnly rstr As Func(Of Object, String) = AddressOf Global.RaldeLia.ResourceText.GetText
    ''' <summary>
    ''' rString is a Const holding "rString", while rstr just above is a lookup, so rstr(rString)
    ''' reads the resource named "rString".
    ''' </summary>
    Public Const rString As String = "rString"
    Public ReadOnly Property Rv12 As String = Global.RaldeLia.ResourceText.GetText("Rv12")
    ''' <summary>
    ''' The S members are listed in text order rather than number order (S1, S10, S11 and so on,
    ''' then S2) and skip some numbers. Each reads the key equal to its own name, so S10 reads
    ''' "S10".
    ''' </summary>
    Public ReadOnly Property S1 As String = Global.RaldeLia.ResourceText.GetText("S1")
    Public ReadOnly Property S10 As String = Global.RaldeLia.ResourceText.GetText("S10")
    Public ReadOnly Property S11 As String = Global.RaldeLia.ResourceText.GetText("S11")
    Public ReadOnly Property S12 As String = Global.RaldeLia.ResourceText.GetText("S12")
    Public ReadOnly Property S13 As String = Global.RaldeLia.ResourceText.GetText("S13")
    Public ReadOnly Property S14 As String = Global.RaldeLia.ResourceText.GetText("S14")
    Public ReadOnly Property S17 As String = Global.RaldeLia.ResourceText.GetText("S17")
    Public ReadOnly Property S18 As String = Global.RaldeLia.ResourceText.GetText("S18")
    Public ReadOnly Property S19 As String = Global.RaldeLia.ResourceText.GetText("S19")
    Public ReadOnly Property S2 As String = Global.RaldeLia.ResourceText.GetText("S2")
    Public ReadOnly Property S20 As String = Global.RaldeLia.ResourceText.GetText("S20")
    Public ReadOnly Property S3 As String = Global.RaldeLia.ResourceText.GetText("S3")
    Public ReadOnly Property S35 As String = Global.RaldeLia.ResourceText.GetText("S35")
    Public ReadOnly Property S37 As String = Global.RaldeLia.ResourceText.GetText("S37")
    Public ReadOnly Property S38 As String = Global.RaldeLia.ResourceText.GetText("S38")
    Public ReadOnly Property S39 As String = Global.RaldeLia.ResourceText.GetText("S39")
    Public ReadOnly Property S4 As String = Global.RaldeLia.ResourceText.GetText("S4")
    Public ReadOnly Property S40 As String = Global.RaldeLia.ResourceText.GetText("S40")
    Public ReadOnly Property S403 As String = Global.RaldeLia.ResourceText.GetText("S403")
    Public ReadOnly Property S404 As String = Global.RaldeLia.ResourceText.GetText("S404")
    Public ReadOnly Property S41 As String = Global.RaldeLia.ResourceText.GetText("S41")
    Public ReadOnly Property S42 As String = Global.RaldeLia.ResourceText.GetText("S42")
    Public ReadOnly Property S43 As String = Global.RaldeLia.ResourceText.GetText("S43")
    Public ReadOnly Property S44 As String = Global.RaldeLia.ResourceText.GetText("S44")
    Public ReadOnly Property S45 As String = Global.RaldeLia.ResourceText.GetText("S45")
    Public ReadOnly Property S48 As String = Global.RaldeLia.ResourceText.GetText("S48")
    Public ReadOnly Property S5 As String = Global.RaldeLia.ResourceText.GetText("S5")
    Public ReadOnly Property S6 As String = Global.RaldeLia.ResourceText.GetText("S6")
    Public ReadOnly Property S7 As String = Global.RaldeLia.ResourceText.GetText("S7")
    Public ReadOnly Property S8 As String = Global.RaldeLia.ResourceText.GetText("S8")
    Public ReadOnly Property S9 As String = Global.RaldeLia.ResourceText.GetText("S9")
    Public ReadOnly Property s_basedeletPriv As String = Global.RaldeLia.ResourceText.GetText("s_basedeletPriv")
    Public ReadOnly Property s_basedeletPub As String = Global.RaldeLia.ResourceText.GetText("s_basedeletPub")
    ''' <summary>
    ''' S_I, S_J and S_Length read keys with the underscore in them and are separate from the
    ''' S-number members.
    ''' </summary>
    Public ReadOnly Property S_I As String = Global.RaldeLia.ResourceText.GetText("S_I")
    Public ReadOnly Property S_J As String = Global.RaldeLia.ResourceText.GetText("S_J")
    Public ReadOnly Property S_Length As String = Global.RaldeLia.ResourceText.GetText("S_Length")
    ''' <summary>
    ''' sArray returns a single String for each key, not an array.
    ''' </summary>
    Public ReadOnly sArray As Func(Of Object, String) = AddressOf Global.RaldeLia.ResourceText.GetText
    Public ReadOnly Property SelLay As String = Global.RaldeLia.ResourceText.GetText("SelLay")
    Public ReadOnly Property Seperator As String = Global.RaldeLia.ResourceText.GetText("Seperator")
    Public ReadOnly Property sFilterShape As String = Global.RaldeLia.ResourceText.GetText("sFilterShape")
    Public ReadOnly Property shptext As String = Global.RaldeLia.ResourceText.GetText("shptext")
    Public ReadOnly Property shpTextEnd As String = Global.RaldeLia.ResourceText.GetText("shpTextEnd")
    Public ReadOnly Property sluitenOf As String = Global.RaldeLia.ResourceText.GetText("sluitenOf")
    Public ReadOnly Property SnapResultClassName As String = Global.RaldeLia.ResourceText.GetText("SnapResultClassName")
    ''' <summary>
    ''' Spiderize_Genauer is looked up under its exact name like the rest.
    ''' </summary>
    Public ReadOnly Property Spiderize_Genauer As String = Global.RaldeLia.ResourceText.GetText("Spiderize_Genauer")
    ''' <summary>
    ''' sProcessCompleted and sProcessNOTCompleted are two keys that differ only by NOT in capitals,
    ''' and the resources must use that exact spelling.
    ''' </summary>
    Public ReadOnly Property sProcessCompleted As String = Global.RaldeLia.ResourceText.GetText("sProcessCompleted")
    Public ReadOnly Property sProcessNOTCompleted As String = Global.RaldeLia.ResourceText.GetText("sProcessNOTCompleted")
    Public ReadOnly Property START_MESSAGE_NO_SHAPE_LAYERS As String = Global.RaldeLia.ResourceText.GetText("START_MESSAGE_NO_SHAPE_LAYERS")
    Public ReadOnly Property StdMessage103 As String = Global.RaldeLia.ResourceText.GetText("StdMessage103")
    Public ReadOnly Property StdMessage130 As String = Global.RaldeLia.ResourceText.GetText("StdMessage130")
    Public ReadOnly Property StdTitle066 As String = Global.RaldeLia.ResourceText.GetText("StdTitle066")
    Public ReadOnly Property StdTitle069 As String = Global.RaldeLia.ResourceText.GetText("StdTitle069")
    Public ReadOnly Property STR_ANALYSIS_DONE As String = Global.RaldeLia.ResourceText.GetText("STR_ANALYSIS_DONE")
    Public ReadOnly Property STR_INTEREST_POINTS As String = Global.RaldeLia.ResourceText.GetText("STR_INTEREST_POINTS")
    Public ReadOnly Property STR_NETWORK_CREATION_WIZARDS As String = Global.RaldeLia.ResourceText.GetText("STR_NETWORK_CREATION_WIZARDS")
    Public ReadOnly Property STR_QUIT_THE_FORM As String = Global.RaldeLia.ResourceText.GetText("STR_QUIT_THE_FORM")
    ''' <summary>
    ''' modVelriVan.strHTMLPath in the route wizards' file returns this value, so both names give
    ''' the same text.
    ''' </summary>
    Public ReadOnly Property strHTMLPath As String = Global.RaldeLia.ResourceText.GetText("strHTMLPath")
    Public ReadOnly Property SUCCESS_MSG As String = Global.RaldeLia.ResourceText.GetText("SUCCESS_MSG")
    Public ReadOnly Property SUMMARY As String = Global.RaldeLia.ResourceText.GetText("SUMMARY")
    Public ReadOnly Property SUMMARY_ERROR As String = Global.RaldeLia.ResourceText.GetText("SUMMARY_ERROR")
    Public ReadOnly Property SUMMARY_TXT As String = Global.RaldeLia.ResourceText.GetText("SUMMARY_TXT")
    Public ReadOnly Property T_NODES As String = Global.RaldeLia.ResourceText.GetText("T_NODES")
    ''' <summary>
    ''' The Text members read only the numbers listed; each number is a separate resource.
    ''' </summary>
    Public ReadOnly Property Text11 As String = Global.RaldeLia.ResourceText.GetText("Text11")
    Public ReadOnly Property Text12 As String = Global.RaldeLia.ResourceText.GetText("Text12")
    Public ReadOnly Property Text13 As String = Global.RaldeLia.ResourceText.GetText("Text13")
    Public ReadOnly Property Text14 As String = Global.RaldeLia.ResourceText.GetText("Text14")
    Public ReadOnly Property Text20 As String = Global.RaldeLia.ResourceText.GetText("Text20")
    Public ReadOnly Property Text22 As String = Global.RaldeLia.ResourceText.GetText("Text22")
    Public ReadOnly Property TheInputExtWrongGeometry As String = Global.RaldeLia.ResourceText.GetText("TheInputExtWrongGeometry")
    Public ReadOnly Property TheParamEmpty As String = Global.RaldeLia.ResourceText.GetText("TheParamEmpty")
    ''' <summary>
    ''' ThinPnt_FillDist, loc_ThinPntHelp and loc_ThinPointsResult are separate keys despite sharing
    ''' part of their names.
    ''' </summary>
    Public ReadOnly Property ThinPnt_FillDist As String = Global.RaldeLia.ResourceText.GetText("ThinPnt_FillDist")
    Public ReadOnly Property this_Help As String = Global.RaldeLia.ResourceText.GetText("this_Help")
    Public ReadOnly Property TITLE_WARNING As String = Global.RaldeLia.ResourceText.GetText("TITLE_WARNING")
    Public ReadOnly Property tnuZeker As String = Global.RaldeLia.ResourceText.GetText("tnuZeker")
    Public ReadOnly Property TorvaRiaWAddInName As String = Global.RaldeLia.ResourceText.GetText("TorvaRiaWAddInName")
    Public ReadOnly Property TorvaRiaWorkDataSetNT As String = Global.RaldeLia.ResourceText.GetText("TorvaRiaWorkDataSetNT")
    ''' <summary>
    ''' Translate does nothing to its argument except treat it as the key. The text it returns is
    ''' the resource stored under that key for the culture set in My.Resources.Culture, which the
    ''' ResourceManager uses to pick a localized resource set when one exists.
    ''' </summary>
    Public ReadOnly Translate As Func(Of Object, String) = AddressOf Global.RaldeLia.ResourceText.GetText
    ''' <summary>
    ''' Validate_inGP_Error1, Validate_inGP_Error2 and Execute_inGP_Error above are three
    ''' independent keys.
    ''' </summary>
    Public ReadOnly Property Validate_inGP_Error1 As String = Global.RaldeLia.ResourceText.GetText("Validate_inGP_Error1")
    Public ReadOnly Property Validate_inGP_Error2 As String = Global.RaldeLia.ResourceText.GetText("Validate_inGP_Error2")
    Public ReadOnly Property warn As String = Global.RaldeLia.ResourceText.GetText("warn")
    Public ReadOnly Property WARNING_FILE_BELOW_LOCATION_SET As String = Global.RaldeLia.ResourceText.GetText("WARNING_FILE_BELOW_LOCATION_SET")
    Public ReadOnly Property WARNING_FILE_NAME_NOT_EXISTENT As String = Global.RaldeLia.ResourceText.GetText("WARNING_FILE_NAME_NOT_EXISTENT")
    Public ReadOnly Property WARNING_MSG_NO_OUTPUT As String = Global.RaldeLia.ResourceText.GetText("WARNING_MSG_NO_OUTPUT")
    ''' <summary>
    ''' water, waterrr and waterrrr are three keys that differ only in how many times r repeats. A
    ''' slip of one letter in a key gives "" without an error, because a missing resource is not
    ''' reported.
    ''' </summary>
    Public ReadOnly Property water As String = Global.RaldeLia.ResourceText.GetText("water")
    Public ReadOnly Property waterrr As String = Global.RaldeLia.ResourceText.GetText("waterrr")
    Public ReadOnly Property waterrrr As String = Global.RaldeLia.ResourceText.GetText("waterrrr")
    ''' <summary>
    ''' WGHELP is a Const equal to its own name and reads nothing.
    ''' </summary>
    Public Const WGHELP As String = "WGHELP"
    ''' <summary>
    ''' Each wiadomosci key is read as a whole name, so the endings after g need not follow any
    ''' order.
    ''' </summary>
    Public ReadOnly Property wiadomosci_g69 As String = Global.RaldeLia.ResourceText.GetText("wiadomosci_g69")
    Public ReadOnly Property wiadomosci_g6a As String = Global.RaldeLia.ResourceText.GetText("wiadomosci_g6a")
    Public ReadOnly Property wiadomosci_g6b As String = Global.RaldeLia.ResourceText.GetText("wiadomosci_g6b")
    Public ReadOnly Property wiadomosci_g6c As String = Global.RaldeLia.ResourceText.GetText("wiadomosci_g6c")
    Public ReadOnly Property wiadomosci_g6d As String = Global.RaldeLia.ResourceText.GetText("wiadomosci_g6d")
    Public ReadOnly Property wiadomosci_g6e As String = Global.RaldeLia.ResourceText.GetText("wiadomosci_g6e")
    Public ReadOnly Property wiadomosci_g6n As String = Global.RaldeLia.ResourceText.GetText("wiadomosci_g6n")
    ''' <summary>
    ''' WIZARD_TITLE and FixedStrings.TXT_WIZARD_TITLE read different keys.
    ''' </summary>
    Public ReadOnly Property WIZARD_TITLE As String = Global.RaldeLia.ResourceText.GetText("WIZARD_TITLE")
    ''' <summary>
    ''' The ZMTO block holds only Consts, each equal to its own name. FUN_15 has MESSAGE and
    ''' MESSAGE_1 where 7, 8 and 9 have neither, and 7, 8 and 9 have a bare ZMTO_FUN_n where 15 has
    ''' none, so not every suffix exists for every number.
    ''' </summary>
    Public Const ZMTO_FUN_15_HELP_DESC As String = "ZMTO_FUN_15_HELP_DESC"
    Public Const ZMTO_FUN_15_HELP_FILE As String = "ZMTO_FUN_15_HELP_FILE"
    Public Const ZMTO_FUN_15_HELP_HEAD As String = "ZMTO_FUN_15_HELP_HEAD"
    Public Const ZMTO_FUN_15_MESSAGE As String = "ZMTO_FUN_15_MESSAGE"
    Public Const ZMTO_FUN_15_MESSAGE_1 As String = "ZMTO_FUN_15_MESSAGE_1"
    Public Const ZMTO_FUN_15_SELECT As String = "ZMTO_FUN_15_SELECT"
    Public Const ZMTO_FUN_15_WIZARD_HEAD As String = "ZMTO_FUN_15_WIZARD_HEAD"
    Public Const ZMTO_FUN_7 As String = "ZMTO_FUN_7"
    Public Const ZMTO_FUN_7_HELP_DESC As String = "ZMTO_FUN_7_HELP_DESC"
    Public Const ZMTO_FUN_7_HELP_FILE As String = "ZMTO_FUN_7_HELP_FILE"
    Public Const ZMTO_FUN_7_HELP_HEAD As String = "ZMTO_FUN_7_HELP_HEAD"
    Public Const ZMTO_FUN_7_SELECT As String = "ZMTO_FUN_7_SELECT"
    Public Const ZMTO_FUN_7_WIZARD_HEAD As String = "ZMTO_FUN_7_WIZARD_HEAD"
    Public Const ZMTO_FUN_8 As String = "ZMTO_FUN_8"
    Public Const ZMTO_FUN_8_HELP_DESC As String = "ZMTO_FUN_8_HELP_DESC"
    Public Const ZMTO_FUN_8_HELP_FILE As String = "ZMTO_FUN_8_HELP_FILE"
    Public Const ZMTO_FUN_8_HELP_HEAD As String = "ZMTO_FUN_8_HELP_HEAD"
    Public Const ZMTO_FUN_8_SELECT As String = "ZMTO_FUN_8_SELECT"
    Public Const ZMTO_FUN_8_WIZARD_HEAD As String = "ZMTO_FUN_8_WIZARD_HEAD"
    Public Const ZMTO_FUN_9 As String = "ZMTO_FUN_9"
    Public Const ZMTO_FUN_9_HELP_DESC As String = "ZMTO_FUN_9_HELP_DESC"
    Public Const ZMTO_FUN_9_HELP_FILE As String = "ZMTO_FUN_9_HELP_FILE"
    Public Const ZMTO_FUN_9_HELP_HEAD As String = "ZMTO_FUN_9_HELP_HEAD"
    Public Const ZMTO_FUN_9_SELECT As String = "ZMTO_FUN_9_SELECT"
    Public Const ZMTO_FUN_9_WIZARD_HEAD As String = "ZMTO_FUN_9_WIZARD_HEAD"
End Module
Partial Public NotInheritable Class AO
    Partial Public NotInheritable Class Assistant
        ''' <summary>
        ''' From here on, each class is a separate partial type with its own shared members. A
        ''' class's properties are read when that class is initialized, independently of the
        ''' StringLookups module, so touching one class does not load another class's texts.
        ''' </summary>
        Public Shared ReadOnly GetEtString As Func(Of Object, String) = AddressOf Global.RaldeLia.ResourceText.GetText
    End Class
End Class
Partial Public NotInheritable Class ARCGIS_GEOMETRYTYPE
    ''' <summary>
    ''' ARCGIS_GEOMETRY_POLYLINE is a String read from resources, not an esriGeometryType value like
    ''' the one MapLayers.Names receives among the route wizards' names.
    ''' </summary>
    Public Shared ReadOnly Property ARCGIS_GEOMETRY_POLYLINE As String = Global.RaldeLia.ResourceText.GetText("ARCGIS_GEOMETRY_POLYLINE")
End Class
Partial Public NotInheritable Class clsETGlobal
    ''' <summary>
    ''' This field is reached as clsETGlobal.GetResString, while the module's GetResString can be
    ''' reached by its bare name; both return the same text for a key.
    ''' </summary>
    Public Shared ReadOnly GetResString As Func(Of Object, String) = AddressOf Global.RaldeLia.ResourceText.GetText
End Class
Partial Public NotInheritable Class clsTranslatedText
    Public Shared ReadOnly GetText As Func(Of Object, String) = AddressOf Global.RaldeLia.ResourceText.GetText
End Class
Partial Public NotInheritable Class CTEditLayerFilterE
    ''' <summary>
    ''' CTEditLayerFilterE has one property per geometry kind, each a separate key, so a missing
    ''' polygon text leaves the point and polyline texts as they are.
    ''' </summary>
    Public Shared ReadOnly Property CTEditLayerFilterEPoint As String = Global.RaldeLia.ResourceText.GetText("CTEditLayerFilterEPoint")
    Public Shared ReadOnly Property CTEditLayerFilterEPolygon As String = Global.RaldeLia.ResourceText.GetText("CTEditLayerFilterEPolygon")
    Public Shared ReadOnly Property CTEditLayerFilterEPolyline As String = Global.RaldeLia.ResourceText.GetText("CTEditLayerFilterEPolyline")
End Class
Partial Public NotInheritable Class eLanguage
    Public Shared ReadOnly GetString As Func(Of Object, String) = AddressOf Global.RaldeLia.ResourceText.GetText
End Class
Partial Public NotInheritable Class EngineGeoWizards10
    ''' <summary>
    ''' GWTexts has the same target as the module's GWTexts.
    ''' </summary>
    Public Shared ReadOnly GWTexts As Func(Of Object, String) = AddressOf Global.RaldeLia.ResourceText.GetText
    ''' <summary>
    ''' pGPFunctionName passes its Integer to GPFunctionNames.CreateFunctionName, the same call that
    ''' GPS_SystemTools.ET_SystemTools_FullName and DatasetPathFunctions.Fullname make.
    ''' </summary>
    Public Shared ReadOnly pGPFunctionName As Func(Of Integer, ESRI.ArcGIS.Geoprocessing.IGPName) = AddressOf Global.RaldeLia.GPFunctionNames.CreateFunctionName
End Class
Partial Public NotInheritable Class esriTools
    ''' <summary>
    ''' esriTools is a partial class, so this field and the nested esriToolsFR class declared with
    ''' the route wizards' names form one class.
    ''' </summary>
    Public Shared ReadOnly esriTranslatorStrFR As Func(Of Object, String) = AddressOf Global.RaldeLia.ResourceText.GetText
End Class
Partial Public NotInheritable Class ET_AddinModul
    Public Shared ReadOnly Property ET_PointToPolylineZM As String = Global.RaldeLia.ResourceText.GetText("ET_PointToPolylineZM")
    Public Shared ReadOnly Property FN_Meterage As String = Global.RaldeLia.ResourceText.GetText("FN_Meterage")
    Public Shared ReadOnly Property FN_ShapeMName As String = Global.RaldeLia.ResourceText.GetText("FN_ShapeMName")
    Public Shared ReadOnly Property FN_ShapeName As String = Global.RaldeLia.ResourceText.GetText("FN_ShapeName")
    ''' <summary>
    ''' LORBEVAN_Tool_Box_CLSID is read as text; nothing here checks it as a CLSID or parses it into
    ''' a Guid.
    ''' </summary>
    Public Shared ReadOnly Property LORBEVAN_Tool_Box_CLSID As String = Global.RaldeLia.ResourceText.GetText("LORBEVAN_Tool_Box_CLSID")
    Public Shared ReadOnly Property LS_ET_ToolsHelp As String = Global.RaldeLia.ResourceText.GetText("LS_ET_ToolsHelp")
    Public Shared ReadOnly Property LS_ET_ToolsMetaData As String = Global.RaldeLia.ResourceText.GetText("LS_ET_ToolsMetaData")
    Public Shared ReadOnly Property LS_GPTestExists As String = Global.RaldeLia.ResourceText.GetText("LS_GPTestExists")
    Public Shared ReadOnly Property LS_GPTestExists_present As String = Global.RaldeLia.ResourceText.GetText("LS_GPTestExists_present")
    Public Shared ReadOnly Property LS_NurShapeFields As String = Global.RaldeLia.ResourceText.GetText("LS_NurShapeFields")
    Public Shared ReadOnly Property LS_PfadTrennzeichen_FGDB As String = Global.RaldeLia.ResourceText.GetText("LS_PfadTrennzeichen_FGDB")
    Public Shared ReadOnly Property LS_WrongGeometryType As String = Global.RaldeLia.ResourceText.GetText("LS_WrongGeometryType")
End Class
Partial Public NotInheritable Class ET_Arabic
    ''' <summary>
    ''' The class name fixes no language: the lookup still passes My.Resources.Culture, and the text
    ''' follows whatever culture is set there.
    ''' </summary>
    Public Shared ReadOnly LoadResString As Func(Of Object, String) = AddressOf Global.RaldeLia.ResourceText.GetText
End Class
Partial Public NotInheritable Class ET_ArcInfo
    ''' <summary>
    ''' GetEnum returns the resource String for a key, not an Enum value. ET_ArcInfo.GetNames, at
    ''' the end of this file, is a three-argument form in the same partial class.
    ''' </summary>
    Public Shared ReadOnly GetEnum As Func(Of Object, String) = AddressOf Global.RaldeLia.ResourceText.GetText
End Class
Partial Public NotInheritable Class ET_ArcMapMod
    ''' <summary>
    ''' en_us_nf does not fix a culture either; the text follows My.Resources.Culture like every
    ''' other lookup here.
    ''' </summary>
    Public Shared ReadOnly en_us_nf As Func(Of Object, String) = AddressOf Global.RaldeLia.ResourceText.GetText
End Class
Partial Public NotInheritable Class ET_Constants
    Public Shared ReadOnly Property cET_InputPolygonFeatureClasses As String = Global.RaldeLia.ResourceText.GetText("cET_InputPolygonFeatureClasses")
    Public Shared ReadOnly Property cET_InputPolylineFeatureClass As String = Global.RaldeLia.ResourceText.GetText("cET_InputPolylineFeatureClass")
    Public Shared ReadOnly Property cET_NameConstant_PartitionPolygons As String = Global.RaldeLia.ResourceText.GetText("cET_NameConstant_PartitionPolygons")
    Public Shared ReadOnly Property cET_OutFeatureClass As String = Global.RaldeLia.ResourceText.GetText("cET_OutFeatureClass")
    ''' <summary>
    ''' cET_strFalse and cET_strTrue are Strings, separate from gcTRUE, gcFALSE, C_TRUE_FR and
    ''' C_FALSE_FR in the module.
    ''' </summary>
    Public Shared ReadOnly Property cET_strFalse As String = Global.RaldeLia.ResourceText.GetText("cET_strFalse")
    Public Shared ReadOnly Property cET_strTrue As String = Global.RaldeLia.ResourceText.GetText("cET_strTrue")
End Class
Partial Public NotInheritable Class ET_GeoWizards10
    ''' <summary>
    ''' pName, s_fGDB and s_fGEdit are resource texts read once when ET_GeoWizards10 is initialized.
    ''' </summary>
    Public Shared ReadOnly Property pName As String = Global.RaldeLia.ResourceText.GetText("pName")
    Public Shared ReadOnly Property s_fGDB As String = Global.RaldeLia.ResourceText.GetText("s_fGDB")
    Public Shared ReadOnly Property s_fGEdit As String = Global.RaldeLia.ResourceText.GetText("s_fGEdit")
End Class
Partial Public NotInheritable Class ET_Lang
    Partial Public NotInheritable Class Instance
        ''' <summary>
        ''' ET_Lang.Instance is a nested class and not an object; getLangString is Shared and needs
        ''' no instance.
        ''' </summary>
        Public Shared ReadOnly getLangString As Func(Of Object, String) = AddressOf Global.RaldeLia.ResourceText.GetText
    End Class
End Class
Partial Public NotInheritable Class ET_Language
    ''' <summary>
    ''' english_language_array is a delegate, not an array. english_language_array(key) looks like
    ''' indexing, but in VB it calls the delegate and returns one String.
    ''' </summary>
    Public Shared ReadOnly english_language_array As Func(Of Object, String) = AddressOf Global.RaldeLia.ResourceText.GetText
    Public Shared ReadOnly ReadLangString As Func(Of Object, String) = AddressOf Global.RaldeLia.ResourceText.GetText
End Class
Partial Public NotInheritable Class ET_ResourceManager
    ''' <summary>
    ''' ets_resourceManager.GetString in the resource-text file takes a String key, while this field
    ''' takes an Object, so a number can be passed directly; both end in GetText.
    ''' </summary>
    Public Shared ReadOnly GetString As Func(Of Object, String) = AddressOf Global.RaldeLia.ResourceText.GetText
End Class
Partial Public NotInheritable Class et_resources11
    ''' <summary>
    ''' The plain LORBEVANFeaturesToConvexPolygons key, and the _11, _12 and _22 keys, exist only in
    ''' this class.
    ''' </summary>
    Public Shared ReadOnly Property LORBEVANFeaturesToConvexPolygons As String = Global.RaldeLia.ResourceText.GetText("LORBEVANFeaturesToConvexPolygons")
    Public Shared ReadOnly Property LORBEVANFeaturesToConvexPolygons_02 As String = Global.RaldeLia.ResourceText.GetText("LORBEVANFeaturesToConvexPolygons_02")
    Public Shared ReadOnly Property LORBEVANFeaturesToConvexPolygons_03 As String = Global.RaldeLia.ResourceText.GetText("LORBEVANFeaturesToConvexPolygons_03")
    Public Shared ReadOnly Property LORBEVANFeaturesToConvexPolygons_11 As String = Global.RaldeLia.ResourceText.GetText("LORBEVANFeaturesToConvexPolygons_11")
    Public Shared ReadOnly Property LORBEVANFeaturesToConvexPolygons_12 As String = Global.RaldeLia.ResourceText.GetText("LORBEVANFeaturesToConvexPolygons_12")
    Public Shared ReadOnly Property LORBEVANFeaturesToConvexPolygons_22 As String = Global.RaldeLia.ResourceText.GetText("LORBEVANFeaturesToConvexPolygons_22")
    ''' <summary>
    ''' The LORBEVANMergeDuplicateRecords members read only _04, _05 and _07.
    ''' </summary>
    Public Shared ReadOnly Property LORBEVANMergeDuplicateRecords_04 As String = Global.RaldeLia.ResourceText.GetText("LORBEVANMergeDuplicateRecords_04")
    Public Shared ReadOnly Property LORBEVANMergeDuplicateRecords_05 As String = Global.RaldeLia.ResourceText.GetText("LORBEVANMergeDuplicateRecords_05")
    Public Shared ReadOnly Property LORBEVANMergeDuplicateRecords_07 As String = Global.RaldeLia.ResourceText.GetText("LORBEVANMergeDuplicateRecords_07")
End Class
Partial Public NotInheritable Class ET_StringTable
    Partial Public NotInheritable Class Res_LORBEVANFunctions
        ''' <summary>
        ''' Res_LORBEVANFunctions is a nested class with its own shared initialization; its texts
        ''' are read when it is first used, not when ET_StringTable is.
        ''' </summary>
        Public Shared ReadOnly Property ET_1 As String = Global.RaldeLia.ResourceText.GetText("ET_1")
        Public Shared ReadOnly Property ET_2 As String = Global.RaldeLia.ResourceText.GetText("ET_2")
        Public Shared ReadOnly Property ET_All As String = Global.RaldeLia.ResourceText.GetText("ET_All")
        Public Shared ReadOnly Property ET_AlreadyExist As String = Global.RaldeLia.ResourceText.GetText("ET_AlreadyExist")
        ''' <summary>
        ''' ET_Comma and ET_Quote come from resources like the rest, and nothing here supplies a
        ''' fallback character for either.
        ''' </summary>
        Public Shared ReadOnly Property ET_Comma As String = Global.RaldeLia.ResourceText.GetText("ET_Comma")
        Public Shared ReadOnly Property ET_ErrorMessage As String = Global.RaldeLia.ResourceText.GetText("ET_ErrorMessage")
        Public Shared ReadOnly Property ET_Exists As String = Global.RaldeLia.ResourceText.GetText("ET_Exists")
        Public Shared ReadOnly Property ET_InvalideParameterMessage As String = Global.RaldeLia.ResourceText.GetText("ET_InvalideParameterMessage")
        Public Shared ReadOnly Property ET_None As String = Global.RaldeLia.ResourceText.GetText("ET_None")
        Public Shared ReadOnly Property ET_Quote As String = Global.RaldeLia.ResourceText.GetText("ET_Quote")
        Public Shared ReadOnly Property ET_s_Spline1 As String = Global.RaldeLia.ResourceText.GetText("ET_s_Spline1")
        Public Shared ReadOnly Property ETF_IN_ID As String = Global.RaldeLia.ResourceText.GetText("ETF_IN_ID")
        Public Shared ReadOnly Property ETInputFeatures As String = Global.RaldeLia.ResourceText.GetText("ETInputFeatures")
        Public Shared ReadOnly Property ETInputFeaturesName As String = Global.RaldeLia.ResourceText.GetText("ETInputFeaturesName")
        ''' <summary>
        ''' ETOutputFeatureClass reads the same key as ResS.ETOutputFeatureClass, so the two return
        ''' equal texts.
        ''' </summary>
        Public Shared ReadOnly Property ETOutputFeatureClass As String = Global.RaldeLia.ResourceText.GetText("ETOutputFeatureClass")
        Public Shared ReadOnly Property ETOutputFeatureClassName As String = Global.RaldeLia.ResourceText.GetText("ETOutputFeatureClassName")
        Public Shared ReadOnly Property ETSurfaceToolsHelpFile As String = Global.RaldeLia.ResourceText.GetText("ETSurfaceToolsHelpFile")
        ''' <summary>
        ''' This key is spelled LORBEVAN in capitals, while the LorbeVanSmoothTSpline keys below use
        ''' mixed case. Resource keys match case-sensitively, so the resources must use each
        ''' spelling as written.
        ''' </summary>
        Public Shared ReadOnly Property LORBEVAN_GPSmoothTSpline_Display As String = Global.RaldeLia.ResourceText.GetText("LORBEVAN_GPSmoothTSpline_Display")
        Public Shared ReadOnly Property LORBEVANFunctionError As String = Global.RaldeLia.ResourceText.GetText("LORBEVANFunctionError")
        Public Shared ReadOnly Property LORBEVANSmootherror As String = Global.RaldeLia.ResourceText.GetText("LORBEVANSmootherror")
        Public Shared ReadOnly Property LorbeVanSmoothTSpline As String = Global.RaldeLia.ResourceText.GetText("LorbeVanSmoothTSpline")
        Public Shared ReadOnly Property LorbeVanSmoothTSplineBeta As String = Global.RaldeLia.ResourceText.GetText("LorbeVanSmoothTSplineBeta")
        Public Shared ReadOnly Property LorbeVanSmoothTSplineBetaName As String = Global.RaldeLia.ResourceText.GetText("LorbeVanSmoothTSplineBetaName")
        Public Shared ReadOnly Property LorbeVanSmoothTSplineLoop As String = Global.RaldeLia.ResourceText.GetText("LorbeVanSmoothTSplineLoop")
        Public Shared ReadOnly Property LorbeVanSmoothTSplineLoopName As String = Global.RaldeLia.ResourceText.GetText("LorbeVanSmoothTSplineLoopName")
        Public Shared ReadOnly Property LorbeVanSmoothTSplineMetadataFile As String = Global.RaldeLia.ResourceText.GetText("LorbeVanSmoothTSplineMetadataFile")
        Public Shared ReadOnly Property LorbeVanSmoothTSplineNPoints As String = Global.RaldeLia.ResourceText.GetText("LorbeVanSmoothTSplineNPoints")
        Public Shared ReadOnly Property LorbeVanSmoothTSplineNPointsName As String = Global.RaldeLia.ResourceText.GetText("LorbeVanSmoothTSplineNPointsName")
    End Class
End Class
Partial Public NotInheritable Class ETGWToolMetadata
    ''' <summary>
    ''' lib_toolhelp_chm and tool_scexporttoshp are texts; no file is opened here.
    ''' </summary>
    Public Shared ReadOnly Property lib_toolhelp_chm As String = Global.RaldeLia.ResourceText.GetText("lib_toolhelp_chm")
    Public Shared ReadOnly Property tool_scexporttoshp As String = Global.RaldeLia.ResourceText.GetText("tool_scexporttoshp")
End Class
Partial Public NotInheritable Class ETHelper
    Public Shared ReadOnly hHelp As Func(Of Object, String) = AddressOf Global.RaldeLia.ResourceText.GetText
End Class
Partial Public NotInheritable Class ETMessages
    Public Shared ReadOnly GetMsg As Func(Of Object, String) = AddressOf Global.RaldeLia.ResourceText.GetText
End Class
Partial Public NotInheritable Class ETSetting
    ''' <summary>
    ''' Several ETSetting keys share digits with ResourceStringLoader keys (c41678 and s41678,
    ''' c67215 and s67215, among others). The prefix letter is part of the key, so each pair reads
    ''' two different resources.
    ''' </summary>
    Public Shared ReadOnly Property c14852 As String = Global.RaldeLia.ResourceText.GetText("c14852")
    Public Shared ReadOnly Property c2846 As String = Global.RaldeLia.ResourceText.GetText("c2846")
    Public Shared ReadOnly Property c41110 As String = Global.RaldeLia.ResourceText.GetText("c41110")
    Public Shared ReadOnly Property c41129 As String = Global.RaldeLia.ResourceText.GetText("c41129")
    Public Shared ReadOnly Property c41678 As String = Global.RaldeLia.ResourceText.GetText("c41678")
    Public Shared ReadOnly Property c42628 As String = Global.RaldeLia.ResourceText.GetText("c42628")
    Public Shared ReadOnly Property c43099 As String = Global.RaldeLia.ResourceText.GetText("c43099")
    Public Shared ReadOnly Property c46447 As String = Global.RaldeLia.ResourceText.GetText("c46447")
    Public Shared ReadOnly Property c67215 As String = Global.RaldeLia.ResourceText.GetText("c67215")
    Public Shared ReadOnly Property c67242 As String = Global.RaldeLia.ResourceText.GetText("c67242")
    Public Shared ReadOnly Property c67432 As String = Global.RaldeLia.ResourceText.GetText("c67432")
    Public Shared ReadOnly Property c67439 As String = Global.RaldeLia.ResourceText.GetText("c67439")
    Public Shared ReadOnly Property c67611 As String = Global.RaldeLia.ResourceText.GetText("c67611")
    Public Shared ReadOnly Property c67652 As String = Global.RaldeLia.ResourceText.GetText("c67652")
    Public Shared ReadOnly Property c68409 As String = Global.RaldeLia.ResourceText.GetText("c68409")
    Public Shared ReadOnly Property c68571 As String = Global.RaldeLia.ResourceText.GetText("c68571")
    Public Shared ReadOnly Property c68634 As String = Global.RaldeLia.ResourceText.GetText("c68634")
    Public Shared ReadOnly Property c69028 As String = Global.RaldeLia.ResourceText.GetText("c69028")
    Public Shared ReadOnly Property c69631 As String = Global.RaldeLia.ResourceText.GetText("c69631")
    Public Shared ReadOnly Property c69708 As String = Global.RaldeLia.ResourceText.GetText("c69708")
    Public Shared ReadOnly Property c69741 As String = Global.RaldeLia.ResourceText.GetText("c69741")
    Public Shared ReadOnly Property c69772 As String = Global.RaldeLia.ResourceText.GetText("c69772")
    Public Shared ReadOnly Property c69803 As String = Global.RaldeLia.ResourceText.GetText("c69803")
    Public Shared ReadOnly Property c69822 As String = Global.RaldeLia.ResourceText.GetText("c69822")
    Public Shared ReadOnly Property c69845 As String = Global.RaldeLia.ResourceText.GetText("c69845")
    Public Shared ReadOnly Property c70386 As String = Global.RaldeLia.ResourceText.GetText("c70386")
    Public Shared ReadOnly Property c70415 As String = Global.RaldeLia.ResourceText.GetText("c70415")
    Public Shared ReadOnly Property c70444 As String = Global.RaldeLia.ResourceText.GetText("c70444")
    Public Shared ReadOnly Property c70583 As String = Global.RaldeLia.ResourceText.GetText("c70583")
    Public Shared ReadOnly Property c70634 As String = Global.RaldeLia.ResourceText.GetText("c70634")
    Public Shared ReadOnly Property c70639 As String = Global.RaldeLia.ResourceText.GetText("c70639")
    Public Shared ReadOnly Property c70666 As String = Global.RaldeLia.ResourceText.GetText("c70666")
    Public Shared ReadOnly Property c70693 As String = Global.RaldeLia.ResourceText.GetText("c70693")
    Public Shared ReadOnly Property c70720 As String = Global.RaldeLia.ResourceText.GetText("c70720")
    Public Shared ReadOnly Property c70747 As String = Global.RaldeLia.ResourceText.GetText("c70747")
    Public Shared ReadOnly Property c70784 As String = Global.RaldeLia.ResourceText.GetText("c70784")
    Public Shared ReadOnly Property c70833 As String = Global.RaldeLia.ResourceText.GetText("c70833")
    Public Shared ReadOnly Property c70924 As String = Global.RaldeLia.ResourceText.GetText("c70924")
End Class
Partial Public NotInheritable Class FileIdc
    ''' <summary>
    ''' msg214 here, En.R214 and LanguagePack.MsgBoxWarning_214 are three different keys despite the
    ''' shared digits.
    ''' </summary>
    Public Shared ReadOnly Property msg109046 As String = Global.RaldeLia.ResourceText.GetText("msg109046")
    Public Shared ReadOnly Property msg109131 As String = Global.RaldeLia.ResourceText.GetText("msg109131")
    Public Shared ReadOnly Property msg109163 As String = Global.RaldeLia.ResourceText.GetText("msg109163")
    Public Shared ReadOnly Property msg109206 As String = Global.RaldeLia.ResourceText.GetText("msg109206")
    Public Shared ReadOnly Property msg109219 As String = Global.RaldeLia.ResourceText.GetText("msg109219")
    Public Shared ReadOnly Property msg109238 As String = Global.RaldeLia.ResourceText.GetText("msg109238")
    Public Shared ReadOnly Property msg109329 As String = Global.RaldeLia.ResourceText.GetText("msg109329")
    Public Shared ReadOnly Property msg109519 As String = Global.RaldeLia.ResourceText.GetText("msg109519")
    Public Shared ReadOnly Property msg109534 As String = Global.RaldeLia.ResourceText.GetText("msg109534")
    Public Shared ReadOnly Property msg109593 As String = Global.RaldeLia.ResourceText.GetText("msg109593")
    Public Shared ReadOnly Property msg110463 As String = Global.RaldeLia.ResourceText.GetText("msg110463")
    Public Shared ReadOnly Property msg110498 As String = Global.RaldeLia.ResourceText.GetText("msg110498")
    Public Shared ReadOnly Property msg110688 As String = Global.RaldeLia.ResourceText.GetText("msg110688")
    Public Shared ReadOnly Property msg110739 As String = Global.RaldeLia.ResourceText.GetText("msg110739")
    Public Shared ReadOnly Property msg15813 As String = Global.RaldeLia.ResourceText.GetText("msg15813")
    Public Shared ReadOnly Property msg172661 As String = Global.RaldeLia.ResourceText.GetText("msg172661")
    Public Shared ReadOnly Property msg172732 As String = Global.RaldeLia.ResourceText.GetText("msg172732")
    Public Shared ReadOnly Property msg174616 As String = Global.RaldeLia.ResourceText.GetText("msg174616")
    Public Shared ReadOnly Property msg174667 As String = Global.RaldeLia.ResourceText.GetText("msg174667")
    Public Shared ReadOnly Property msg214 As String = Global.RaldeLia.ResourceText.GetText("msg214")
    Public Shared ReadOnly Property msg52153 As String = Global.RaldeLia.ResourceText.GetText("msg52153")
    Public Shared ReadOnly Property msg53674 As String = Global.RaldeLia.ResourceText.GetText("msg53674")
    Public Shared ReadOnly Property msg7680 As String = Global.RaldeLia.ResourceText.GetText("msg7680")
End Class
Partial Public NotInheritable Class g_pStrings
    ''' <summary>
    ''' g_pStrings.GetString, g_res.ReturnString and the GetString fields that follow all share one
    ''' target.
    ''' </summary>
    Public Shared ReadOnly GetString As Func(Of Object, String) = AddressOf Global.RaldeLia.ResourceText.GetText
End Class
Partial Public NotInheritable Class g_res
    Public Shared ReadOnly ReturnString As Func(Of Object, String) = AddressOf Global.RaldeLia.ResourceText.GetText
End Class
Partial Public NotInheritable Class GetResourceManager
    ''' <summary>
    ''' GetResourceManager is a class whose GetString field returns text, not a ResourceManager.
    ''' </summary>
    Public Shared ReadOnly GetString As Func(Of Object, String) = AddressOf Global.RaldeLia.ResourceText.GetText
End Class
Partial Public NotInheritable Class gResourceManager
    Public Shared ReadOnly GetString As Func(Of Object, String) = AddressOf Global.RaldeLia.ResourceText.GetText
End Class
Partial Public NotInheritable Class HelpAddress
    ''' <summary>
    ''' GEN_HELP and WIZARD_LAYERS_FROM_GRAPHICS are read once when HelpAddress is initialized.
    ''' </summary>
    Public Shared ReadOnly Property GEN_HELP As String = Global.RaldeLia.ResourceText.GetText("GEN_HELP")
    Public Shared ReadOnly Property WIZARD_LAYERS_FROM_GRAPHICS As String = Global.RaldeLia.ResourceText.GetText("WIZARD_LAYERS_FROM_GRAPHICS")
End Class
Partial Public NotInheritable Class LabelManager
    ''' <summary>
    ''' getLanguageLable is spelled as written, and callers must use that spelling.
    ''' </summary>
    Public Shared ReadOnly getLanguageLable As Func(Of Object, String) = AddressOf Global.RaldeLia.ResourceText.GetText
End Class
Partial Public NotInheritable Class LanguagePack
    ''' <summary>
    ''' LanguagePack's General_msg keys include General_msg_F beside the numbered ones; each is read
    ''' as a whole name.
    ''' </summary>
    Public Shared ReadOnly Property DispersePoints_WP_txt011 As String = Global.RaldeLia.ResourceText.GetText("DispersePoints_WP_txt011")
    Public Shared ReadOnly Property General_msg_12 As String = Global.RaldeLia.ResourceText.GetText("General_msg_12")
    Public Shared ReadOnly Property General_msg_13 As String = Global.RaldeLia.ResourceText.GetText("General_msg_13")
    Public Shared ReadOnly Property General_msg_28 As String = Global.RaldeLia.ResourceText.GetText("General_msg_28")
    Public Shared ReadOnly Property General_msg_42 As String = Global.RaldeLia.ResourceText.GetText("General_msg_42")
    Public Shared ReadOnly Property General_msg_44 As String = Global.RaldeLia.ResourceText.GetText("General_msg_44")
    Public Shared ReadOnly Property General_msg_55 As String = Global.RaldeLia.ResourceText.GetText("General_msg_55")
    Public Shared ReadOnly Property General_msg_56 As String = Global.RaldeLia.ResourceText.GetText("General_msg_56")
    Public Shared ReadOnly Property General_msg_6 As String = Global.RaldeLia.ResourceText.GetText("General_msg_6")
    Public Shared ReadOnly Property General_msg_F As String = Global.RaldeLia.ResourceText.GetText("General_msg_F")
    Public Shared ReadOnly Property MsgBoxWarning_1 As String = Global.RaldeLia.ResourceText.GetText("MsgBoxWarning_1")
    Public Shared ReadOnly Property MsgBoxWarning_214 As String = Global.RaldeLia.ResourceText.GetText("MsgBoxWarning_214")
End Class
Partial Public NotInheritable Class LanguageTextDictionnary
    ''' <summary>
    ''' Item is a Shared field and not a Default property, so callers write
    ''' LanguageTextDictionnary.Item(key); the class itself cannot be indexed.
    ''' </summary>
    Public Shared ReadOnly Item As Func(Of Object, String) = AddressOf Global.RaldeLia.ResourceText.GetText
End Class
Partial Public NotInheritable Class LocalizeString
    ''' <summary>
    ''' Inside InterpolateContoursWizard, its private LocalizeString field hides this class, so a
    ''' bare LocalizeString there names the delegate.
    ''' </summary>
    Public Shared ReadOnly GetString As Func(Of Object, String) = AddressOf Global.RaldeLia.ResourceText.GetText
End Class
Partial Public NotInheritable Class LocalStrings
    Public Shared ReadOnly GetText As Func(Of Object, String) = AddressOf Global.RaldeLia.ResourceText.GetText
End Class
Partial Public NotInheritable Class LORBEVANLocalizedStrings
    ''' <summary>
    ''' LORBEVANLocalizedStrings reads its keys when the class is first initialized; a later culture
    ''' change does not reach them.
    ''' </summary>
    Public Shared ReadOnly Property CalculateFailed As String = Global.RaldeLia.ResourceText.GetText("CalculateFailed")
    Public Shared ReadOnly Property CannotConstructField As String = Global.RaldeLia.ResourceText.GetText("CannotConstructField")
    Public Shared ReadOnly Property CannotCreateField As String = Global.RaldeLia.ResourceText.GetText("CannotCreateField")
    Public Shared ReadOnly Property CheckMetadata As String = Global.RaldeLia.ResourceText.GetText("CheckMetadata")
    Public Shared ReadOnly Property FCAlreadyExist As String = Global.RaldeLia.ResourceText.GetText("FCAlreadyExist")
    Public Shared ReadOnly Property InputPolygonFCs As String = Global.RaldeLia.ResourceText.GetText("InputPolygonFCs")
    Public Shared ReadOnly Property InputPolylineFC As String = Global.RaldeLia.ResourceText.GetText("InputPolylineFC")
    Public Shared ReadOnly Property OutFeatureClass As String = Global.RaldeLia.ResourceText.GetText("OutFeatureClass")
    Public Shared ReadOnly Property PartitionPolygons_HelpFile As String = Global.RaldeLia.ResourceText.GetText("PartitionPolygons_HelpFile")
    Public Shared ReadOnly Property PartitionPolygons_MetaData As String = Global.RaldeLia.ResourceText.GetText("PartitionPolygons_MetaData")
    Public Shared ReadOnly Property PartitionPolygons_Name As String = Global.RaldeLia.ResourceText.GetText("PartitionPolygons_Name")
    Public Shared ReadOnly Property ProjectMismatchInputPolygonPolyline As String = Global.RaldeLia.ResourceText.GetText("ProjectMismatchInputPolygonPolyline")
End Class
Partial Public NotInheritable Class mdlTextDictionary
    ''' <summary>
    ''' getDictionaryText looks up one key and returns one String, the same as every other delegate
    ''' here.
    ''' </summary>
    Public Shared ReadOnly getDictionaryText As Func(Of Object, String) = AddressOf Global.RaldeLia.ResourceText.GetText
End Class
Partial Public NotInheritable Class Miscellaneous
    Public Shared ReadOnly VelriVanI18N As Func(Of Object, String) = AddressOf Global.RaldeLia.ResourceText.GetText
End Class
Partial Public NotInheritable Class Mod_Constants
    ''' <summary>
    ''' The MSG_OP_ keys come one per operation and are read as separate resources.
    ''' </summary>
    Public Shared ReadOnly Property APP_HELP_FILE_NAME As String = Global.RaldeLia.ResourceText.GetText("APP_HELP_FILE_NAME")
    Public Shared ReadOnly Property FUN_GP_CALCULATE As String = Global.RaldeLia.ResourceText.GetText("FUN_GP_CALCULATE")
    Public Shared ReadOnly Property MSG_FeatureClassOut As String = Global.RaldeLia.ResourceText.GetText("MSG_FeatureClassOut")
    Public Shared ReadOnly Property MSG_FeatureLayer As String = Global.RaldeLia.ResourceText.GetText("MSG_FeatureLayer")
    Public Shared ReadOnly Property MSG_GP_CALCULATE As String = Global.RaldeLia.ResourceText.GetText("MSG_GP_CALCULATE")
    Public Shared ReadOnly Property MSG_OP_CalAngle As String = Global.RaldeLia.ResourceText.GetText("MSG_OP_CalAngle")
    Public Shared ReadOnly Property MSG_OP_CalArea As String = Global.RaldeLia.ResourceText.GetText("MSG_OP_CalArea")
    Public Shared ReadOnly Property MSG_OP_CalAssA As String = Global.RaldeLia.ResourceText.GetText("MSG_OP_CalAssA")
    Public Shared ReadOnly Property MSG_OP_CalCentroid As String = Global.RaldeLia.ResourceText.GetText("MSG_OP_CalCentroid")
    Public Shared ReadOnly Property MSG_OP_CalLength As String = Global.RaldeLia.ResourceText.GetText("MSG_OP_CalLength")
    Public Shared ReadOnly Property MSG_OP_CalLinePoint As String = Global.RaldeLia.ResourceText.GetText("MSG_OP_CalLinePoint")
    Public Shared ReadOnly Property MSG_OP_CalPerimeter As String = Global.RaldeLia.ResourceText.GetText("MSG_OP_CalPerimeter")
    Public Shared ReadOnly Property MSG_OP_CalVertex As String = Global.RaldeLia.ResourceText.GetText("MSG_OP_CalVertex")
    Public Shared ReadOnly Property MSG_OP_CalXY As String = Global.RaldeLia.ResourceText.GetText("MSG_OP_CalXY")
    Public Shared ReadOnly Property MSG_OP_NameToCode As String = Global.RaldeLia.ResourceText.GetText("MSG_OP_NameToCode")
    Public Shared ReadOnly Property MSG_OperationType As String = Global.RaldeLia.ResourceText.GetText("MSG_OperationType")
End Class
Partial Public NotInheritable Class modCommandLine1
    ''' <summary>
    ''' The VelriVan namespace's modCommandLine1 reads the same two keys, scrNumberDef and
    ''' scrPointsOnPolylinesTitle, so those pairs are equal; it also adds msgERR001.
    ''' </summary>
    Public Shared ReadOnly Property scrNumberDef As String = Global.RaldeLia.ResourceText.GetText("scrNumberDef")
    Public Shared ReadOnly Property scrPointsOnPolylinesTitle As String = Global.RaldeLia.ResourceText.GetText("scrPointsOnPolylinesTitle")
End Class
Partial Public NotInheritable Class modDeclarations
    Public Shared ReadOnly Property m_sErrNoTable As String = Global.RaldeLia.ResourceText.GetText("m_sErrNoTable")
    Public Shared ReadOnly Property m_sErrNoTable2 As String = Global.RaldeLia.ResourceText.GetText("m_sErrNoTable2")
    Public Shared ReadOnly Property m_sNoPolyLayers As String = Global.RaldeLia.ResourceText.GetText("m_sNoPolyLayers")
    ''' <summary>
    ''' m_sSpace1 is read from resources and is not a space literal.
    ''' </summary>
    Public Shared ReadOnly Property m_sSpace1 As String = Global.RaldeLia.ResourceText.GetText("m_sSpace1")
    Public Shared ReadOnly Property m_sStoppingWizard As String = Global.RaldeLia.ResourceText.GetText("m_sStoppingWizard")
    Public Shared ReadOnly Property sWizardName As String = Global.RaldeLia.ResourceText.GetText("sWizardName")
End Class
Partial Public NotInheritable Class modDeclare
    ''' <summary>
    ''' The modDeclare keys keep their aStr prefix in the resource names.
    ''' </summary>
    Public Shared ReadOnly Property aStrCancel As String = Global.RaldeLia.ResourceText.GetText("aStrCancel")
    Public Shared ReadOnly Property aStrCancelTitle As String = Global.RaldeLia.ResourceText.GetText("aStrCancelTitle")
    Public Shared ReadOnly Property aStrHTMLHelp As String = Global.RaldeLia.ResourceText.GetText("aStrHTMLHelp")
    Public Shared ReadOnly Property aStrNoLayer As String = Global.RaldeLia.ResourceText.GetText("aStrNoLayer")
    Public Shared ReadOnly Property aStrNoLayerTitle As String = Global.RaldeLia.ResourceText.GetText("aStrNoLayerTitle")
    Public Shared ReadOnly Property aStrSelOutLine As String = Global.RaldeLia.ResourceText.GetText("aStrSelOutLine")
End Class
Partial Public NotInheritable Class ModETGlobals
    Public Shared ReadOnly Property DefaultInputFCParamName As String = Global.RaldeLia.ResourceText.GetText("DefaultInputFCParamName")
    Public Shared ReadOnly Property DefaultInputFCParamName2 As String = Global.RaldeLia.ResourceText.GetText("DefaultInputFCParamName2")
    Public Shared ReadOnly Property FldNameHxDefHt As String = Global.RaldeLia.ResourceText.GetText("FldNameHxDefHt")
    Public Shared ReadOnly Property FldNameHxDefWd As String = Global.RaldeLia.ResourceText.GetText("FldNameHxDefWd")
    Public Shared ReadOnly Property ifcActive1 As String = Global.RaldeLia.ResourceText.GetText("ifcActive1")
    Public Shared ReadOnly Property ifcUHxDefRt_Out_corner As String = Global.RaldeLia.ResourceText.GetText("ifcUHxDefRt_Out_corner")
    Public Shared ReadOnly Property ifcUHxDefRt_Out_ctr As String = Global.RaldeLia.ResourceText.GetText("ifcUHxDefRt_Out_ctr")
    Public Shared ReadOnly Property ifcUHxDefRt_Out_isect As String = Global.RaldeLia.ResourceText.GetText("ifcUHxDefRt_Out_isect")
    ''' <summary>
    ''' The pStrToOutput and strToOutput keys differ by the leading p. 0128 and 0129 exist only in
    ''' the form without it, so pStrToOutput0128 is not a member.
    ''' </summary>
    Public Shared ReadOnly Property pStrToOutput0094 As String = Global.RaldeLia.ResourceText.GetText("pStrToOutput0094")
    Public Shared ReadOnly Property pStrToOutput0095 As String = Global.RaldeLia.ResourceText.GetText("pStrToOutput0095")
    Public Shared ReadOnly Property pStrToOutput0096 As String = Global.RaldeLia.ResourceText.GetText("pStrToOutput0096")
    Public Shared ReadOnly Property pStrToOutput0097 As String = Global.RaldeLia.ResourceText.GetText("pStrToOutput0097")
    Public Shared ReadOnly Property pStrToOutput0124 As String = Global.RaldeLia.ResourceText.GetText("pStrToOutput0124")
    Public Shared ReadOnly Property pStrToOutput0125 As String = Global.RaldeLia.ResourceText.GetText("pStrToOutput0125")
    Public Shared ReadOnly Property pStrToOutput0126 As String = Global.RaldeLia.ResourceText.GetText("pStrToOutput0126")
    Public Shared ReadOnly Property pStrToOutput0127 As String = Global.RaldeLia.ResourceText.GetText("pStrToOutput0127")
    Public Shared ReadOnly Property pStrToOutput0135 As String = Global.RaldeLia.ResourceText.GetText("pStrToOutput0135")
    Public Shared ReadOnly Property pStrToOutput0139 As String = Global.RaldeLia.ResourceText.GetText("pStrToOutput0139")
    Public Shared ReadOnly Property pStrToOutput0140 As String = Global.RaldeLia.ResourceText.GetText("pStrToOutput0140")
    ''' <summary>
    ''' StrOverwrittenWarning reads its own key, separate from Overwriting_File_Warning in the
    ''' module.
    ''' </summary>
    Public Shared ReadOnly Property StrOverwrittenWarning As String = Global.RaldeLia.ResourceText.GetText("StrOverwrittenWarning")
    Public Shared ReadOnly Property strToOutput0128 As String = Global.RaldeLia.ResourceText.GetText("strToOutput0128")
    Public Shared ReadOnly Property strToOutput0129 As String = Global.RaldeLia.ResourceText.GetText("strToOutput0129")
End Class
Partial Public NotInheritable Class ModStringTable
    Public Shared ReadOnly StringGet As Func(Of Object, String) = AddressOf Global.RaldeLia.ResourceText.GetText
End Class
Partial Public NotInheritable Class ModTextParser
    ''' <summary>
    ''' _ConvertedText converts nothing; it returns the resource text for the key as stored.
    ''' </summary>
    Public Shared ReadOnly _ConvertedText As Func(Of Object, String) = AddressOf Global.RaldeLia.ResourceText.GetText
End Class
Partial Public NotInheritable Class NorlaTros
    Partial Public NotInheritable Class Constants
        ''' <summary>
        ''' NorlaTros.Constants holds two texts read from resources despite the class name; neither
        ''' is a VB Const.
        ''' </summary>
        Public Shared ReadOnly Property ET_InOrderField As String = Global.RaldeLia.ResourceText.GetText("ET_InOrderField")
        Public Shared ReadOnly Property ET_LineLength As String = Global.RaldeLia.ResourceText.GetText("ET_LineLength")
    End Class
End Class
Partial Public NotInheritable Class ObfusString
    ''' <summary>
    ''' CreateString builds no string from parts; it returns the stored resource text for its key,
    ''' like the other delegates.
    ''' </summary>
    Public Shared ReadOnly CreateString As Func(Of Object, String) = AddressOf Global.RaldeLia.ResourceText.GetText
End Class
Partial Public NotInheritable Class pLanguage
    ''' <summary>
    ''' getTranslation11 and getTranslationNoAutoSize share one target and return the text alone,
    ''' with no sizing.
    ''' </summary>
    Public Shared ReadOnly getTranslation11 As Func(Of Object, String) = AddressOf Global.RaldeLia.ResourceText.GetText
    Public Shared ReadOnly getTranslationNoAutoSize As Func(Of Object, String) = AddressOf Global.RaldeLia.ResourceText.GetText
End Class
Partial Public NotInheritable Class PublicFunctions
    Public Shared ReadOnly GetResourceString As Func(Of Object, String) = AddressOf Global.RaldeLia.ResourceText.GetText
End Class
Partial Public NotInheritable Class ResourceManager
    ''' <summary>
    ''' This global class named ResourceManager is not System.Resources.ResourceManager.
    ''' ResourceText reaches the real one through My.Resources.ResourceManager, so the two do not
    ''' collide there.
    ''' </summary>
    Public Shared ReadOnly GetString As Func(Of Object, String) = AddressOf Global.RaldeLia.ResourceText.GetText
End Class
Partial Public NotInheritable Class ResourceStringLoader
    ''' <summary>
    ''' ResourceStringLoader's keys carry an s prefix, which is part of each key.
    ''' </summary>
    Public Shared ReadOnly Property s18421 As String = Global.RaldeLia.ResourceText.GetText("s18421")
    Public Shared ReadOnly Property s3347 As String = Global.RaldeLia.ResourceText.GetText("s3347")
    Public Shared ReadOnly Property s41678 As String = Global.RaldeLia.ResourceText.GetText("s41678")
    Public Shared ReadOnly Property s46447 As String = Global.RaldeLia.ResourceText.GetText("s46447")
    Public Shared ReadOnly Property s6353 As String = Global.RaldeLia.ResourceText.GetText("s6353")
    Public Shared ReadOnly Property s6473 As String = Global.RaldeLia.ResourceText.GetText("s6473")
    Public Shared ReadOnly Property s6482 As String = Global.RaldeLia.ResourceText.GetText("s6482")
    Public Shared ReadOnly Property s6491 As String = Global.RaldeLia.ResourceText.GetText("s6491")
    Public Shared ReadOnly Property s6522 As String = Global.RaldeLia.ResourceText.GetText("s6522")
    Public Shared ReadOnly Property s6535 As String = Global.RaldeLia.ResourceText.GetText("s6535")
    Public Shared ReadOnly Property s67215 As String = Global.RaldeLia.ResourceText.GetText("s67215")
    Public Shared ReadOnly Property s67242 As String = Global.RaldeLia.ResourceText.GetText("s67242")
    Public Shared ReadOnly Property s67432 As String = Global.RaldeLia.ResourceText.GetText("s67432")
    Public Shared ReadOnly Property s67439 As String = Global.RaldeLia.ResourceText.GetText("s67439")
    Public Shared ReadOnly Property s67611 As String = Global.RaldeLia.ResourceText.GetText("s67611")
    Public Shared ReadOnly Property s67652 As String = Global.RaldeLia.ResourceText.GetText("s67652")
    Public Shared ReadOnly Property s74928 As String = Global.RaldeLia.ResourceText.GetText("s74928")
    Public Shared ReadOnly Property s74953 As String = Global.RaldeLia.ResourceText.GetText("s74953")
    Public Shared ReadOnly Property s77547 As String = Global.RaldeLia.ResourceText.GetText("s77547")
    Public Shared ReadOnly Property s77598 As String = Global.RaldeLia.ResourceText.GetText("s77598")
    Public Shared ReadOnly Property s77645 As String = Global.RaldeLia.ResourceText.GetText("s77645")
    Public Shared ReadOnly Property s77744 As String = Global.RaldeLia.ResourceText.GetText("s77744")
    Public Shared ReadOnly Property s77763 As String = Global.RaldeLia.ResourceText.GetText("s77763")
    Public Shared ReadOnly Property s77876 As String = Global.RaldeLia.ResourceText.GetText("s77876")
    Public Shared ReadOnly Property s77903 As String = Global.RaldeLia.ResourceText.GetText("s77903")
    Public Shared ReadOnly Property s77992 As String = Global.RaldeLia.ResourceText.GetText("s77992")
End Class
Partial Public NotInheritable Class ResS
    ''' <summary>
    ''' ETisLocked1 and ETisLocked2 are texts; no lock is checked here.
    ''' </summary>
    Public Shared ReadOnly Property ETisLocked1 As String = Global.RaldeLia.ResourceText.GetText("ETisLocked1")
    Public Shared ReadOnly Property ETisLocked2 As String = Global.RaldeLia.ResourceText.GetText("ETisLocked2")
    Public Shared ReadOnly Property ETNoFeatureLayers As String = Global.RaldeLia.ResourceText.GetText("ETNoFeatureLayers")
    Public Shared ReadOnly Property ETnoValidLayerSelected As String = Global.RaldeLia.ResourceText.GetText("ETnoValidLayerSelected")
    Public Shared ReadOnly Property ETOutputFeatureClass As String = Global.RaldeLia.ResourceText.GetText("ETOutputFeatureClass")
    Public Shared ReadOnly Property ETQuestionCancelWizard As String = Global.RaldeLia.ResourceText.GetText("ETQuestionCancelWizard")
    Public Shared ReadOnly Property LogErrorMsg As String = Global.RaldeLia.ResourceText.GetText("LogErrorMsg")
    Public Shared ReadOnly Property LogFilenameNULL As String = Global.RaldeLia.ResourceText.GetText("LogFilenameNULL")
    ''' <summary>
    ''' LogResult reads the same key as StringLookups.LogResult, so both return the same text.
    ''' </summary>
    Public Shared ReadOnly Property LogResult As String = Global.RaldeLia.ResourceText.GetText("LogResult")
    Public Shared ReadOnly Property LogStart As String = Global.RaldeLia.ResourceText.GetText("LogStart")
    Public Shared ReadOnly Property LogSuccess As String = Global.RaldeLia.ResourceText.GetText("LogSuccess")
    Public Shared ReadOnly Property MsgDissolveTextOK As String = Global.RaldeLia.ResourceText.GetText("MsgDissolveTextOK")
    Public Shared ReadOnly Property MsgRenodeTextErr As String = Global.RaldeLia.ResourceText.GetText("MsgRenodeTextErr")
End Class
Partial Public NotInheritable Class ResW
    Public Shared ReadOnly Property ETHelpFile2002 As String = Global.RaldeLia.ResourceText.GetText("ETHelpFile2002")
End Class
Partial Public NotInheritable Class RM
    Public Shared ReadOnly GetString As Func(Of Object, String) = AddressOf Global.RaldeLia.ResourceText.GetText
End Class
Partial Public NotInheritable Class SLang
    ''' <summary>
    ''' NSName takes a key like the other delegates and returns whatever is stored under it.
    ''' </summary>
    Public Shared ReadOnly NSName As Func(Of Object, String) = AddressOf Global.RaldeLia.ResourceText.GetText
End Class
Partial Public NotInheritable Class st1070
    Public Shared ReadOnly ini1070 As Func(Of Object, String) = AddressOf Global.RaldeLia.ResourceText.GetText
End Class
Partial Public NotInheritable Class StringResources
    Public Shared ReadOnly GetText As Func(Of Object, String) = AddressOf Global.RaldeLia.ResourceText.GetText
End Class
Partial Public NotInheritable Class StringTable
    ''' <summary>
    ''' StringTable carries both GetString and GetText, two fields over one method, so
    ''' StringTable.GetString(k) and StringTable.GetText(k) agree for every k.
    ''' </summary>
    Public Shared ReadOnly GetString As Func(Of Object, String) = AddressOf Global.RaldeLia.ResourceText.GetText
    Public Shared ReadOnly GetText As Func(Of Object, String) = AddressOf Global.RaldeLia.ResourceText.GetText
End Class
Partial Public NotInheritable Class TextResources
    Public Shared ReadOnly GetText As Func(Of Object, String) = AddressOf Global.RaldeLia.ResourceText.GetText
End Class
Partial Public NotInheritable Class TextTable
    Public Shared ReadOnly GetText As Func(Of Object, String) = AddressOf Global.RaldeLia.ResourceText.GetText
End Class
Partial Public NotInheritable Class TX
    Public Shared ReadOnly getWStringTk As Func(Of Object, String) = AddressOf Global.RaldeLia.ResourceText.GetText
End Class
Partial Public NotInheritable Class WolfConst
    ''' <summary>
    ''' The WolfConst keys mix prefixes (msg, WGTE, wolf), and each is matched exactly as written.
    ''' </summary>
    Public Shared ReadOnly Property msgLdQUALITY2 As String = Global.RaldeLia.ResourceText.GetText("msgLdQUALITY2")
    Public Shared ReadOnly Property msgWOLFCancelWiz1 As String = Global.RaldeLia.ResourceText.GetText("msgWOLFCancelWiz1")
    Public Shared ReadOnly Property msgWOLFCancelWiz2 As String = Global.RaldeLia.ResourceText.GetText("msgWOLFCancelWiz2")
    Public Shared ReadOnly Property msgWOLFZCharsWizErr1 As String = Global.RaldeLia.ResourceText.GetText("msgWOLFZCharsWizErr1")
    Public Shared ReadOnly Property msgWOLFZCharsWizErrTitle As String = Global.RaldeLia.ResourceText.GetText("msgWOLFZCharsWizErrTitle")
    Public Shared ReadOnly Property WGTEOutZChar As String = Global.RaldeLia.ResourceText.GetText("WGTEOutZChar")
    Public Shared ReadOnly Property WGTEPrefixPath As String = Global.RaldeLia.ResourceText.GetText("WGTEPrefixPath")
    Public Shared ReadOnly Property WGTEZCharsWizHelpFile As String = Global.RaldeLia.ResourceText.GetText("WGTEZCharsWizHelpFile")
    Public Shared ReadOnly Property WGTEZCharsWizHelpText As String = Global.RaldeLia.ResourceText.GetText("WGTEZCharsWizHelpText")
    Public Shared ReadOnly Property wolfPathHelp1 As String = Global.RaldeLia.ResourceText.GetText("wolfPathHelp1")
End Class
Namespace My
    Partial Public NotInheritable Class reso
        ''' <summary>
        ''' reso.GetString is one more name for GetText, declared in a namespace called My.
        ''' </summary>
        Public Shared ReadOnly GetString As Func(Of Object, String) = AddressOf Global.RaldeLia.ResourceText.GetText
    End Class
End Namespace
Namespace RaldeLia
    Partial Public Module StringLookups
        ''' <summary>
        ''' This StringLookups is a separate module inside RaldeLia, with the same target as the
        ''' global module's rstr, so either rstr gives the same text for a key.
        ''' </summary>
        Public ReadOnly rstr As Func(Of Object, String) = AddressOf Global.RaldeLia.ResourceText.GetText
    End Module
    Partial Public NotInheritable Class ET
        ''' <summary>
        ''' This ET is partial with the ET that holds the path and field aliases in the shape-value
        ''' file. Those methods and these texts form one class, whose shared properties are each
        ''' read once.
        ''' </summary>
        Public Shared ReadOnly Property ESRI_SpatialJoin_1to1 As String = Global.RaldeLia.ResourceText.GetText("ESRI_SpatialJoin_1to1")
        Public Shared ReadOnly Property ESRI_SpatialJoin_1to_ As String = Global.RaldeLia.ResourceText.GetText("ESRI_SpatialJoin_1to_")
        Public Shared ReadOnly Property ESRI_SpatialJoin_Cont As String = Global.RaldeLia.ResourceText.GetText("ESRI_SpatialJoin_Cont")
        Public Shared ReadOnly Property ET_GW_AHasOccured As String = Global.RaldeLia.ResourceText.GetText("ET_GW_AHasOccured")
        Public Shared ReadOnly Property ET_GW_ComponentSettedProperly As String = Global.RaldeLia.ResourceText.GetText("ET_GW_ComponentSettedProperly")
        Public Shared ReadOnly Property ET_GW_FileOverWritten As String = Global.RaldeLia.ResourceText.GetText("ET_GW_FileOverWritten")
        Public Shared ReadOnly Property ET_GW_GPHelp As String = Global.RaldeLia.ResourceText.GetText("ET_GW_GPHelp")
        Public Shared ReadOnly Property ET_GW_ImposibleToWrite As String = Global.RaldeLia.ResourceText.GetText("ET_GW_ImposibleToWrite")
        Public Shared ReadOnly Property ET_GW_IsNotOverWritten As String = Global.RaldeLia.ResourceText.GetText("ET_GW_IsNotOverWritten")
        Public Shared ReadOnly Property ET_GW_OptionNotSupported As String = Global.RaldeLia.ResourceText.GetText("ET_GW_OptionNotSupported")
        Public Shared ReadOnly Property ET_GW_Parameter_ExtHeightField As String = Global.RaldeLia.ResourceText.GetText("ET_GW_Parameter_ExtHeightField")
        Public Shared ReadOnly Property ET_GW_Parameter_InputFeature As String = Global.RaldeLia.ResourceText.GetText("ET_GW_Parameter_InputFeature")
        Public Shared ReadOnly Property ET_GW_Parameter_InputFeature_Name As String = Global.RaldeLia.ResourceText.GetText("ET_GW_Parameter_InputFeature_Name")
        Public Shared ReadOnly Property ET_GW_Parameter_OutputFeature As String = Global.RaldeLia.ResourceText.GetText("ET_GW_Parameter_OutputFeature")
        Public Shared ReadOnly Property ET_GW_Parameter_OutputFeature_Name As String = Global.RaldeLia.ResourceText.GetText("ET_GW_Parameter_OutputFeature_Name")
        Public Shared ReadOnly Property ET_GW_PleaseCheckThis As String = Global.RaldeLia.ResourceText.GetText("ET_GW_PleaseCheckThis")
        Public Shared ReadOnly Property ET_GW_ShapeToShapeZ_Metadata As String = Global.RaldeLia.ResourceText.GetText("ET_GW_ShapeToShapeZ_Metadata")
        Public Shared ReadOnly Property ET_GW_ShapeToShapeZ_Name As String = Global.RaldeLia.ResourceText.GetText("ET_GW_ShapeToShapeZ_Name")
        Public Shared ReadOnly Property ET_Help_FileName As String = Global.RaldeLia.ResourceText.GetText("ET_Help_FileName")
        Public Shared ReadOnly Property ET_MetaData_FileName_FeaturesToConvexPolygons As String = Global.RaldeLia.ResourceText.GetText("ET_MetaData_FileName_FeaturesToConvexPolygons")
        Public Shared ReadOnly Property FCT_VERSION_NAME As String = Global.RaldeLia.ResourceText.GetText("FCT_VERSION_NAME")
        Public Shared ReadOnly Property LORBEVAN_Parameter_ExtHeightField_Name As String = Global.RaldeLia.ResourceText.GetText("LORBEVAN_Parameter_ExtHeightField_Name")
        Public Shared ReadOnly Property MetadataExt As String = Global.RaldeLia.ResourceText.GetText("MetadataExt")
        ''' <summary>
        ''' nameret is a delegate among properties, so it reads the resources at each call, while
        ''' the properties around it were read once.
        ''' </summary>
        Public Shared ReadOnly nameret As Func(Of Object, String) = AddressOf Global.RaldeLia.ResourceText.GetText
        Public Shared ReadOnly Property pStrCanWiz As String = Global.RaldeLia.ResourceText.GetText("pStrCanWiz")
        Public Shared ReadOnly Property pStrErrex As String = Global.RaldeLia.ResourceText.GetText("pStrErrex")
        Public Shared ReadOnly Property pStrExit As String = Global.RaldeLia.ResourceText.GetText("pStrExit")
        Public Shared ReadOnly Property pStrHelpXT As String = Global.RaldeLia.ResourceText.GetText("pStrHelpXT")
        Public Shared ReadOnly Property pStrInfo As String = Global.RaldeLia.ResourceText.GetText("pStrInfo")
        Public Shared ReadOnly Property pStrNolayer As String = Global.RaldeLia.ResourceText.GetText("pStrNolayer")
        Public Shared ReadOnly Property pStrWiz As String = Global.RaldeLia.ResourceText.GetText("pStrWiz")
        ''' <summary>
        ''' cET_TextDelimeterDouble is the resource text under that key, not a fixed quote
        ''' character.
        ''' </summary>
        Public Shared ReadOnly Property cET_TextDelimeterDouble As String = Global.RaldeLia.ResourceText.GetText("cET_TextDelimeterDouble")
        Public Shared ReadOnly Property constOutputShp As String = Global.RaldeLia.ResourceText.GetText("constOutputShp")
        Public Shared ReadOnly Property constXFL As String = Global.RaldeLia.ResourceText.GetText("constXFL")
        Public Shared ReadOnly Property ET_GW_MacroNameATH As String = Global.RaldeLia.ResourceText.GetText("ET_GW_MacroNameATH")
        Public Shared ReadOnly Property ET_GW_MacroNameMoreField As String = Global.RaldeLia.ResourceText.GetText("ET_GW_MacroNameMoreField")
        Public Shared ReadOnly Property pStrErrlog As String = Global.RaldeLia.ResourceText.GetText("pStrErrlog")
        Public Shared ReadOnly Property pStrLogEnd As String = Global.RaldeLia.ResourceText.GetText("pStrLogEnd")
        Public Shared ReadOnly Property pStrNoinput As String = Global.RaldeLia.ResourceText.GetText("pStrNoinput")
        Public Shared ReadOnly Property pStrStart As String = Global.RaldeLia.ResourceText.GetText("pStrStart")
        Public Shared ReadOnly Property pStrVv As String = Global.RaldeLia.ResourceText.GetText("pStrVv")
        Public Shared ReadOnly Property SHP_FIELD_NAME As String = Global.RaldeLia.ResourceText.GetText("SHP_FIELD_NAME")
        Partial Public NotInheritable Class _ETBM
            Public Shared ReadOnly Property ET_GS_Add_ID_Field As String = Global.RaldeLia.ResourceText.GetText("ET_GS_Add_ID_Field")
            Public Shared ReadOnly Property ET_GS_Buffer_Distance As String = Global.RaldeLia.ResourceText.GetText("ET_GS_Buffer_Distance")
            Public Shared ReadOnly Property ET_GS_Build_ThiessenPolygons As String = Global.RaldeLia.ResourceText.GetText("ET_GS_Build_ThiessenPolygons")
            Public Shared ReadOnly Property ET_GS_BuildThiessen As String = Global.RaldeLia.ResourceText.GetText("ET_GS_BuildThiessen")
            Public Shared ReadOnly Property ET_GS_HelpFile As String = Global.RaldeLia.ResourceText.GetText("ET_GS_HelpFile")
            Public Shared ReadOnly Property ET_GS_ID_Field As String = Global.RaldeLia.ResourceText.GetText("ET_GS_ID_Field")
            Public Shared ReadOnly Property ET_GS_Layer As String = Global.RaldeLia.ResourceText.GetText("ET_GS_Layer")
            Public Shared ReadOnly Property ET_GS_MetaDataFile As String = Global.RaldeLia.ResourceText.GetText("ET_GS_MetaDataFile")
            Public Shared ReadOnly Property ET_GS_Output_Layer As String = Global.RaldeLia.ResourceText.GetText("ET_GS_Output_Layer")
            Public Shared ReadOnly Property ET_GS_Specify_Buffer_Distance As String = Global.RaldeLia.ResourceText.GetText("ET_GS_Specify_Buffer_Distance")
            Public Shared ReadOnly Property ET_RM_BuildThiessen As String = Global.RaldeLia.ResourceText.GetText("ET_RM_BuildThiessen")
            Public Shared ReadOnly Property ET_RM_Control As String = Global.RaldeLia.ResourceText.GetText("ET_RM_Control")
            Public Shared ReadOnly Property ET_RM_DeleteFirst As String = Global.RaldeLia.ResourceText.GetText("ET_RM_DeleteFirst")
            Public Shared ReadOnly Property ET_RM_NoDistance As String = Global.RaldeLia.ResourceText.GetText("ET_RM_NoDistance")
            Public Shared ReadOnly Property ET_RM_NoNegativ As String = Global.RaldeLia.ResourceText.GetText("ET_RM_NoNegativ")
            Public Shared ReadOnly Property ET_RM_SpecifyBuffer As String = Global.RaldeLia.ResourceText.GetText("ET_RM_SpecifyBuffer")
            Public Shared ReadOnly Property ET_RM_ThiessenReason As String = Global.RaldeLia.ResourceText.GetText("ET_RM_ThiessenReason")
            Public Shared ReadOnly Property ET_RM_Validate1 As String = Global.RaldeLia.ResourceText.GetText("ET_RM_Validate1")
            Public Shared ReadOnly Property ET_RM_Warning As String = Global.RaldeLia.ResourceText.GetText("ET_RM_Warning")
        End Class
        Partial Public NotInheritable Class Extension
            Partial Public NotInheritable Class Info
                ''' <summary>
                ''' Unlike LORBEVAN.ToolboxObj.Info.DirectoryPath, which asks My.Application for the
                ''' folder, this DirectoryPath is the text stored under the key "DirectoryPath".
                ''' Common.AppInfo.Install.Info and the two Info classes in the VelriVan namespace
                ''' read the same key, so all four hold the same text.
                ''' </summary>
                Public Shared ReadOnly Property DirectoryPath As String = Global.RaldeLia.ResourceText.GetText("DirectoryPath")
            End Class
        End Class
        Partial Public NotInheritable Class FixedStrings
            ''' <summary>
            ''' Each FixedStrings member is read once, when the class is initialized, and keeps that
            ''' text.
            ''' </summary>
            Public Shared ReadOnly Property MSG0015 As String = Global.RaldeLia.ResourceText.GetText("MSG0015")
            Public Shared ReadOnly Property MSG0024 As String = Global.RaldeLia.ResourceText.GetText("MSG0024")
            Public Shared ReadOnly Property MSG0026 As String = Global.RaldeLia.ResourceText.GetText("MSG0026")
            Public Shared ReadOnly Property MSG_SELECT_INPUT_LAYER As String = Global.RaldeLia.ResourceText.GetText("MSG_SELECT_INPUT_LAYER")
            Public Shared ReadOnly Property OK As String = Global.RaldeLia.ResourceText.GetText("OK")
            Public Shared ReadOnly Property TXT0048 As String = Global.RaldeLia.ResourceText.GetText("TXT0048")
            Public Shared ReadOnly Property TXT0257 As String = Global.RaldeLia.ResourceText.GetText("TXT0257")
            Public Shared ReadOnly Property TXT0543 As String = Global.RaldeLia.ResourceText.GetText("TXT0543")
            ''' <summary>
            ''' TXT_WIZARD_TITLE and the module's WIZARD_TITLE are different keys.
            ''' </summary>
            Public Shared ReadOnly Property TXT_WIZARD_TITLE As String = Global.RaldeLia.ResourceText.GetText("TXT_WIZARD_TITLE")
            Public Shared ReadOnly Property ADD_FIELDS_STATS As String = Global.RaldeLia.ResourceText.GetText("ADD_FIELDS_STATS")
            Public Shared ReadOnly Property FRMWRK_POLY_FEAT_LAYERS As String = Global.RaldeLia.ResourceText.GetText("FRMWRK_POLY_FEAT_LAYERS")
            Public Shared ReadOnly Property HELPFILE As String = Global.RaldeLia.ResourceText.GetText("HELPFILE")
            Public Shared ReadOnly Property MSG0019 As String = Global.RaldeLia.ResourceText.GetText("MSG0019")
            Public Shared ReadOnly Property MSG0183 As String = Global.RaldeLia.ResourceText.GetText("MSG0183")
            Public Shared ReadOnly Property TXT0548_AggregatePolygons As String = Global.RaldeLia.ResourceText.GetText("TXT0548_AggregatePolygons")
            Public Shared ReadOnly Property TXT0549 As String = Global.RaldeLia.ResourceText.GetText("TXT0549")
            Public Shared ReadOnly Property TXT_SAVE_OUTPUT_AS As String = Global.RaldeLia.ResourceText.GetText("TXT_SAVE_OUTPUT_AS")
        End Class
        Partial Public NotInheritable Class GPToolHelp
            ''' <summary>
            ''' GPToolHelp.SpatialJoin and GPToolNames.SpatialJoin both read the key "SpatialJoin",
            ''' so they return the same text.
            ''' </summary>
            Public Shared ReadOnly Property SpatialJoin As String = Global.RaldeLia.ResourceText.GetText("SpatialJoin")
        End Class
        Partial Public NotInheritable Class GPToolNames
            Public Shared ReadOnly Property SpatialJoin As String = Global.RaldeLia.ResourceText.GetText("SpatialJoin")
        End Class
        Partial Public NotInheritable Class LanguageFile
            ''' <summary>
            ''' LanguageFile.GetString reads no file; the key goes to the project's resources
            ''' through GetText.
            ''' </summary>
            Public Shared ReadOnly GetString As Func(Of Object, String) = AddressOf Global.RaldeLia.ResourceText.GetText
        End Class
        Partial Public NotInheritable Class Messages
            Public Shared ReadOnly Property Add_ET_Name_Distance As String = Global.RaldeLia.ResourceText.GetText("Add_ET_Name_Distance")
            Public Shared ReadOnly Property ExecuteFailed As String = Global.RaldeLia.ResourceText.GetText("ExecuteFailed")
            Public Shared ReadOnly Property ExistsOutput As String = Global.RaldeLia.ResourceText.GetText("ExistsOutput")
            Public Shared ReadOnly Property Join_Distance As String = Global.RaldeLia.ResourceText.GetText("Join_Distance")
            Public Shared ReadOnly Property Join_Features As String = Global.RaldeLia.ResourceText.GetText("Join_Features")
            ''' <summary>
            ''' Join_Operation reads the same key as MfaToolParameters.Join_Operation, so the two
            ''' are equal.
            ''' </summary>
            Public Shared ReadOnly Property Join_Operation As String = Global.RaldeLia.ResourceText.GetText("Join_Operation")
            Public Shared ReadOnly Property JoinError As String = Global.RaldeLia.ResourceText.GetText("JoinError")
            ''' <summary>
            ''' NeedgreaterThan0 is text only; no value is compared here.
            ''' </summary>
            Public Shared ReadOnly Property NeedgreaterThan0 As String = Global.RaldeLia.ResourceText.GetText("NeedgreaterThan0")
            Public Shared ReadOnly Property Output_Feature_Class As String = Global.RaldeLia.ResourceText.GetText("Output_Feature_Class")
            Public Shared ReadOnly Property Overwrite As String = Global.RaldeLia.ResourceText.GetText("Overwrite")
            Public Shared ReadOnly Property Spatial_Join As String = Global.RaldeLia.ResourceText.GetText("Spatial_Join")
            Public Shared ReadOnly Property SpatialRef As String = Global.RaldeLia.ResourceText.GetText("SpatialRef")
            Public Shared ReadOnly Property Target_Features As String = Global.RaldeLia.ResourceText.GetText("Target_Features")
            Public Shared ReadOnly Property ValidateFailed As String = Global.RaldeLia.ResourceText.GetText("ValidateFailed")
        End Class
        Partial Public NotInheritable Class MfaToolParameters
            ''' <summary>
            ''' MfaToolParameters reads its keys once, when the class is initialized, independently
            ''' of Messages.
            ''' </summary>
            Public Shared ReadOnly Property ADD_ET_JSD As String = Global.RaldeLia.ResourceText.GetText("ADD_ET_JSD")
            Public Shared ReadOnly Property InJoinFeatures As String = Global.RaldeLia.ResourceText.GetText("InJoinFeatures")
            Public Shared ReadOnly Property InTargetFeatures As String = Global.RaldeLia.ResourceText.GetText("InTargetFeatures")
            Public Shared ReadOnly Property Join_Operation As String = Global.RaldeLia.ResourceText.GetText("Join_Operation")
            Public Shared ReadOnly Property Out_Feature_Class As String = Global.RaldeLia.ResourceText.GetText("Out_Feature_Class")
            Public Shared ReadOnly Property SJ_Dist As String = Global.RaldeLia.ResourceText.GetText("SJ_Dist")
        End Class
        Partial Public NotInheritable Class Solution_Term
            ''' <summary>
            ''' The Solution_Term keys mix mc_ and mn_ prefixes, and each is matched as written.
            ''' </summary>
            Public Shared ReadOnly Property mc_GP_SI_Error As String = Global.RaldeLia.ResourceText.GetText("mc_GP_SI_Error")
            Public Shared ReadOnly Property mc_GP_SI_ExecuteError As String = Global.RaldeLia.ResourceText.GetText("mc_GP_SI_ExecuteError")
            Public Shared ReadOnly Property mc_GP_SI_ExecuteFailed As String = Global.RaldeLia.ResourceText.GetText("mc_GP_SI_ExecuteFailed")
            Public Shared ReadOnly Property mn_GP_Entity_Code As String = Global.RaldeLia.ResourceText.GetText("mn_GP_Entity_Code")
            Public Shared ReadOnly Property mn_GP_Entity_Name As String = Global.RaldeLia.ResourceText.GetText("mn_GP_Entity_Name")
            Public Shared ReadOnly Property mn_GP_FeatureClass_Code As String = Global.RaldeLia.ResourceText.GetText("mn_GP_FeatureClass_Code")
            Public Shared ReadOnly Property mn_GP_FeatureClass_Name As String = Global.RaldeLia.ResourceText.GetText("mn_GP_FeatureClass_Name")
            Public Shared ReadOnly Property mn_GP_HELPFILE As String = Global.RaldeLia.ResourceText.GetText("mn_GP_HELPFILE")
            Public Shared ReadOnly Property mn_GP_SI_CommandName As String = Global.RaldeLia.ResourceText.GetText("mn_GP_SI_CommandName")
            Public Shared ReadOnly Property mn_GP_SI_Metadata As String = Global.RaldeLia.ResourceText.GetText("mn_GP_SI_Metadata")
            Public Shared ReadOnly Property mn_GP_SI_Name As String = Global.RaldeLia.ResourceText.GetText("mn_GP_SI_Name")
            Public Shared ReadOnly Property mc_LayerPath As String = Global.RaldeLia.ResourceText.GetText("mc_LayerPath")
        End Class
    End Class
    Partial Public NotInheritable Class M_Common
        ''' <summary>
        ''' msgCancel reads the same key as StringLookups.msgCancel, so both return the same text.
        ''' </summary>
        Public Shared ReadOnly Property msgCancel As String = Global.RaldeLia.ResourceText.GetText("msgCancel")
        Public Shared ReadOnly Property msgCancelCaption As String = Global.RaldeLia.ResourceText.GetText("msgCancelCaption")
        Public Shared ReadOnly Property msgNoMXDInDirect As String = Global.RaldeLia.ResourceText.GetText("msgNoMXDInDirect")
        Public Shared ReadOnly Property msgNoMXDInDirectCaption As String = Global.RaldeLia.ResourceText.GetText("msgNoMXDInDirectCaption")
        Public Shared ReadOnly Property msgHelpParam As String = Global.RaldeLia.ResourceText.GetText("msgHelpParam")
    End Class
    Partial Public NotInheritable Class ModConstantesWeb_Batch
        ''' <summary>
        ''' ModConstantesWeb_Batch is partial with the class that holds gcsCAPA_ORIGEN among the
        ''' route wizards' names, so all of its texts form one class.
        ''' </summary>
        Public Shared ReadOnly Property gcsCANCEL_BUTTON_WIZARD_MESSAGE As String = Global.RaldeLia.ResourceText.GetText("gcsCANCEL_BUTTON_WIZARD_MESSAGE")
        Public Shared ReadOnly Property gcsCANCEL_BUTTON_WIZARD_TITLE As String = Global.RaldeLia.ResourceText.GetText("gcsCANCEL_BUTTON_WIZARD_TITLE")
        Public Shared ReadOnly Property gcsCOMPLETE As String = Global.RaldeLia.ResourceText.GetText("gcsCOMPLETE")
        Public Shared ReadOnly Property gcshelp_section As String = Global.RaldeLia.ResourceText.GetText("gcshelp_section")
        Public Shared ReadOnly Property gcsINITIAL_SPATIAL_REFERENCE_CANNOT_BE_CHANGED As String = Global.RaldeLia.ResourceText.GetText("gcsINITIAL_SPATIAL_REFERENCE_CANNOT_BE_CHANGED")
        Public Shared ReadOnly Property gcsMUST_SELECT_LAYER_ERROR_MESSAGE As String = Global.RaldeLia.ResourceText.GetText("gcsMUST_SELECT_LAYER_ERROR_MESSAGE")
        Public Shared ReadOnly Property gsERROR As String = Global.RaldeLia.ResourceText.GetText("gsERROR")
        Public Shared ReadOnly Property gclogfile As String = Global.RaldeLia.ResourceText.GetText("gclogfile")
        Public Shared ReadOnly Property gcsGENERAL_HELP_HOW_TO_USE_HELP As String = Global.RaldeLia.ResourceText.GetText("gcsGENERAL_HELP_HOW_TO_USE_HELP")
        ''' <summary>
        ''' The three measure-mode keys are independent texts; no mode is chosen here.
        ''' </summary>
        Public Shared ReadOnly Property gcsM_MEASURE_MODE_BYDISTANCE As String = Global.RaldeLia.ResourceText.GetText("gcsM_MEASURE_MODE_BYDISTANCE")
        Public Shared ReadOnly Property gcsM_MEASURE_MODE_BYFIELDS As String = Global.RaldeLia.ResourceText.GetText("gcsM_MEASURE_MODE_BYFIELDS")
        Public Shared ReadOnly Property gcsM_MEASURE_MODE_BYONEFIELD As String = Global.RaldeLia.ResourceText.GetText("gcsM_MEASURE_MODE_BYONEFIELD")
        Public Shared ReadOnly Property gcsNO_LOCAL_LAYERS_WITH_FEATURES As String = Global.RaldeLia.ResourceText.GetText("gcsNO_LOCAL_LAYERS_WITH_FEATURES")
        Public Shared ReadOnly Property gcsNO_VALID_LAYERS As String = Global.RaldeLia.ResourceText.GetText("gcsNO_VALID_LAYERS")
        ''' <summary>
        ''' Option0 to Option3 are four fixed keys. A caller with an index n can pass "gcsOption"
        ''' &amp; n &amp; "FORMNAME" to a Func lookup; with n = 2 that reads the same resource as
        ''' gcsOption2FORMNAME, but at the time of the call.
        ''' </summary>
        Public Shared ReadOnly Property gcsOption0FORMNAME As String = Global.RaldeLia.ResourceText.GetText("gcsOption0FORMNAME")
        Public Shared ReadOnly Property gcsOption1FORMNAME As String = Global.RaldeLia.ResourceText.GetText("gcsOption1FORMNAME")
        Public Shared ReadOnly Property gcsOption2FORMNAME As String = Global.RaldeLia.ResourceText.GetText("gcsOption2FORMNAME")
        Public Shared ReadOnly Property gcsOption3FORMNAME As String = Global.RaldeLia.ResourceText.GetText("gcsOption3FORMNAME")
        Public Shared ReadOnly Property gcsRESULT_LAYER_BROWSER_TITLE As String = Global.RaldeLia.ResourceText.GetText("gcsRESULT_LAYER_BROWSER_TITLE")
    End Class
    Partial Public NotInheritable Class modETGlobal
        ''' <summary>
        ''' modETGlobal here and the global ModETGlobals class are different names with different
        ''' keys.
        ''' </summary>
        Public Shared ReadOnly Property msgCap46 As String = Global.RaldeLia.ResourceText.GetText("msgCap46")
        Public Shared ReadOnly Property msgRes46 As String = Global.RaldeLia.ResourceText.GetText("msgRes46")
        Public Shared ReadOnly Property msgRes608 As String = Global.RaldeLia.ResourceText.GetText("msgRes608")
    End Class
    Partial Public NotInheritable Class Common
        Partial Public NotInheritable Class AppInfo
            Partial Public NotInheritable Class Install
                Partial Public NotInheritable Class Info
                    ''' <summary>
                    ''' Reads the key "DirectoryPath", the same as ET.Extension.Info.DirectoryPath,
                    ''' so both hold the same text.
                    ''' </summary>
                    Public Shared ReadOnly Property DirectoryPath As String = Global.RaldeLia.ResourceText.GetText("DirectoryPath")
                End Class
            End Class
        End Class
        Partial Public NotInheritable Class StringTable
            ''' <summary>
            ''' Common.StringTable has only GetText, while the global StringTable also has
            ''' GetString; both end in the same lookup.
            ''' </summary>
            Public Shared ReadOnly GetText As Func(Of Object, String) = AddressOf Global.RaldeLia.ResourceText.GetText
        End Class
    End Class
    Partial Public NotInheritable Class En
        ''' <summary>
        ''' En's R keys are looked up as whole names and are not indexes into a list.
        ''' </summary>
        Public Shared ReadOnly Property R214 As String = Global.RaldeLia.ResourceText.GetText("R214")
        Public Shared ReadOnly Property R3905 As String = Global.RaldeLia.ResourceText.GetText("R3905")
        Public Shared ReadOnly Property R3907 As String = Global.RaldeLia.ResourceText.GetText("R3907")
        Public Shared ReadOnly Property R3908 As String = Global.RaldeLia.ResourceText.GetText("R3908")
        Public Shared ReadOnly Property R3910 As String = Global.RaldeLia.ResourceText.GetText("R3910")
        Public Shared ReadOnly Property R3911 As String = Global.RaldeLia.ResourceText.GetText("R3911")
        Public Shared ReadOnly Property R3912 As String = Global.RaldeLia.ResourceText.GetText("R3912")
        Public Shared ReadOnly Property R3913 As String = Global.RaldeLia.ResourceText.GetText("R3913")
        Public Shared ReadOnly Property R3914 As String = Global.RaldeLia.ResourceText.GetText("R3914")
        Public Shared ReadOnly Property R3915 As String = Global.RaldeLia.ResourceText.GetText("R3915")
        Public Shared ReadOnly Property R3916 As String = Global.RaldeLia.ResourceText.GetText("R3916")
        Public Shared ReadOnly Property R3917 As String = Global.RaldeLia.ResourceText.GetText("R3917")
        Public Shared ReadOnly Property R3918 As String = Global.RaldeLia.ResourceText.GetText("R3918")
    End Class
    Partial Public NotInheritable Class PointOnPolyline
        Public Shared ReadOnly Property myPLSProjExtension As String = Global.RaldeLia.ResourceText.GetText("myPLSProjExtension")
    End Class
    Partial Public NotInheritable Class etCode
        ''' <summary>
        ''' etCode.LORBEVANPointGridOrg and etEnvironment.LORBEVANPointGridOrg read the same key, so
        ''' they are equal.
        ''' </summary>
        Public Shared ReadOnly Property LORBEVANPointGridOrg As String = Global.RaldeLia.ResourceText.GetText("LORBEVANPointGridOrg")
    End Class
    Partial Public NotInheritable Class etEnvironment
        Public Shared ReadOnly Property etASCII_GID As String = Global.RaldeLia.ResourceText.GetText("etASCII_GID")
        Public Shared ReadOnly Property etASCII_LINE As String = Global.RaldeLia.ResourceText.GetText("etASCII_LINE")
        Public Shared ReadOnly Property etASCII_POINT As String = Global.RaldeLia.ResourceText.GetText("etASCII_POINT")
        Public Shared ReadOnly Property etASCII_POLYGON As String = Global.RaldeLia.ResourceText.GetText("etASCII_POLYGON")
        Public Shared ReadOnly Property etASCII_SpatCoord As String = Global.RaldeLia.ResourceText.GetText("etASCII_SpatCoord")
        Public Shared ReadOnly Property etEnvID As String = Global.RaldeLia.ResourceText.GetText("etEnvID")
        Public Shared ReadOnly Property LORBEVANCreateRandomPointsFeatConstRefSpatReference As String = Global.RaldeLia.ResourceText.GetText("LORBEVANCreateRandomPointsFeatConstRefSpatReference")
        Public Shared ReadOnly Property LORBEVANCreateRandomPointsFeatConstRefSpatReferenceParam As String = Global.RaldeLia.ResourceText.GetText("LORBEVANCreateRandomPointsFeatConstRefSpatReferenceParam")
        Public Shared ReadOnly Property LORBEVANPointGridOrg As String = Global.RaldeLia.ResourceText.GetText("LORBEVANPointGridOrg")
        ''' <summary>
        ''' Each grid-origin setting comes as a pair, the plain key and the same key ending in
        ''' Param, and the two are separate resources.
        ''' </summary>
        Public Shared ReadOnly Property LORBEVANPointGridOriginCellHeight As String = Global.RaldeLia.ResourceText.GetText("LORBEVANPointGridOriginCellHeight")
        Public Shared ReadOnly Property LORBEVANPointGridOriginCellHeightParam As String = Global.RaldeLia.ResourceText.GetText("LORBEVANPointGridOriginCellHeightParam")
        Public Shared ReadOnly Property LORBEVANPointGridOriginCellWidth As String = Global.RaldeLia.ResourceText.GetText("LORBEVANPointGridOriginCellWidth")
        Public Shared ReadOnly Property LORBEVANPointGridOriginCellWidthParam As String = Global.RaldeLia.ResourceText.GetText("LORBEVANPointGridOriginCellWidthParam")
        Public Shared ReadOnly Property LORBEVANPointGridOriginNumCols As String = Global.RaldeLia.ResourceText.GetText("LORBEVANPointGridOriginNumCols")
        Public Shared ReadOnly Property LORBEVANPointGridOriginNumColsParam As String = Global.RaldeLia.ResourceText.GetText("LORBEVANPointGridOriginNumColsParam")
        Public Shared ReadOnly Property LORBEVANPointGridOriginNumRows As String = Global.RaldeLia.ResourceText.GetText("LORBEVANPointGridOriginNumRows")
        Public Shared ReadOnly Property LORBEVANPointGridOriginNumRowsParam As String = Global.RaldeLia.ResourceText.GetText("LORBEVANPointGridOriginNumRowsParam")
        Public Shared ReadOnly Property LORBEVANPointGridOriginPointType As String = Global.RaldeLia.ResourceText.GetText("LORBEVANPointGridOriginPointType")
        Public Shared ReadOnly Property LORBEVANPointGridOriginPointTypeParam As String = Global.RaldeLia.ResourceText.GetText("LORBEVANPointGridOriginPointTypeParam")
        Public Shared ReadOnly Property LORBEVANPointGridOriginTarget As String = Global.RaldeLia.ResourceText.GetText("LORBEVANPointGridOriginTarget")
        Public Shared ReadOnly Property LORBEVANPointGridOriginTargetFeat As String = Global.RaldeLia.ResourceText.GetText("LORBEVANPointGridOriginTargetFeat")
        Public Shared ReadOnly Property LORBEVANPointGridOriginXOrg As String = Global.RaldeLia.ResourceText.GetText("LORBEVANPointGridOriginXOrg")
        Public Shared ReadOnly Property LORBEVANPointGridOriginXOrgParam As String = Global.RaldeLia.ResourceText.GetText("LORBEVANPointGridOriginXOrgParam")
        Public Shared ReadOnly Property LORBEVANPointGridOriginYOrg As String = Global.RaldeLia.ResourceText.GetText("LORBEVANPointGridOriginYOrg")
        Public Shared ReadOnly Property LORBEVANPointGridOriginYOrgParam As String = Global.RaldeLia.ResourceText.GetText("LORBEVANPointGridOriginYOrgParam")
    End Class
    Partial Public NotInheritable Class etString
        ''' <summary>
        ''' The etString keys are texts; no check that writes, overwrites or validates anything is
        ''' done here.
        ''' </summary>
        Public Shared ReadOnly Property etCANNOT_WRITE As String = Global.RaldeLia.ResourceText.GetText("etCANNOT_WRITE")
        Public Shared ReadOnly Property etCHECK_TOOL_HELP As String = Global.RaldeLia.ResourceText.GetText("etCHECK_TOOL_HELP")
        Public Shared ReadOnly Property etNEGATIVE_NOT_ALLOWED As String = Global.RaldeLia.ResourceText.GetText("etNEGATIVE_NOT_ALLOWED")
        Public Shared ReadOnly Property etOVERWRITE As String = Global.RaldeLia.ResourceText.GetText("etOVERWRITE")
        Public Shared ReadOnly Property etPROGRAM_ERROR As String = Global.RaldeLia.ResourceText.GetText("etPROGRAM_ERROR")
        Public Shared ReadOnly Property etVALIDATE_ERROR As String = Global.RaldeLia.ResourceText.GetText("etVALIDATE_ERROR")
    End Class
    Partial Public NotInheritable Class modETStringLib
        ''' <summary>
        ''' LocalizeString_Localized has the same target as the module's member of that name.
        ''' </summary>
        Public Shared ReadOnly LocalizeString_Localized As Func(Of Object, String) = AddressOf Global.RaldeLia.ResourceText.GetText
    End Class
    Partial Public NotInheritable Class [Module]
        Partial Public NotInheritable Class [Module]
            ''' <summary>
            ''' The brackets let a class be named Module, which is a VB keyword. The inner class of
            ''' the same name is reached as [Module].[Module].GetSystemMessage.
            ''' </summary>
            Public Shared ReadOnly GetSystemMessage As Func(Of Object, String) = AddressOf Global.RaldeLia.ResourceText.GetText
        End Class
    End Class
    Partial Public NotInheritable Class ModWizard
        Public Shared ReadOnly pMsgStrings As Func(Of Object, String) = AddressOf Global.RaldeLia.ResourceText.GetText
    End Class
    Partial Public NotInheritable Class WConstants
        Public Shared ReadOnly Property EmptyVectorLayer As String = Global.RaldeLia.ResourceText.GetText("EmptyVectorLayer")
        Public Shared ReadOnly Property GetHelpHTML As String = Global.RaldeLia.ResourceText.GetText("GetHelpHTML")
        ''' <summary>
        ''' PolygonEdit is a Const equal to its own name and reads nothing, unlike the properties
        ''' around it.
        ''' </summary>
        Public Const PolygonEdit As String = "PolygonEdit"
        ''' <summary>
        ''' This property reads the key "VelriVan"; the VelriVan namespace below shares the name but
        ''' nothing else.
        ''' </summary>
        Public Shared ReadOnly Property VelriVan As String = Global.RaldeLia.ResourceText.GetText("VelriVan")
    End Class
    Partial Public NotInheritable Class Tools
        Partial Public NotInheritable Class Texts
            ''' <summary>
            ''' Tools.Texts.GetText is one more name for the same lookup.
            ''' </summary>
            Public Shared ReadOnly GetText As Func(Of Object, String) = AddressOf Global.RaldeLia.ResourceText.GetText
        End Class
    End Class
End Namespace
Namespace VelriVan
    Partial Public NotInheritable Class BaseUtil
        ''' <summary>
        ''' MyHelpstrings and MyMessagesStrings share one target, so a key gives the same text
        ''' through either.
        ''' </summary>
        Public Shared ReadOnly MyHelpstrings As Func(Of Object, String) = AddressOf Global.RaldeLia.ResourceText.GetText
        Public Shared ReadOnly MyMessagesStrings As Func(Of Object, String) = AddressOf Global.RaldeLia.ResourceText.GetText
    End Class
    Partial Public NotInheritable Class etgGlobals
        Partial Public NotInheritable Class gavADF
            Partial Public NotInheritable Class Info
                ''' <summary>
                ''' Reads the key "DirectoryPath", so it holds the same text as the other
                ''' Info.DirectoryPath properties that read it.
                ''' </summary>
                Public Shared ReadOnly Property DirectoryPath As String = Global.RaldeLia.ResourceText.GetText("DirectoryPath")
            End Class
        End Class
    End Class
    Partial Public NotInheritable Class etModuleEnvironment
        Partial Public NotInheritable Class gpETDirectory
            Partial Public NotInheritable Class Info
                Public Shared ReadOnly Property DirectoryPath As String = Global.RaldeLia.ResourceText.GetText("DirectoryPath")
            End Class
        End Class
    End Class
    Partial Public NotInheritable Class modCommandLine1
        ''' <summary>
        ''' msgERR001 exists only in this modCommandLine1; the other two keys match the global
        ''' modCommandLine1.
        ''' </summary>
        Public Shared ReadOnly Property msgERR001 As String = Global.RaldeLia.ResourceText.GetText("msgERR001")
        Public Shared ReadOnly Property scrNumberDef As String = Global.RaldeLia.ResourceText.GetText("scrNumberDef")
        Public Shared ReadOnly Property scrPointsOnPolylinesTitle As String = Global.RaldeLia.ResourceText.GetText("scrPointsOnPolylinesTitle")
    End Class
    Partial Public NotInheritable Class RefSysUtil
        ''' <summary>
        ''' MyStringsIDs takes one key and returns one String.
        ''' </summary>
        Public Shared ReadOnly MyStringsIDs As Func(Of Object, String) = AddressOf Global.RaldeLia.ResourceText.GetText
    End Class
End Namespace

' LORBEVANPerpendicularsToPolylines reads its texts from tables: a table's keys and GetString of a key.
Partial Public NotInheritable Class ET_Languages
    Public NotInheritable Class ETGPUI
        ''' <summary>
        ''' UIDisplayNames is a Const equal to its own name; it serves as a table name passed to
        ''' LORBEVAN.GetString.
        ''' </summary>
        Public Const UIDisplayNames As String = "UIDisplayNames"
    End Class

    ''' <summary>
    ''' ETGFL is left inheritable because the nested ET_Languages.ET_Languages.ETGFL derives from
    ''' it, so marking it NotInheritable would stop that declaration from compiling.
    ''' </summary>
    Public Class ETGFL
        ''' <summary>
        ''' Each Etgfl Const equals its own name, so passing one to a lookup reads the resource of
        ''' that exact name.
        ''' </summary>
        Public Const Etgfl_04 As String = "Etgfl_04", Etgfl_05 As String = "Etgfl_05", Etgfl_06 As String = "Etgfl_06", Etgfl_07 As String = "Etgfl_07"
        Public Const Etgfl_08 As String = "Etgfl_08", Etgfl_09 As String = "Etgfl_09", Etgfl_10 As String = "Etgfl_10", Etgfl_11 As String = "Etgfl_11"
        ''' <summary>
        ''' ETGFL.GetString(Etgfl_04) looks up "Etgfl_04" with no table prefix, unlike
        ''' LORBEVAN.GetString below.
        ''' </summary>
        Public Shared ReadOnly GetString As Func(Of Object, String) = AddressOf Global.RaldeLia.ResourceText.GetText
    End Class

    Public NotInheritable Class ETGPC
        ''' <summary>
        ''' Etgpc_11 is a Const equal to its own name.
        ''' </summary>
        Public Const Etgpc_11 As String = "Etgpc_11"
        Public Shared ReadOnly GetString As Func(Of Object, String) = AddressOf Global.RaldeLia.ResourceText.GetText
    End Class

    Public NotInheritable Class LORBEVAN
        ''' <summary>
        ''' Joins the table and the key with a dot to form one resource key. For example,
        ''' GetString(ETGPUI.UIDisplayNames, ETGFL.Etgfl_04) looks up "UIDisplayNames.Etgfl_04". A
        ''' Nothing table concatenates as an empty string, which gives ".Etgfl_04".
        ''' </summary>
        Public Shared ReadOnly GetString As Func(Of Object, Object, String) = Function(table, key) Global.RaldeLia.ResourceText.GetText(table & "." & key)
    End Class

    ' The file also reaches ETGFL as ET_Languages.ET_Languages.ETGFL.
    Public NotInheritable Class ET_Languages
        ''' <summary>
        ''' The derived class adds nothing: the Consts and GetString it exposes are ETGFL's own
        ''' shared members reached through the derived name, so
        ''' ET_Languages.ET_Languages.ETGFL.Etgfl_05 is "Etgfl_05".
        ''' </summary>
        Public NotInheritable Class ETGFL : Inherits Global.ET_Languages.ETGFL : End Class
    End Class
End Class

' LORBEVANSplitByLocation reads its texts by group, tool and item: the key is the tool and the item.
Partial Public NotInheritable Class ET_ArcInfo
    ''' <summary>
    ''' The group argument is ignored and only the tool and item form the key. For example,
    ''' GetNames("A", "Split", "Title") looks up "Split.Title", and any other group with the same
    ''' tool and item gives the same text.
    ''' </summary>
    Public Shared ReadOnly GetNames As Func(Of Object, Object, Object, String) = Function(group, tool, item) Global.RaldeLia.ResourceText.GetText(tool & "." & item)
End Class

Namespace RaldeLia
    ' Two files read their texts under names that another file's container takes in the namespace
    ' (LocalizeString.GetString, ET_Lang.Instance): these live in their own class's scope.
    Partial Class SnapPolylineWizard
        ''' <summary>
        ''' Inside SnapPolylineWizard, a bare LogFile names this String. It wins over a module
        ''' member of the same name, such as RouteTextWizardNames.LogFile, because the class's own
        ''' members are searched before modules.
        ''' </summary>
        Private Shared ReadOnly Property LogFile As String = Global.RaldeLia.ResourceText.GetText("LogFile")
    End Class

    Partial Class InterpolateContoursWizard
        ''' <summary>
        ''' Inside InterpolateContoursWizard this private field hides the global LocalizeString
        ''' class, so LocalizeString(key) calls the delegate.
        ''' </summary>
        Private Shared ReadOnly LocalizeString As Func(Of Object, String) = AddressOf Global.RaldeLia.ResourceText.GetText
    End Class

    Partial Class LORBEVANVectorGridExtents
        ''' <summary>
        ''' VB names ignore case, so within LORBEVANVectorGridExtents, ET_LANG hides the global
        ''' ET_Lang class, and ET_LANG(key) calls this delegate.
        ''' </summary>
        Private Shared ReadOnly ET_LANG As Func(Of Object, String) = AddressOf Global.RaldeLia.ResourceText.GetText
    End Class
End Namespace
