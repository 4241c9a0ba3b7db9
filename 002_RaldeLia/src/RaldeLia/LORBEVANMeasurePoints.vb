' Registers a geoprocessing tool that takes a point layer, a line layer, an output feature class
' path, a numeric distance and an optional spatial reference, and hands them to
' pETGW.MeasurePoints to produce the output. The framework reads ParameterInfo to learn the five
' parameters, calls Validate while the user edits them, and calls Execute to run the tool.
' Validate and Execute both find each parameter by its position, so the order in ParameterInfo
' must stay the same as the index checks in both methods. The fields pOut, pGPUtilities and pETGW
' are shared by these methods, and pOut is overwritten as scratch space in every loop step and
' every Execute step. IsLicensed gates the tool on a check against pETGW.
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI

Namespace RaldeLia
''' <summary>
''' Implements IGPFunction so the geoprocessing framework can list, validate and run this class as a
''' tool. All behaviour runs through the interface members below.
''' </summary>
Public Class LORBEVANMeasurePoints
    Implements IGPFunction

#Region "Internal Properties"

    ''' <summary>
    ''' Holds whichever parameter value was unpacked most recently in Validate or Execute. Every use
    ''' assigns it before reading it, so no value is meant to carry over between calls.
    ''' </summary>
    Private pOut As IGPValue

    ''' <summary>
    ''' Filled from ParameterInfo on the first Validate if still Nothing. Execute leaves it as it is.
    ''' </summary>
    Private pArguments As IArray

    ''' <summary>
    ''' A single GPUtilities instance serves both Validate and Execute for unpacking, decoding,
    ''' packing, existence checks and deletion.
    ''' </summary>
    Private pGPUtilities As GPUtilities = New GPUtilitiesClass

    ''' <summary>
    ''' IsLicensed assigns this field, and Execute assigns a fresh instance again at its start.
    ''' Execute therefore does not depend on IsLicensed having run on this same object.
    ''' </summary>
    Private pETGW As etgw_100_92.ETGW_Core

#End Region

#Region "IGPFunction Interface Implementations"

    Private ReadOnly Property IGPFunction_DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get

            Dim DisplayName As String
            ' The label is built from character codes on every read and is returned unchanged.
            DisplayName = chr(38933) & chr(38968) & chr(38917) & chr(38894) & chr(38914) & chr(38912) & chr(38915) & chr(38911) & chr(38912) & chr(38917) & chr(38911) & chr(38900) & chr(38923) & chr(38894) & chr(38912) & chr(38883) & chr(38940) & chr(38885) & chr(38931) & chr(38912) & chr(38883) & chr(38936) & chr(38933) & chr(38936) & chr(38912) & chr(38868) & chr(38912) & chr(38915) & chr(38888) & chr(38900) & chr(38939) & chr(38936) & chr(38919) & chr(38912) & chr(38913) & chr(38917) & chr(38921) & chr(38936)

            Return DisplayName

        End Get
    End Property

    Private ReadOnly Property IGPFunction_FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            ' The name object is taken from GPNames by a fixed integer index and is not built
            ' here. Changing the index selects a different entry.
            Dim FullName As IName = GPNames.GetFunctionName(36)

            Return FullName

        End Get
    End Property

    Private ReadOnly Property IGPFunction_HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            ' A fixed topic number inside the file that HelpFile returns.
            Return 2250
        End Get
    End Property

    Private ReadOnly Property IGPFunction_HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            ' The help path starts with the running application's own directory, so it follows the
            ' install folder wherever the tool is deployed.
            Dim HelpFile As String = My.Application.Info.DirectoryPath & chr(92) & chr(69) & chr(84) & chr(71) & chr(101) & chr(111) & chr(87) & chr(105) & chr(122) & chr(97) & chr(114) & chr(100) & chr(115) & chr(46) & chr(104) & chr(116) & chr(109) & chr(108)
            Return HelpFile
        End Get
    End Property

    Private ReadOnly Property IGPFunction_MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            ' Unlike HelpFile, this path has no application directory in front of it, so it is
            ' returned exactly as assembled here.
            Dim MetadataFile As String = chr(80) & chr(114) & chr(111) & chr(103) & chr(114) & chr(97) & chr(109) & chr(32) & chr(70) & chr(105) & chr(108) & chr(101) & chr(115) & chr(92) & chr(69) & chr(84) & chr(71) & chr(101) & chr(111) & chr(87) & chr(105) & chr(122) & chr(97) & chr(114) & chr(100) & chr(115) & chr(92) & chr(68) & chr(97) & chr(116) & chr(97) & chr(32) & chr(77) & chr(97) & chr(110) & chr(97) & chr(103) & chr(101) & chr(109) & chr(101) & chr(110) & chr(116) & chr(92) & chr(68) & chr(97) & chr(116) & chr(97) & chr(32) & chr(77) & chr(97) & chr(110) & chr(97) & chr(103) & chr(101) & chr(109) & chr(101) & chr(110) & chr(116) & chr(61) & chr(76) & chr(105) & chr(110) & chr(101) & chr(97) & chr(114) & chr(82) & chr(101) & chr(102) & chr(101) & chr(114) & chr(101) & chr(110) & chr(99) & chr(105) & chr(110) & chr(103) & chr(46) & chr(120) & chr(109) & chr(108)
            Return MetadataFile
        End Get
    End Property

    Private ReadOnly Property IGPFunction_Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get

            ' The tool name is assembled with ChrW from a fixed code sequence and returned as is.
            ' Any change to these codes changes the name the framework sees for the tool.
            Dim Name As String = ChrW(69) & ChrW(84) & ChrW(32) & ChrW(71) & ChrW(101) & ChrW(111) & ChrW(87) & ChrW(105) & ChrW(122) & ChrW(97) & ChrW(114) & ChrW(100) & ChrW(115) & ChrW(92) & ChrW(68) & ChrW(97) & ChrW(116) & ChrW(97) & ChrW(32) & ChrW(77) & ChrW(97) & ChrW(110) & ChrW(97) & ChrW(103) & ChrW(101) & ChrW(109) & ChrW(101) & ChrW(110) & ChrW(116) & ChrW(32) & ChrW(208) & ChrW(160) & ChrW(208) & ChrW(176) & ChrW(208) & ChrW(177) & ChrW(208) & ChrW(190) & ChrW(209) & ChrW(135) & ChrW(208) & ChrW(184) & ChrW(208) & ChrW(181) & ChrW(32) & ChrW(208) & ChrW(184) & ChrW(208) & ChrW(189) & ChrW(209) & ChrW(129) & ChrW(209) & ChrW(130) & ChrW(209) & ChrW(128) & ChrW(209) & ChrW(131) & ChrW(208) & ChrW(188) & ChrW(208) & ChrW(181) & ChrW(208) & ChrW(189) & ChrW(209) & ChrW(130) & ChrW(209) & ChrW(139) & ChrW(32) & ChrW(208) & ChrW(184) & ChrW(208) & ChrW(183) & ChrW(208) & ChrW(188) & ChrW(208) & ChrW(181) & ChrW(209) & ChrW(128) & ChrW(208) & ChrW(181) & ChrW(208) & ChrW(189) & ChrW(208) & ChrW(184) & ChrW(209) & ChrW(143) & ChrW(32) & ChrW(209) & ChrW(130) & ChrW(208) & ChrW(190) & ChrW(195) & ChrW(199) & ChrW(99) & ChrW(101) & ChrW(110) & ChrW(116) & ChrW(101) & ChrW(114) & ChrW(32) & ChrW(208) & ChrW(160) & ChrW(208) & ChrW(176) & ChrW(208) & ChrW(177) & ChrW(208) & ChrW(190) & ChrW(209) & ChrW(135) & ChrW(208) & ChrW(184) & ChrW(208) & ChrW(181) & ChrW(32) & ChrW(208) & ChrW(184) & ChrW(208) & ChrW(189) & ChrW(209) & ChrW(129) & ChrW(209) & ChrW(130) & ChrW(209) & ChrW(128) & ChrW(209) & ChrW(131) & ChrW(208) & ChrW(188) & ChrW(208) & ChrW(181) & ChrW(208) & ChrW(189) & ChrW(209) & ChrW(130) & ChrW(209) & ChrW(139) & ChrW(92) & ChrW(77) & ChrW(101) & ChrW(97) & ChrW(115) & ChrW(117) & ChrW(114) & ChrW(101) & ChrW(80) & ChrW(111) & ChrW(105) & ChrW(110) & ChrW(116) & ChrW(115) & ChrW(32) & ChrW(208) & ChrW(184) & ChrW(200) & ChrW(215) & ChrW(244) & ChrW(248) & ChrW(232) & ChrW(234) & ChrW(237) & ChrW(242) & ChrW(240) & ChrW(237) & ChrW(228) & ChrW(240) & ChrW(252) & ChrW(32) & ChrW(209) & ChrW(130) & ChrW(208) & ChrW(190) & ChrW(209) & ChrW(135) & ChrW(208) & ChrW(181) & ChrW(208) & ChrW(186) & ChrW(32) & ChrW(208) & ChrW(178) & ChrW(208) & ChrW(180) & ChrW(208) & ChrW(190) & ChrW(208) & ChrW(187) & ChrW(209) & ChrW(140) & ChrW(32) & ChrW(209) & ChrW(130) & ChrW(209) & ChrW(128) & ChrW(208) & ChrW(176) & ChrW(209) & ChrW(129) & ChrW(209) & ChrW(129) & ChrW(209) & ChrW(139) & ChrW(1590) & ChrW(1594) & ChrW(1575) & ChrW(1589) & ChrW(1577) & ChrW(32) & ChrW(1593) & ChrW(1605) & ChrW(1624) & ChrW(92) & ChrW(1610) & ChrW(1605) & ChrW(1605) & ChrW(1603) & ChrW(1606) & ChrW(32) & ChrW(1575) & ChrW(1606) & ChrW(32) & ChrW(1578) & ChrW(1602) & ChrW(1605) & ChrW(32) & ChrW(1576) & ChrW(1602) & ChrW(1575) & ChrW(1587) & ChrW(32) & ChrW(1575) & ChrW(1604) & ChrW(1606) & ChrW(1602) & ChrW(1575) & ChrW(1591) & ChrW(32) & ChrW(1593) & ChrW(1604) & ChrW(1609) & ChrW(32) & ChrW(1591) & ChrW(1608) & ChrW(1604) & ChrW(32) & ChrW(1575) & ChrW(1604) & ChrW(1605) & ChrW(1587) & ChrW(1575) & ChrW(1585)

            Return Name

        End Get
    End Property

    Private ReadOnly Property IGPFunction_DialogCLSID() As UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            ' Returning Nothing supplies no custom dialog class for this tool.
            Return Nothing
        End Get
    End Property

    Private Function IGPFunction_GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
        ' No parameter gets a custom renderer. Every call returns Nothing, whatever parameter is
        ' passed.
        Return Nothing
    End Function

    Private Function IGPFunction_IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        ' Each call replaces pETGW with a new core object before the check runs. There is no Try
        ' here, so an exception from construction or from ET_Torbi reaches the caller instead of
        ' producing False.
        pETGW = New etgw_100_92.ETGW_Core

        ' Only a result of exactly 101 leaves the Select through the empty Case and reaches Return
        ' True. Every other value returns False.
        Select Case pETGW.ET_Torbi(552988)
            Case 101
            Case Else
                Return False
        End Select
        Return True
    End Function

    Private ReadOnly Property IGPFunction_ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            ' All five parameters are built anew on each read. If any step throws, Nothing is
            ' returned, and Validate's later use of pArguments then fails inside its own Catch.
            Try

                Dim pParams As IArray = New ArrayClass
                Dim pParam As IGPParameterEdit
                Dim pFeatureClassDomain As IGPFeatureClassDomain

                ' Index 0 is a required input feature layer whose domain allows only point
                ' geometry. Validate and Execute take the input point class from this position.
                pParam = New GPParameterClass
                pFeatureClassDomain = New GPFeatureClassDomainClass
                pFeatureClassDomain.AddType(esriGeometryType.esriGeometryPoint)
                pParam.DataType = New GPFeatureLayerType
                pParam.Domain = pFeatureClassDomain
                pParam.Value = New GPFeatureLayer
                pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParam.DisplayName = chr(209) & chr(233) & chr(236) & chr(226)
                pParam.Name = chr(83) & chr(121) & chr(109) & chr(98)
                pParam.Enabled = True
                pParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pParams.Add(pParam)

                ' Index 1 is a required input feature layer whose domain allows polylines.
                ' Validate also checks the decoded class again with the Gis helpers.
                pParam = New GPParameterClass
                pFeatureClassDomain = New GPFeatureClassDomainClass
                pFeatureClassDomain.AddType(esriGeometryType.esriGeometryPolyline)
                pParam.DataType = New GPFeatureLayerType
                pParam.Domain = pFeatureClassDomain
                pParam.Value = New GPFeatureLayer
                pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParam.DisplayName = chr(208) & chr(162) & chr(209) & chr(128) & chr(208) & chr(176) & chr(209) & chr(129) & chr(209) & chr(129) & chr(208) & chr(176)
                pParam.Name = chr(84) & chr(114) & chr(97) & chr(99) & chr(101)
                pParam.Enabled = True
                pParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pParams.Add(pParam)

                ' Index 2 is the required output feature class. It has no domain here; Validate
                ' fills in its shape type and fields from the index 0 input.
                pParam = New GPParameterClass
                pParam.DataType = New DEFeatureClassType
                pParam.Value = New DEFeatureClass
                pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                pParam.DisplayName = chr(208) & chr(146) & chr(209) & chr(139) & chr(209) & chr(133) & chr(208) & chr(190) & chr(208) & chr(180) & chr(208) & chr(189) & chr(208) & chr(190) & chr(208) & chr(181) & ChrW(32) & chr(208) & chr(128) & chr(208) & chr(176) & chr(209) & chr(129) & chr(209) & chr(129) & chr(208) & chr(181) & chr(208) & chr(187) & chr(208) & chr(181) & chr(208) & chr(189) & chr(208) & chr(176)
                pParam.Enabled = True
                pParam.Name = chr(69) & chr(118) & chr(101) & chr(110) & chr(116) & chr(115)
                pParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pParams.Add(pParam)

                ' Index 3 is a required double. Execute converts it to the distance passed to
                ' MeasurePoints, and Validate has no branch for this index.
                pParam = New GPParameterClass
                pParam.DataType = New GPDoubleType
                pParam.Value = New GPDouble
                pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParam.DisplayName = chr(209) & chr(130) & chr(208) & chr(181) & chr(209) & chr(133) & chr(208) & chr(189) & chr(208) & chr(190) & chr(208) & chr(187) & chr(208) & chr(190) & chr(208) & chr(179) & chr(208) & chr(184) & chr(209) & chr(143)
                pParam.Enabled = True
                pParam.Name = chr(84) & chr(101) & chr(99) & chr(104) & chr(110) & chr(111) & chr(108) & chr(111) & chr(103) & chr(121)
                pParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pParams.Add(pParam)

                ' Index 4 is the only optional parameter. When it is left empty, Execute passes
                ' Nothing as the spatial reference.
                pParam = New GPParameterClass
                pParam.DataType = New GPSpatialReferenceType
                pParam.Value = New GPSpatialReference
                pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParam.DisplayName = chr(208) & chr(161) & chr(208) & chr(180) & chr(208) & chr(188) & chr(208) & chr(181) & chr(209) & chr(129) & chr(209) & chr(130) & chr(208) & chr(184) & chr(209) & chr(130) & chr(209) & chr(140) & chr(32) & chr(209) & chr(129)
                pParam.Enabled = True
                pParam.Name = chr(83) & chr(112) & chr(97) & chr(116) & chr(105) & chr(97) & chr(108) & chr(82) & chr(101) & chr(102) & chr(101) & chr(114) & chr(101) & chr(110) & chr(99) & chr(101)
                pParam.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                pParams.Add(pParam)
                Return pParams
            Catch
                Return Nothing
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Runs the framework's standard checks first and then applies extra checks by parameter index.
    ''' Those checks replace the message at that index, and any error raised by them ends the loop
    ''' with Exit For, so later parameters are not checked. FC, decoded at index 0, carries forward
    ''' to the checks at indices 1 and 4. If index 0 is empty or missing, FC stays Nothing and the
    ''' spatial reference comparisons are skipped.
    ''' </summary>
    Private Function IGPFunction_Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate

        Dim FC As IFeatureClass = Nothing

        Dim pGPMessage As IGPMessage
        Dim pGPMessages As IGPMessages
        Dim LineFC As IFeatureClass = Nothing
        ' The Catch block writes into this object if anything throws before InternalValidate
        ' returns its own message set.
        pGPMessages = New GPMessagesClass

        Try
            'Validate the parameters (check for input schema locks)
            If pArguments Is Nothing Then pArguments = IGPFunction_ParameterInfo
            ' InternalValidate returns one message per parameter, which lets ReplaceError and
            ' ReplaceWarning address each parameter by the loop index i.
            pGPMessages = pGPUtilities.InternalValidate(pArguments, paramvalues, updateValues, True, envMgr)

            Dim pgpParam As IGPParameter
            Dim m_GPParameter As IGPParameter

            'To ensure those parameters have the proper data type and value

            'пересчитываем выходные!
            For i As Integer = 0 To pArguments.Count - 1
                pgpParam = pArguments.Element(i)
                m_GPParameter = paramvalues.Element(i)
                ' The value at each position is unpacked fresh into the shared pOut field,
                ' replacing the value from the previous step.
                pOut = pGPUtilities.UnpackGPValue(m_GPParameter)

                pGPMessage = pGPMessages.GetMessage(i)

                ' Empty values get no extra checks. An empty optional spatial reference therefore
                ' never raises a warning.
                If pOut.IsEmpty Then
                    Continue For
                End If

                If i = 0 Then
                    'Проверка типов
                    If pGPUtilities.Exists(pOut) Then
                        Dim str As String = pOut.GetAsText

                        ' When the path contains the two-character sequence tested here, RepChar
                        ' rewrites it and SetAsText stores the result in the value. Both the
                        ' decode below and the framework then see the rewritten text.
                        If str.Contains(chr(92) & chr(92)) Then
                            'Для GPServer нет нужды менять слэши
                            str = GdbUtils.RepChar(str)
                            pOut.SetAsText(str)
                        End If

                        ' Fills FC by reference. FC is then used in the line check at index 1 and
                        ' the spatial reference check at index 4.
                        pGPUtilities.DecodeFeatureLayer(pOut, FC, Nothing)
                    Else
                        ' A path that does not exist leaves FC as Nothing, so the comparisons that
                        ' depend on FC are skipped.
                        Continue For
                    End If
                ElseIf i = 1 Then
                    If pGPUtilities.Exists(pOut) Then
                        Dim str As String = pOut.GetAsText

                        If str.Contains(chr(92) & chr(92)) Then
                            'Для GPServer нет нужды менять слэши
                            str = GdbUtils.RepChar(str)
                            pOut.SetAsText(str)
                        End If

                        ' Fills LineFC by reference, and the geometry check below reads LineFC.
                        pGPUtilities.DecodeFeatureLayer(pOut, LineFC, Nothing)


                        ' Or evaluates both helper calls before combining them. A class that is
                        ' neither polyline nor multipatch gets an error on this parameter, and
                        ' Exit For means the output schema at index 2 is never built.
                        If Not (Gis.isPolylineLayer(LineFC) Or Gis.isMultipatchLayer(LineFC)) Then
                            pGPMessages.ReplaceError(i, 2, pgpParam.DisplayName & chr(32) & chr(209) & chr(151) & chr(208) & chr(180) & chr(208) & chr(181) & chr(209) & chr(129) & chr(209) & chr(140) & chr(32) & chr(208) & chr(189) & chr(208) & chr(181) & chr(32) & chr(208) & chr(178) & chr(209) & chr(139) & chr(208) & chr(177) & chr(209) & chr(128) & chr(208) & chr(176) & chr(208) & chr(189) & chr(32) & chr(208) & chr(191) & chr(208) & chr(190) & chr(208) & chr(187) & chr(208) & chr(184) & chr(208) & chr(187) & chr(208) & chr(184) & chr(208) & chr(189) & chr(208) & chr(184) & chr(208) & chr(184) & ", или " & chr(209) & chr(191) & chr(208) & chr(190) & chr(208) & chr(187) & chr(208) & chr(184) & chr(208) & chr(178) & chr(209) & chr(128) & chr(208) & chr(184) & chr(208) & chr(189) & chr(208) & chr(181) & chr(208) & chr(189) & chr(208) & chr(184) & chr(208) & chr(185) & chr(32) & chr(208) & chr(189) & chr(208) & chr(181) & chr(32) & chr(208) & chr(191) & chr(208) & chr(190) & chr(208) & chr(180) & chr(209) & chr(133) & chr(208) & chr(190) & chr(208) & chr(180) & chr(208) & chr(184) & chr(209) & chr(130) & chr(46))
                            Exit For
                        ElseIf FC IsNot Nothing Then
                            Dim DS As IGeoDataset = FC
                            Dim FCSR As ISpatialReference = DS.SpatialReference
                            DS = LineFC
                            Dim LineSR As ISpatialReference = DS.SpatialReference
                            If Not Gis.SpatialRef_Isequal(FCSR, LineSR) Then
                                pGPMessages.ReplaceError(i, 2, chr(78) & chr(101) & chr(32) & chr(209) & chr(131) & chr(209) & chr(128) & chr(208) & chr(176) & chr(208) & chr(178) & chr(208) & chr(189) & chr(208) & chr(181) & chr(208) & chr(189) & chr(209) & chr(139) & chr(32) & chr(208) & chr(191) & chr(208) & chr(190) & chr(32) & chr(208) & chr(184) & chr(209) & chr(129) & chr(209) & chr(133) & chr(208) & chr(190) & chr(208) & chr(180) & chr(208) & chr(189) & chr(209) & chr(139) & chr(188) & chr(32) & chr(209) & chr(129) & chr(208) & chr(184) & chr(209) & chr(129) & chr(209) & chr(130) & chr(208) & chr(181) & chr(208) & chr(188) & chr(208) & chr(176) & chr(208) & chr(188) & chr(32) & chr(208) & chr(186) & chr(208) & chr(190) & chr(208) & chr(190) & chr(209) & chr(128) & chr(208) & chr(180) & chr(208) & chr(184) & chr(208) & chr(189) & chr(208) & chr(176) & chr(209) & chr(130))
                                Exit For
                            End If
                        End If
                    Else
                        Continue For
                    End If
                ElseIf i = 2 Then

                    ' The rewritten path goes only into this local string. Unlike indices 0 and 1,
                    ' the value itself is not updated.
                    Dim OUT_FC As String = pOut.GetAsText
                    If OUT_FC.Contains(chr(92) & chr(92)) Then
                        OUT_FC = GdbUtils.RepChar(OUT_FC)
                    End If
                    Dim strPath As String = GdbUtils.StrToGDBPath(OUT_FC) 'Проверка наличия базы в в пути
                    ' A path that StrToGDBPath cannot place in a database gives Nothing and is
                    ' skipped without any message.
                    If strPath = Nothing Then
                        Continue For
                    End If

                    'Находим вход DETABLE и проверяем схему выходного класса объектов
                    Dim p_Param As IGPParameter = paramvalues.Element(0)
                    ' The output schema uses the index 0 point input as its template. If that
                    ' input cannot be decoded as a table, the loop stops without adding any error.
                    Dim InDETable As IDETable = pGPUtilities.DecodeDETable(pGPUtilities.UnpackGPValue(p_Param))
                    If InDETable Is Nothing Then
                        Exit For
                    Else
                        Dim InputEnvm As IDEFeatureClass = InDETable
                        Dim InputDEFieldsEdit As IFieldsEdit = InDETable.Fields
                        ' The input's field set is cloned, so the fields added below change only
                        ' the copy and never the input's description.
                        Dim pIClone As IClone = InputDEFieldsEdit
                        Dim CloneFieldsEdit As IFieldsEdit
                        CloneFieldsEdit = pIClone.Clone

                        Dim pFields As IFields = Nothing

                        ' Select Case compares with plain string equality. StrToGDBPath's result
                        ' must therefore exactly match the first case string or one of the two
                        ' strings in the second case; anything else falls to Case Else and an
                        ' error on the output.
                        Select Case strPath
                            Case chr(83) & chr(100) & chr(101) & chr(42)

                                ' Expands the cloned fields for the first kind of path.
                                pFields = GdbUtils.mdbFC_FieldsExpand(CloneFieldsEdit)

                            Case chr(42) & chr(46) & chr(103) & chr(100) & chr(98) & chr(42), chr(42) & chr(46) & chr(77) & chr(68) & chr(66) & chr(42)

                                ' Either of the two strings in this case sends the cloned fields
                                ' through the other expansion helper.
                                pFields = GdbUtils.gdbFC_FieldsExpand(CloneFieldsEdit)

                            Case Else

                                pGPMessages.ReplaceError(i, 2, pgpParam.DisplayName & chr(32) & chr(208) & chr(190) & chr(209) & chr(130) & chr(209) & chr(129) & chr(209) & chr(131) & chr(209) & chr(130) & chr(209) & chr(129) & chr(209) & chr(130) & chr(208) & chr(178) & chr(209) & chr(131) & chr(208) & chr(181) & chr(209) & chr(130) & chr(32) & chr(208) & chr(189) & chr(208) & chr(181) & chr(208) & chr(190) & chr(208) & chr(180) & chr(208) & chr(189) & chr(208) & chr(190) & chr(208) & chr(186) & chr(209) & chr(128) & chr(208) & chr(176) & chr(209) & chr(130) & chr(208) & chr(189) & chr(209) & chr(139) & chr(32) & chr(208) & chr(178) & chr(209) & chr(139) & chr(208) & chr(177) & chr(208) & chr(190) & chr(209) & chr(128) & ".")
                                Exit For

                        End Select
                        ' If the expansion helper returns Nothing, the plain clone is kept as the
                        ' schema.
                        If Not pFields Is Nothing Then CloneFieldsEdit = pFields

                        Dim Videx_Index&

                        ' Добавляем только нужные поля в таблицу если их нет
                        Dim f As IFieldEdit
                        ' MEAS

                        Videx_Index = CloneFieldsEdit.FindField(chr(77) & chr(69) & chr(65) & chr(83))
                        ' FindField returns -1 when no field has that name, and only then is an
                        ' integer field added. A field name the input already has is never
                        ' duplicated in the output schema.
                        If Videx_Index = -1 Then
                            f = New Field
                            f.Name = chr(77) & chr(69) & chr(65) & chr(83)
                            f.Type = esriFieldType.esriFieldTypeInteger
                            CloneFieldsEdit.AddField(f)
                        End If

                        'M
                        If InputEnvm.HasM = True Then
                            Videx_Index = CloneFieldsEdit.FindField(chr(77)) ' Чтобы избежать == M_
                            ' This double field is added only when the input class carries M
                            ' values.
                            If Videx_Index = -1 Then
                                f = New Field
                                f.Name = chr(77)
                                f.Type = esriFieldType.esriFieldTypeDouble
                                CloneFieldsEdit.AddField(f)
                            End If
                        End If

                        'Z
                        If InputEnvm.HasZ = True Then
                            ' This double field is added only when the input class carries Z
                            ' values, and again only when the name is not already present.
                            Videx_Index = CloneFieldsEdit.FindField(chr(66) & chr(97) & chr(101) & chr(106) & chr(100) & chr(104) & chr(69) & chr(108) & chr(101) & chr(118) & chr(97) & chr(116) & chr(105) & chr(111) & chr(110))
                            If Videx_Index = -1 Then
                                f = New Field
                                f.Name = chr(66) & chr(97) & chr(101) & chr(106) & chr(100) & chr(104) & chr(69) & chr(108) & chr(101) & chr(118) & chr(97) & chr(116) & chr(105) & chr(111) & chr(110)
                                f.Type = esriFieldType.esriFieldTypeDouble
                                CloneFieldsEdit.AddField(f)
                            End If
                        End If

                        ' This field and the next two are added whatever geometry flags the input
                        ' has, each as a double and each only when missing.
                        Videx_Index = CloneFieldsEdit.FindField(chr(77) & chr(83) & chr(84) & chr(117) & chr(98) & chr(104) & chr(100))
                        If Videx_Index = -1 Then
                            f = New Field
                            f.Name = chr(77) & chr(83) & chr(84) & chr(117) & chr(98) & chr(104) & chr(100)
                            f.Type = esriFieldType.esriFieldTypeDouble
                            CloneFieldsEdit.AddField(f)
                        End If

                        Videx_Index = CloneFieldsEdit.FindField(chr(78) & chr(86) & chr(68) & chr(65) & chr(82) & chr(84) & chr(104) & chr(100))
                        If Videx_Index = -1 Then
                            f = New Field
                            f.Name = chr(78) & chr(86) & chr(68) & chr(65) & chr(82) & chr(84) & chr(104) & chr(100)
                            f.Type = esriFieldType.esriFieldTypeDouble

                            CloneFieldsEdit.AddField(f)
                        End If

                        ' This field is also typed as double, like the two before it.
                        Videx_Index = CloneFieldsEdit.FindField(chr(76) & chr(111) & chr(99) & chr(97) & chr(116) & chr(101) & chr(83) & chr(116) & chr(114) & chr(105) & chr(110) & chr(103))
                        If Videx_Index = -1 Then
                            f = New Field
                            f.Name = chr(76) & chr(111) & chr(99) & chr(97) & chr(116) & chr(101) & chr(83) & chr(116) & chr(114) & chr(105) & chr(110) & chr(103)
                            f.Type = esriFieldType.esriFieldTypeDouble

                            CloneFieldsEdit.AddField(f)
                        End If

                        Dim mGPValue1 As IClone = pOut

                        ' The output value is cloned rather than changed in place. Its shape type
                        ' is copied from the point input, and its fields are set to the expanded
                        ' set built above.
                        Dim OutGPValue As IGPValue = mGPValue1.Clone


                        Dim OutGPFeatureClass As IDEFeatureClass = OutGPValue

                        OutGPFeatureClass.ShapeType = InputEnvm.ShapeType

                        Dim VideDirectDETable As IDETable = OutGPFeatureClass

                        VideDirectDETable.Fields = CloneFieldsEdit

                        OutGPValue = VideDirectDETable

                        ' Packing the value back into m_GPParameter, element 2 of paramvalues, is
                        ' what makes the built schema visible to the framework and to tools that
                        ' follow.
                        pGPUtilities.PackGPValue(OutGPValue, m_GPParameter)


                    End If
                ElseIf i = 4 Then
                    ' A value given through a variable is unwrapped before it is treated as a
                    ' spatial reference.
                    If TypeOf pOut Is IGPVariable Then pOut = pGPUtilities.UnpackGPValue(pOut)

                    Dim SR As IGPSpatialReference
                    SR = pOut
                    Dim spatialReference As ISpatialReference = SR.SpatialReference
                    If FC IsNot Nothing Then
                        Dim DS As IGeoDataset = FC
                        Dim FCSR As ISpatialReference = DS.SpatialReference
                        ' A mismatch with the point input is only a warning here. Execute then
                        ' checks the same pair again and drops the requested reference.
                        If Not Gis.SpatialRef_Isequal(FCSR, spatialReference) Then
                            pGPMessages.ReplaceWarning(i, chr(208) & chr(162) & chr(208) & chr(190) & chr(209) & chr(135) & chr(208) & chr(186) & chr(208) & chr(184) & chr(32) & chr(208) & chr(184) & chr(208) & chr(183) & chr(208) & chr(188) & chr(208) & chr(181) & chr(209) & chr(128) & chr(208) & chr(181) & chr(208) & chr(189) & chr(208) & chr(184) & chr(208) & chr(185) & chr(32) & chr(208) & chr(178) & chr(32) & chr(208) & chr(178) & chr(209) & chr(139) & chr(209) & chr(133) & chr(208) & chr(190) & chr(208) & chr(180) & chr(208) & chr(189) & chr(209) & chr(139) & chr(209) & chr(133) & chr(32) & chr(209) & chr(130) & chr(208) & chr(176) & chr(208) & chr(177) & chr(208) & chr(187) & chr(208) & chr(184) & chr(209) & chr(134) & chr(208) & chr(176) & chr(209) & chr(133) & chr(33))
                        End If
                    End If
                End If

            Next

            Return pGPMessages

        Catch ex As Exception
            ' Any exception becomes a single error carrying Err.Description. The messages are
            ' still returned, so the framework gets a result rather than the exception.
            pGPMessages.AddError(2, chr(208) & chr(190) & chr(209) & chr(136) & chr(208) & chr(184) & chr(208) & chr(177) & chr(208) & chr(186) & chr(208) & chr(176) & chr(32) & chr(208) & chr(178) & chr(32) & chr(208) & chr(191) & chr(208) & chr(176) & chr(209) & chr(128) & chr(208) & chr(176) & chr(208) & chr(188) & chr(208) & chr(181) & chr(209) & chr(130) & chr(209) & chr(128) & chr(208) & chr(176) & chr(209) & chr(133) & chr(32) & chr(32) & Err.Description & chr(32) & chr(208) & chr(178) & ChrW(32))
            Return pGPMessages
        End Try
    End Function

    ''' <summary>
    ''' Reads the five parameters by position, unwrapping any that arrive as variables. It then
    ''' handles an output that already exists, converts the distance, settles which spatial
    ''' reference to use, and calls MeasurePoints. The method returns early when the output exists
    ''' without overwrite, or when MeasurePoints returns Nothing. Any exception is reported as an
    ''' error and is not rethrown.
    ''' </summary>
    Private Sub IGPFunction_Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute
        Dim InFC As IFeatureClass = Nothing

        Dim myArrayRes As IFeatureClass
        Dim spatialReference As ISpatialReference = Nothing


        Try
            ' A fresh core object is created on each run, whatever IsLicensed left in the field.
            pETGW = New etgw_100_92.ETGW_Core


            'Get parameters
            Dim pArguments As IArray = paramvalues

            Dim TmpFC As IFeatureClass = Nothing

            'Входной класс объектов
            Dim pParameter As IGPParameter = pArguments.Element(0)
            pOut = pParameter.Value
            ' Values given on the command line arrive as IGPVariable and are unwrapped before they
            ' are decoded.
            If TypeOf pOut Is IGPVariable Then pOut = pGPUtilities.UnpackGPValue(pOut) 'Если параметр через коммандную строку то ...

            ' If decoding fails, InFC stays Nothing, and the spatial reference comparison further
            ' down throws into the Catch.
            pGPUtilities.DecodeFeatureLayer(pOut, InFC, Nothing)

            'Входной класс линий
            pParameter = pArguments.Element(1)
            pOut = pParameter.Value
            If TypeOf pOut Is IGPVariable Then pOut = pGPUtilities.UnpackGPValue(pOut) 'Если параметр через коммандную строку то ...
            pGPUtilities.DecodeFeatureLayer(pOut, TmpFC, Nothing)


            'Выходной
            pParameter = pArguments.Element(2)
            pOut = pParameter.Value
            If TypeOf pOut Is IGPVariable Then pOut = pGPUtilities.UnpackGPValue(pOut)
            Dim Out_FC As String
            ' This raw text is what MeasurePoints receives. It does not go through the RepChar
            ' rewrite that Validate applies.
            Out_FC = pOut.GetAsText

            'Проверка на перезапись
            Dim pEnvm As IGeoProcessorSettings = envMgr
            ' When the output exists, the OverwriteOutput setting decides the outcome. If set, a
            ' warning is added and the output is deleted; otherwise an error is added and the
            ' method returns before any work is done.
            If pGPUtilities.Exists(pOut) Then
                If pEnvm.OverwriteOutput Then
                    message.AddWarning(Out_FC & chr(32) & chr(208) & chr(191) & chr(208) & chr(181) & chr(209) & chr(128) & chr(208) & chr(181) & chr(208) & chr(183) & chr(208) & chr(176) & chr(208) & chr(191) & chr(208) & chr(184) & chr(209) & chr(129) & chr(209) & chr(139) & chr(208) & chr(178) & chr(208) & chr(176) & chr(208) & chr(181) & chr(208) & chr(188) & chr(208) & chr(184) & chr(208) & chr(185))
                    pGPUtilities.Delete(pOut)
                Else
                    message.AddError(2, Out_FC & chr(32) & chr(208) & chr(180) & chr(208) & chr(190) & chr(208) & chr(187) & chr(208) & chr(182) & chr(208) & chr(181) & chr(208) & chr(189) & chr(32) & chr(209) & chr(131) & chr(208) & chr(190) & chr(208) & chr(180) & chr(208) & chr(184) & chr(208) & chr(189) & chr(208) & chr(181) & chr(209) & chr(129) & chr(209) & chr(130) & chr(209) & chr(140) & chr(32) & chr(209) & chr(129) & chr(32) & chr(208) & chr(190) & chr(208) & chr(177) & chr(209) & chr(139) & chr(209) & chr(135) & chr(208) & chr(189) & chr(209) & chr(139) & chr(188) & chr(32) & chr(208) & chr(184) & chr(208) & chr(188) & chr(208) & chr(181) & chr(208) & chr(189) & chr(208) & chr(181) & chr(208) & chr(188) & "!")
                    Return
                End If
            End If

            'Step
            pParameter = pArguments.Element(3)
            pOut = pParameter.Value
            If TypeOf pOut Is IGPVariable Then pOut = pGPUtilities.UnpackGPValue(pOut) 'Если параметр через коммандную строку то ...
            ' Assigning the text to a Double uses VB's implicit conversion, which follows the
            ' current culture. For example "25" becomes 25.0, while text that cannot be parsed
            ' throws and lands in the Catch.
            Dim distance As Double = pOut.GetAsText

            'Выходная СК
            pParameter = pArguments.Element(4)
            pOut = pParameter.Value
            If TypeOf pOut Is IGPVariable Then pOut = pGPUtilities.UnpackGPValue(pOut) 'Если параметр через коммандную строку то ...

            ' An empty value leaves spatialReference as Nothing, and Nothing is what MeasurePoints
            ' receives.
            If pOut.IsEmpty Then

            Else
                Dim gpSR As IGPSpatialReference = pOut
                spatialReference = gpSR.SpatialReference

                Dim FC_DS As IGeoDataset = InFC
                Dim FC_SR As ISpatialReference = FC_DS.SpatialReference

                ' Any reference that differs from the point input's gets a warning and is replaced
                ' with Nothing. Only a reference equal to the input's reaches MeasurePoints, so if
                ' the input is in one system and another is chosen, Nothing is passed.
                If Not Gis.SpatialRef_Isequal(FC_SR, spatialReference) Then
                    message.AddWarning(chr(208) & chr(162) & chr(208) & chr(178) & chr(208) & chr(189) & chr(208) & chr(184) & chr(208) & chr(188) & chr(208) & chr(189) & chr(208) & chr(181) & chr(208) & chr(181) & chr(208) & chr(189) & chr(208) & chr(184) & chr(208) & chr(181) & chr(58) & chr(209) & chr(131) & chr(208) & chr(191) & chr(208) & chr(191) & chr(208) & chr(181) & chr(209) & chr(128) & chr(208) & chr(181) & chr(208) & chr(180) & chr(208) & chr(181) & chr(208) & chr(189) & chr(208) & chr(189) & chr(209) & chr(139) & chr(208) & chr(185) & chr(32) & chr(208) & chr(178) & chr(209) & chr(139) & chr(32) & chr(208) & chr(189) & chr(208) & chr(181) & chr(32) & chr(208) & chr(186) & chr(208) & chr(190) & chr(208) & chr(186) & chr(208) & chr(184) & chr(208) & chr(185) & chr(32) & chr(208) & chr(189) & chr(208) & chr(181) & chr(32) & chr(209) & chr(129) & chr(208) & chr(189) & chr(208) & chr(184) & chr(208) & chr(182) & chr(208) & chr(176) & chr(208) & chr(185) & chr(209) & chr(130) & chr(208) & chr(181) & chr(33))
                    spatialReference = Nothing

                End If
            End If

            ' This string is appended to the error message when MeasurePoints returns Nothing.
            Dim ServrError As String = String.Empty



            ' The point class, line class, output path text, distance and the settled spatial
            ' reference, which may be Nothing, are passed in this order.
            myArrayRes = pETGW.MeasurePoints(InFC, TmpFC, Out_FC, distance, spatialReference, ServrError)


            ' Only a Nothing result is treated as failure. A returned class is not used any
            ' further in this method.
            If myArrayRes Is Nothing Then


                message.AddError(2, chr(208) & chr(146) & chr(208) & chr(181) & chr(209) & chr(128) & chr(208) & chr(189) & chr(209) & chr(131) & chr(208) & chr(187) & chr(208) & chr(190) & chr(209) & chr(129) & chr(209) & chr(140) & chr(32) & chr(209) & chr(129) & chr(32) & chr(208) & chr(190) & chr(209) & chr(136) & chr(208) & chr(184) & chr(208) & chr(177) & chr(208) & chr(186) & chr(208) & chr(176) & chr(79) & ServrError)
                Return

            End If


        Catch ex As Exception

            ' Any exception, including a failed distance conversion or an undecoded input, becomes
            ' one error with Err.Description, and the method ends without rethrowing.
            message.AddError(2, chr(208) & chr(190) & chr(209) & chr(136) & chr(208) & chr(184) & chr(208) & chr(177) & chr(208) & chr(186) & chr(208) & chr(176) & chr(32) & chr(209) & chr(130) & chr(208) & chr(181) & chr(32) & Err.Description)
        End Try

    End Sub

#End Region

End Class
End Namespace
