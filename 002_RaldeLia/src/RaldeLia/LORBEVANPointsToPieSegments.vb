' Registers a geoprocessing tool that turns a point layer into a polygon output feature class
' through ETGWCore.PointsToPieSegments. ParameterInfo defines seven parameters: an input point
' layer, an output feature class, three field choices tied to the input layer, and two coded
' string choices. Validate checks values against those definitions and gives the output a polygon
' schema built from the input layer's fields. Execute reads the same seven values by position,
' deals with an existing output, and passes everything on as text. Validate and Execute both
' address parameters by index 0 to 6, so the order in ParameterInfo must stay the same in all
' three.
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.Geometry
Imports etgw_100_92
Namespace RaldeLia
Public Class LORBEVANPointsToPieSegments
	Implements ESRI.ArcGIS.Geoprocessing.IGPFunction
	''' <summary>
	''' Scratch holder for the value most recently unpacked; Validate and Execute overwrite it for
	''' every parameter they read, so it only ever reflects the last read.
	''' </summary>
	Private pValue As IGPValue
	''' <summary>
	''' Cache of the parameter definitions from ParameterInfo, filled on the first Validate so later
	''' validations reuse it; Execute declares a local of the same name, which hides this field
	''' there.
	''' </summary>
	Private inputiArray As IArray
	Private gpUtilities As GPUtilities
	''' <summary>
	''' Created afresh in IsLicensed and in Execute; no call reuses an instance made by an earlier
	''' one.
	''' </summary>
	Private ETGWCore As ETGW_Core

	Public Sub New()
		' One helper per tool instance, used for unpacking and packing values, existence checks
		' and deleting an existing output.
		gpUtilities = New GPUtilities
	End Sub

#Region "IGPFunction Members"

	Public ReadOnly Property DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
		Get
			Return ETTranslate(90641)
		End Get
	End Property
	Public ReadOnly Property FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
		Get
			Return ETName(101)
		End Get
	End Property
	Public ReadOnly Property HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
		Get
			Return 6320
		End Get
	End Property
	Public ReadOnly Property HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
		Get
			' The help path is a plain concatenation of the application directory and the
			' translated text, so any path separator has to come from the translated part.
			Return My.Application.Info.DirectoryPath & ETTranslate(46447)
		End Get
	End Property

	Public ReadOnly Property MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
		Get
			Return ETTranslate(90686)
		End Get
	End Property

	Public ReadOnly Property Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
		Get
			Return ETTranslate(5808)
		End Get
	End Property

	Public ReadOnly Property DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
		Get
			Return Nothing
		End Get
	End Property

	''Gets a custom renderer that an application can use to determine how to portray a toolbox, toolset, or tool.
	'Returns: 
	'An OLE object (VB) or a Object (.NET) that is a custom renderer.
	'Remarks: 
	'GetRenderer is used by an application to request that a GPFunction draws itself in any special way it sees fit. 
	'If the function does not return a renderer, then the application will default to drawing a 16 x 16 pixel bitmap. 
	'To return a renderer, a GPFunction's DialogCLSID must also be filled in.
	Public Function GetRenderer(ByVal pParam As IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
		' Matches DialogCLSID returning Nothing, which the remarks above require for a custom
		' renderer.
		Return Nothing
	End Function

	'Returns whether the user (with available extensions) is suitably licensed to execute this function.
	Public Function IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
		' No Try here, so an exception from the core constructor or ET_Torbi reaches the caller
		' instead of becoming False.
		ETGWCore = New ETGW_Core
		' Licensed only when ET_Torbi(552988) returns exactly 101; any other result gives False.
		If ETGWCore.ET_Torbi(552988) = 101 Then
			Return True
		End If
		Return False
	End Function

	Public ReadOnly Property ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
		Get
			Dim paramvars As IArray

			'helper vars.
			Dim pGPFeatureClassDomain As IGPFeatureClassDomain
			Dim pParameter As IGPParameterEdit
			Dim pControlID As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UID
			' Any exception while building the definitions returns Nothing rather than a partial
			' array; Validate then leaves its cache empty, fails on Count and reports through its
			' own Catch.
			Try
				' This single UID becomes the control for all three field parameters below.
				pControlID.Value = ETTranslate(69631)
				paramvars = New ESRI.ArcGIS.esriSystem.Array

				'input point layer
				pParameter = New ESRI.ArcGIS.Geoprocessing.GPParameter
				pGPFeatureClassDomain = New ESRI.ArcGIS.Geoprocessing.GPFeatureClassDomain
				' Only point feature classes are accepted as input.
				pGPFeatureClassDomain.AddType(esriGeometryType.esriGeometryPoint)
				pParameter.DataType = New ESRI.ArcGIS.Geoprocessing.GPFeatureLayerType
				pParameter.Domain = pGPFeatureClassDomain
				pParameter.Value = New ESRI.ArcGIS.Geoprocessing.GPFeatureLayer
				pParameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
				pParameter.DisplayName = ETTranslate(67215)
				pParameter.Name = ETTranslate(67242)
				pParameter.Enabled = True
				pParameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
				paramvars.Add(pParameter)

				'output feature class
				pParameter = New ESRI.ArcGIS.Geoprocessing.GPParameter
				pParameter.DataType = New ESRI.ArcGIS.Geodatabase.DEFeatureClassType
				pParameter.Value = New ESRI.ArcGIS.Geodatabase.DEFeatureClass
				pParameter.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
				pParameter.DisplayName = ETTranslate(67611)
				pParameter.Enabled = True
				pParameter.Name = ETTranslate(67652)
				pParameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
				paramvars.Add(pParameter)

				'Point ID m pt field
				pParameter = New ESRI.ArcGIS.Geoprocessing.GPParameter
				pParameter.DataType = New ESRI.ArcGIS.Geodatabase.FieldType
				' Declared here but first filled for the sort type parameter further down.
				Dim aDomain As IGPCodedValueDomain
				Dim pFieldDomain As IGPFieldDomain = New ESRI.ArcGIS.Geoprocessing.GPFieldDomain
				pFieldDomain.AddType(esriFieldType.esriFieldTypeDouble)
				pFieldDomain.AddType(esriFieldType.esriFieldTypeInteger)
				pFieldDomain.AddType(esriFieldType.esriFieldTypeSingle)
				pFieldDomain.AddType(esriFieldType.esriFieldTypeSmallInteger)
				pParameter.Domain = pFieldDomain
				pParameter.Value = New ESRI.ArcGIS.Geodatabase.Field
				pParameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
				pParameter.DisplayName = ETTranslate(89916)
				pParameter.Enabled = True
				' The dependency string must match the input layer's Name set above (same
				' translation id), so the field list is drawn from the chosen point layer.
				pParameter.AddDependency(ETTranslate(67242))
				pParameter.Name = ETTranslate(89945)
				pParameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
				pParameter.ControlCLSID = pControlID
				paramvars.Add(pParameter)

				'Bearing m pt field
				pParameter = New ESRI.ArcGIS.Geoprocessing.GPParameter
				pParameter.DataType = New ESRI.ArcGIS.Geodatabase.FieldType
				pFieldDomain = New ESRI.ArcGIS.Geoprocessing.GPFieldDomain
				pFieldDomain.AddType(esriFieldType.esriFieldTypeDouble)
				pFieldDomain.AddType(esriFieldType.esriFieldTypeInteger)
				pFieldDomain.AddType(esriFieldType.esriFieldTypeSingle)
				pFieldDomain.AddType(esriFieldType.esriFieldTypeSmallInteger)
				' Only the bearing field also accepts text fields; the ID and distance fields are
				' numeric only.
				pFieldDomain.AddType(esriFieldType.esriFieldTypeString)
				pParameter.Domain = pFieldDomain
				pParameter.Value = New ESRI.ArcGIS.Geodatabase.Field
				pParameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
				pParameter.DisplayName = ETTranslate(89854)
				pParameter.Enabled = True
				pParameter.AddDependency(ETTranslate(67242))
				pParameter.Name = ETTranslate(89885)
				pParameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
				pParameter.ControlCLSID = pControlID
				paramvars.Add(pParameter)

				'Distance m pt field
				pParameter = New ESRI.ArcGIS.Geoprocessing.GPParameter
				pParameter.DataType = New ESRI.ArcGIS.Geodatabase.FieldType
				pFieldDomain = New ESRI.ArcGIS.Geoprocessing.GPFieldDomain
				pFieldDomain.AddType(esriFieldType.esriFieldTypeDouble)
				pFieldDomain.AddType(esriFieldType.esriFieldTypeInteger)
				pFieldDomain.AddType(esriFieldType.esriFieldTypeSingle)
				pFieldDomain.AddType(esriFieldType.esriFieldTypeSmallInteger)
				pParameter.Domain = pFieldDomain
				pParameter.Value = New ESRI.ArcGIS.Geodatabase.Field
				pParameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
				pParameter.DisplayName = ETTranslate(90743)
				pParameter.Enabled = True
				pParameter.AddDependency(ETTranslate(67242))
				pParameter.Name = ETTranslate(90782)
				pParameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
				pParameter.ControlCLSID = pControlID
				paramvars.Add(pParameter)

				'Point ID sort type field
				pParameter = New ESRI.ArcGIS.Geoprocessing.GPParameter
				pParameter.DataType = New ESRI.ArcGIS.Geoprocessing.GPStringType
				pParameter.Value = New ESRI.ArcGIS.Geoprocessing.GPString
				pParameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
				pParameter.DisplayName = ETTranslate(67687)
				pParameter.Enabled = True
				pParameter.Name = ETTranslate(67716)
				pParameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
				aDomain = New ESRI.ArcGIS.Geoprocessing.GPCodedValueDomain
				' Each coded value uses the same text as code and name, so GetAsText in Execute
				' returns exactly the text the user picked.
				aDomain.AddStringCode(ETTranslate(67745), ETTranslate(67745))
				aDomain.AddStringCode(ETTranslate(67770), ETTranslate(67770))
				aDomain.AddStringCode(ETTranslate(67795), ETTranslate(67795))
				aDomain.AddStringCode(ETTranslate(67806), ETTranslate(67806))
				pParameter.Domain = aDomain
				paramvars.Add(pParameter)

				'output sortname
				pParameter = New ESRI.ArcGIS.Geoprocessing.GPParameter
				pParameter.DataType = New ESRI.ArcGIS.Geoprocessing.GPStringType
				pParameter.Value = New ESRI.ArcGIS.Geoprocessing.GPString
				pParameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
				pParameter.DisplayName = ETTranslate(67837)
				pParameter.Enabled = True
				pParameter.Name = ETTranslate(67866)
				pParameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
				aDomain = New ESRI.ArcGIS.Geoprocessing.GPCodedValueDomain
				aDomain.AddStringCode(ETTranslate(67895), ETTranslate(67895))
				aDomain.AddStringCode(ETTranslate(52146), ETTranslate(52146))
				aDomain.AddStringCode(ETTranslate(67900), ETTranslate(67900))
				aDomain.AddStringCode(ETTranslate(67915), ETTranslate(67915))
				aDomain.AddStringCode(ETTranslate(67932), ETTranslate(67932))
				pParameter.Domain = aDomain
				paramvars.Add(pParameter)
				' The order of the Add calls fixes the indexes 0 to 6 that Validate and Execute
				' read.
				Return paramvars
			Catch
				Return Nothing
			End Try
		End Get
	End Property

	Public Function Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate
		Dim aCount As Integer
		Dim tempFClass As IFeatureClass = Nothing
		Dim ErrorMessage As IGPMessage
		Dim returnMessages As IGPMessages = New GPMessages
		Dim aParam, tParam As IGPParameter
		Dim dataType As String = String.Empty
		Dim itemGP, itemTYPE As String
		Dim gpFieldEDIT As IFieldEdit

		Try
			'do the stupid validation for the inputs
			If Me.inputiArray Is Nothing Then
				Me.inputiArray = Me.ParameterInfo
			End If
			' The standard checks return one message per parameter, in parameter order; the loop
			' below reads and replaces them by the same index.
			returnMessages = gpUtilities.InternalValidate(Me.inputiArray, paramvalues, updateValues, True, envMgr)

			'now time to add some extra trickery
			For aCount = 0 To inputiArray.Count - 1
				aParam = inputiArray.Element(aCount)
				tParam = paramvalues.Element(aCount)
				pValue = gpUtilities.UnpackGPValue(tParam)
				ErrorMessage = returnMessages.GetMessage(aCount)
				' Empty parameters get no extra handling beyond the standard checks.
				If pValue.IsEmpty Then Continue For
				If aCount = 0 Then
					If gpUtilities.Exists(pValue) Then
						itemGP = pValue.GetAsText()
						' For an existing input layer whose text contains the translated marker,
						' the trimmed text is written back into the value.
						If itemGP.Contains(ETTranslate(41678)) Then
							itemGP = LORBEVANTrimQuotes(itemGP)
							Dim bvalue As IGPMessage = pValue.SetAsText(itemGP)
						End If
					End If
				ElseIf aCount = 1 Then
					'ouput feature class
					itemGP = pValue.GetAsText()
					If itemGP.Contains(ETTranslate(41678)) Then itemGP = LORBEVANTrimQuotes(itemGP)
					' The output name decides which fields the output keeps; an empty result skips
					' the schema work for this parameter.
					itemTYPE = LORBEVANGetFileNameOnly(itemGP)
					If itemTYPE <> String.Empty Then
						Dim tValue As IGPValue = gpUtilities.UnpackGPValue(paramvalues.Element(0))
						Dim getFC As IDETable = gpUtilities.DecodeDETable(tValue)
						' Exit For also ends the extra checks for every later parameter, leaving
						' only the standard messages for them.
						If getFC Is Nothing Then Exit For ' check if inputList has been defined.
						'so this aFClass is the list of all fields.
						Dim pDeTable As IDEFeatureClass = getFC
						Dim aFields As IFieldsEdit = getFC.Fields
						Dim cloneiFields As ESRI.ArcGIS.esriSystem.IClone = aFields
						' Filtering a clone leaves the input layer's own field collection
						' unchanged.
						Dim cloneFields As IFieldsEdit = cloneiFields.Clone
						Dim newFindFields As IFields = Nothing
						' Example: if itemTYPE equals ETTranslate(41110), only numeric fields are
						' kept; if it equals ETTranslate(41129), only text fields; any other value
						' turns the output's message into an error and stops the loop.
						Select Case itemTYPE
							Case ETTranslate(41110)
								newFindFields = LORBEVANRemoveNotNumericFields(cloneFields)
							Case ETTranslate(41129)
								newFindFields = LORBEVANRemoveNotTextFields(cloneFields)
							Case Else
								returnMessages.ReplaceError(aCount, 2, aParam.DisplayName & ETTranslate(68409))
								Exit For
						End Select
						' A filter that returns Nothing leaves the unfiltered clone in place.
						If Not newFindFields Is Nothing Then cloneFields = newFindFields
						' FindField gives -1 when the name is absent, so the integer field is
						' added only once even when Validate runs repeatedly.
						Dim aFieldIndex As Long = cloneFields.FindField(ETTranslate(69028))
						If aFieldIndex = -1 Then
							gpFieldEDIT = New Field
							gpFieldEDIT.Name = ETTranslate(69028)
							gpFieldEDIT.Type = esriFieldType.esriFieldTypeInteger
							cloneFields.AddField(gpFieldEDIT)
						End If
						'rebuild the table since we dont know why it isnt returning the field renames
						'to do that, we need to re-establish the table by creating a new fields object. 
						'doing anything else didnt work(no errors, just nothing happened).
						Dim pClone As ESRI.ArcGIS.esriSystem.IClone = pValue
						Dim pClonePValue As IGPValue = CType(pClone.Clone, IGPValue)
						Dim tEnvFeatureClass As IDEFeatureClass = CType(pClonePValue, IDEFeatureClass)
						' The output takes the input's fields but a polygon shape type, even
						' though the input holds points.
						tEnvFeatureClass.ShapeType = esriGeometryType.esriGeometryPolygon
						getFC = CType(tEnvFeatureClass, IDETable)
						getFC.Fields = cloneFields
						pClonePValue = getFC
						' Packing the modified clone back into the parameter is what makes the new
						' schema visible to whoever called Validate.
						gpUtilities.PackGPValue(pClonePValue, tParam)
					End If
				End If

			Next
			Return returnMessages
		Catch
			' Any exception during validation becomes a single error that wraps Err.Description.
			returnMessages.AddError(2, ETTranslate(67432) & Err.Description & ETTranslate(67439))
			Return returnMessages
		End Try

	End Function

	Public Sub Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute
		Dim pFeaturclass As IFeatureClass = Nothing
		Try
			' A new core instance for each run.
			ETGWCore = New ETGW_Core
			' From here the local inputiArray holds the parameter values passed in; the definitions
			' that Validate cached from ParameterInfo are kept.
			Dim inputiArray As IArray = paramvalues
			Dim chihao As IFeatureClass
			'--------------
			'get the parameters values that were gathered in the earlier routine, exposing their properties and values
			' --- we are extracting infomration out of the first parameter that was provided by the user
			Dim aGPParam As IGPParameter = inputiArray.Element(0)
			pValue = aGPParam.Value
			' Values from a model can arrive as variables and are unpacked first; the same check
			' repeats for every parameter below.
			If TypeOf pValue Is IGPVariable Then
				pValue = gpUtilities.UnpackGPValue(pValue)
			End If
			Dim tempString As String
			Dim tEnvFClassOut As IGeoProcessorSettings
			Dim pQueryFilter As IQueryFilter = Nothing
			' Fills pFeaturclass and pQueryFilter from the input layer; only the feature class is
			' passed on.
			gpUtilities.DecodeFeatureLayer(pValue, pFeaturclass, pQueryFilter)
			aGPParam = inputiArray.Element(1)
			pValue = aGPParam.Value
			If TypeOf pValue Is IGPVariable Then
				pValue = gpUtilities.UnpackGPValue(pValue)
			End If
			tempString = pValue.GetAsText()
			tEnvFClassOut = envMgr
			' An existing output is deleted with a warning when overwrite is on; otherwise the run
			' stops with an error before the core is called.
			If gpUtilities.Exists(pValue) Then
				If tEnvFClassOut.OverwriteOutput Then
					message.AddWarning(tempString & ETTranslate(68571))
					gpUtilities.Delete(pValue)
				Else
					message.AddError(2, tempString & ETTranslate(68634))
					Exit Sub
				End If
			End If
			Dim idValue As String
			aGPParam = inputiArray.Element(2)
			pValue = aGPParam.Value
			If TypeOf pValue Is IGPVariable Then
				pValue = gpUtilities.UnpackGPValue(pValue)
			End If
			' Field parameters are passed as their text names, not as field indexes.
			idValue = pValue.GetAsText()
			aGPParam = inputiArray.Element(3)
			pValue = aGPParam.Value
			If TypeOf pValue Is IGPVariable Then
				pValue = gpUtilities.UnpackGPValue(pValue)
			End If
			Dim bearingValue As String = pValue.GetAsText()
			aGPParam = inputiArray.Element(4)
			pValue = aGPParam.Value
			If TypeOf pValue Is IGPVariable Then
				pValue = gpUtilities.UnpackGPValue(pValue)
			End If
			Dim distanceValue As String = pValue.GetAsText()
			aGPParam = inputiArray.Element(5)
			pValue = aGPParam.Value
			If TypeOf pValue Is IGPVariable Then
				pValue = gpUtilities.UnpackGPValue(pValue)
			End If
			Dim idSortType As String = pValue.GetAsText()
			aGPParam = inputiArray.Element(6)
			pValue = aGPParam.Value
			If TypeOf pValue Is IGPVariable Then
				pValue = gpUtilities.UnpackGPValue(pValue)
			End If
			Dim outSortName As String = pValue.GetAsText()
			'now run the fun code
			Dim retError As String = String.Empty
			' The output goes by its path text from parameter 1, not by the validated schema
			' object.
			chihao = ETGWCore.PointsToPieSegments(pFeaturclass, tempString, idValue, bearingValue, distanceValue, idSortType, outSortName, retError)
			' A Nothing result counts as failure, and whatever text retError holds is appended to
			' the error.
			If chihao Is Nothing Then
				message.AddError(2, ETTranslate(90805) & retError)
				Exit Sub
			End If

		Catch
			' Any exception during the run is reported as an error carrying Err.Description
			' instead of being thrown to the caller.
			message.AddError(2, ETTranslate(90904) & Err.Description)
		End Try
	End Sub
#End Region

End Class
End Namespace
