' Geoprocessing tool that smooths polyline features by handing an input line layer, an output
' feature class path, an integer tolerance and a Yes/No vertex option to
' ETGW_Core.SmoothPolylines3. ParameterInfo defines the four parameters in a fixed order, and
' Validate and Execute both read them by index 0 to 3, so a reorder in one place must be matched
' in all three. Validate derives the output schema from the input fields while the dialog is
' edited. Execute unpacks the values, handles an existing output according to the overwrite
' setting, then runs the smoothing. The fields m_pInVarIn and m_pParameters are scratch state
' shared by these calls.
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Carto
Imports System.Runtime.InteropServices
Imports System.IO
Imports Microsoft.Win32
Imports System.Xml
Imports etgw_100_92

Namespace RaldeLia
Public Class LORBEVANSmoothBezier
    Implements ESRI.ArcGIS.Geoprocessing.IGPFunction
    ''' <summary>
    ''' Scratch holder for the unpacked value currently being examined; Validate and Execute
    ''' overwrite it at each step, so it carries no meaning between calls.
    ''' </summary>
    Private m_pInVarIn As IGPValue
    ''' <summary>
    ''' In Validate this caches the array from ParameterInfo; Execute points it at the runtime
    ''' values and clears it in its Finally block, so the next Validate rebuilds the definitions.
    ''' </summary>
    Private m_pParameters As IArray
    ''' <summary>
    ''' One GPUtilities instance serves every unpack, pack, exists, delete and decode call in this
    ''' class.
    ''' </summary>
    Private m_pGPUtil As ESRI.ArcGIS.Geoprocessing.GPUtilities = New ESRI.ArcGIS.Geoprocessing.GPUtilities
    ''' <summary>
    ''' Created in IsLicensed and created again at the start of Execute, so Execute does not rely on
    ''' IsLicensed having run first.
    ''' </summary>
    Private m_pETCore As ETGW_Core

    ' Return the display name for your function
    ' This is what the user will see in the tool dialog
    Private ReadOnly Property DisplayName As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            DisplayName = "Smooth Bezier Curves"
        End Get
    End Property

    ' Return the full name for your function
    Private ReadOnly Property FullName As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            ' The function name object is obtained from LORBEVAN.GetGPFunctionName with index 4.
            FullName = CType(LORBEVAN.GetGPFunctionName(4), ESRI.ArcGIS.esriSystem.IName)
        End Get
    End Property

    ' Return the help context identifier for your function
    Private ReadOnly Property HelpContext As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            Return 2410
        End Get
    End Property

    ' Return the help file location for your function
    Private ReadOnly Property HelpFile As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            ' Resolved against the application's directory, so the help file must sit beside the
            ' running application rather than in the current working directory.
            HelpFile = Path.Combine(My.Application.Info.DirectoryPath, "VelriVan Help.chm")
        End Get
    End Property

    ' Return the path to the XML metadata file for your function
    Private ReadOnly Property MetadataFile As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            MetadataFile = "LORBEVANSmoothBezier.xml"
        End Get
    End Property

    ' Return the fixed name for your function
    Private ReadOnly Property Name As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            Name = "LORBEVANSmoothBezier"
        End Get
    End Property

    ' Return the unique identifier of the dialog using this function
    Private ReadOnly Property DialogCLSID As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            DialogCLSID = Nothing
        End Get
    End Property

    ' Return a new renderer you may embed in the legend for the output of the function
    ' Return Nothing if no renderer is to be embedded
    Private Function IGPFunction_GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
        IGPFunction_GetRenderer = Nothing
    End Function

    ' Indicate whether this function is licensed for execution
    Private Function IGPFunction_IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        Dim pGPConSC As ETGW_Core
        ' A new ETGW_Core replaces any earlier instance each time licensing is checked.
        m_pETCore = New ETGW_Core
        pGPConSC = m_pETCore
        Dim intSet06 As Integer = 552988
        Dim intCh07 As Integer = pGPConSC.ET_Torbi(intSet06)
        ' The tool is licensed only when ET_Torbi returns exactly 101; every other result,
        ' including 0, reports False.
        If intCh07 = 101 Then Return True
        Return False
    End Function

    ' Build and return the parameters of this function
    Private ReadOnly Property ParameterInfo As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            ' Any failure while building the definitions makes the property return Nothing.
            ' Validate then fails on m_pParameters.Count and reports the exception text through
            ' its own Catch block.
            Try
                Dim pArray As IArray = New ESRI.ArcGIS.esriSystem.Array
                Dim pParam As IGPParameterEdit = New GPParameter
                Dim pIn1Dom As IGPFeatureClassDomain
                pIn1Dom = New GPFeatureClassDomain
                ' Only polyline layers are accepted as input, which matches the polyline shape
                ' type that Validate gives the output.
                pIn1Dom.AddType(esriGeometryType.esriGeometryPolyline)
                pParam.DataType = New GPFeatureLayerType
                pParam.Domain = pIn1Dom
                pParam.Value = New GPFeatureLayer
                pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParam.DisplayName = "Input Lines"
                pParam.Name = "Input_Features"
                pParam.Enabled = True
                pParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pArray.Add(pParam)

                ' Index 1 is the output. Validate recognises it by that position and rewrites its
                ' schema.
                pParam = New GPParameter
                'Out
                pParam.DataType = New DEFeatureClassType
                pParam.Value = New DEFeatureClass
                pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                pParam.DisplayName = "Output Smoothed Lines"
                pParam.Name = "Output_Feature_Class"
                pParam.Enabled = True
                pParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pArray.Add(pParam)

                pParam = New ESRI.ArcGIS.Geoprocessing.GPParameter
                pParam.DataType = New GPLongType
                pParam.Value = New GPLong
                pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParam.DisplayName = "Smoothing Tolerance"
                pParam.Enabled = True
                pParam.Name = "Smoothing_Tolerance"
                pParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                Dim dom As IGPCodedValueDomain
                ' The tolerance must be a whole number from 2 to 20, with both ends inclusive.
                ' Because that range fits in a Short, Execute's conversion to Short cannot
                ' overflow for values that pass validation.
                Dim numDomBez2 As IGPNumericDomain = New GPNumericDomain()
                numDomBez2.AllowEmpty = False
                numDomBez2.LowLimit = 2
                numDomBez2.LowLimitInclusive = True
                numDomBez2.SetHighLimit(True, 20)
                pParam.Domain = numDomBez2
                pArray.Add(pParam)

                pParam = New GPParameter
                pParam.DataType = New GPStringType
                pParam.Value = New GPString
                pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParam.DisplayName = "Increase the Number of Vertices"
                pParam.Enabled = True
                pParam.Name = "Increase_the_Number_of_Vertices"
                pParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                ' The coded domain limits index 3 to "Yes" or "No". Execute treats any text other
                ' than exactly "Yes" as False.
                dom = New GPCodedValueDomain
                dom.AddStringCode("Yes", "Yes")
                dom.AddStringCode("No", "No")
                pParam.Domain = dom
                pArray.Add(pParam)

                ParameterInfo = pArray
            Catch
                ParameterInfo = Nothing
            End Try
        End Get
    End Property

    ' Validate that the parameter values contains valid settings
    ' Each parameter value can be validated individually using its GPParameter dialogControl,
    ' though any complex validation (such as interdependence between parameters) can be done here
    ' Raise errors when the validation fails, otherwise just return
    Private Function IGPFunction_Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate

        Dim pGPMsgs As IGPMessages = New GPMessages
        Try
            ' ParameterInfo is built only once per cycle and reused until Execute clears the
            ' cache.
            If m_pParameters Is Nothing Then m_pParameters = ParameterInfo
            ' InternalValidate returns one message per parameter in parameter order, which lets
            ' the loop pair message i with parameter i.
            pGPMsgs = CType(m_pGPUtil, IGPUtilities).InternalValidate(m_pParameters, paramvalues, updateValues, True, envMgr)

            Dim intForLoop10 As Integer

            For intForLoop10 = 0 To m_pParameters.Count - 1
                Dim pGPParam As IGPParameter = CType(m_pParameters.Element(intForLoop10), IGPParameter)
                Dim pParamValid As IGPParameter = CType(paramvalues.Element(intForLoop10), IGPParameter)
                m_pInVarIn = CType(m_pGPUtil, IGPUtilities).UnpackGPValue(pParamValid)
                Dim pM As IGPMessage = pGPMsgs.GetMessage(intForLoop10)

                ' Empty values are skipped, so nothing is derived until the user has supplied that
                ' parameter.
                If Not m_pInVarIn.IsEmpty Then
                Else
                    Continue For
                End If

                If intForLoop10 = 0 Then
                    ' The input text is rewritten only when the dataset exists. When it does not
                    ' exist, the loop moves on and leaves any error to InternalValidate's
                    ' messages.
                    If CType(m_pGPUtil, IGPUtilities).Exists(m_pInVarIn) Then
                        Dim strVal18 As String = m_pInVarIn.GetAsText
                        ' ChrW(59) is a semicolon. When the text contains one, it is replaced by
                        ' the result of ET.mgetTiger and written back into the value.
                        If strVal18.Contains(ChrW(59)) Then
                            strVal18 = ET.mgetTiger(strVal18)
                            Dim pMsg10 As IGPMessage = m_pInVarIn.SetAsText(strVal18)
                        End If
                    Else
                        Continue For
                    End If
                ElseIf intForLoop10 = 1 Then
                    Dim strVal20 As String = m_pInVarIn.GetAsText
                    If strVal20.Contains(ChrW(59)) Then
                        strVal20 = ET.mgetTiger(strVal20)
                    End If
                    ' The output path is reduced through ET.BurnFileGDB. An empty result skips
                    ' schema derivation, while "YES" or "NO" selects which field builder is used.
                    Dim strValF20 As String = ET.BurnFileGDB(strVal20)
                    If Not strValF20 = String.Empty Then
                        Dim pInputParameter As IGPParameter = paramvalues.Element(0)
                        Dim pGPValue As IGPValue = CType(m_pGPUtil, IGPUtilities).UnpackGPValue(pInputParameter)
                        ' Make a feature class object from the data element.
                        Dim pDETable As IDETable = CType(m_pGPUtil, IGPUtilities).DecodeDETable(pGPValue)
                        ' Without a decodable input table, no schema can be derived, so the loop
                        ' ends and the remaining indices go unprocessed.
                        If pDETable Is Nothing Then Exit For
                        Dim deFeatureClass As IDEFeatureClass = pDETable
                        ' Take all of the fields of the input feature class and add them to the output feature class.
                        Dim pInInterateFields As IFields
                        Dim inDEFields As IFieldsEdit = pDETable.Fields

                        ' The input field set is cloned so that the field edits below change only
                        ' the copy and never the input's own description.
                        Dim pinClone As IClone = inDEFields
                        Dim pOutInterateFields As IFieldsEdit = pinClone.Clone

                        Dim pFieldsN As IFields = Nothing
                        If strValF20 = ("YES") Then
                            pInInterateFields = pOutInterateFields
                            pFieldsN = ET.ET_ObjID(pInInterateFields)
                        ElseIf strValF20 = ("NO") Then
                            pInInterateFields = pOutInterateFields
                            pFieldsN = ET.ET_ObjIDShort(pInInterateFields)
                        Else
                            ' Any result other than "YES" or "NO" turns this parameter's message
                            ' into an error and stops the loop.
                            pGPMsgs.ReplaceError(intForLoop10, 2, pGPParam.DisplayName & ".")
                            Exit For
                        End If
                        ' When the chosen builder returns Nothing, the plain clone of the input
                        ' fields is kept as the output schema.
                        If Not pFieldsN Is Nothing Then
                            pOutInterateFields = pFieldsN
                        End If

                        ' FindField returns -1 when the name is absent, so ORIG_FID is added only
                        ' once even if Validate runs repeatedly.
                        Dim intLon22 As Long = pOutInterateFields.FindField("ORIG_FID")
                        If intLon22 = -1 Then
                            Dim pField As IFieldEdit = New Field
                            pField.Name = "ORIG_FID"
                            pField.Type = esriFieldType.esriFieldTypeInteger
                            pOutInterateFields.AddField(pField)
                        End If


                        ' The output value itself is cloned and reshaped as a polyline feature
                        ' class carrying the derived fields. It is then packed back into the
                        ' parameter so that the dialog and downstream tools see the expected
                        ' schema before Execute runs.
                        pinClone = m_pInVarIn
                        Dim pOutDEFetureClassG As IGPValue = pinClone.Clone
                        deFeatureClass = pOutDEFetureClassG
                        deFeatureClass.ShapeType = esriGeometryType.esriGeometryPolyline
                        Dim pOutDEFetureClass As IDETable = deFeatureClass
                        pOutDEFetureClass.Fields = pOutInterateFields
                        pOutDEFetureClassG = pOutDEFetureClass

                        CType(m_pGPUtil, IGPUtilities).PackGPValue(pOutDEFetureClassG, pParamValid)
                    End If

                ElseIf intForLoop10 = 2 Then

                ElseIf intForLoop10 = 3 Then

                End If

            Next intForLoop10

            Return pGPMsgs
        Catch
            ' Any exception adds a single error holding the runtime description. Messages gathered
            ' before the failure are kept.
            pGPMsgs.AddError(2, "Error " & Err.Description & ".")
            Return pGPMsgs
        End Try

    End Function

    ' The function that is called when the geoprocessing tool is executed
    Private Sub IGPFunction_Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, _
    ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, _
    ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute
        Dim boolVal19 As Boolean
        Dim shoVal20 As Short
        Dim pFeatCl As IFeatureClass = Nothing
        Try
            m_pETCore = New ETGW_Core
            ' The runtime values replace the cached definitions. Elements 0 to 3 are read in the
            ' order set by ParameterInfo.
            m_pParameters = paramvalues
            Dim outSmth20 As IFeatureClass
            Dim pInTracks20 As IGPParameter = CType(m_pParameters.Element(0), IGPParameter)
            m_pInVarIn = pInTracks20.Value
            ' Values passed through model variables are unpacked first, so the same code handles
            ' direct and variable inputs. The same step repeats for every parameter.
            If TypeOf m_pInVarIn Is IGPVariable Then m_pInVarIn = CType(m_pGPUtil, IGPUtilities).UnpackGPValue(m_pInVarIn)
            Dim pQueryFilter As IQueryFilter = Nothing
            ' The layer is decoded into its feature class, which is then handed to the smoother.
            CType(m_pGPUtil, IGPUtilities).DecodeFeatureLayer(m_pInVarIn, pFeatCl, pQueryFilter)

            Dim pOutFC20 As IGPParameter = CType(m_pParameters.Element(1), IGPParameter)
            m_pInVarIn = pOutFC20.Value
            If TypeOf m_pInVarIn Is IGPVariable Then m_pInVarIn = CType(m_pGPUtil, IGPUtilities).UnpackGPValue(m_pInVarIn)
            Dim strRes As String = m_pInVarIn.GetAsText
            Dim pGeoPro As IGeoProcessorSettings = CType(envMgr, IGeoProcessorSettings)
            ' An existing output is deleted only when the environment allows overwriting.
            ' Otherwise the tool stops with an error before any smoothing begins.
            If CType(m_pGPUtil, IGPUtilities).Exists(m_pInVarIn) Then
                If pGeoPro.OverwriteOutput = True Then
                    message.AddWarning(strRes & " already exists and will be overwritten")
                    CType(m_pGPUtil, IGPUtilities).Delete(m_pInVarIn)
                Else
                    message.AddError(2, strRes & " already exists")
                    Exit Sub
                End If
            End If

            Dim pInSnap3 As IGPParameter = CType(m_pParameters.Element(2), IGPParameter)
            m_pInVarIn = pInSnap3.Value
            If TypeOf m_pInVarIn Is IGPVariable Then m_pInVarIn = CType(m_pGPUtil, IGPUtilities).UnpackGPValue(m_pInVarIn)
            ' The tolerance text converts directly; for example, "5" becomes 5. Non-numeric text
            ' throws and lands in the Catch block.
            shoVal20 = CType(m_pInVarIn.GetAsText, Short)

            Dim pOutFC2 As IGPParameter = CType(m_pParameters.Element(3), IGPParameter)
            m_pInVarIn = pOutFC2.Value
            If TypeOf m_pInVarIn Is IGPVariable Then m_pInVarIn = CType(m_pGPUtil, IGPUtilities).UnpackGPValue(m_pInVarIn)
            Dim strTemp12 As String = m_pInVarIn.GetAsText
            If strTemp12 = "Yes" Then
                boolVal19 = True
            Else
                boolVal19 = False
            End If
            Dim msgErr21 As String = String.Empty
            ' The same tolerance is passed in two argument positions, and msgErr21 receives any
            ' error text from the smoother.
            outSmth20 = m_pETCore.SmoothPolylines3(pFeatCl, strRes, "", shoVal20, shoVal20, boolVal19, 0, 0, msgErr21)
            ' A Nothing result is treated as a smoothing failure. The user is told to raise the
            ' tolerance, with the smoother's own text appended.
            If outSmth20 Is Nothing Then
                message.AddError(2, "Increase the Tolerance (Smoothing Tolerance) to avoid smoothing errors" & msgErr21)
                Exit Sub
            End If
        Catch
            ' Every exception in this method, not only those raised while reading parameters, is
            ' reported under this message.
            message.AddError(2, "Error while getting the parameter values:" & Err.Description)
        Finally
            ' Clearing the cache forces the next Validate to rebuild the definitions from
            ' ParameterInfo instead of reusing these runtime values.
            m_pParameters = Nothing
        End Try

    End Sub

End Class
End Namespace
