' Defines a geoprocessing tool that takes two feature layers, an output feature class, a number, a
' three-way text choice and two optional flags, and passes them to myFunctiontool.SnapPolylines.
' ParameterInfo fixes the parameter order, and both Validate and Execute read values by those
' positions (0 to 6), so the three must change together. Validate caches the schema in
' m_paramarray, checks each entered value and writes the output schema back into the output
' parameter. Execute replaces m_paramarray with the runtime values, unpacks each one in order,
' handles an existing output, calls SnapPolylines, and clears m_paramarray in Finally. m_value is
' scratch state that is overwritten at every step of both methods.
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing

Namespace RaldeLia
Public Class LORBEVANSnapPolylines
	Implements ESRI.ArcGIS.Geoprocessing.IGPFunction

	''' <summary>
	''' Holds the unpacked value of whichever parameter is currently being handled; each step in
	''' Validate and Execute overwrites it, so it carries no meaning between calls.
	''' </summary>
	Private m_value As ESRI.ArcGIS.Geodatabase.IGPValue
	''' <summary>
	''' Parameter schema in Validate, runtime values during Execute, and Nothing after Execute
	''' finishes, which makes the next Validate rebuild it from ParameterInfo.
	''' </summary>
	Private m_paramarray As ESRI.ArcGIS.esriSystem.IArray
	''' <summary>
	''' One utilities object per tool instance, used to unpack, decode, test, delete and pack
	''' values.
	''' </summary>
	Private m_gputils As ESRI.ArcGIS.Geoprocessing.GPUtilities = New ESRI.ArcGIS.Geoprocessing.GPUtilitiesClass
	''' <summary>
	''' Set by IsLicensed and created again by Execute, so Execute does not depend on IsLicensed
	''' having run first.
	''' </summary>
	Private myFunctiontool As etgw_100_92.ETGW_Core
