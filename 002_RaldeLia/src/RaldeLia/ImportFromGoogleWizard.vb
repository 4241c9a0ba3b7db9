Imports System.IO

Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework


Namespace RaldeLia
Public Class ImportFromGoogleWizard


#Region "Class fields"

    'Last selected output data source
    Dim laSelDSName As ETDSName

    'Namespace
    Dim lzNamespace As String

    'Name table of the reader
    Dim laNameReader As Xml.XmlNameTable

    'Schema fields
    ' KEY(#schema id or name) --> Dic(field name, field type)
    Dim laNetDic As New Generic.Dictionary(Of String, Generic.Dictionary(Of String, String))

    'Extended data fields
    ' KEY({document name}-{number}) --> Dic(field name, field type)
    Dim laHydnDic As New Generic.Dictionary(Of String, Generic.Dictionary(Of String, String))

    'Created feature classes : {document name}-{shape type}-{field list key} --> ESRI.ArcGIS.Geodatabase.IFeatureClass 
    Dim laFeatClassDic As New Generic.Dictionary(Of String, ESRI.ArcGIS.Geodatabase.IFeatureClass)

    'Names of schema elements that are read as placemarks
    Dim laNodeNameList As New Generic.List(Of String)

    'Licence check
    Dim lzRvR As etgw_100_92.WGTEGeneralFR
    ''' <summary>
    ''' Cached result of the licence check made in the constructor. When it is False, LoadXmlData
    ''' stops reading placemarks once lzTraceCount passes 100, and it skips any later Folder
    ''' elements.
    ''' </summary>
    Dim lzRvRisLicensed As Boolean
    ''' <summary>
    ''' Running count of handled placemarks for this instance, across every file and folder level.
    ''' It is never reset. LoadXmlData raises it once per placemark element, and DbStoreEditableData
    ''' raises it again after each inserted feature.
    ''' </summary>
    Dim lzTraceCount As Integer = 0

    'To report no valid licence once
    Dim lzExpireTraced As Boolean = False

    'Xml doc
    Dim lzXmlDoc As New Xml.XmlDocument

    'Timer
    Dim lzDLTimer As Double = 0
#End Region

