' Provides a geoprocessing tool that takes a polygon feature layer and writes a new feature class
' by passing the layer's feature class to ETGW_Core.CleanGaps. The framework reads the property
' members for naming, help and parameter definitions, calls Validate while parameters are edited,
' and calls Execute to run. Validate handles suffixes on both paths and, when the output path
' carries a suffix, builds the output's field schema from the input's fields. The m_pDataLayer
' field is shared scratch state that Validate and Execute each overwrite as they unpack parameter
' values.
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports etgw_100_92

Namespace RaldeLia
Public Class LORBEVANCleanGaps
	Implements IGPFunction

	''' <summary>
	''' Holds whichever parameter value is currently unpacked: in Validate the value at the loop
	''' index, in Execute first the input layer and then the output dataset.
	''' </summary>
	Private m_pDataLayer As IGPValue
	''' <summary>
	''' Parameter definitions from ParameterInfo, filled on the first Validate call and reused by
	''' later calls.
	''' </summary>
	Private m_paramvalues As IArray
	Private m_pUtils As IGPUtilities
	''' <summary>
	''' Recreated on every IsLicensed and Execute call rather than kept between them.
	''' </summary>
	Private _core As ETGW_Core


	Public Sub New()
		' Shared by Validate and Execute to unpack, pack, decode, test for existence of and delete
		' parameter values.
		m_pUtils = New GPUtilities
	End Sub

#Region "ESRI GP Function Members"
	Private ReadOnly Property DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
		Get
			Return ET_ResourceManager.GetString("LORBEVANCleanGaps_DisplayName")
		End Get
	End Property

	Private ReadOnly Property FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
		Get
			Return CType(LORBEVANFunctionFactory.GetFunctionName(46), ESRI.ArcGIS.esriSystem.IName)
		End Get
	End Property

	Private ReadOnly Property HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
		Get
			Return 3010
		End Get
	End Property

	Private ReadOnly Property HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
		Get
			Return My.Application.Info.DirectoryPath & ET_ResourceManager.GetString("LORBEVANCleanGaps_HelpFile")
		End Get
	End Property

	Private ReadOnly Property MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
		Get
			Return ET_ResourceManager.GetString("LORBEVANCleanGaps_MetadataFile")
		End Get
	End Property

	Private ReadOnly Property Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
		Get
			' The name of this tool displayed in the ArcToolbox
			Return ET_ResourceManager.GetString("LORBEVANCleanGaps_Name")
		End Get
	End Property

	Private ReadOnly Property DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
		Get
			' Return nothing if you do not have a custom dialog for the
			' function's parameters.
			Return Nothing
		End Get
	End Property

	Private Function Getrenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
		Return Nothing
	End Function

	Private Function IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
		_core = New ETGW_Core
		' The tool counts as licensed only when ET_Torbi returns exactly 101 for this argument;
		' any other result disables it.
		If _core.ET_Torbi(552988) = 101 Then Return True Else Return False
	End Function

	Private ReadOnly Property ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
		Get
			Try
				Dim pArrayParameters As IArray = New ESRI.ArcGIS.esriSystem.Array
				Dim parameter As ESRI.ArcGIS.Geoprocessing.IGPParameterEdit = New ESRI.ArcGIS.Geoprocessing.GPParameter
				Dim pGeometryDef As IGPFeatureClassDomain
				pGeometryDef = New GPFeatureClassDomain
				' Limits parameter 0 to layers whose geometry type is polygon.
				pGeometryDef.AddType(esriGeometryType.esriGeometryPolygon)

				' parameter 0 
				' use IGPFeatureLayer interface to define the datatype 
				parameter.DataType = New GPFeatureLayerType
				parameter.Domain = CType(pGeometryDef, IGPDomain)
				' set to an IgpFeatureLayer 
				parameter.Value = New GPFeatureLayer
				parameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
				parameter.DisplayName = ET_ResourceManager.GetString("LORBEVANCleanGaps_Param0_DN")
				parameter.Name = ET_ResourceManager.GetString("LORBEVANCleanGaps_Param0_Name")
				parameter.Enabled = True
				parameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired

				pArrayParameters.Add(parameter)

				' parameter 1 
				parameter = New GPParameter
				parameter.DataType = New DEFeatureClassType
				' An empty output dataset gives Validate an object whose shape type and fields it
				' can fill in before the tool runs.
				parameter.Value = New DEFeatureClass '' create an empty dataset instance 
				parameter.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
				parameter.DisplayName = ET_ResourceManager.GetString("LORBEVANCleanGaps_Param1_DN")
				parameter.Name = ET_ResourceManager.GetString("LORBEVANCleanGaps_Param1_Name")
				parameter.Enabled = True
				parameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired

				pArrayParameters.Add(parameter)


				Return pArrayParameters
			Catch
				' Any failure while building the definitions leaves the tool with no parameters.
				Return Nothing
			End Try

		End Get
	End Property

	Private Function Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate
		Dim errorcounter As Integer
		Dim _pParam As IGPParameter
		Dim _pParamValue As IGPParameter
		Dim _pDE As IDETable = Nothing
		Dim _sPath As String
		Dim _strSuffix As String
		Dim _strName As String
		Dim _idxName As Long

		Dim m_outputMsgs As IGPMessages
		m_outputMsgs = New GPMessages

		Try
			If m_paramvalues Is Nothing Then
				m_paramvalues = ParameterInfo
			End If
			' InternalValidate returns one message per parameter, indexed like the parameters, so
			' the loop below can replace the message at the same index.
			m_outputMsgs = m_pUtils.InternalValidate(m_paramvalues, paramvalues, updateValues, True, envMgr)

			' Check our suffix
			' ----------------
			For errorcounter = 0 To m_paramvalues.Count - 1
				_pParam = m_paramvalues.Element(errorcounter)
				_pParamValue = paramvalues.Element(errorcounter)
				m_pDataLayer = m_pUtils.UnpackGPValue(_pParamValue)
				Dim msg As IGPMessage = m_outputMsgs.GetMessage(errorcounter)

				' Empty values are skipped, leaving whatever InternalValidate reported for them.
				If Not m_pDataLayer.IsEmpty Then

					If errorcounter = 0 Then
						If m_pUtils.Exists(m_pDataLayer) Then
							_sPath = m_pDataLayer.GetAsText
							' The input path is changed only when it contains the suffix
							' separator; if SetAsText then reports an error, that error replaces
							' parameter 0's message.
							If _sPath.Contains(ET_ResourceManager.GetString("ET_Suff_FldSep")) Then
								_sPath = NorlaTroProOptions.cSuffix(_sPath)
								msg = m_pDataLayer.SetAsText(_sPath)
								If msg IsNot Nothing AndAlso msg.IsError Then
									m_outputMsgs.ReplaceError(errorcounter, 2, msg.Description)
								End If
							End If
						End If

					ElseIf errorcounter = 1 Then
						' The output path is passed through cSuffix only when it contains the
						' separator, and GetSuffix then reads its suffix.
						_sPath = m_pDataLayer.GetAsText
						If _sPath.Contains(ET_ResourceManager.GetString("ET_Suff_FldSep")) Then
							_sPath = NorlaTroProOptions.cSuffix(_sPath)
						End If
						_strSuffix = NorlaTroProOptions.GetSuffix(_sPath)

						' With no suffix the output schema is left untouched.
						If Not _strSuffix = String.Empty Then

							Dim _par As IGPParameter = paramvalues.Element(0)
							Dim _val As IGPValue = m_pUtils.UnpackGPValue(_par)

							_pDE = m_pUtils.DecodeDETable(_val)
							' If the input cannot be decoded as a table, the loop stops and the
							' messages gathered so far are returned.
							If _pDE Is Nothing Then Exit For

							Dim _fc As IDEFeatureClass = _pDE
							Dim _fs As IFieldsEdit = _pDE.Fields
							' create a ITable with all the fields of our file
							Dim _qo As IClone = _fs
							' Working on a clone keeps the input's own field collection unchanged
							' when fields are added below.
							Dim _fields As IFieldsEdit = _qo.Clone
							Dim _fields2 As IFields = Nothing
							' check for a suffix... 
							Select Case _strSuffix
								Case ET_ResourceManager.GetString("ET_Suff_SUID")
									_fields2 = NorlaTroProOptions.DisolveAllFields(_fields)
								Case ET_ResourceManager.GetString("ET_Suff_STCNT")
									_fields2 = NorlaTroProOptions.AppendStatsFields(_fields)
								Case Else
									' An unrecognised suffix flags parameter 1 and returns at
									' once, so no schema is packed into the output.
									m_outputMsgs.ReplaceError(errorcounter, 2, _pParam.DisplayName & ET_ResourceManager.GetString("GPMSG_InvalidSuff"))
									Return m_outputMsgs
							End Select
							' When the suffix helper returns Nothing, the cloned fields are kept
							' as they are.
							If Not _fields2 Is Nothing Then
								_fields = CType(_fields2, IFieldsEdit)
							End If

							_strName = ET_ResourceManager.GetString("ET_Suff_SUID_Long")
							_idxName = _fields.FindField(_strName)
							' FindField returns -1 when the name is absent, so each of the two
							' fields is added only once, even if the input already has it.
							If _idxName = -1 Then
								Dim _field As IFieldEdit = New Field
								_field.Name = _strName
								_field.Type = esriFieldType.esriFieldTypeInteger
								_fields.AddField(_field)
							End If

							_strName = ET_ResourceManager.GetString("ET_Suff_SEQ_Long")
							_idxName = _fields.FindField(_strName)
							If _idxName = -1 Then
								Dim _field As IFieldEdit = New Field
								_field.Name = _strName
								_field.Type = esriFieldType.esriFieldTypeString
								_fields.AddField(_field)
							End If

							_qo = m_pDataLayer
							' The output value is cloned and given polygon shape type plus the
							' derived fields, so the output parameter describes the schema before
							' the tool runs.
							Dim _toto As IGPValue = _qo.Clone
							Dim _dst As IDEFeatureClass = _toto
							_dst.ShapeType = esriGeometryType.esriGeometryPolygon
							Dim _pDeTabl As IDETable = _dst
							_pDeTabl.Fields = _fields
							Dim _pOutGpval As IGPValue = CType(_pDeTabl, IGPValue)
							' Packing writes the derived dataset back into the output parameter,
							' replacing its previous value.
							m_pUtils.PackGPValue(_pOutGpval, _pParamValue)
						End If
					End If
				End If
			Next errorcounter

			Return m_outputMsgs
		Catch
			' Any exception adds one extra error to the messages instead of replacing a
			' per-parameter message.
			m_outputMsgs.AddError(2, ET_ResourceManager.GetString("GPMSG_Erreur") & Err.Description & ET_ResourceManager.GetString("ET_FncV_Alt"))
			Return m_outputMsgs
		End Try
	End Function


	Private Sub Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute
		' Input Table
		Dim m_pInputTable As IFeatureClass = Nothing

		Try
			_core = New ETGW_Core

			' Get the parameter values

			Dim m_paramvalues As IArray = paramvalues

			' [in] input feature Layer 
			Dim parameter As IGPParameter = m_paramvalues.Element(0)
			' A value bound to a variable is unpacked to its actual value before it is decoded.
			m_pDataLayer = parameter.Value

			If TypeOf m_pDataLayer Is IGPVariable Then
				m_pDataLayer = m_pUtils.UnpackGPValue(m_pDataLayer)
			End If

			' [in] Get our input feature layer as a feature class 
			Dim pQueryFilter As IQueryFilter = Nothing
			' DecodeFeatureLayer fills m_pInputTable and pQueryFilter through their arguments;
			' only the feature class is passed on to CleanGaps.
			m_pUtils.DecodeFeatureLayer(m_pDataLayer, m_pInputTable, pQueryFilter)

			' [in] output feature class 
			parameter = m_paramvalues.Element(1)
			m_pDataLayer = parameter.Value

			' Do an unpackgpvalue to catch variable output
			If TypeOf m_pDataLayer Is IGPVariable Then
				m_pDataLayer = m_pUtils.UnpackGPValue(m_pDataLayer)
			End If
			Dim _name As String = m_pDataLayer.GetAsText
			Dim _gpSettings As IGeoProcessorSettings = envMgr

			' An existing output is deleted with a warning only when the environment allows
			' overwriting; otherwise the run stops with an error before any processing.
			If m_pUtils.Exists(m_pDataLayer) Then

				If _gpSettings.OverwriteOutput Then
					message.AddWarning(_name & ET_ResourceManager.GetString("GPMSG_Warn0_Overwrite"))
					m_pUtils.Delete(m_pDataLayer)
				Else
					message.AddError(2, _name & ET_ResourceManager.GetString("GPMSG_Err01_Overwrite"))
					Return
				End If
			End If

			' Run our geoprocessing here
			Dim _outputPath As String = String.Empty

			' Do Core processing
			' ------------------
			Dim _outputfeatureClass As IFeatureClass = _core.CleanGaps(m_pInputTable, _name, _outputPath)

			' CleanGaps gets the input feature class, the output's text path and _outputPath; a
			' Nothing result adds an error ending in _outputPath's value.
			If _outputfeatureClass Is Nothing Then
				message.AddError(2, ET_ResourceManager.GetString("GPMSG_PrcMtf") & _outputPath)
				Return
			End If


		Catch
			' Any exception during the run ends up as one error message holding Err.Description.
			message.AddError(2, ET_ResourceManager.GetString("GPMSG_Erreur") & Err.Description)
		End Try

	End Sub
#End Region

End Class
End Namespace