#Region "IGPFunction Implementations"
	Private ReadOnly Property DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
		Get
			Return ET_ArcMapMod.en_us_nf(23079)
		End Get
	End Property
	Private ReadOnly Property FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
		Get
			Return CType(ET_Functions.ET_FactoryMod.GetFunctionFactoryNameObject(59), ESRI.ArcGIS.esriSystem.IName)
		End Get
	End Property
	Private ReadOnly Property HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
		Get
			Return 5000
		End Get
	End Property
	Private ReadOnly Property HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
		Get
			Return My.Application.Info.DirectoryPath & ET_ArcMapMod.en_us_nf(46447)
		End Get
	End Property
	Private ReadOnly Property MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
		Get
			Return ET_ArcMapMod.en_us_nf(104613)
		End Get
	End Property
	Private ReadOnly Property Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
		Get
			Return ET_ArcMapMod.en_us_nf(3956)
		End Get
	End Property
	Private ReadOnly Property DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
		Get
			Return Nothing
		End Get
	End Property
	Private Function GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
		Return Nothing 'No renderer
	End Function
	''' <summary>
	''' Replaces myFunctiontool with a fresh core object and reports the tool licensed only when
	''' ET_Torbi(552988) returns exactly 101; any other return value makes this False.
	''' </summary>
	Private Function IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
		myFunctiontool = New etgw_100_92.ETGW_CoreClass
		If myFunctiontool.ET_Torbi(552988) <> 101 Then Return False
		Return True
	End Function
	''' <summary>
	''' Builds a new array on every read, with seven parameters in a fixed order that Validate and
	''' Execute index into. Any exception while building it returns Nothing instead of a partial
	''' list.
	''' </summary>
	Private ReadOnly Property ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
		Get
			Try
				Dim [paramArray] As ESRI.ArcGIS.esriSystem.IArray = New ESRI.ArcGIS.esriSystem.ArrayClass
				Dim pParameter As ESRI.ArcGIS.Geoprocessing.IGPParameterEdit
				Dim pFCDomain As ESRI.ArcGIS.Geoprocessing.IGPFeatureClassDomain
				pParameter = New ESRI.ArcGIS.Geoprocessing.GPParameterClass
				' The domain limits the first layer to polyline geometry; the second layer gets no
				' domain, so any feature layer is accepted there.
				pFCDomain = New ESRI.ArcGIS.Geoprocessing.GPFeatureClassDomainClass
				With pFCDomain
					.AddType(esriGeometryType.esriGeometryPolyline)
				End With
				With pParameter
					.DataType = New ESRI.ArcGIS.Geoprocessing.GPFeatureLayerTypeClass
					.Domain = pFCDomain
					.Value = New ESRI.ArcGIS.Geoprocessing.GPFeatureLayerClass
					.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
					.DisplayName = ET_ArcMapMod.en_us_nf(67215)
					.Name = ET_ArcMapMod.en_us_nf(67242)
					.Enabled = True
					.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeRequired
					[paramArray].Add(pParameter)
				End With
				pParameter = New ESRI.ArcGIS.Geoprocessing.GPParameterClass
				With pParameter
					.DataType = New ESRI.ArcGIS.Geoprocessing.GPFeatureLayerTypeClass
					.Value = New ESRI.ArcGIS.Geoprocessing.GPFeatureLayerClass
					.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
					.DisplayName = ET_ArcMapMod.en_us_nf(81269)
					.Enabled = True
					.Name = ET_ArcMapMod.en_us_nf(81304)
					.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeRequired
					[paramArray].Add(pParameter)
				End With
				pParameter = New ESRI.ArcGIS.Geoprocessing.GPParameterClass
				With pParameter
					.DataType = New ESRI.ArcGIS.Geodatabase.DEFeatureClassTypeClass
					.Value = New ESRI.ArcGIS.Geodatabase.DEFeatureClassClass
					.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionOutput
					.DisplayName = ET_ArcMapMod.en_us_nf(67611)
					.Name = ET_ArcMapMod.en_us_nf(67652)
					.Enabled = True
					.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeRequired
					[paramArray].Add(pParameter)
				End With
				pParameter = New ESRI.ArcGIS.Geoprocessing.GPParameterClass
				With pParameter
					.DataType = New ESRI.ArcGIS.Geoprocessing.GPDoubleTypeClass
					.Value = New ESRI.ArcGIS.Geoprocessing.GPDoubleClass
					.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
					.DisplayName = ET_ArcMapMod.en_us_nf(96329)
					.Enabled = True
					.Name = ET_ArcMapMod.en_us_nf(96358)
					.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeRequired
					[paramArray].Add(pParameter)
				End With
				pParameter = New ESRI.ArcGIS.Geoprocessing.GPParameterClass
				With pParameter
					.DataType = New ESRI.ArcGIS.Geoprocessing.GPStringTypeClass
					.Value = New ESRI.ArcGIS.Geoprocessing.GPStringClass
					.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
					.DisplayName = ET_ArcMapMod.en_us_nf(104658)
					.Enabled = True
					.Name = ET_ArcMapMod.en_us_nf(104677)
					.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeRequired
					' Each code is added with its value equal to its name, so the text Execute
					' passes on as myDeleteOption is one of these three strings.
					Dim myCV As ESRI.ArcGIS.Geodatabase.IGPCodedValueDomain = New ESRI.ArcGIS.Geoprocessing.GPCodedValueDomainClass
					myCV.AddStringCode(ET_ArcMapMod.en_us_nf(72446), ET_ArcMapMod.en_us_nf(72446))
					myCV.AddStringCode(ET_ArcMapMod.en_us_nf(71693), ET_ArcMapMod.en_us_nf(71693))
					myCV.AddStringCode(ET_ArcMapMod.en_us_nf(104696), ET_ArcMapMod.en_us_nf(104696))
					.Domain = (TryCast(myCV, ESRI.ArcGIS.Geodatabase.IGPDomain))
					[paramArray].Add(pParameter)
				End With
				pParameter = New ESRI.ArcGIS.Geoprocessing.GPParameterClass
				With pParameter
					.DataType = New ESRI.ArcGIS.Geoprocessing.GPBooleanTypeClass
					.Value = New ESRI.ArcGIS.Geoprocessing.GPBooleanClass
					.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
					.DisplayName = ET_ArcMapMod.en_us_nf(96387)
					.Enabled = True
					.Name = ET_ArcMapMod.en_us_nf(96420)
					' Only the last two boolean parameters are optional; the first five are
					' required.
					.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeOptional
					[paramArray].Add(pParameter)
				End With
				pParameter = New ESRI.ArcGIS.Geoprocessing.GPParameterClass
				With pParameter
					.DataType = New ESRI.ArcGIS.Geoprocessing.GPBooleanTypeClass
					.Value = New ESRI.ArcGIS.Geoprocessing.GPBooleanClass
					.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
					.DisplayName = ET_ArcMapMod.en_us_nf(96447)
					.Enabled = True
					.Name = ET_ArcMapMod.en_us_nf(96478)
					.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeOptional
					[paramArray].Add(pParameter)
				End With
				Return [paramArray]
			Catch
				Return Nothing
			End Try
		End Get
	End Property

	''' <summary>
	''' Starts from the framework's own checks, which return one message per parameter, then
	''' replaces individual messages by parameter index with tool-specific errors. Parameters are
	''' visited in index order, and the check for index 1 relies on the feature class decoded at
	''' index 0 earlier in the same loop.
	''' </summary>
	Private Function Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate
		Dim myFClass As ESRI.ArcGIS.Geodatabase.IFeatureClass = Nothing
		Dim pFClass As ESRI.ArcGIS.Geodatabase.IFeatureClass = Nothing
		' Create the GP messages object
		Dim pMessages As ESRI.ArcGIS.Geodatabase.IGPMessages = New ESRI.ArcGIS.Geodatabase.GPMessagesClass
		' Validate the parameters
		Try
			If m_paramarray Is Nothing Then m_paramarray = Me.ParameterInfo
			' The returned messages line up with parameter positions, which is why ReplaceError
			' and GetMessage below use the loop index.
			pMessages = m_gputils.InternalValidate(m_paramarray, paramvalues, updateValues, True, envMgr)
			For i As Integer = 0 To m_paramarray.Count - 1
				Dim myparameter As ESRI.ArcGIS.Geoprocessing.IGPParameter = CType(m_paramarray.Element(i), ESRI.ArcGIS.Geoprocessing.IGPParameter)
				Dim pInputParameter As ESRI.ArcGIS.Geoprocessing.IGPParameter = CType(paramvalues.Element(i), ESRI.ArcGIS.Geoprocessing.IGPParameter)
				m_value = m_gputils.UnpackGPValue(pInputParameter)
				Dim pParamMsg As ESRI.ArcGIS.Geodatabase.IGPMessage = pMessages.GetMessage(i)
				' Empty values are skipped entirely, so the checks below only run once the user
				' has supplied something.
				If m_value.IsEmpty = False Then
					If i = 0 Then
						If m_gputils.Exists(m_value) Then
							Dim Line_Layer As String = m_value.GetAsText
							' When the layer text contains the marker string from en_us_nf(41678),
							' it is passed through CleanUpLayer and written back before decoding.
							If Line_Layer.Contains(ET_ArcMapMod.en_us_nf(41678)) = True Then
								Line_Layer = ET_Functions.ET_GeneralMod.CleanUpLayer(Line_Layer)
								m_value.SetAsText(Line_Layer)
							End If
							Dim cQf As ESRI.ArcGIS.Geodatabase.IQueryFilter = Nothing
							' Fills myFClass, which the index 1 branch needs to compare spatial
							' references; the query filter is not used.
							m_gputils.DecodeFeatureLayer(m_value, myFClass, cQf)
						End If
					ElseIf i = 1 Then
						If m_gputils.Exists(m_value) Then
							Dim Line_Layer As String = m_value.GetAsText
							If Line_Layer.Contains(ET_ArcMapMod.en_us_nf(41678)) = True Then
								Line_Layer = ET_Functions.ET_GeneralMod.CleanUpLayer(Line_Layer)
								Dim myMsg As ESRI.ArcGIS.Geodatabase.IGPMessage = m_value.SetAsText(Line_Layer)
							End If
							Dim cQf As ESRI.ArcGIS.Geodatabase.IQueryFilter = Nothing
							m_gputils.DecodeFeatureLayer(m_value, pFClass, cQf)
							' The comparison only runs when the first layer decoded; a mismatch
							' replaces this parameter's message with an error of code 2.
							If Not myFClass Is Nothing Then
								Dim myGds As ESRI.ArcGIS.Geodatabase.IGeoDataset = CType(myFClass, ESRI.ArcGIS.Geodatabase.IGeoDataset)
								Dim myInSR As ESRI.ArcGIS.Geometry.ISpatialReference = myGds.SpatialReference
								myGds = CType(pFClass, ESRI.ArcGIS.Geodatabase.IGeoDataset)
								Dim myOutSR As ESRI.ArcGIS.Geometry.ISpatialReference = myGds.SpatialReference
								If ET_Functions.ET_SpatRefMod.CompareSpatialReferences(myInSR, myOutSR) = False Then
									pMessages.ReplaceError(i, 2, ET_ArcMapMod.en_us_nf(79791))
								End If
							End If
						End If
					ElseIf i = 2 Then
						' Strips the marker and the variable name from the output text. The
						' remainder selects which extra field helper shapes the output schema.
						Dim OutputFeatureClassname As String = m_value.GetAsText
						If OutputFeatureClassname.Contains(ET_ArcMapMod.en_us_nf(41678)) = True Then OutputFeatureClassname = ET_Functions.ET_GeneralMod.CleanUpLayer(OutputFeatureClassname)
						Dim ParamAfterVariable As String = ET_Functions.ET_GeneralMod.RemoveVariableNameFromString(OutputFeatureClassname)
						If ParamAfterVariable <> String.Empty Then
							Dim infparam As ESRI.ArcGIS.Geoprocessing.IGPParameter = CType(paramvalues.Element(0), ESRI.ArcGIS.Geoprocessing.IGPParameter)
							Dim pInputDataset As ESRI.ArcGIS.Geodatabase.IGPValue = m_gputils.UnpackGPValue(infparam)
							Dim pInputDET As ESRI.ArcGIS.Geodatabase.IDETable = m_gputils.DecodeDETable(pInputDataset)
							' If the first input does not decode as a data-element table, the loop
							' ends here and parameters 3 to 6 are not checked.
							If pInputDET Is Nothing Then Exit For
							Dim pInputDEFC As ESRI.ArcGIS.Geodatabase.IDEFeatureClass = CType(pInputDET, ESRI.ArcGIS.Geodatabase.IDEFeatureClass)
							Dim pFields As ESRI.ArcGIS.Geodatabase.IFieldsEdit = CType(pInputDET.Fields, ESRI.ArcGIS.Geodatabase.IFieldsEdit)
							Dim pClone As ESRI.ArcGIS.esriSystem.IClone = CType(pFields, ESRI.ArcGIS.esriSystem.IClone)
							' The input fields are cloned so that adding fields below changes only
							' the output schema, not the input's.
							Dim pNewFields As ESRI.ArcGIS.Geodatabase.IFieldsEdit = CType(pClone.Clone, ESRI.ArcGIS.Geodatabase.IFieldsEdit)
							Dim pOutFields As ESRI.ArcGIS.Geodatabase.IFields = Nothing
							Select Case ParamAfterVariable
								Case ET_ArcMapMod.en_us_nf(41110)
									pOutFields = ET_Functions.ET_GeneralMod.CreateMapGridField(CType(pNewFields, ESRI.ArcGIS.Geodatabase.IFields))
								Case ET_ArcMapMod.en_us_nf(41129)
									pOutFields = ET_Functions.ET_GeneralMod.CreateRelateField(CType(pNewFields, ESRI.ArcGIS.Geodatabase.IFields))
								' Any other remainder puts an error on the output parameter, but
								' the schema is still built from the cloned fields.
								Case Else
									pMessages.ReplaceError(2, 2, myparameter.DisplayName & ET_ArcMapMod.en_us_nf(68409))
							End Select
							If Not pOutFields Is Nothing Then pNewFields = CType(pOutFields, ESRI.ArcGIS.Geodatabase.IFieldsEdit)
							' FindField returns -1 when the name is absent, so the integer field
							' named by en_us_nf(69028) is added at most once.
							Dim findfld As Long = pNewFields.FindField(ET_ArcMapMod.en_us_nf(69028))
							If findfld = -1 Then
								Dim pNewField3 As ESRI.ArcGIS.Geodatabase.IFieldEdit = New ESRI.ArcGIS.Geodatabase.FieldClass
								pNewField3.Name = ET_ArcMapMod.en_us_nf(69028)
								pNewField3.Type = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeInteger
								pNewFields.AddField(pNewField3)
							End If
							' A clone of the output value gets the input's shape type and the new
							' fields, then is packed back into the parameter, so the output schema
							' is known before the tool runs.
							pClone = CType(m_value, ESRI.ArcGIS.esriSystem.IClone)
							Dim pOutValue As ESRI.ArcGIS.Geodatabase.IGPValue = CType(pClone.Clone, ESRI.ArcGIS.Geodatabase.IGPValue)
							Dim dEPolyline As ESRI.ArcGIS.Geodatabase.IDEFeatureClass = CType(pOutValue, ESRI.ArcGIS.Geodatabase.IDEFeatureClass)
							dEPolyline.ShapeType = pInputDEFC.ShapeType
							Dim pOutTable As ESRI.ArcGIS.Geodatabase.IDETable = CType(dEPolyline, ESRI.ArcGIS.Geodatabase.IDETable)
							pOutTable.Fields = CType(pNewFields, ESRI.ArcGIS.Geodatabase.IFields)
							pOutValue = CType(pOutTable, ESRI.ArcGIS.Geodatabase.IGPValue)
							m_gputils.PackGPValue(pOutValue, pInputParameter)
						End If
					ElseIf i = 3 Then
						' CDbl throws on text that is not numeric, which lands in the Catch below.
						' Otherwise 0.0 passes and a value such as -0.5 gets an error on this
						' parameter.
						Dim myResolution As Double = CDbl(m_value.GetAsText)
						If myResolution < 0.0 Then
							pMessages.ReplaceError(i, 2, myparameter.DisplayName & ET_ArcMapMod.en_us_nf(72892))
						End If
					ElseIf i = 4 Then
					ElseIf i = 5 Then
					ElseIf i = 6 Then
					End If
				End If
			Next i
			Return pMessages
		Catch
			pMessages.AddError(2, ET_ArcMapMod.en_us_nf(67432) & Err.Description & ET_ArcMapMod.en_us_nf(67439))
			Return pMessages
		End Try
	End Function
	''' <summary>
	''' Reads the seven values in ParameterInfo order, prepares the output location, then makes a
	''' single SnapPolylines call. A Nothing result or any exception is reported as an error;
	''' success adds no message.
	''' </summary>
	Private Sub Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute
		Dim pFClass As ESRI.ArcGIS.Geodatabase.IFeatureClass = Nothing,
		myFClassB As ESRI.ArcGIS.Geodatabase.IFeatureClass = Nothing,
		myFClass As ESRI.ArcGIS.Geodatabase.IFeatureClass = Nothing,
		myParameter As ESRI.ArcGIS.Geoprocessing.IGPParameter,
		myGPBoolean As ESRI.ArcGIS.Geoprocessing.IGPBoolean,
		myResolution As Double,
		myOutputFC,
		myTest,
		myDeleteOption As String,
		myJunctions,
		myReuseVertices As Boolean
		Try
			myFunctiontool = New etgw_100_92.ETGW_CoreClass
			' The runtime values replace the cached schema for this run; Finally sets the field
			' back to Nothing whatever the outcome.
			m_paramarray = paramvalues

			myParameter = CType(m_paramarray.Element(0), ESRI.ArcGIS.Geoprocessing.IGPParameter)
			m_value = myParameter.Value
			' Values supplied through model variables are unpacked first so that decoding sees the
			' underlying layer value.
			If TypeOf m_value Is ESRI.ArcGIS.Geodatabase.IGPVariable Then m_value = m_gputils.UnpackGPValue(m_value)
			Dim pQF As ESRI.ArcGIS.Geodatabase.IQueryFilter = Nothing
			' Only the decoded feature class is passed on; the query filter returned with it is
			' discarded.
			m_gputils.DecodeFeatureLayer(m_value, pFClass, pQF)

			myParameter = CType(m_paramarray.Element(1), ESRI.ArcGIS.Geoprocessing.IGPParameter)
			m_value = myParameter.Value
			If TypeOf m_value Is ESRI.ArcGIS.Geodatabase.IGPVariable Then m_value = m_gputils.UnpackGPValue(m_value)
			pQF = Nothing
			m_gputils.DecodeFeatureLayer(m_value, myFClassB, pQF)

			myParameter = CType(m_paramarray.Element(2), ESRI.ArcGIS.Geoprocessing.IGPParameter)
			m_value = myParameter.Value
			If TypeOf m_value Is ESRI.ArcGIS.Geodatabase.IGPVariable Then m_value = m_gputils.UnpackGPValue(m_value)
			myOutputFC = m_value.GetAsText
			Dim pGPEnv As ESRI.ArcGIS.Geoprocessing.IGeoProcessorSettings = CType(envMgr, ESRI.ArcGIS.Geoprocessing.IGeoProcessorSettings)
			' An existing output is deleted, with a warning, only when the environment allows
			' overwriting. Otherwise an error is added and the method returns before any
			' processing.
			If m_gputils.Exists(m_value) Then
				If pGPEnv.OverwriteOutput = True Then
					message.AddWarning(myOutputFC & ET_ArcMapMod.en_us_nf(68571))
					m_gputils.Delete(m_value)
				Else
					message.AddError(2, myOutputFC & ET_ArcMapMod.en_us_nf(68634))
					Exit Sub
				End If
			End If

			myParameter = CType(m_paramarray.Element(3), ESRI.ArcGIS.Geoprocessing.IGPParameter)
			m_value = myParameter.Value
			If TypeOf m_value Is ESRI.ArcGIS.Geodatabase.IGPVariable Then m_value = m_gputils.UnpackGPValue(m_value)
			' Uses the same text-to-double conversion as Validate; non-numeric text throws and is
			' reported by the Catch.
			myResolution = CDbl(m_value.GetAsText)

			myParameter = CType(m_paramarray.Element(4), ESRI.ArcGIS.Geoprocessing.IGPParameter)
			m_value = myParameter.Value
			If TypeOf m_value Is ESRI.ArcGIS.Geodatabase.IGPVariable Then m_value = m_gputils.UnpackGPValue(m_value)
			myDeleteOption = m_value.GetAsText

			myParameter = CType(m_paramarray.Element(5), ESRI.ArcGIS.Geoprocessing.IGPParameter)
			m_value = myParameter.Value
			If TypeOf m_value Is ESRI.ArcGIS.Geodatabase.IGPVariable Then m_value = m_gputils.UnpackGPValue(m_value)
			' Both optional booleans are read through IGPBoolean, so their values must be boolean
			' GP values.
			myGPBoolean = CType(m_value, ESRI.ArcGIS.Geoprocessing.IGPBoolean)
			myJunctions = myGPBoolean.Value

			myParameter = CType(m_paramarray.Element(6), ESRI.ArcGIS.Geoprocessing.IGPParameter)
			m_value = myParameter.Value
			If TypeOf m_value Is ESRI.ArcGIS.Geodatabase.IGPVariable Then m_value = m_gputils.UnpackGPValue(m_value)
			myGPBoolean = CType(m_value, ESRI.ArcGIS.Geoprocessing.IGPBoolean)
			myReuseVertices = myGPBoolean.Value

			' Starts empty; whatever text it holds after the call is appended to the failure
			' message.
			myTest = String.Empty

			' Argument order is input layer, second layer, output name, the number, the two flags,
			' then the chosen option text and myTest.
			myFClass = myFunctiontool.SnapPolylines(pFClass, myFClassB, myOutputFC, myResolution, _
					myJunctions, myReuseVertices, myDeleteOption, myTest)

			' A Nothing result is the only failure signal checked here; it produces one error and
			' ends the run.
			If myFClass Is Nothing Then
				message.AddError(2, ET_ArcMapMod.en_us_nf(94161) & myTest)
				Exit Sub
			End If
		Catch
			' Any exception, including failed casts or conversions above, becomes a single error
			' carrying Err.Description.
			message.AddError(2, ET_ArcMapMod.en_us_nf(94252) & Err.Description)
		Finally
			m_paramarray = Nothing
		End Try
	End Sub
#End Region
End Class
End Namespace