#Region "Form Events/Methods"

    ''' <summary>
    ''' Pumps pending window messages before the designer controls are built, then checks the
    ''' licence once and caches the answer for every later import.
    ''' </summary>
    Public Sub New()
        'Init
        System.Windows.Forms.Application.DoEvents()

        InitializeComponent()

        'Licence object
        lzRvR = New etgw_100_92.WGTEGeneralFRClass

        'Check the licence 
        Dim lzPrdItem As String
        Dim lzPrdName As String = String.Empty
        lzPrdItem = String.Empty
        ' IsLicensed is given two empty strings for the product name and item. Only its Boolean
        ' result is kept.
        lzRvRisLicensed = lzRvR.IsLicensed(lzPrdName, lzPrdItem)
        ' The help text of the first page names the two inputs the Finish button needs, which
        ' UpdateForm checks.
        Me.WizardPage1.HelpText = "Select the Google Earth file to import and the output workspace"
    End Sub

    Private Sub FormKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        Select Case e.KeyCode
            Case Keys.F1
                ' F1 opens the same help topic as the wizard's Help button, with the form's window
                ' handle as the owner.
                Call ShowHelp(Me.Handle.ToInt32, "import_google.htm")
        End Select
    End Sub

    Private Sub Wizard1_HelpClick() Handles Wizard1.HelpClick
        Call ShowHelp(Me.Handle.ToInt32, "import_google.htm")
    End Sub

    Private Sub Wizard1_CancelClick() Handles Wizard1.CancelClick
        ' Only a Yes answer closes the form. No answers leave the wizard at its current page.
        Dim laMsgAns As MsgBoxResult = MsgBox("Do you want to cancel the wizard?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "Cancel")
        If laMsgAns = MsgBoxResult.Yes Then
            Me.Close()
        End If

    End Sub

    Private Sub Wizard1_OnMoveNext(ByVal wp As NorlaTro.WizardPage) Handles Wizard1.OnMoveNext
    End Sub

    ''' <summary>
    ''' Runs the whole import from the chosen input path and workspace, reports Success or Failure
    ''' in a MetadataResults form, then closes the wizard.
    ''' </summary>
    Private Sub Wizard1_FinishClick() Handles Wizard1.FinishClick

        ' The host application reaches the map through its document. The focus map is where
        ' ImportForeignXML adds the new layers when the load box is checked.
        Dim pArcMap As ESRI.ArcGIS.Framework.IApplication = CType(GApplication, ESRI.ArcGIS.Framework.IApplication)
        Dim pMap As IMap
        Dim pMxDoc As IMxDocument = CType(pArcMap.Document, IMxDocument)
        pMap = pMxDoc.FocusMap
        Try
            Dim lzKML_Style As Boolean
            Dim laBadXML As Boolean
            Dim lazFClassPath As String
            Dim lafrmSummary As MetadataResults
            Dim lsTitle As String = Me.Text
            Dim lzInputPath As String = Me.txtIn.Text
            Dim lzFClassNameBuffer As String
            Dim lzDSType As String

            lzDSType = String.Empty
            Select Case laSelDSName.wsCategory
                Case "Personal Geodatabase"
                    lzDSType = "Personal geodatabase"
                Case "File Geodatabase"
                    lzDSType = "File geodatabase"
                Case "Folder"
                    lzDSType = "Shapefile"
                Case Else
                    lzDSType = "Other"
            End Select

            ' The load check box decides whether the created feature classes are added to the
            ' focus map as layers.
            lzKML_Style = chkLoad.Checked
            lzFClassNameBuffer = String.Empty
            lazFClassPath = "Output path"

            ' The wizard is hidden while the import runs and is closed once the summary form has
            ' been dismissed.
            Me.Hide()
            Dim lsTile As String = "Importing Google KML/KMZ file"
            Call ShowMessage(lsTile, lsTitle, True)

            ' ImportForeignXML returns True on success, so a True value here leads to the Success
            ' branch in spite of the variable's name.
            laBadXML = ImportForeignXML(lzInputPath, laSelDSName.wsName, laSelDSName.wsCategory, lzKML_Style, pMap)
            lafrmSummary = New MetadataResults
            lafrmSummary.Text = lsTitle
            If laBadXML = True Then
                lafrmSummary.labResult.Text = "Success"

                Call ShowMessage("Layers created", lsTitle, True)
                Call ShowMessage("--------------------", "", False)

            Else

                lafrmSummary.labResult.Text = "Failure"

                Call ShowMessage("Import failed: ", lsTitle, True)
                Call ShowMessage("--------------------", "", False)
            End If


            ' The summary opens at the wizard's last top-left position as a modal dialog and is
            ' disposed before the wizard itself closes.
            lafrmSummary.StartPosition = FormStartPosition.Manual
            lafrmSummary.Left = Me.Left
            lafrmSummary.Top = Me.Top
            lafrmSummary.ShowDialog()
            lafrmSummary.Dispose()
            Me.Close()

        Catch ex As Exception
        Finally
            ' The map document reference is released on every exit path, including after an
            ' exception in the import.
            ComRelease(pMxDoc)
        End Try
    End Sub


    ''' <summary>
    ''' After a file is chosen, the controls of the output step become visible. UpdateForm runs even
    ''' when the dialog is cancelled, so the Finish state always matches the current text.
    ''' </summary>
    Private Sub cmdInput_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdInput.Click

        fileOpenDialog.Filter = "Google files (*.kml;*.kmz)|*.kml;*.kmz"
        Select Case fileOpenDialog.ShowDialog()
            Case System.Windows.Forms.DialogResult.OK
                txtIn.Text = fileOpenDialog.FileName

                labS2.Visible = True
                txtResult.Visible = True
                cmdResultShape.Visible = True
                chkLoad.Visible = True

        End Select
        UpdateForm()

    End Sub

    Private Sub cmdResultShape_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdResultShape.Click

        ' An output workspace can only be chosen after an input file, which keeps the wizard's two
        ' steps in order.
        If txtIn.Text = String.Empty Then
            Dim laMsgAns As MsgBoxResult = MsgBox("Select the input file first", MsgBoxStyle.OkOnly, "Warning")
            Exit Sub
        End If

        ' When SelectLayer returns True, the chosen workspace's name is shown from the filled
        ' laSelDSName. Otherwise the box is cleared, so a stale name is never shown.
        If SelectLayer("Select output workspace", laSelDSName, Me) Then txtResult.Text = laSelDSName.wsName Else txtResult.Text = String.Empty
        UpdateForm()
    End Sub


    ''' <summary>
    ''' Enables Finish on the current page only when an input path is present and laSelDSName
    ''' reports a valid workspace. Each failed test disables it and leaves the method early.
    ''' </summary>
    Private Sub UpdateForm()
        If txtIn.Text = String.Empty Then
            'Finish must be disabled 
            Wizard1.CurrentPage.FinishEnabled = False

            Exit Sub

        Else
            If laSelDSName.wsValid = False Then
                Wizard1.CurrentPage.FinishEnabled = False
                Exit Sub
            End If
        End If

        Wizard1.CurrentPage.FinishEnabled = True
    End Sub
#End Region

#Region "Core method"

    ' The tool's name for the import; its workspace kinds (GEODB, PGDB_OR_SDE, none: a folder) as the wizard's categories.
    Friend Function ImportToWorkspaceKind(ByVal piFilePath As String, ByVal piOutFileText As String, ByVal piOutDStype As String, ByVal pioutLoadNewDS As Boolean, ByVal piMap As IMap) As Boolean
        ' Maps the tool's kind names onto the wizard's categories. "GEODB" becomes "File
        ' Geodatabase", an empty kind becomes "Folder", and any other text, for example
        ' "PGDB_OR_SDE", becomes "Personal Geodatabase".
        Return ImportForeignXML(piFilePath, piOutFileText, If(piOutDStype = "GEODB", "File Geodatabase", If(piOutDStype = "", "Folder", "Personal Geodatabase")), pioutLoadNewDS, piMap)
    End Function


    ''' <summary>
    ''' Import placemarks of a KML or KMZ file into feature classes
    ''' </summary>
    ''' <param name="piFilePath">KML or KMZ file</param>
    ''' <param name="piOutFileText">Output workspace path</param>
    ''' <param name="piOutDStype">Category of the output workspace</param>
    ''' <param name="pioutLoadNewDS">If true, created feature classes are loaded in the map</param>
    ''' <param name="piMap">Map to load the layers in</param>
    ''' <returns>True if the import succeeded</returns>
    ''' <remarks></remarks>
    Friend Function ImportForeignXML(ByVal piFilePath As String, ByVal piOutFileText As String, ByVal piOutDStype As String, ByVal pioutLoadNewDS As Boolean, ByVal piMap As IMap) As Boolean

        'Reader settings
        Dim laXrSetting As New System.Xml.XmlReaderSettings
        ' Invalid XML characters make the load throw. The Catch below turns that into a failure
        ' message and a False result.
        laXrSetting.CheckCharacters = True
        ' Skipping whitespace and comments means the root's FirstChild and the ChildNodes walked
        ' by LoadXmlData are element nodes, not formatting text.
        laXrSetting.IgnoreWhitespace = True
        laXrSetting.IgnoreComments = True
        ' The input file is closed when the reader is disposed at the end of each Using block.
        laXrSetting.CloseInput = True

        'Document   
        Dim laxmlDoc As New Xml.XmlDocument


        ' Holds each extracted KML path while the KMZ is unpacked, and is reused as the loop
        ' variable when the files are read.
        Dim lzFileName As String = String.Empty
        Dim lzFileList As New Generic.List(Of String)

        Try
            Dim lzStartTimer As Double
            Dim lzEndTimer As Double
            Dim laBadXml As Boolean

            ' The extension is the last three characters upper-cased, so "trip.Kmz" gives "KMZ".
            ' Any other ending stops the import with False before anything is created.
            Dim lzExtension As String = UCase(Microsoft.VisualBasic.Right(piFilePath, 3))

            If (lzExtension <> "KMZ" And lzExtension <> "KML") Then
                Call ShowMessage("Invalid file extension", "Xml file load", False)
                Return False
            End If

            'Find all kml files
            If (lzExtension = "KMZ") Then
                ' Each KMZ is unpacked below the application data path, into a folder named after
                ' the file without its last four characters, so "trip.kmz" gives "trip".
                Dim lzKmzFolder As String = GetApplicationDataPath()
                Dim lzBadFileInfo As FileInfo = My.Computer.FileSystem.GetFileInfo(piFilePath)

                'Temporary folder named after the file
                Dim lzTmpFolder As String = lzKmzFolder & "\" & Microsoft.VisualBasic.Left(lzBadFileInfo.Name, Len(lzBadFileInfo.Name) - 4)

                ' Existing folders are never reused. If "trip" and "trip1" already exist, the
                ' counter moves on until "trip2" is free, and that folder is created.
                Dim lzRVN As Integer = 1 'Incremented when folder already exists
                Dim lzTmpFolderN As String
                If My.Computer.FileSystem.DirectoryExists(lzTmpFolder) Then
                    lzTmpFolderN = lzTmpFolder & lzRVN.ToString
                    Do While My.Computer.FileSystem.DirectoryExists(lzTmpFolderN)
                        lzRVN = lzRVN + 1
                        lzTmpFolderN = lzTmpFolder & lzRVN.ToString
                    Loop
                    Call My.Computer.FileSystem.CreateDirectory(lzTmpFolderN)
                    lzTmpFolder = lzTmpFolderN
                Else
                    Call My.Computer.FileSystem.CreateDirectory(lzTmpFolder)

                End If

                'Unzip
                Dim lzZip As IZipArchive = New ZipArchiveClass
                ' The archive is read through the ArcObjects zip interface, and its entry names
                ' come back through an IEnumBSTR.
                lzZip.OpenArchive(piFilePath)
                Dim lzBadFileEnum As IEnumBSTR = lzZip.GetFileNames
                Dim lzBadFileName As String = lzBadFileEnum.Next

                ' Enumeration ends at the first Nothing or empty name that Next returns.
                While lzBadFileName IsNot Nothing And lzBadFileName <> String.Empty
                    ' The match is case-sensitive, so only entries ending in lowercase ".kml" are
                    ' extracted and imported. Other entries such as images stay in the archive.
                    If Microsoft.VisualBasic.Right(lzBadFileName, 4) = ".kml" Then
                        lzZip.ExtractFile(lzBadFileName, lzTmpFolder)

                        ' The entry name is appended to the temporary folder as it is, so an entry
                        ' inside a sub-folder of the archive gives a nested path.
                        lzFileName = lzTmpFolder & "\" & lzBadFileName
                        lzFileList.Add(lzFileName)
                    End If
                    'Next file into list
                    lzBadFileName = lzBadFileEnum.Next

                End While
                lzZip.CloseArchive()

            Else
                ' A plain KML file is read in place, with no copy.
                lzFileList.Add(piFilePath)
            End If


            'Read all files
            lzStartTimer = DateAndTime.Timer
            ' Every file is loaded into the same XmlDocument, which replaces the previous content.
            ' The class dictionaries carry over, so a schema key repeated in a later file makes
            ' the Add in LoadXmlData throw.
            For Each lzFileName In lzFileList
                ' An empty path ends the reading of the remaining files, but the import still goes
                ' on to load layers and returns True.
                If lzFileName = String.Empty Then
                    Call ShowMessage("Empty path foud in list file", "Xml file load", False)
                    Exit For
                End If
                Using laXr As Xml.XmlReader = Xml.XmlReader.Create(lzFileName, laXrSetting)
                    If laXr IsNot Nothing Then
                        Dim laEncd As System.Text.Encoding = System.Text.Encoding.Default
                        laxmlDoc.Load(laXr)
                    End If
                    ' The reader's name table is kept in a field because LoadXmlData and the
                    ' geometry helpers each build their own namespace manager from it.
                    laNameReader = laXr.NameTable
                    Dim laNsManager As New Xml.XmlNamespaceManager(laNameReader)
                    lzNamespace = laxmlDoc.NamespaceURI
                    laNsManager.AddNamespace("kml", lzNamespace)
                End Using

                'Initialize Namespace for the file
                Dim laXe As Xml.XmlElement = laxmlDoc.DocumentElement

                ' The root element's namespace URI replaces the value taken from the document
                ' node. It is the URI that every "kml:" prefix in the XPath queries maps to.
                lzNamespace = laXe.NamespaceURI
                ' The root's first child, normally the Document element, is the node whose
                ' children LoadXmlData reads. A root without children gives Nothing here, the call
                ' below then throws, and the import fails.
                Dim laXn As Xml.XmlNode = laXe.FirstChild

                ' LoadXmlData either returns True or throws. Any exception leaves this loop and
                ' lands in the Catch below.
                laBadXml = LoadXmlData(laXn, piOutFileText, piOutDStype)

            Next

            ' Layers are made for every class in laFeatClassDic, which also holds the classes
            ' created by earlier imports on the same instance.
            If pioutLoadNewDS = True Then
                'Load created feature classes         
                For Each laFcFqn As String In laFeatClassDic.Keys
                    Dim laFc As IFeatureClass = laFeatClassDic(laFcFqn)
                    Dim laActView As IActiveView = CType(piMap, IActiveView)
                    Dim laFl As IFeatureLayer = New FeatureLayerClass
                    laFl.FeatureClass = laFc
                    ' The layer takes the new class's alias name. The map view is refreshed after
                    ' each layer is added.
                    laFl.Name = laFl.FeatureClass.AliasName
                    piMap.AddLayer(CType(laFl, ILayer))
                    laActView.Refresh()

                Next

            End If
            lzEndTimer = DateAndTime.Timer
            Return True

        Catch ex As Exception
            ' Any exception from unpacking, parsing, creating classes or adding layers ends the
            ' import here. Feature classes created before the failure are kept.
            Call ShowMessage("Import failed: " & ex.Message, Me.Name, True)
            Return False
        Finally

        End Try
    End Function

    ''' <summary>
    ''' Read the child nodes of a document or folder node and store the placemarks
    ''' </summary>
    ''' <param name="piXnf">Node whose children are read</param>
    ''' <param name="piOutFileText">Output workspace path</param>
    ''' <param name="piOutDStype">Category of the output workspace</param>
    ''' <returns>True when done</returns>
    ''' <remarks></remarks>
    Friend Function LoadXmlData(ByRef piXnf As Xml.XmlNode, ByVal piOutFileText As String, ByVal piOutDStype As String) As Boolean
        ' Built from the name table and namespace set by ImportForeignXML, so this method only
        ' works after that setup has run.
        Dim laNS As New Xml.XmlNamespaceManager(laNameReader)
        laNS.AddNamespace("kml", lzNamespace)
        Dim laNametxt As String = String.Empty
        Dim lzFeatureClass As IFeatureClass
        Dim laMaxCount As Integer
        Dim laxnl As Xml.XmlNodeList
        Dim lzFdlg As IProgressDialog2
        Dim lzFdlgF As IProgressDialogFactory
        Dim laXn As Xml.XmlNode
        Dim lzStepg As IStepProgressor
        Dim lzTrackCancel As ITrackCancel
        Dim lzContinue As Boolean
        Dim lzCompleName As String
        Dim lzFcName As String
        Dim lzNewLayerName As String
        Dim lzTitle As String
        Dim lzClassName As Type = Nothing
        Dim lzFCNode As String = String.Empty
        lzFcName = String.Empty
        lzCompleName = String.Empty
        lzNewLayerName = String.Empty
        Dim lzLayerName As String = String.Empty
        lzFeatureClass = Nothing
        Dim lzPlacemarkCount As Integer = 0

        Dim lzpI As Integer
        Dim laStyleDic As Generic.Dictionary(Of String, String)
        Dim laNode As Xml.XmlNode
        Dim lzPathFileLayer As String
        Dim lzShapeOut As String
        Dim laSubLoaded As Boolean
        Dim lamDic As Generic.Dictionary(Of String, String)
        Dim laPropTypeDic As Generic.Dictionary(Of String, String)
        Dim laXe As Xml.XmlNode
        Dim laGeoDic As Generic.Dictionary(Of IGeometryCollection, String)
        Dim laPointColl As IGeometryCollection
        Dim laPolylineColl As IGeometryCollection
        Dim laPolygonColl As IGeometryCollection
        Dim laIgc As IGeometryCollection
        Dim laFieldDic As Generic.Dictionary(Of String, String)
        Dim lzPmDescription As String
        Dim lzShapeType As String
        Dim lzPmName As String
        Dim laChildElt As Xml.XmlNode
        Dim lzGeoType As String
        Dim laziChildPos As Integer
        Dim laNodeList As Xml.XmlNodeList
        Dim lzFolderNode As Xml.XmlNode
        Dim lzIdentical As Boolean
        Dim larykplit() As String
        Dim lzCounter As Integer
        Dim laHydnDicBuffer As Generic.Dictionary(Of String, String)
        Dim laGeoColl As IGeometryCollection
        Dim lzGeoShapeType As String

        'Count how many placemarks in doc
        laxnl = piXnf.SelectNodes("//kml:Placemark", laNS)
        ' The XPath begins with "//", so it counts every Placemark in the whole document, not only
        ' those under piXnf. Each recursive Folder call counts the same total again, and elements
        ' named by a schema are not counted.
        laMaxCount = laxnl.Count

        'Progress dialog
        lzTrackCancel = New CancelTrackerClass
        lzContinue = True
        lzTrackCancel.CheckTime = 10

        lzFdlgF = New ProgressDialogFactoryClass
        ' Each call to this method, including each recursive Folder call, opens its own progress
        ' dialog, tied to the cancel tracker polled once per placemark below.
        lzFdlg = CType(lzFdlgF.Create(lzTrackCancel, 0), IProgressDialog2)
        lzTitle = "Import KML"

        With lzFdlg                                         'dialog properties
            .CancelEnabled = True
            .Title = lzTitle
            .Description = "Reading placemarks..."
            .Animation = esriProgressAnimationTypes.esriProgressSpiral
        End With

        lzContinue = True

        'Step progressor
        lzStepg = CType(lzFdlg, IStepProgressor)
        With lzStepg
            ' The step range runs from 1 to the document's placemark total, and the bar advances
            ' by one for each placemark or schema element read at this level.
            .MinRange = 1
            .MaxRange = laMaxCount
            .StepValue = 1
        End With


        Try
        ' Children are visited by index in document order. The loop ends early after a cancel or
        ' when the unlicensed limit is reached.
        For lzpI = 0 To piXnf.ChildNodes.Count - 1
            If lzContinue = False Then Exit For

            laXn = piXnf.ChildNodes.Item(lzpI)
            Select Case laXn.Name
                Case "name"
                    'Document name is the prefix of the output feature classes
                    laNametxt = System.Text.RegularExpressions.Regex.Replace(laXn.InnerText, "\W", "_")

                Case "Schema"
                    ' Schemas are keyed "#" plus id, or "#" plus name when there is no id,
                    ' matching the "#id" form of schemaUrl; a schema with a parent is also keyed "#"
                    ' plus name, the name of its elements. A second schema with the same key
                    ' makes Add throw, which ends the import with failure.
                    lzFcName = laXn.Attributes("name").Value
                    ' A missing name attribute throws on the line above. An id, when present,
                    ' becomes the dictionary key in place of the name.
                    lzCompleName = String.Empty
                    If Not laXn.Attributes.GetNamedItem("id") Is Nothing Then
                        lzCompleName = laXn.Attributes("id").Value
                    End If

                    'Schema that defines a new placemark element
                    If Not laXn.Attributes.GetNamedItem("parent") Is Nothing Then
                        ' A schema with a parent defines a new element name. Listing it here makes
                        ' the Case Else branch read elements with that tag as placemarks.
                        laNodeNameList.Add(lzFcName)
                    End If

                    'List all fields of the schema   
                    laStyleDic = New Generic.Dictionary(Of String, String)
                    ' Each SimpleField maps its name to its KML type string, for example "double".
                    ' A field name repeated within one schema makes Add throw.
                    For Each laNode In laXn.ChildNodes
                        If laNode.Name = "SimpleField" Then
                            lzPathFileLayer = laNode.Attributes("name").Value
                            lzShapeOut = laNode.Attributes("type").Value
                            laStyleDic.Add(lzPathFileLayer, lzShapeOut)
                        End If

                    Next

                    If lzCompleName = String.Empty Then
                        lzFcName = "#" & lzFcName
                        laNetDic.Add(lzFcName, laStyleDic)
                        Continue For
                    Else
                        lzCompleName = "#" & lzCompleName
                        laNetDic.Add(lzCompleName, laStyleDic)
                        ' A typed schema with an id is also stored under "#" plus its name. For
                        ' example, name "Trail", id "s1" and a parent give both "#s1" and
                        ' "#Trail", sharing one field list. The indexer overwrites rather than
                        ' throws.
                        If Not laXn.Attributes.GetNamedItem("parent") Is Nothing Then laNetDic("#" & lzFcName) = laStyleDic
                        Continue For
                    End If

                Case "Folder"
                    ' Once the unlicensed limit is passed, Folder elements are skipped without
                    ' being read.
                    If (lzRvRisLicensed = False And lzTraceCount > 100) Then Continue For

                    ' The recursive call reads the folder with its own progress dialog and its own
                    ' document-name prefix, taken from the folder's name element. The shared
                    ' dictionaries and counters still apply.
                    laSubLoaded = LoadXmlData(laXn, piOutFileText, piOutDStype)
                Case Else
                    ' Reads real Placemark elements and elements whose tag was defined by a Schema
                    ' with a parent attribute.
                    If laXn.Name = "Placemark" Or laNodeNameList.Contains(laXn.Name) Then

                        ' The message shows the count before this placemark, so the first one
                        ' reads "(0/12)" in a document with 12 placemarks.
                        lzStepg.Message = "Importing " & laNametxt & " (" & lzPlacemarkCount.ToString & "/" & laMaxCount.ToString & ")"
                        ' The cancel state is read before the step. A cancel still lets this
                        ' placemark finish, and the loop ends at the next child.
                        lzContinue = lzTrackCancel.Continue
                        lzStepg.Step()
                        lzPlacemarkCount = lzPlacemarkCount + 1


                        'Initialization
                        lzFCNode = String.Empty
                        ' Every per-placemark value is reset, so the name, description, geometry
                        ' and attributes of one placemark never carry over to the next.
                        lzFcName = String.Empty
                        lzPmName = String.Empty
                        lzPmDescription = String.Empty
                        lzShapeType = String.Empty

                        laPointColl = New GeometryBagClass
                        laPolylineColl = New GeometryBagClass
                        laPolygonColl = New GeometryBagClass
                        lamDic = New Generic.Dictionary(Of String, String)
                        laPropTypeDic = New Generic.Dictionary(Of String, String)
                        laFieldDic = New Generic.Dictionary(Of String, String)
                        laIgc = Nothing
                        laGeoDic = New Generic.Dictionary(Of IGeometryCollection, String)

                        'Read placemark general properties
                        laXe = laXn.SelectSingleNode("kml:name", laNS)
                        ' The name and description are trimmed and later written to the NAME and
                        ' DESCRIPT fields. A missing element leaves an empty string.
                        If Not laXe Is Nothing Then lzPmName = Trim(laXe.InnerText) Else lzPmName = String.Empty

                        laXe = laXn.SelectSingleNode("kml:description", laNS)
                        If Not laXe Is Nothing Then lzPmDescription = Trim(laXe.InnerText)

                        'Geometry: Point, LineString, Polygon, then MultiGeometry
                        laXe = laXn.SelectSingleNode("kml:Point", laNS)
                        ' Only direct children are tested, and only the first kind found in this
                        ' order is used. A placemark holding both a Point and a Polygon is stored
                        ' as a point only.
                        If Not laXe Is Nothing Then
                            lzShapeType = "Point"
                            ' The point's coordinates come back as a one-point collection.
                            ' DbStoreEditableData takes its first geometry as the feature's shape.
                            laIgc = FirstPlacemark(laXe)
                        Else
                            laXe = laXn.SelectSingleNode("kml:LineString", laNS)
                            If Not laXe Is Nothing Then
                                lzShapeType = "Polyline"
                                ' The line string's vertices come back as a point collection, and
                                ' DbStoreEditableData joins them in order into a polyline.
                                laIgc = MultiPlacemark(laXe)
                            Else

                                laXe = laXn.SelectSingleNode("kml:Polygon", laNS)
                                If Not laXe Is Nothing Then
                                    lzShapeType = "Polygon"
                                    ' Each boundary of the polygon becomes one point collection,
                                    ' and DbStoreEditableData turns each one into a ring.
                                    laIgc = PolygonPlacemark(laXe)
                                Else
                                    laXe = laXn.SelectSingleNode("kml:MultiGeometry", laNS)
                                    If Not laXe Is Nothing Then
                                        'Each part is stored in the feature class of its own type
                                        lzShapeType = "MultiGeometry"
                                        lzGeoType = String.Empty
                                        ' Parts other than Point, LineString and Polygon, such as
                                        ' a nested MultiGeometry, are ignored. Each kept part is
                                        ' stored as a separate feature in the class of its own
                                        ' shape type.
                                        For laziChildPos = 0 To laXe.ChildNodes.Count - 1
                                            laChildElt = laXe.ChildNodes(laziChildPos)
                                            Select Case laChildElt.Name
                                                Case "Point"
                                                    lzGeoType = "Point"
                                                    laIgc = FirstPlacemark(laChildElt)
                                                    laGeoDic.Add(laIgc, lzGeoType)
                                                Case "LineString"
                                                    lzGeoType = "Polyline"
                                                    laIgc = MultiPlacemark(laChildElt)
                                                    laGeoDic.Add(laIgc, lzGeoType)
                                                Case "Polygon"
                                                    lzGeoType = "Polygon"
                                                    laIgc = PolygonPlacemark(laChildElt)
                                                    laGeoDic.Add(laIgc, lzGeoType)

                                            End Select

                                        Next

                                    End If
                                End If
                            End If
                        End If


                        'Read placemark attributes
                        If laXn.Name = "Placemark" Then
                            ' Attributes are read from ExtendedData only for real Placemark
                            ' elements. Schema-defined elements take theirs from their own
                            ' children in the Else branch.
                            laXe = laXn.SelectSingleNode("kml:ExtendedData", laNS)
                            If Not laXe Is Nothing Then
                                lzFolderNode = laXe.SelectSingleNode("kml:SchemaData", laNS)
                                If Not lzFolderNode Is Nothing Then
                                    'Typed data of a schema
                                    lzFcName = lzFolderNode.Attributes("schemaUrl").Value
                                    lzNewLayerName = "Schema"

                                    If laNetDic.ContainsKey(lzFcName) Then
                                        laNodeList = lzFolderNode.SelectNodes("kml:SimpleData", laNS)
                                        If laNodeList.Count > 0 Then
                                            ' dGetValues maps each SimpleData name to its text. A
                                            ' schema with no SimpleData leaves the value
                                            ' dictionary empty.
                                            lamDic = dGetValues(laNodeList)
                                        End If
                                    Else
                                        lzFcName = String.Empty
                                    End If

                                Else
                                    'Untyped name/value data
                                    laNodeList = laXe.SelectNodes("kml:Data", laNS)
                                    If laNodeList.Count > 0 Then
                                        ' dGetKVValues maps each Data name to the text of its
                                        ' value child. Untyped values are all stored as strings.
                                        lamDic = dGetKVValues(laNodeList)
                                        If lamDic.Count > 0 Then

                                            'Find a field list with the same fields
                                            lzIdentical = False
                                            ' A Data field set is keyed "{document
                                            ' name}-{number}". A placemark reuses the number of
                                            ' any earlier set from the same document that has
                                            ' exactly the same field names.
                                            lzCounter = 1
                                            For Each laKp As String In lamDic.Keys
                                                laPropTypeDic.Add(laKp, "string")
                                            Next

                                            lzFcName = laNametxt & "-" & lzCounter.ToString
                                            lzNewLayerName = "Data"
                                            If laHydnDic.Count > 0 Then
                                                For Each laKpass As String In laHydnDic.Keys
                                                    ' The document name has no hyphen, because non-word
                                                    ' characters were replaced, so the split gives the
                                                    ' prefix and the number.
                                                    larykplit = Split(laKpass, "-")
                                                    If larykplit(0) = laNametxt Then
                                                        laHydnDicBuffer = laHydnDic(laKpass)

                                                        ' The sets match only when each contains every key
                                                        ' of the other. Field order and types are ignored.
                                                        lzIdentical = deIdenticalLists(laHydnDicBuffer, laPropTypeDic) AndAlso deIdenticalLists(laPropTypeDic, laHydnDicBuffer)
                                                        If lzIdentical Then
                                                            lzFcName = laKpass
                                                            Exit For
                                                        End If
                                                        ' After each non-matching set, the candidate number
                                                        ' moves past it. With "Trip-1" and "Trip-2" seen,
                                                        ' the new set becomes "Trip-3".
                                                        lzCounter = CType(larykplit(1), Integer) + 1
                                                        lzFcName = laNametxt & "-" & lzCounter.ToString
                                                    End If
                                                Next

                                                If Not lzIdentical Then
                                                    ' Only a field set without an identical match is
                                                    ' registered, so identical placemarks share one key
                                                    ' and one feature class.
                                                    laHydnDic.Add(lzFcName, laPropTypeDic)
                                                End If
                                            Else
                                                laHydnDic.Add(lzFcName, laPropTypeDic)
                                            End If
                                        End If
                                    End If
                                End If
                            End If

                        Else
                            'Element defined by a schema
                            lzFcName = "#" & laXn.Name
                            lzNewLayerName = "Schema"
                            lamDic = dGetChildNodeValues(laXn)

                        End If


                        'Feature class naming convention is {document name}-{shape type}-{field list key}
                        If lzShapeType = "MultiGeometry" Then
                            For Each laGene As IGeometryCollection In laGeoDic.Keys
                                laGeoColl = laGene
                                lzGeoShapeType = laGeoDic(laGene)
                                ' For example, a MultiGeometry in document "Trip" under schema key
                                ' "#s1" with a point and a polygon uses the keys "Trip-Point-#s1"
                                ' and "Trip-Polygon-#s1".
                                lzFCNode = laNametxt & "-" & lzGeoShapeType & "-" & lzFcName
                                If laFeatClassDic.ContainsKey(lzFCNode) Then
                                    lzFeatureClass = laFeatClassDic(lzFCNode)
                                Else
                                    ' The document name, not the cache key, becomes the class
                                    ' name. dCRGFeatureLayer adds a number when that name is
                                    ' taken, giving "Trip", "Trip1" and so on.
                                    lzFeatureClass = dCRGFeatureLayer(piOutFileText, piOutDStype, laNametxt, lzGeoShapeType, lzFcName, lzNewLayerName)
                                    laFeatClassDic.Add(lzFCNode, lzFeatureClass)
                                End If

                                ' The field list comes from the same dictionary used when the
                                ' class was created. By now its values have the "{type}-{field}"
                                ' form that DbStoreEditableData splits.
                                If lzFcName <> String.Empty Then
                                    If lzNewLayerName = "Schema" Then
                                        laFieldDic = laNetDic(lzFcName)
                                    ElseIf lzNewLayerName = "Data" Then
                                        laFieldDic = laHydnDic(lzFcName)
                                    Else
                                        laFieldDic = Nothing
                                    End If
                                Else
                                    laFieldDic = Nothing
                                End If

                                ' Each part is written as its own row, with the placemark's name,
                                ' description and attribute values repeated.
                                DbStoreEditableData(lzFeatureClass, lzGeoShapeType, lzPmName, lzPmDescription, laGeoColl, lamDic, laFieldDic)

                            Next
                        ElseIf lzShapeType <> String.Empty Then
                            ' Without attributes the key ends in an empty part, such as
                            ' "Trip-Polyline-", so those placemarks share one class with only NAME
                            ' and DESCRIPT.
                            lzFCNode = laNametxt & "-" & lzShapeType & "-" & lzFcName

                            If laFeatClassDic.ContainsKey(lzFCNode) Then
                                lzFeatureClass = laFeatClassDic(lzFCNode)
                            Else
                                lzFeatureClass = dCRGFeatureLayer(piOutFileText, piOutDStype, laNametxt, lzShapeType, lzFcName, lzNewLayerName)
                                laFeatClassDic.Add(lzFCNode, lzFeatureClass)
                            End If

                            If lzFcName <> String.Empty Then
                                If lzNewLayerName = "Schema" Then
                                    laFieldDic = laNetDic(lzFcName)
                                ElseIf lzNewLayerName = "Data" Then
                                    laFieldDic = laHydnDic(lzFcName)
                                Else
                                    laFieldDic = Nothing
                                End If
                            Else
                                laFieldDic = Nothing
                            End If

                            DbStoreEditableData(lzFeatureClass, lzShapeType, lzPmName, lzPmDescription, laIgc, lamDic, laFieldDic)

                        End If

                        'Unlicensed version stops after 100 features
                        lzTraceCount = lzTraceCount + 1
                        ' The warning is shown once per instance. Exit For ends only this level's
                        ' loop, and enclosing levels then skip their remaining Folders.
                        If lzRvRisLicensed = False Then
                            If lzTraceCount > 100 Then
                                If lzExpireTraced = False Then
                                    Call ShowMessage("Unlicensed version: import limited to 100 features", "License", False)
                                    lzExpireTraced = True
                                End If
                                Exit For
                            End If
                        End If
                    End If

            End Select

        Next

        Finally
            ' The dialog is hidden and released even when an exception leaves the loop, so no
            ' progress window stays open.
            lzFdlg.HideDialog()
            ComRelease(lzFdlg)
        End Try
        ' Reaching this line means every child at this level was handled, or the loop ended by
        ' cancel or by the limit. Failures are thrown instead.
        Return True
    End Function

#End Region

#Region "subs functions"

    ''' <summary>
    ''' Get points from a coordinates string
    ''' </summary>
    ''' <param name="piCooString">Tuples x,y[,z] separated by white space</param>
    ''' <returns>Multipoint with z, Nothing on error</returns>
    ''' <remarks>Missing or invalid z is set to zero</remarks>
    Private Function psGetPointXyz(ByRef piCooString As String) As IPointCollection
        ' Parses KML coordinate text into a Z-aware multipoint. Tuples that can't be read are
        ' skipped instead of failing the whole list.
        Dim laFCoord As Double
        Dim laSCoord As Double
        Dim laValidCoord As Boolean
        Dim laTCoord As Double
        Dim laPos As Integer
        Try
            Dim laZA As IZAware
            Dim lazTextSplitted() As String
            Dim lagecoord() As String
            Dim lazXypair As String
            Dim laPnt As IPoint
            Dim laNewString As String
            Dim laIpc As IPointCollection = New MultipointClass
            ' Runs of whitespace, including line breaks, become one space, and the next step
            ' removes spaces around commas. So "1.5 , 2.5,  10\n 3,4" becomes "1.5,2.5,10 3,4",
            ' which splits into two tuples.
            laNewString = System.Text.RegularExpressions.Regex.Replace(piCooString, "\s+", " ")

            laNewString = System.Text.RegularExpressions.Regex.Replace(laNewString, "\s*,\s*", ",")
            lazTextSplitted = Split(Trim(laNewString), " ")

            If lazTextSplitted.Length <= 0 Then
                Return Nothing
            End If

            For laPos = 0 To lazTextSplitted.Length - 1
                'Skip empty element
                lazXypair = Trim(lazTextSplitted(laPos))
                ' Empty pieces between separators produce no point.
                If Len(Trim(lazXypair)) <= 0 Then Continue For

                lagecoord = Split(lazXypair, ",")

                ' A tuple needs at least two parts, and both must parse with the invariant
                ' culture, with a dot as the decimal mark. Otherwise the tuple is skipped.
                If UBound(lagecoord) > 0 Then
                    If Double.TryParse(lagecoord(0), System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture, laFCoord) And Double.TryParse(lagecoord(1), System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture, laSCoord) Then
                        laValidCoord = True
                    Else
                        laValidCoord = False
                    End If

                Else
                    laValidCoord = False
                End If
                If laValidCoord = False Then Continue For

                ' A height is read only when the tuple has exactly three parts. Two parts, an
                ' unparsable third, or four or more parts all give a Z of 0.
                If UBound(lagecoord) = 2 Then
                    If Double.TryParse(lagecoord(2), System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture, laTCoord) Then
                    Else
                        laTCoord = 0
                    End If
                Else
                    laTCoord = 0
                End If

                'Save in collection
                laPnt = New PointClass
                ' KML lists longitude before latitude, so X holds the longitude and Y the
                ' latitude.
                laPnt.PutCoords(laFCoord, laSCoord)

                laZA = CType(laPnt, IZAware)
                ' The point must be Z-aware before its Z is set, so that the height is kept when
                ' the point is added.
                laZA.ZAware = True
                laPnt.Z = laTCoord

                laIpc.AddPoint(laPnt)

            Next

            ' The multipoint is marked Z-aware so its points keep their heights in the Z-enabled
            ' feature classes.
            laZA = CType(laIpc, IZAware)
            laZA.ZAware = True
            Return laIpc

        Catch ex As Exception
            Return Nothing
        End Try

    End Function


    'Point geometry
    Private Function FirstPlacemark(ByRef pixen As Xml.XmlNode) As IGeometryCollection
        ' Reads the point's coordinates child. A non-empty result is returned as the multipoint
        ' viewed as a geometry collection, otherwise an empty geometry bag is returned.
        Dim laFirstXn As Xml.XmlNode

        'Name space creation
        Dim laNS As New Xml.XmlNamespaceManager(laNameReader)
        laNS.AddNamespace("kml", lzNamespace)

        Dim laMpt As IPointCollection
        Dim laGc As IGeometryCollection = New GeometryBagClass
        laFirstXn = pixen.SelectSingleNode("kml:coordinates", laNS)
        laMpt = psGetPointXyz(laFirstXn.InnerXml)

        If laMpt.PointCount > 0 Then laGc = CType(laMpt, IGeometryCollection)

        Return laGc

    End Function

    'Line string geometry
    Private Function MultiPlacemark(ByRef pixen As Xml.XmlNode) As IGeometryCollection
        ' Same parsing as for a point, but every vertex of the line string is kept, in document
        ' order, for DbStoreEditableData to join.
        Dim laFirstXn As Xml.XmlNode
        Dim laGc As IGeometryCollection

        'Name space creation
        Dim laNS As New Xml.XmlNamespaceManager(laNameReader)
        laNS.AddNamespace("kml", lzNamespace)

        laGc = New GeometryBagClass
        laFirstXn = pixen.SelectSingleNode("kml:coordinates", laNS)
        Dim laMpt As IPointCollection
        laMpt = psGetPointXyz(laFirstXn.InnerXml)

        If laMpt.PointCount > 0 Then laGc = CType(laMpt, IGeometryCollection)
        Return laGc

    End Function

    'Polygon geometry: one point collection per boundary
    Private Function PolygonPlacemark(ByRef pixen As Xml.XmlNode) As IGeometryCollection
        ' Adds one point collection for each outer and inner boundary, in document order, taken
        ' from the coordinates of its LinearRing.
        Dim laFirstXn As Xml.XmlNode

        'Name space creation
        Dim laNS As New Xml.XmlNamespaceManager(laNameReader)
        laNS.AddNamespace("kml", lzNamespace)

        Dim laMpt As IPointCollection
        Dim laGc As IGeometryCollection = New GeometryBagClass
        For Each laBoundary As Xml.XmlElement In pixen.ChildNodes
            If laBoundary.Name = "outerBoundaryIs" Or laBoundary.Name = "innerBoundaryIs" Then
                laFirstXn = laBoundary.SelectSingleNode("kml:LinearRing/kml:coordinates", laNS)
                laMpt = psGetPointXyz(laFirstXn.InnerXml)
                laGc.AddGeometry(CType(laMpt, IGeometry))
            End If
        Next
        Return laGc

    End Function


    'Values of SimpleData nodes
    Private Function dGetValues(ByRef piXNodes As Xml.XmlNodeList) As Generic.Dictionary(Of String, String)

        ' Maps each SimpleData name attribute to its text. A name repeated within one SchemaData
        ' makes Add throw.
        Dim laDictionary As New Generic.Dictionary(Of String, String)


        For Each laXn As Xml.XmlNode In piXNodes
            Dim lzName As String = laXn.Attributes("name").Value
            Dim lzValue As String = laXn.InnerText

            laDictionary.Add(lzName, lzValue)
        Next

        Return laDictionary

    End Function

    'Values of Data nodes
    Private Function dGetKVValues(ByRef piXNodes As Xml.XmlNodeList) As Generic.Dictionary(Of String, String)

        ' Maps each Data name attribute to the text of its child element named value. Repeated
        ' names throw in the same way.
        Dim laDictionary As New Generic.Dictionary(Of String, String)


        For Each laXn As Xml.XmlNode In piXNodes
            Dim lzName As String = laXn.Attributes("name").Value
            Dim lzValue As String = laXn("value").InnerText
            laDictionary.Add(lzName, lzValue)
        Next

        Return laDictionary

    End Function


    'Values of an element defined by a schema
    Private Function dGetChildNodeValues(ByRef piXCurrentNode As Xml.XmlNode) As Generic.Dictionary(Of String, String)
        Dim laNod As Generic.Dictionary(Of String, String)
        Dim laSelectText As String
        Dim laXe As Xml.XmlNode
        Dim laValue As String
        Dim laDic As Generic.Dictionary(Of String, String)
        Dim laNS As New Xml.XmlNamespaceManager(laNameReader)
        laNS.AddNamespace("kml", lzNamespace)

        laNod = New Generic.Dictionary(Of String, String)
        ' Expects laNetDic to hold "#" plus the element name, the key of a schema stored without an
        ' id and also of a schema that defines an element (one with a parent).
        Dim lzSchemaKey As String = "#" & piXCurrentNode.Name
        laDic = laNetDic(lzSchemaKey)
        ' Every schema field gets an entry. A missing child element gives an empty string, so the
        ' value set always matches the schema's field list.
        For Each lzProperty As String In laDic.Keys
            laSelectText = "kml:" & lzProperty
            laXe = piXCurrentNode.SelectSingleNode(laSelectText, laNS)
            If Not laXe Is Nothing Then laValue = laXe.InnerText Else laValue = String.Empty
            laNod.Add(lzProperty, laValue)
        Next

        Return laNod


    End Function

    ''' <summary>
    ''' Creates a WGS84, Z-enabled feature class of the given shape type in the output workspace,
    ''' under the first free name built from piFclassFqn. It adds NAME and DESCRIPT, and then the
    ''' fields of the piFcfield list taken from laNetDic or laHydnDic. Returns Nothing after any
    ''' error.
    ''' </summary>
    Private Function dCRGFeatureLayer(ByVal piOutFileText As String, ByVal piOutDStype As String, ByVal piFclassFqn As String,
                                   ByVal piType As String, ByVal piFcfield As String, ByVal piCollection As String) As IFeatureClass
        Dim laNameExists As Boolean
        Dim laResult As IFeatureClass
        Dim laFclass As IFeatureClass = Nothing
        Dim laFWorkspace As IFeatureWorkspace = Nothing
        Dim laGcs As ISpatialReference2
        Dim laOutPathBdName As String = String.Empty
        Dim lzOutputFclass As String = String.Empty
        Try
            Dim laObject As Object
            Dim laFactoryType As Type

            'WGS84 spatial reference
            Dim laSPF As ISpatialReferenceFactory = New SpatialReferenceEnvironmentClass
            ' KML coordinates are WGS84 longitude and latitude, so every class gets this
            ' geographic system.
            laGcs = CType(laSPF.CreateGeographicCoordinateSystem(esriSRGeoCSType.esriSRGeoCS_WGS1984), ISpatialReference2)
            ' The XY domain starts at -180, -90 with 1,000,000 units per degree, which gives a
            ' resolution of 0.000001 degree.
            laGcs.SetFalseOriginAndUnits(-180, -90, 1000000)
            laGcs.SetZDomain(-1000000, 1000000)

            Dim laWsf As IWorkspaceFactory = Nothing
            'Open output workspace and find a free name
            If piOutDStype = "Personal Geodatabase" Or piOutDStype = "File Geodatabase" Then
                Select Case piOutDStype

                    Case "Personal Geodatabase"
                        laFactoryType = Type.GetTypeFromProgID("esriDataSourcesGDB.AccessWorkspaceFactory")
                        laObject = Activator.CreateInstance(laFactoryType)
                        laWsf = CType(laObject, IWorkspaceFactory)


                    Case "File Geodatabase"
                        laFactoryType = Type.GetTypeFromProgID("esriDataSourcesGDB.FileGDBWorkspaceFactory")
                        laObject = Activator.CreateInstance(laFactoryType)
                        laWsf = CType(laObject, IWorkspaceFactory)


                End Select
                laFWorkspace = CType(laWsf.OpenFromFile(piOutFileText, 0), IFeatureWorkspace)
                Dim laWs2 As IWorkspace2 = CType(laFWorkspace, IWorkspace2)
                laOutPathBdName = piFclassFqn
                laNameExists = laWs2.NameExists(esriDatasetType.esriDTFeatureClass, piFclassFqn)
                ' The name is tried as it is, then with 1, 2 and so on appended, so "Trip" becomes
                ' "Trip1" when "Trip" already exists.
                If laNameExists Then
                    'Same name so find new one 
                    Dim laNum As Integer = 0
                    Do While laNameExists
                        laNum = laNum + 1
                        laOutPathBdName = piFclassFqn & CType(laNum, String)
                        laNameExists = laWs2.NameExists(esriDatasetType.esriDTFeatureClass, laOutPathBdName)
                    Loop
                End If

            Else
                ' A folder uses the shapefile factory, and names are tested against existing .shp
                ' files. Any other category leaves no workspace, so the creation below throws and
                ' Nothing is returned.
                If piOutDStype = "Folder" Then

                    laFactoryType = GetType(ESRI.ArcGIS.DataSourcesFile.ShapefileWorkspaceFactory)
                    laObject = Activator.CreateInstance(laFactoryType)
                    laWsf = CType(laObject, IWorkspaceFactory)

                    laOutPathBdName = piFclassFqn
                    lzOutputFclass = piOutFileText & "\" & piFclassFqn & ".shp"
                    laNameExists = FileExistsAt(lzOutputFclass)
                    If laNameExists Then
                        Dim laNum As Integer = 0
                        Do While laNameExists
                            laNum = laNum + 1
                            laOutPathBdName = piFclassFqn & CType(laNum, String)

                            lzOutputFclass = piOutFileText & "\" & laOutPathBdName & ".shp"
                            laNameExists = FileExistsAt(lzOutputFclass)
                        Loop


                    End If

                    laFWorkspace = CType(laWsf.OpenFromFile(piOutFileText, 0), IFeatureWorkspace)
                End If
            End If


            'Initialize fields
            Dim laFields As IFields = New FieldsClass
            Dim laFieldsEdit As IFieldsEdit = CType(laFields, IFieldsEdit)
            Dim laGeoDef As IGeometryDef = New GeometryDefClass
            Dim laGeoDefEdit As IGeometryDefEdit = CType(laGeoDef, IGeometryDefEdit)
            With laGeoDefEdit
                Select Case piType
                    Case "Polygon"
                        .GeometryType_2 = esriGeometryType.esriGeometryPolygon
                    Case "Polyline"
                        .GeometryType_2 = esriGeometryType.esriGeometryPolyline
                    Case "Point"
                        .GeometryType_2 = esriGeometryType.esriGeometryPoint
                    Case "Multipoint"
                        .GeometryType_2 = esriGeometryType.esriGeometryMultipoint
                End Select
                ' Set the spatial reference
                .SpatialReference_2 = laGcs
                ' The geometry is Z-enabled without M values, which matches the Z-aware shapes
                ' built by DbStoreEditableData.
                .HasM_2 = False
                .HasZ_2 = True
            End With

            'Add Oid field
            Dim laFieldEdit As IFieldEdit
            ' CreateFeatureClass needs the object ID and shape fields. The shape field carries the
            ' geometry definition built above.
            Dim laField As IField = New FieldClass
            laFieldEdit = CType(laField, IFieldEdit)
            laFieldEdit.Name_2 = "OBJECTID"
            laFieldEdit.Type_2 = esriFieldType.esriFieldTypeOID


            laFieldsEdit.AddField(laField)

            'Geometry
            laField = New FieldClass

            laFieldEdit = CType(laField, IFieldEdit)
            laFieldEdit.Name_2 = "SHAPE"
            laFieldEdit.Type_2 = esriFieldType.esriFieldTypeGeometry
            laFieldEdit.GeometryDef_2 = laGeoDef

            laFieldsEdit.AddField(laField)

            'create
            laFclass = laFWorkspace.CreateFeatureClass(laOutPathBdName, laFields, Nothing, Nothing,
                                                      esriFeatureType.esriFTSimple, "SHAPE", "")

            ' NAME and DESCRIPT are added to every class. The attribute fields follow only when a
            ' field-list key was given.
            If Not laFclass Is Nothing Then

                'Placemark name and description
                Call DeAddFieldsToShapeFile(laFclass, "NAME", "string", 100, 0, "", 0)

                ' DESCRIPT keeps within the 10-character field-name limit of shapefiles.
                ' Descriptions get 250 characters and names 100.
                Call DeAddFieldsToShapeFile(laFclass, "DESCRIPT", "string", 250, 0, "", 0)

                If piFcfield <> String.Empty Then

                    Dim dContainer As New Generic.Dictionary(Of String, String)

                    If piCollection = "Schema" Then
                        dContainer = laNetDic(piFcfield)
                    Else
                        dContainer = laHydnDic(piFcfield)
                    End If

                    If Not dContainer Is Nothing Then
                        'Values become {type}-{field name}
                        dContainer = deDoubleProperty(dContainer, piOutDStype)
                        For Each lzKey As String In dContainer.Keys
                            Dim lzFieldParam As String = dContainer(lzKey)
                            ' The cleaned field name contains no hyphen, so the split yields
                            ' exactly the KML type and the field name.
                            Dim laparams() As String = Split(lzFieldParam, "-")
                            Dim lzPrecision As Integer
                            Dim lzScale As Integer
                            ' KML types set the size. Strings get length 50, doubles and floats 16
                            ' with scale 8, ints 16 and shorts 8. Any other type, such as "bool",
                            ' becomes a 50-character string.
                            If laparams(0) = "string" Or laparams(0) = "wstring" Then
                                lzPrecision = 50
                                lzScale = 0
                            ElseIf laparams(0) = "double" Or laparams(0) = "float" Then
                                lzPrecision = 16
                                lzScale = 8
                            ElseIf laparams(0) = "int" Or laparams(0) = "uint" Then
                                lzPrecision = 16
                                lzScale = 0
                            ElseIf laparams(0) = "short" Or laparams(0) = "ushort" Then
                                lzPrecision = 8
                                lzScale = 0
                            Else
                                lzPrecision = 50
                                lzScale = 0
                            End If

                            Call DeAddFieldsToShapeFile(laFclass, laparams(1), laparams(0), lzPrecision, lzScale, "", 0)
                        Next
                    End If

                    ' The converted list replaces the stored one, so later rows read
                    ' "{type}-{field}" values for the same key. DbStoreEditableData depends on
                    ' this, and a class found in the cache never converts a second time.
                    If piCollection = "Schema" Then
                        laNetDic(piFcfield) = dContainer
                    Else
                        laHydnDic(piFcfield) = dContainer
                    End If

                End If

            End If

            laResult = laFclass

        Catch ex As Exception
            ' The error text is shown with the result of psGetAddress appended. The caller then
            ' receives Nothing for this class.
            Call ShowMessage("Error: " & Err.Description & psGetAddress(), "Create feature class", False)
            laResult = Nothing
        End Try

        Return laResult

    End Function

    'Valid and unique field names for the properties
    Private Function deDoubleProperty(ByRef piPropertyDictionary As Generic.Dictionary(Of String, String), ByRef piOutDStype As String) As Generic.Dictionary(Of String, String)

        ' Turns property names into unique field names and returns the original name mapped to
        ' "{type}-{field name}".
        Dim lyReverseKey As String = String.Empty
        Dim larValueList As New Generic.List(Of String)
        Dim laDicReturn As New Generic.Dictionary(Of String, String)
        For Each lzKey As String In piPropertyDictionary.Keys
            Dim lzmodKey As String
            Dim lyFinalkey As String
            ' Every non-word character becomes an underscore, so "pop 2000" gives "pop_2000".
            lzmodKey = System.Text.RegularExpressions.Regex.Replace(lzKey, "\W", "_")
            ' Names longer than 10 characters are cut to 10 only for shapefiles. Geodatabase names
            ' keep their full length.
            If Len(lzmodKey) > 10 Then

                'Shapefile field names are limited to 10 characters
                If piOutDStype = "Folder" Then
                    lyReverseKey = Microsoft.VisualBasic.Left(lzmodKey, 10)
                Else
                    lyReverseKey = lzmodKey
                End If
            Else
                ' The tests ignore case. Names that clash with the object ID or shape fields, in
                ' either output, get "OLD_ID" or "OLD_SHAPE".
                If UCase(lzmodKey) = "OBJECTID" Then
                    lyReverseKey = "OLD_ID"

                ElseIf UCase(lzmodKey) = "FID" Then
                    lyReverseKey = "OLD_ID"

                ElseIf UCase(lzmodKey) = "SHAPE" Then
                    lyReverseKey = "OLD_SHAPE"
                Else
                    lyReverseKey = lzmodKey
                End If
            End If

            'Make name unique
            If larValueList.Contains(lyReverseKey) Then
                For laiKey As Integer = 1 To 98
                    If larValueList.Contains(lyReverseKey) = False Then
                        Exit For
                    End If

                    If piOutDStype = "Folder" Then
                        lyReverseKey = Microsoft.VisualBasic.Left(lzmodKey, 8) & CStr(laiKey)
                    Else
                        ' In geodatabases the suffix goes on the cleaned name, not on the
                        ' replacement, so a second clash with "OLD_ID" from "FID" becomes "FID1".
                        lyReverseKey = lzmodKey & CStr(laiKey)
                    End If
                Next

            End If
            larValueList.Add(lyReverseKey)
            lyFinalkey = piPropertyDictionary(lzKey)
            ' The value keeps the KML type in front, for example "double-pop_2000", for
            ' dCRGFeatureLayer and DbStoreEditableData to split.
            laDicReturn.Add(lzKey, lyFinalkey & "-" & lyReverseKey)

        Next

        Return laDicReturn

    End Function

    ''' <summary>
    ''' Adds one nullable, editable field of the mapped type to the class. If the name is already
    ''' present it does nothing, so repeated calls with one name add a single field.
    ''' </summary>
    Private Sub DeAddFieldsToShapeFile(ByVal piFeatureClass As IFeatureClass, ByVal piFieldName As String,
                                       ByVal piFieldType As String, ByVal piPrecision As Integer,
                                       ByVal piscale As Integer, ByVal piStringValue As String, ByVal piNumValue As Integer)

        Try

            Dim laDummyField As IField = New FieldClass
            Dim laproperty As IFieldEdit = CType(laDummyField, IFieldEdit)

            'Check if already exist 
            If piFeatureClass.FindField(piFieldName) <> -1 Then Exit Sub

            With laproperty
                .Editable_2 = True
                .Precision_2 = piPrecision
                .IsNullable_2 = True
                .Name_2 = piFieldName

                ' String fields take their length from the precision, and numeric fields take
                ' default values from piNumValue. Unknown type names fall back to a string field.
                If piFieldType = "string" Or piFieldType = "wstring" Then
                    .Type_2 = esriFieldType.esriFieldTypeString
                    .Length_2 = piPrecision
                    .DefaultValue_2 = piStringValue

                ElseIf piFieldType = "double" Or piFieldType = "float" Then

                    .Type_2 = esriFieldType.esriFieldTypeDouble
                    .Scale_2 = piscale
                    .DefaultValue_2 = piNumValue

                ElseIf piFieldType = "int" Or piFieldType = "uint" Then

                    .Type_2 = esriFieldType.esriFieldTypeInteger
                    .DefaultValue_2 = piNumValue
                ElseIf piFieldType = "short" Or piFieldType = "ushort" Then

                    .Type_2 = esriFieldType.esriFieldTypeSmallInteger
                    .DefaultValue_2 = piNumValue

                Else

                    .Type_2 = esriFieldType.esriFieldTypeString
                    .Length_2 = piPrecision
                    .DefaultValue_2 = piStringValue
                End If
            End With

            piFeatureClass.AddField(laDummyField)

        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Builds the shape for one placemark geometry, fills NAME, DESCRIPT and the attribute fields,
    ''' and inserts one feature. It reports and skips the feature on any error.
    ''' </summary>
    Private Sub DbStoreEditableData(ByVal piParamFeatureClass As IFeatureClass,
                                    ByVal piType As String,
                                    ByVal piName As String, ByVal piDescription As String,
                                    ByVal piGeometryCollection As IGeometryCollection,
                                    ByRef piDGenProp As Generic.Dictionary(Of String, String),
                                    ByRef piKeyList As Generic.Dictionary(Of String, String))

        Dim laFeatureIndex As Integer
        Dim laIndex As Integer
        Dim laBufferFeature As IFeatureBuffer
        Dim laFCursor As IFeatureCursor = Nothing
        laBufferFeature = Nothing
        Dim laField As IField = Nothing
        Dim laZA As IZAware
        Dim laFieldname As String
        Dim laKey As String
        'Timer
        Dim lzTmEndShape As Double
        Dim lzTmStartShape As Double

        Try
            lzTmStartShape = DateAndTime.Timer

            'Name and description index
            laIndex = piParamFeatureClass.FindField("NAME")
            laFeatureIndex = piParamFeatureClass.FindField("DESCRIPT")

            ' A buffered insert cursor is opened for each feature, and the Flush after the insert
            ' writes the row before the cursor is released.
            laFCursor = piParamFeatureClass.Insert(True)
            laBufferFeature = piParamFeatureClass.CreateFeatureBuffer


            If piType = "Point" Then
                Dim laPnt As IPoint = New PointClass

                ' Only the first point of the collection becomes the point shape. An empty point
                ' leaves the shape unset.
                laPnt = CType(piGeometryCollection.Geometry(0), IPoint)

                If laPnt.IsEmpty = False Then
                    laZA = CType(laPnt, IZAware)
                    laZA.ZAware = True

                    ' A point with no height gets a Z of 0, so the Z-enabled class accepts it.
                    If IsZQNaN(laPnt) = True Then laPnt.Z = 0
                    laBufferFeature.Shape = laPnt

                End If


            ElseIf piType = "Polyline" Then
                Dim laPpln As IPolyline = New PolylineClass
                Dim laPcurve As IPointCollection = New PolylineClass

                ' Each point of the collection becomes a vertex of one polyline, in the order read
                ' from the coordinates.
                For laiPnt As Integer = 0 To piGeometryCollection.GeometryCount - 1
                    laPcurve.AddPoint(CType(piGeometryCollection.Geometry(laiPnt), IPoint))
                Next

                laPpln = CType(laPcurve, IPolyline)
                laZA = CType(laPpln, IZAware)
                laZA.ZAware = True
                laBufferFeature.Shape = laPpln
            ElseIf piType = "Polygon" Then

                Dim laPygn As IPolygon = New PolygonClass
                Dim laLgeo As IGeometryCollection = New PolygonClass
                For laiPlg As Integer = 0 To piGeometryCollection.GeometryCount - 1

                    'Create a ring 
                    Dim laRng As ISegmentCollection = New RingClass
                    Dim laFirstPcurve As IPointCollection = CType(piGeometryCollection.Geometry(laiPlg), IPointCollection)
                    ' A boundary with fewer than three points can't form a ring and is skipped.
                    ' The polygon keeps only its other rings.
                    If laFirstPcurve.PointCount <= 2 Then Continue For

                    'Close ring
                    laFirstPcurve.AddPoint(laFirstPcurve.Point(0))

                    'Build the ring with lines 
                    Dim laSrcPoint As IPoint
                    Dim laDesPoint As IPoint
                    Dim laLine As ILine

                    ' Consecutive points are joined by line segments. A closed KML square of five
                    ' points gets the first point again, giving six points and five segments.
                    For laiCurv As Integer = 0 To laFirstPcurve.PointCount - 2
                        laSrcPoint = laFirstPcurve.Point(laiCurv)
                        laDesPoint = laFirstPcurve.Point(laiCurv + 1)
                        laLine = New LineClass
                        laLine.PutCoords(laSrcPoint, laDesPoint)
                        laRng.AddSegment(CType(laLine, ISegment))

                    Next
                    laZA = CType(laRng, IZAware)
                    laZA.ZAware = True
                    Dim laRingGeometry As IGeometry = CType(laRng, IGeometry)
                    ' Each boundary is added as one ring of the polygon, whether it came from an
                    ' outer or an inner boundary.
                    laLgeo.AddGeometries(1, laRingGeometry)
                Next

                If Not laLgeo Is Nothing Then
                    Dim laZ As IZAware = CType(laLgeo, IZAware)
                    laZ.ZAware = True
                    ' Marking the polygon as not known to be simple forces Simplify to run, which
                    ' orders the rings, sets their orientation and removes invalid parts before
                    ' the shape is stored.
                    Dim laTopo As ITopologicalOperator2 = CType(laLgeo, ITopologicalOperator2)
                    laTopo.IsKnownSimple_2 = False
                    laTopo.Simplify()
                End If

                laBufferFeature.Shape = CType(laLgeo, IGeometry)
            End If
            lzTmEndShape = DateAndTime.Timer
            ' The time spent building shapes adds up across all features stored by this instance.
            lzDLTimer = lzDLTimer + (lzTmEndShape - lzTmStartShape)

            ' A missing NAME or DESCRIPT field returns -1 and is skipped. laIndex is reused below
            ' for the attribute fields.
            If laIndex <> -1 Then laBufferFeature.Value(laIndex) = piName
            If laFeatureIndex <> -1 Then laBufferFeature.Value(laFeatureIndex) = piDescription

            If Not piDGenProp Is Nothing Then
                For Each lyKey As String In piDGenProp.Keys

                    'Field name stored as {type}-{field name}
                    Dim lzValueParam As String = piKeyList(lyKey)
                    Dim laParams() As String = Split(lzValueParam, "-")
                    laFieldname = laParams(1)
                    laKey = piDGenProp(lyKey)
                    ' A Nothing value leaves the field null.
                    If laKey Is Nothing Then Continue For

                    laIndex = piParamFeatureClass.FindField(laFieldname)
                    If laIndex <> -1 Then
                        laField = piParamFeatureClass.Fields.Field(laIndex)
                        If laField.Editable = False Then
                            Continue For
                        End If
                        'Numeric field with non numeric value
                        If laField.Type < esriFieldType.esriFieldTypeString Then
                            If Not Double.TryParse(laKey, System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture, Nothing) Then laKey = "0"

                        End If

                        If laField.Type = esriFieldType.esriFieldTypeInteger Then
                            ' Integer fields round the parsed number with banker's rounding, so
                            ' "3.7" stores 4 and "2.5" stores 2.
                            laBufferFeature.Value(laIndex) = CLng(Double.Parse(laKey, System.Globalization.CultureInfo.InvariantCulture))

                        ElseIf laField.Type = esriFieldType.esriFieldTypeSmallInteger Then
                            laBufferFeature.Value(laIndex) = CInt(Double.Parse(laKey, System.Globalization.CultureInfo.InvariantCulture))

                        ElseIf laField.Type = esriFieldType.esriFieldTypeDouble Or laField.Type = esriFieldType.esriFieldTypeSingle Then
                            laBufferFeature.Value(laIndex) = Double.Parse(laKey, System.Globalization.CultureInfo.InvariantCulture)
                        Else
                            laBufferFeature.Value(laIndex) = laKey

                        End If

                    End If
                Next
            End If


            ' The feature is written through the cursor and flushed at once, so the row exists
            ' when the next placemark is read.
            Dim laBadExp As Object = laFCursor.InsertFeature(laBufferFeature)
            laFCursor.Flush()

            ' This second increment is separate from the one in LoadXmlData, so each stored
            ' feature raises the shared counter twice.
            lzTraceCount = lzTraceCount + 1

            Exit Sub

        Catch
            ' Any failure while building the shape or setting values is reported here. This
            ' feature is then dropped, and the import goes on.
            Call ShowMessage("Error: " & Err.Description & psGetAddress(), "Store feature", False)
        Finally
            ' The cursor and buffer are released on every exit path, including the early Exit Sub
            ' after a successful insert.
            ComRelease(laFCursor)
            ComRelease(laBufferFeature)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True when every key of the first dictionary is also a key of the second. Values are
    ''' ignored, and an empty first dictionary gives True, so callers test both directions to
    ''' compare field sets.
    ''' </summary>
    Private Function deIdenticalLists(ByRef piFirstDic As Generic.Dictionary(Of String, String),
                                      ByRef piSecondDic As Generic.Dictionary(Of String, String)) As Boolean
        For Each laKey As String In piFirstDic.Keys
            If piSecondDic.ContainsKey(laKey) = False Then
                deIdenticalLists = False
                Exit Function
            End If
        Next
        deIdenticalLists = True
    End Function

#End Region

End Class
End Namespace
