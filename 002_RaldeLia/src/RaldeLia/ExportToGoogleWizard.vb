' Runs a two-page wizard that writes the feature layers of the focus map to an indented UTF-8 XML
' file through XmlTextWriter, and zips that file when the output name ends in the GetText(87427)
' extension. Page one gathers the name, description, output path, coordinate precision and which
' features to take. Page two is a grid of per-layer settings, edited through popup lists placed
' over the clicked cell. On Finish, LaunchKMLMaker makes three passes over the layer table: styles
' from each renderer via Getstyle, then labels, then features via GenerateKML, which asks GetField
' for each feature's class and reads cursors sorted by GetFeatures. The KMLLayer objects in
' cvLayers, keyed by layer name, give field lists and layer type to the grid handlers and take the
' table's settings during export, while cTrackCancel and cProgressDialog are shared by the export
' steps for progress and cancelling.
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Framework
Imports System.Xml
Imports System.IO

Namespace RaldeLia
Public Class ExportToGoogleWizard
    Private Structure LabelData
        Dim labelName As String
        Dim attDictionary As Dictionary(Of String, String)
        Dim labelCoords As String
    End Structure

    Private cLayerFields As layerFields
    ''' <summary>
    ''' Holds KMLLayer objects keyed by layer name. The grid handlers look them up by the name in
    ''' column 0, and LaunchKMLMaker receives this same collection as cLayers, so its Remove and Add
    ''' calls act on this field.
    ''' </summary>
    Private cvLayers As Collection = New Collection ' Layers collection
    ''' <summary>
    ''' WGS 1984 geographic reference built in the constructor and handed to each WriteFeature call
    ''' in GenerateKML.
    ''' </summary>
    Private cSpatialReference As ISpatialReference2

    ''' <summary>
    ''' Maps each symbol name shown in lstSymbols to a second localized string; it is passed to
    ''' WriteGroup when layer styles are written.
    ''' </summary>
    Private cSymbolStyles As Dictionary(Of String, String) = New Dictionary(Of String, String)
    ''' <summary>
    ''' Column and row of the last clicked grid cell. The lstOptions, lstSymbols and key-press
    ''' handlers write to or test this cell, so they depend on dg_CellClick1 having run first.
    ''' </summary>
    Private cIndex As Integer
    Private cIndexRow As Integer
    ''' <summary>
    ''' Cancel tracker bound to the progress dialog by the factory in LaunchKMLMaker; GenerateKML
    ''' polls it once per feature.
    ''' </summary>
    Private cTrackCancel As ITrackCancel = New ESRI.ArcGIS.Display.CancelTrackerClass
    Private cProgressDialog As IProgressDialog2
    ''' <summary>
    ''' Last answer from cTrackCancel.Continue in GenerateKML; False ends the feature loop of the
    ''' current layer.
    ''' </summary>
    Private cContinue As Boolean = True
    Private cWGTEGeneral As etgw_100_92.WGTEGeneralFR
    ''' <summary>
    ''' Set once in the constructor; when False, GenerateKML stops each layer after its 101st
    ''' feature.
    ''' </summary>
    Private cLicensed As Boolean
    ''' <summary>
    ''' Makes the feature-limit message appear once per wizard instance, even when several layers
    ''' reach the limit.
    ''' </summary>
    Private cLimitShown As Boolean = False
    Private cMsgCount As Integer = 0

    ''' <summary>
    ''' Builds the output spatial reference, loads the layers, fills the symbol list and sizes the
    ''' grid. When LoadLayers returns Nothing or an empty collection, a message is shown and Close
    ''' is called, and the rest of the setup is skipped, including the symbol styles and the licence
    ''' check.
    ''' </summary>
    Public Sub New()
        System.Windows.Forms.Application.DoEvents()

        InitializeComponent()

        Dim layers As Collection
        Dim pGeoCS As IGeographicCoordinateSystem
        Dim pSREnv As SpatialReferenceEnvironment = New SpatialReferenceEnvironment
        ' The geographic WGS 1984 system is created through the factory interface of
        ' SpatialReferenceEnvironment.
        pGeoCS = CType(pSREnv, ISpatialReferenceFactory).CreateGeographicCoordinateSystem(esriSRGeoCSType.esriSRGeoCS_WGS1984)
        cSpatialReference = CType(pGeoCS, ISpatialReference2)
        ' A false origin of (-180, -90) puts every valid longitude and latitude in the positive
        ' range. With 1000000 units per degree, the coordinate resolution is 0.000001 degree.
        cSpatialReference.SetFalseOriginAndUnits(-180, -90, 1000000)

        layers = New Collection
        ' The empty Collection created just above is replaced by the result of LoadLayers, which
        ' may be Nothing. Both checks below lead to the same message.
        layers = Me.LoadLayers("All")
        If layers Is Nothing Then
            MsgBox(LocalStrings.GetText(109534), MsgBoxStyle.OkOnly, LocalStrings.GetText(109593))
            Close()
            Exit Sub
        End If
        If layers.Count = 0 Then
            MsgBox(LocalStrings.GetText(109534), MsgBoxStyle.OkOnly, LocalStrings.GetText(109593))
            Close()
            Exit Sub
        End If

        ' The twelve keys here come from the same GetText ids used as the lstSymbols item texts
        ' below, so a symbol picked in the list can be looked up in cSymbolStyles. Dictionary.Add
        ' throws if two ids give the same text.
        cSymbolStyles.Add(LocalStrings.GetText(43489), LocalStrings.GetText(43506))
        cSymbolStyles.Add(LocalStrings.GetText(43633), LocalStrings.GetText(43650))
        cSymbolStyles.Add(LocalStrings.GetText(43777), LocalStrings.GetText(43792))
        cSymbolStyles.Add(LocalStrings.GetText(43911), LocalStrings.GetText(43922))
        cSymbolStyles.Add(LocalStrings.GetText(44027), LocalStrings.GetText(44040))
        cSymbolStyles.Add(LocalStrings.GetText(7513), LocalStrings.GetText(44147))
        cSymbolStyles.Add(LocalStrings.GetText(44256), LocalStrings.GetText(44273))
        cSymbolStyles.Add(LocalStrings.GetText(44384), LocalStrings.GetText(44393))
        cSymbolStyles.Add(LocalStrings.GetText(44496), LocalStrings.GetText(44509))
        cSymbolStyles.Add(LocalStrings.GetText(44622), LocalStrings.GetText(44631))
        cSymbolStyles.Add(LocalStrings.GetText(44738), LocalStrings.GetText(44745))
        cSymbolStyles.Add(LocalStrings.GetText(44860), LocalStrings.GetText(44875))

        'List of symbols to use
        lstSymbols.SmallImageList = symbolImageList
        ' The second argument is the image index into symbolImageList, so item n shows image n-1.
        ' This order must match the order of the images in that list.
        Dim symItem1 As New ListViewItem(LocalStrings.GetText(43489), 0)
        Dim symItem2 As New ListViewItem(LocalStrings.GetText(43633), 1)
        Dim symItem3 As New ListViewItem(LocalStrings.GetText(43777), 2)
        Dim symItem4 As New ListViewItem(LocalStrings.GetText(43911), 3)
        Dim symItem5 As New ListViewItem(LocalStrings.GetText(44027), 4)
        Dim symItem6 As New ListViewItem(LocalStrings.GetText(7513), 5)
        Dim symItem7 As New ListViewItem(LocalStrings.GetText(44256), 6)
        Dim symItem8 As New ListViewItem(LocalStrings.GetText(44384), 7)
        Dim symItem9 As New ListViewItem(LocalStrings.GetText(44496), 8)
        Dim symItem10 As New ListViewItem(LocalStrings.GetText(44622), 9)
        Dim symItem11 As New ListViewItem(LocalStrings.GetText(44738), 10)
        Dim symItem12 As New ListViewItem(LocalStrings.GetText(44860), 11)

        ' A width of -2 makes the ListView column size itself to fit its header text.
        lstSymbols.Columns.Add(LocalStrings.GetText(149352), -2, HorizontalAlignment.Left)

        lstSymbols.Items.AddRange(New ListViewItem() {symItem1, symItem2, symItem3, symItem4, _
                                            symItem5, symItem6, symItem7, symItem8, _
                                            symItem9, symItem10, symItem11, symItem12})


        'Resize control grid
        If pFlexGrid.RowCount > 5 Then
            'Resize columns to fill not used space
            pFlexGrid.Columns(0).Width = 85
            ' In this branch, with more than five rows, columns 0, 1 and 4 get fixed widths and
            ' the grid keeps its designed height.
            pFlexGrid.Columns(1).Width = 85
            pFlexGrid.Columns(4).Width = 75
        Else
            ' With five rows or fewer, the grid shrinks to 20 pixels per row plus 22 for the
            ' header, so 3 rows give a height of 82.
            pFlexGrid.Height = (pFlexGrid.RowCount * 20) + 22
        End If

        pFlexGrid.Refresh() 'Refresh the flexgrid


        cWGTEGeneral = New etgw_100_92.WGTEGeneralFR
        Dim IDCode As String = String.Empty
        Dim Ced As String = String.Empty
        ' Only the returned flag is kept. It decides in GenerateKML whether the per-layer feature
        ' limit applies.
        cLicensed = cWGTEGeneral.IsLicensed(IDCode, Ced)

        ' Help text for page one and the default grid hint; dg_CellLeave1 puts the same
        ' GetText(144597) text back when the mouse leaves a cell.
        WizardPage1.HelpText = LocalStrings.GetText(149375)
        labHelp.Text = LocalStrings.GetText(144597)

    End Sub

    ''' <summary>
    ''' Sets fixed widths for the wizard frame, its help panel and its title and description labels
    ''' when the form loads.
    ''' </summary>
    Private Sub Wizard1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Wizard1.Load
        Wizard1.Width = 680
        Wizard1.pnlHelp.Width = 380
        Wizard1.labTitle.Width = 360
        Wizard1.labDescription.Width = 360
    End Sub

    'Open the help on F1
    Private Sub FormHelp_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Only F1 is handled. It opens the GetText(143633) help for this window, the same target
        ' as the wizard's Help button.
        Select Case e.KeyCode
            Case Keys.F1
                HTMLHelp(Handle.ToInt32(), LocalStrings.GetText(143633))
        End Select
    End Sub

    'Open the help from the wizard
    Private Sub NorlaTro_HelpClick() Handles Wizard1.HelpClick

        Dim ih As Integer = Handle.ToInt32()
        Dim hf As String = LocalStrings.GetText(143633)
        HTMLHelp(ih, hf)
    End Sub


    Private Sub NorlaTro_CancelClick() Handles Wizard1.CancelClick
        Dim ch As MsgBoxResult
        ' The form closes only after a Yes answer; otherwise the wizard stays on its current page.
        ch = MsgBox(LocalStrings.GetText(109046), MsgBoxStyle.Question + MsgBoxStyle.YesNo, LocalStrings.GetText(109131))
        If ch = MsgBoxResult.Yes Then Me.Close()
        Exit Sub
    End Sub


    ''' <summary>
    ''' Moving onto page two enables Finish, shrinks the help panel to 50 pixels, clears the page
    ''' help and shows the grid at the top of the page.
    ''' </summary>
    Private Sub Wizard1_OnMoveNext(ByVal x As NorlaTro.WizardPage) Handles Wizard1.OnMoveNext
        'LOAD PAGE 2
        If x Is WizardPage2 Then
            MakeFinish()
            Wizard1.pnlHelp.Height = 50
            WizardPage2.HelpText = ""
            WizardPage2.Width = 670
            pFlexGrid.Top = 10
            pFlexGrid.Visible = True
        End If
    End Sub


    ''' <summary>
    ''' Restores the 250-pixel help panel that Wizard1_OnMoveNext reduces on page two.
    ''' </summary>
    Private Sub Wizard1_OnMoveBack(ByVal x As NorlaTro.WizardPage) Handles Wizard1.OnMoveBack
        Wizard1.pnlHelp.Height = 250
    End Sub


    ''' <summary>
    ''' Collects the page 1 settings, hides the form, runs the export, shows the result form at the
    ''' wizard's position, then closes. Exceptions show a message and bring the wizard back.
    ''' </summary>
    Private Sub Wizard1_FinishClick() Handles Wizard1.FinishClick
        Dim pApp As IApplication = CType(gApp, IApplication)
        Dim pMap As ESRI.ArcGIS.Carto.IMap
        Dim pMxDocument As ESRI.ArcGIS.ArcMapUI.IMxDocument = CType(pApp.Document, ESRI.ArcGIS.ArcMapUI.IMxDocument)
        pMap = pMxDocument.FocusMap

        Try
            Dim bKMLOK As Boolean
            Dim response As String
            Dim frmResult As ExportResultForm
            Dim nPrec As Integer

            'GET GENERAL PROPERTIES
            Dim sOutputTitle As String = Me.Text
            Dim sOutputDescription As String
            Dim sOutputResult As String
            Dim sOutputName As String = txtName.Text
            sOutputDescription = txtDescription.Text
            sOutputResult = txtResult.Text
            Dim sLayerFromDropDown As String

            ' When no option button is checked, sSelection stays empty, and LaunchKMLMaker then
            ' takes the branch that exports every feature of each layer.
            Dim sSelection As String = String.Empty
            If opAll.Checked Then
                sSelection = LocalStrings.GetText(143664)
            ElseIf opDef.Checked Then
                sSelection = LocalStrings.GetText(143671)
            ElseIf opSel.Checked Then
                sSelection = LocalStrings.GetText(143678)
            ElseIf opVis.Checked Then
                sSelection = LocalStrings.GetText(143685)
            End If

            ' CInt throws on empty or non-numeric text, and the Catch below reports it and shows
            ' the wizard again. HideShow keeps Next disabled while txtPrec is empty.
            nPrec = CInt(txtPrec.Text)
            sLayerFromDropDown = String.Empty

            response = LocalStrings.GetText(109163)

            ' The form is hidden for the length of the export; the Catch shows it again on
            ' failure.
            Me.Hide()
            ShowMessage(LocalStrings.GetText(109206), sOutputTitle, True)

            ' layersTable supplies one row per layer with its settings. cvLayers is passed as
            ' cLayers, so LaunchKMLMaker updates this form's collection directly.
            bKMLOK = LaunchKMLMaker(sOutputName, sOutputDescription, sOutputResult, sSelection, nPrec, layersTable, cvLayers)

            frmResult = New ExportResultForm
            frmResult.Text = sOutputTitle

            ' LaunchKMLMaker catches its own errors and returns False, so both outcomes arrive
            ' here and pick the result text and messages.
            If bKMLOK = True Then
                frmResult.lblResult.Text = LocalStrings.GetText(53674)
                ShowMessage(LocalStrings.GetText(109219), sOutputTitle, True)
                ShowMessage(LocalStrings.GetText(109238), "", False)
            Else
                frmResult.lblResult.Text = LocalStrings.GetText(109329)
                ShowMessage(LocalStrings.GetText(109519), sOutputTitle, True)
                ShowMessage(LocalStrings.GetText(109238), "", False)
            End If

            ' The manual start position lets the result form open at the spot where the hidden
            ' wizard was.
            frmResult.StartPosition = FormStartPosition.Manual
            frmResult.Left = Me.Left
            frmResult.Top = Me.Top
            frmResult.ShowDialog()
            Me.Close()
            Return
        Catch ex As Exception
            ShowMessage(LocalStrings.GetText(109519) + ex.Message, Me.Text, True)
            ' Show is skipped when the form is already disposed, as after a Close.
            If Not Me.IsDisposed Then Me.Show()
            Return
        Finally
            'Dispose
            ReleaseObjectToIUnknown(pMxDocument)
        End Try
    End Sub

    Private Sub txtName_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtName.TextChanged
        HideShow()
    End Sub

    Private Sub txtDescription_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDescription.TextChanged
        HideShow()
    End Sub


    ''' <summary>
    ''' Picks the output path with a save dialog. An OK with an empty name clears txtResult.
    ''' HideShow runs even after Cancel, so Next reflects the current fields.
    ''' </summary>
    Private Sub cmdresultShape_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdResultShape.Click

        FileSaveDialog.Filter = LocalStrings.GetText(143692)
        FileSaveDialog.Title = LocalStrings.GetText(143811)
        If FileSaveDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
            If FileSaveDialog.FileName <> String.Empty Then
                txtResult.Text = FileSaveDialog.FileName
            Else
                txtResult.Text = String.Empty
            End If
        End If
        HideShow()
    End Sub

    ''' <summary>
    ''' Filtering is left to HandleKeyforDecimalTextBox; when it returns True, e.Handled drops the
    ''' key before it reaches the box.
    ''' </summary>
    Private Sub txtPrec_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles txtPrec.KeyPress
        'Handle the boxes
        Dim sKey As Char
        Dim oCBname As TextBox = CType(sender, TextBox)
        sKey = e.KeyChar
        e.Handled = HandleKeyforDecimalTextBox(oCBname, sKey)

    End Sub

    Private Sub txtPrec_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPrec.TextChanged
        HideShow()
    End Sub

    ''' <summary>
    ''' Next is enabled only when the name, description, output path and precision are all
    ''' non-empty; the first empty one disables it and returns. Content is not checked here, so a
    ''' precision that does not convert shows up as an exception at Finish.
    ''' </summary>
    Private Sub HideShow()
        'HIDE/SHOW IMPORTANT BUTTONS IF USER READY TO ADVANCE
        If txtName.Text = String.Empty Then
            Wizard1.CurrentPage.NextEnabled = False
            Exit Sub
        End If
        If txtDescription.Text = String.Empty Then
            Wizard1.CurrentPage.NextEnabled = False
            Exit Sub
        End If
        If txtResult.Text = String.Empty Then
            Wizard1.CurrentPage.NextEnabled = False
            Exit Sub
        End If
        If txtPrec.Text = String.Empty Then
            Wizard1.CurrentPage.NextEnabled = False
            Exit Sub
        End If
        Wizard1.CurrentPage.NextEnabled = True
    End Sub


    ''' <summary>
    ''' Enables Finish on the current page; Wizard1_OnMoveNext calls it when page two is reached.
    ''' </summary>
    Private Sub MakeFinish()
        Wizard1.CurrentPage.FinishEnabled = True
    End Sub

    ''' <summary>
    ''' Returns True after the whole file is written, and zipped when needed. Returns False when an
    ''' exception is caught or when a layer is not valid. On every exit the Finally block hides the
    ''' progress dialog, closes the writer and deletes the temporary folder if it is still there.
    ''' </summary>
    Private Function LaunchKMLMaker(ByVal sOutputName As String, ByVal sOutputDescription As String, ByVal sOutputResult As String, ByVal sSelection As String, ByVal nPrec As Integer, ByRef cDataTable As DataTable, ByRef cLayers As Collection) As Boolean

        Dim objKMLLayer As KMLLayer
        Dim pApp As IApplication = CType(gApp, IApplication)
        Dim pFeatLayer As IFeatureLayer
        Dim pMap As ESRI.ArcGIS.Carto.IMap
        Dim pMxDocument As ESRI.ArcGIS.ArcMapUI.IMxDocument = CType(pApp.Document, ESRI.ArcGIS.ArcMapUI.IMxDocument)
        pMap = pMxDocument.FocusMap

        Dim sOutputFile As String
        Dim theDir As String
        Dim sTime As Double = DateAndTime.Timer
        theDir = String.Empty
        Dim cWriter As XmlTextWriter = Nothing

        Try
            Dim sTime2 As Double
            Dim sLayerFromDropDown As String

            ' The extension test takes the last three characters of the output path in upper case,
            ' so a path ending in '.abc' is tested as 'ABC'.
            Dim sFileExt As String = UCase(Strings.Right(sOutputResult, 3))
            If sFileExt = LocalStrings.GetText(87427) Then
                Dim resultPath As String = getTempFolder()
                Dim fi As System.IO.FileInfo = My.Computer.FileSystem.GetFileInfo(sOutputResult)
                ' The temporary folder name is the temp path, then GetText(41477), then the file
                ' name minus its last four characters, so 'parks.abc' gives 'parks'.
                theDir = resultPath + LocalStrings.GetText(41477) + Strings.Left(fi.Name, Len(fi.Name) - 4)
                Dim i As Integer = 1
                ' If that folder exists, numbered variants are tried from 1 upward. With 'parks'
                ' and 'parks1' present, the folder 'parks2' is created and used.
                If My.Computer.FileSystem.DirectoryExists(theDir) Then
                    Dim newDirectory As String = theDir + i.ToString
                    Do While My.Computer.FileSystem.DirectoryExists(newDirectory)
                        i = i + 1
                        newDirectory = theDir + i.ToString
                    Loop
                    My.Computer.FileSystem.CreateDirectory(newDirectory)
                    theDir = newDirectory
                Else
                    My.Computer.FileSystem.CreateDirectory(theDir)
                End If

                ' The XML is first written inside the temporary folder. After the writer is
                ' closed, the file is added to the archive at sOutputResult and the folder is
                ' deleted.
                sOutputFile = theDir + LocalStrings.GetText(87434)
            Else
                ' Any other extension writes the XML straight to the chosen path with no temporary
                ' folder. theDir then stays empty, and the Finally block deletes nothing.
                sOutputFile = sOutputResult
            End If


            'Progress dialog initialization
            Dim pProDlgFact As IProgressDialogFactory
            ' CheckTime sets the interval between cancel checks. The factory binds cTrackCancel to
            ' the dialog, so the dialog's cancel button is what GenerateKML sees through
            ' cTrackCancel.Continue.
            cTrackCancel.CheckTime = 10
            pProDlgFact = New ProgressDialogFactory
            cProgressDialog = CType(pProDlgFact.Create(cTrackCancel, 0), IProgressDialog2)
            Dim sTitle As String = LocalStrings.GetText(143850)
            With cProgressDialog
                .CancelEnabled = True
                .Title = sTitle
                .Description = LocalStrings.GetText(143925)
                .Animation = esriProgressAnimationTypes.esriProgressSpiral
            End With

            ' The writer creates or overwrites the file, and everything below goes through this
            ' one writer. The two WriteEndElement calls after the feature pass close the Document
            ' and root elements opened here.
            cWriter = New XmlTextWriter(sOutputFile, System.Text.Encoding.UTF8)
            cWriter.Formatting = Formatting.Indented


            cWriter.WriteStartDocument()
            ' A root element with one attribute, then the Document element that holds the output
            ' name, the GetText(87692) element and the description.
            cWriter.WriteStartElement(LocalStrings.GetText(87569)) 'root element
            cWriter.WriteAttributeString(LocalStrings.GetText(87576), LocalStrings.GetText(87587))

            cWriter.WriteStartElement(LocalStrings.GetText(87648)) 'Document node

            cWriter.WriteElementString(LocalStrings.GetText(42872), sOutputName)

            cWriter.WriteElementString(LocalStrings.GetText(87692), LocalStrings.GetText(41107))
            ' A fixed GetText(143958) suffix is appended to the user's description.
            cWriter.WriteElementString(LocalStrings.GetText(87701), sOutputDescription + LocalStrings.GetText(143958))

            cProgressDialog.Description = LocalStrings.GetText(144015)

            'Read the layer properties from the table and write the styles
            '--------------------------------------------
            For Each tblRow As DataRow In cDataTable.Rows
                ' Pass one, for each table row: the Layer column names the map layer and is also
                ' the key of its KMLLayer in cLayers. A name with no matching key makes the
                ' Collection lookup throw, which fails the whole export.
                sLayerFromDropDown = tblRow.Item("Layer").ToString
                pFeatLayer = GetFeatureLayer(sLayerFromDropDown)

                'Get the objKMLLayer to store all layer properties
                objKMLLayer = CType(cLayers(sLayerFromDropDown), KMLLayer)

                'Assign the layer object
                objKMLLayer.layerFC = pFeatLayer.FeatureClass

                'Set Layer Properties on the Object
                objKMLLayer.layerNameField = CStr(tblRow.Item("cName"))                                  'The selected name field
                ' These conversions throw on DBNull or on text that does not convert, which ends
                ' the export through the Catch below.
                objKMLLayer.layerTransparency = CInt(tblRow.Item(LocalStrings.GetText(141589)))          'The layer transparency
                objKMLLayer.layerZFrom = CStr(tblRow.Item(LocalStrings.GetText(141613)))                 'Where the Z comes from
                objKMLLayer.layerZValue = CStr(tblRow.Item("Constant"))                                  'Constant value or field
                objKMLLayer.layerZUnits = CStr(tblRow.Item("Units"))
                objKMLLayer.settingAltitude = CStr(tblRow.Item("Mode"))                                  'Altitude mode
                objKMLLayer.bExtrude = CBool(tblRow.Item("Extrude"))                                     'Should Google extrude our polygons?
                objKMLLayer.bLabel = CBool(tblRow.Item(LocalStrings.GetText(7489)))                      'Should We add labels or not?
                objKMLLayer.labelSymbol = CStr(tblRow.Item("Symbol"))                                    'The symbol of the label point
                objKMLLayer.labelScale = CDbl(tblRow.Item("ScaleVis"))                                   'The label scale


                'If the layer is not valid, DONT EXPORT
                '--------------------------------------
                If Not pFeatLayer.Valid Then
                    ' An invalid layer stops the whole export instead of skipping that layer. Exit
                    ' Function returns False, and the styles already written stay in the partly
                    ' built file that Finally closes.
                    MsgBox(LocalStrings.GetText(49023) + pFeatLayer.Name + LocalStrings.GetText(49108), MsgBoxStyle.OkOnly, LocalStrings.GetText(214))
                    Exit Function
                End If

                If TypeOf pFeatLayer Is IFeatureLayer Then
                    'Get style for the layer and write it
                    objKMLLayer.styleDictionary = Getstyle(pFeatLayer, objKMLLayer.layerType, objKMLLayer.layerTransparency)
                    ' Getstyle's dictionary is stored on the layer before WriteGroup runs, and
                    ' pass three reads it again through styleDictionary. If Getstyle returned
                    ' Nothing after an error, those later lookups throw.
                    WriteGroup(objKMLLayer, cWriter, cSymbolStyles)
                End If


                ' cLayers is this form's cvLayers passed by reference, so the object is removed
                ' and added again under the same key. That key stays valid for passes two and
                ' three and for the grid handlers.
                cLayers.Remove(sLayerFromDropDown)
                cvLayers.Add(objKMLLayer, sLayerFromDropDown)

            Next


            'OBTAIN ALL LABELS
            cProgressDialog.Description = LocalStrings.GetText(144054)

            ' Pass two writes the labels of every layer after all styles are written and before
            ' any feature.
            For Each tblRow As DataRow In cDataTable.Rows
                sLayerFromDropDown = tblRow.Item("Layer").ToString
                pFeatLayer = GetFeatureLayer(sLayerFromDropDown)

                objKMLLayer = CType(cLayers(sLayerFromDropDown), KMLLayer)

                WriteLabels(objKMLLayer, cWriter)
            Next


            'EXPORT THE FEATURES OF EACH LAYER
            For Each tblRow As DataRow In cDataTable.Rows
                sLayerFromDropDown = tblRow.Item("Layer").ToString
                pFeatLayer = GetFeatureLayer(sLayerFromDropDown)

                objKMLLayer = CType(cLayers(sLayerFromDropDown), KMLLayer)

                cProgressDialog.Description = LocalStrings.GetText(144109) + sLayerFromDropDown

                Dim pQueryFilter As IQueryFilter
                Dim pFeatSelection As IFeatureSelection
                Dim pSelectionSet As ISelectionSet
                Dim nFeatures As Integer

                ' Pass three chooses pQueryFilter and pSelectionSet from sSelection. Only the
                ' definition-query option builds a filter. The selection and visible-extent
                ' options read the layer's selection set. Any other value, including empty, counts
                ' and exports all features.
                pQueryFilter = Nothing
                If sSelection = LocalStrings.GetText(143671) Then
                    'Definition query
                    Dim pLayerDef As IFeatureLayerDefinition = CType(pFeatLayer, IFeatureLayerDefinition)
                    ' An empty definition expression gives a filter with an empty where clause,
                    ' which matches every feature.
                    Dim sDefinition As String = pLayerDef.DefinitionExpression
                    pQueryFilter = New QueryFilter
                    pQueryFilter.WhereClause = sDefinition
                    pSelectionSet = Nothing
                    nFeatures = objKMLLayer.layerFC.FeatureCount(pQueryFilter)
                ElseIf sSelection = LocalStrings.GetText(143678) Then
                    'Selected features
                    pFeatSelection = CType(pFeatLayer, IFeatureSelection)
                    pSelectionSet = pFeatSelection.SelectionSet
                    nFeatures = pSelectionSet.Count
                ElseIf sSelection = LocalStrings.GetText(143685) Then
                    'Features in the visible extent
                    pFeatSelection = CType(pFeatLayer, IFeatureSelection)
                    ' The visible-extent option replaces the layer's current selection with the
                    ' features that intersect the map's current extent (esriSelectionResultNew).
                    ' The user's own selection on that layer is therefore gone after the export.
                    Dim pActiveView As IActiveView = CType(pMap, IActiveView)
                    Dim pEnvelope As IEnvelope = pActiveView.Extent
                    Dim pSpatialFilter As ISpatialFilter = New SpatialFilter
                    pSpatialFilter.SpatialRel = esriSpatialRelEnum.esriSpatialRelIntersects
                    pSpatialFilter.Geometry = pEnvelope
                    pFeatSelection.SelectFeatures(pSpatialFilter, esriSelectionResultEnum.esriSelectionResultNew, False)
                    pFeatSelection.SelectionChanged()
                    pSelectionSet = pFeatSelection.SelectionSet
                    nFeatures = pSelectionSet.Count
                Else
                    pQueryFilter = Nothing
                    pSelectionSet = Nothing
                    nFeatures = objKMLLayer.layerFC.FeatureCount(Nothing)
                End If

                ' A layer with no features in the chosen subset gets a message and no feature
                ' element, because GenerateKML is not called for it.
                If nFeatures = 0 Then
                    ShowMessage(LocalStrings.GetText(144142), LocalStrings.GetText(144209), False)
                Else
                    Dim pFeatCursor As IFeatureCursor = Nothing
                    ' Element 0 of the style header is the render type written by Getstyle. The
                    ' simple type reads features unsorted; the other types are sorted so that each
                    ' class arrives as one contiguous run.
                    Dim sRenderType As String = Split(objKMLLayer.styleDictionary(LocalStrings.GetText(42609)), LocalStrings.GetText(42628))(0)

                    If sRenderType = LocalStrings.GetText(42655) Then
                        ' For the two selection-based options pQueryFilter is Nothing, so the
                        ' search returns the whole selection set. Recycling is off, so each
                        ' returned feature is a separate object.
                        If sSelection = LocalStrings.GetText(143678) Or sSelection = LocalStrings.GetText(143685) Then
                            Dim pCursor As ICursor = Nothing
                            pSelectionSet.Search(pQueryFilter, False, pCursor)
                            pFeatCursor = CType(pCursor, IFeatureCursor)
                        Else
                            pFeatCursor = objKMLLayer.layerFC.Search(pQueryFilter, False)
                        End If
                    Else
                        'Sort the features by the renderer field
                        Dim sSortField As String = Split(objKMLLayer.styleDictionary(LocalStrings.GetText(42609)), LocalStrings.GetText(42628))(1)
                        ' Element 1 of the header is the renderer field. Unique-value headers sort
                        ' ascending. Class-break headers carry their sort flag as element 3 (1 for
                        ' ascending, 0 for descending), as Getstyle wrote it from
                        ' SortClassesAscending.
                        Dim nSortOrder As Integer
                        If sRenderType = LocalStrings.GetText(42631) Then
                            nSortOrder = 1
                        Else
                            nSortOrder = CInt(Split(objKMLLayer.styleDictionary(LocalStrings.GetText(42609)), LocalStrings.GetText(42628))(3))
                        End If
                        pFeatCursor = GetFeatures(objKMLLayer.layerFC, sSortField, nSortOrder, sSelection, pSelectionSet, pQueryFilter)
                    End If

                    ' Defaults are a Z constant of 0 and GetText(44994) for both extrude and
                    ' tessellate. The branches below change them from the layer's Z source and
                    ' altitude mode.
                    Dim dZConstant As Double = 0
                    Dim sAltitudeMode As String = String.Empty
                    Dim sExtrude As String = LocalStrings.GetText(44994)
                    Dim sTessellate As String = LocalStrings.GetText(44994)

                    ' The constant is read only when the Z source is the manual-value option
                    ' GetText(144240); CDbl throws on a non-numeric layerZValue.
                    If objKMLLayer.layerZFrom = LocalStrings.GetText(144240) Then
                        dZConstant = CDbl(objKMLLayer.layerZValue)
                    End If

                    ' When Z comes from the GetText(49872) source, the altitude mode and
                    ' tessellation are fixed and extrusion stays off whatever bExtrude says.
                    ' Otherwise the mode column picks GetText(87779) or GetText(87796), with
                    ' extrusion following the Extrude column. A mode matching neither falls back
                    ' to the same settings as the GetText(49872) source.
                    If objKMLLayer.layerZFrom = LocalStrings.GetText(49872) Then
                        sAltitudeMode = LocalStrings.GetText(87829)
                        sTessellate = LocalStrings.GetText(41107)
                    ElseIf objKMLLayer.settingAltitude = LocalStrings.GetText(86192) Then
                        sAltitudeMode = LocalStrings.GetText(87779)
                        If objKMLLayer.bExtrude Then sExtrude = LocalStrings.GetText(41107)
                    ElseIf objKMLLayer.settingAltitude = LocalStrings.GetText(86209) Then
                        sAltitudeMode = LocalStrings.GetText(87796)
                        If objKMLLayer.bExtrude Then sExtrude = LocalStrings.GetText(41107)
                    Else
                        sAltitudeMode = LocalStrings.GetText(87829)
                        sTessellate = LocalStrings.GetText(41107)
                    End If

                    Dim resultCollection As Collection = New Collection
                    GenerateKML(objKMLLayer, pFeatCursor, nFeatures, cWriter, nPrec, dZConstant, sAltitudeMode, sExtrude, sTessellate, resultCollection)
                End If
            Next


            'DISPOSE OF THE PROGRESS DIALOG
            cProgressDialog.HideDialog()
            sTime2 = DateAndTime.Timer
            ' These two calls close Document and root. They rely on the earlier passes and
            ' GenerateKML having closed every element they opened.
            cWriter.WriteEndElement()
            cWriter.WriteEndElement()
            cWriter.Flush()
            cWriter.Close()


            ' This repeats the extension test from the start. The temporary XML is packed into the
            ' archive at the chosen path and its folder removed, so the later Finally check finds
            ' no folder.
            If sFileExt = LocalStrings.GetText(87427) Then
                ' zip the kml file and get rid of it
                Dim zippedfile As IZipArchive = New ZipArchive
                ' CreateArchive starts the archive at the user's chosen path, and AddFile adds the
                ' written XML file to it.
                zippedfile.CreateArchive(sOutputResult)
                zippedfile.AddFile(sOutputFile)
                zippedfile.CloseArchive()

                My.Computer.FileSystem.DeleteDirectory(theDir, FileIO.DeleteDirectoryOption.DeleteAllContents)

            End If

            LaunchKMLMaker = True

        Catch ex As Exception
            ' Any exception from the passes, including one rethrown by GenerateKML, is reported
            ' here and turned into False; the caller then shows the failure text.
            ShowMessage(LocalStrings.GetText(109519) + ex.Message, Me.Name, True)
            LaunchKMLMaker = False
        Finally
            ' This cleanup runs on every exit path, including the Exit Function for an invalid
            ' layer. The writer is closed again even after the normal Close above. The temporary
            ' folder is deleted only if it still exists, which covers a failure before zipping.
            If cProgressDialog IsNot Nothing Then cProgressDialog.HideDialog()
            If cWriter IsNot Nothing Then cWriter.Close()
            If theDir <> String.Empty AndAlso My.Computer.FileSystem.DirectoryExists(theDir) Then
                My.Computer.FileSystem.DeleteDirectory(theDir, FileIO.DeleteDirectoryOption.DeleteAllContents)
            End If
        End Try

    End Function

    ''' <summary>
    ''' Builds a dictionary that describes the layer's renderer. The GetText(42609) key holds a
    ''' header that callers split on GetText(42628): element 0 is the render type, element 1 the
    ''' field and, for class breaks, element 2 the normalization field and element 3 the sort flag.
    ''' Every other key is a class name mapped to its symbol string. A multi-field unique-value
    ''' renderer or an unsupported renderer gives an empty dictionary, and an error gives Nothing.
    ''' </summary>
    Private Function Getstyle(ByVal pFeatLayer As ESRI.ArcGIS.Carto.IFeatureLayer, ByVal sType As String, ByVal sTransparency As Double) As Dictionary(Of String, String)
        'Returns the style in a dictionary

        Dim styleResult As New Dictionary(Of String, String)
        Dim fResult As Dictionary(Of String, String) = New Dictionary(Of String, String)

        Try

            Dim pGeoFeatureLayer As IGeoFeatureLayer = CType(pFeatLayer, IGeoFeatureLayer)
            Dim pRenderer As IFeatureRenderer
            pRenderer = pGeoFeatureLayer.Renderer
            Dim pLegendInfo As ILegendInfo = CType(pRenderer, ILegendInfo)


            If TypeOf (pRenderer) Is IUniqueValueRenderer Then

                Dim pUVrenderer As IUniqueValueRenderer = CType(pRenderer, IUniqueValueRenderer)

                If pUVrenderer.FieldCount > 1 Then
                    pUVrenderer = Nothing
                    ShowMessage(LocalStrings.GetText(144251), LocalStrings.GetText(144322), False)
                    Return fResult
                End If

                Dim fieldName As String = pUVrenderer.Field(0)
                fResult.Add(LocalStrings.GetText(42609), LocalStrings.GetText(144365) + fieldName) 'Output Field

                Dim sDefaultLabel As String = pUVrenderer.DefaultLabel
                Dim pDefaultSymbol As ISymbol = pUVrenderer.DefaultSymbol
                ' The renderer's own default label is discarded, and the default symbol is stored
                ' under the fixed key GetText(144380). GetField returns that key as the class for
                ' values that match no other key.
                sDefaultLabel = LocalStrings.GetText(144380)

                ' GetText(15813) layers store the marker color twice and the marker size divided
                ' by 12, so a size 18 marker stores 1.5. The GetText(7680) type stores the line
                ' color twice and the line width. The GetText(7513) type stores the fill color,
                ' the outline color and the outline width. Any other type adds nothing.
                If sType = LocalStrings.GetText(15813) Then
                    Dim pMarker As IMarkerSymbol = CType(pDefaultSymbol, IMarkerSymbol)
                    Dim pSymbolColor As String = UnlistedTransparentColor(pMarker.Color, sTransparency)
                    Dim pSize As String = CStr(pMarker.Size / 12)

                    fResult.Add(sDefaultLabel, pSymbolColor + LocalStrings.GetText(42628) + pSymbolColor + LocalStrings.GetText(42628) + pSize)
                ElseIf sType = LocalStrings.GetText(7680) Then

                    Dim pLine As ILineSymbol = CType(pDefaultSymbol, ILineSymbol)
                    Dim pSymbolColor As String = UnlistedTransparentColor(pLine.Color, sTransparency)
                    Dim pSize As String = pLine.Width.ToString

                    fResult.Add(sDefaultLabel, pSymbolColor + LocalStrings.GetText(42628) + pSymbolColor + LocalStrings.GetText(42628) + pSize)
                ElseIf sType = LocalStrings.GetText(7513) Then

                    Dim pFill As IFillSymbol = CType(pDefaultSymbol, IFillSymbol)
                    Dim pOLSymbolColor As String = UnlistedTransparentColor(pFill.Color, sTransparency)
                    Dim pSymbolColor As String
                    Dim pLine As ILineSymbol = pFill.Outline
                    pSymbolColor = UnlistedTransparentColor(pLine.Color, sTransparency)
                    Dim pSize As String = pLine.Width.ToString

                    fResult.Add(sDefaultLabel, pOLSymbolColor + LocalStrings.GetText(42628) + pSymbolColor + LocalStrings.GetText(42628) + pSize)

                End If

                ' Each renderer value becomes a key with its own symbol. A value equal to an
                ' existing key, such as the default key, makes Add throw, and the Catch then
                ' returns Nothing.
                For i As Integer = 0 To pUVrenderer.ValueCount - 1
                    sDefaultLabel = pUVrenderer.Value(i)
                    pDefaultSymbol = pUVrenderer.Symbol(sDefaultLabel)

                    If sType = LocalStrings.GetText(15813) Then
                        Dim pMarker As IMarkerSymbol = CType(pDefaultSymbol, IMarkerSymbol)
                        Dim pSymbolColor As String = UnlistedTransparentColor(pMarker.Color, sTransparency)
                        Dim pSize As String = CStr(pMarker.Size / 12)

                        fResult.Add(sDefaultLabel, pSymbolColor + LocalStrings.GetText(42628) + pSymbolColor + LocalStrings.GetText(42628) + pSize)
                    ElseIf sType = LocalStrings.GetText(7680) Then

                        Dim pLine As ILineSymbol = CType(pDefaultSymbol, ILineSymbol)
                        Dim pSymbolColor As String = UnlistedTransparentColor(pLine.Color, sTransparency)
                        Dim pSize As String = pLine.Width.ToString

                        fResult.Add(sDefaultLabel, pSymbolColor + LocalStrings.GetText(42628) + pSymbolColor + LocalStrings.GetText(42628) + pSize)
                    ElseIf sType = LocalStrings.GetText(7513) Then

                        Dim pFill As IFillSymbol = CType(pDefaultSymbol, IFillSymbol)
                        Dim pOLSymbolColor As String = UnlistedTransparentColor(pFill.Color, sTransparency)
                        Dim pSymbolColor As String
                        Dim pLine As ILineSymbol = pFill.Outline
                        pSymbolColor = UnlistedTransparentColor(pLine.Color, sTransparency)
                        Dim pSize As String = pLine.Width.ToString

                        fResult.Add(sDefaultLabel, pOLSymbolColor + LocalStrings.GetText(42628) + pSymbolColor + LocalStrings.GetText(42628) + pSize)

                    End If

                Next


            ElseIf TypeOf (pRenderer) Is IClassBreaksRenderer Then

                Dim pClassBreaksRenderer As IClassBreaksRenderer = CType(pRenderer, IClassBreaksRenderer)
                Dim pNormField As String = pClassBreaksRenderer.NormField
                Dim bAcceptClick As Boolean
                Dim iAcceptClick As Integer

                ' An empty normalization field is replaced by GetText(144413), which GetField
                ' reads as "no normalization".
                If Len(Trim(pNormField)) = 0 Then
                    pNormField = LocalStrings.GetText(144413)
                End If

                Dim pFieldName As String = pClassBreaksRenderer.Field   'Get the name of the Field in the Classbreaks rendering
                Dim pVal As Double = pClassBreaksRenderer.MinimumBreak
                ' SortClassesAscending is stored as 1 or 0, both in the header and in every class
                ' value. LaunchKMLMaker reads the header copy to choose the sort direction.
                bAcceptClick = pClassBreaksRenderer.SortClassesAscending

                If bAcceptClick = True Then
                    iAcceptClick = 1
                Else
                    iAcceptClick = 0
                End If

                fResult.Add(LocalStrings.GetText(42609), LocalStrings.GetText(144428) + pFieldName + LocalStrings.GetText(42628) + pNormField + LocalStrings.GetText(42628) + CStr(iAcceptClick))

                ' Class i runs from the previous break to Break(i), starting at MinimumBreak. With
                ' a minimum of 0 and breaks of 10, 20 and 30, the classes are 0-10, 10-20 and
                ' 20-30.
                For i As Integer = 0 To pClassBreaksRenderer.BreakCount - 1
                    Dim pBreakVal As Double = pClassBreaksRenderer.Break(i)    'the class break value
                    Dim pLabel As String = Replace(pClassBreaksRenderer.Label(i), LocalStrings.GetText(42628), "")   'remove the separators from the label
                    Dim pSymbol As ISymbol
                    Dim sSymbolValue As String


                    ' styleResult only records labels already seen. A repeated label skips its
                    ' break, and pVal is updated only at the end of the loop body. So with labels
                    ' A, A, B and breaks 10, 20, 30, A is 0-10 and B is 10-30.
                    If styleResult.ContainsKey(pLabel) Then
                        Continue For
                    Else
                        styleResult.Add(pLabel, LocalStrings.GetText(41107))
                    End If

                    'Sort order, lower and upper value of the class
                    sSymbolValue = CStr(iAcceptClick) + LocalStrings.GetText(42628) + CStr(pVal) + LocalStrings.GetText(42628) + CStr(pBreakVal)

                    ' sSymbolValue now holds the sort flag and the lower and upper bounds. The
                    ' symbol parts are put in front of them below, which gives six fields:
                    ' GetField reads element 4 as the lower bound and element 5 as the upper
                    ' bound.
                    pSymbol = pClassBreaksRenderer.Symbol(i)

                    If sType = LocalStrings.GetText(15813) Then
                        Dim pMarker As IMarkerSymbol = CType(pSymbol, IMarkerSymbol)
                        Dim pSymbolColor As String = UnlistedTransparentColor(pMarker.Color, sTransparency)
                        Dim pSize As String = CStr(pMarker.Size / 12)

                        sSymbolValue = pSymbolColor + LocalStrings.GetText(42628) + pSymbolColor + LocalStrings.GetText(42628) + pSize + LocalStrings.GetText(42628) + sSymbolValue
                    ElseIf sType = LocalStrings.GetText(7680) Then

                        Dim pLine As ILineSymbol = CType(pSymbol, ILineSymbol)
                        Dim pSymbolColor As String = UnlistedTransparentColor(pLine.Color, sTransparency)
                        Dim pSize As String = pLine.Width.ToString

                        sSymbolValue = pSymbolColor + LocalStrings.GetText(42628) + pSymbolColor + LocalStrings.GetText(42628) + pSize + LocalStrings.GetText(42628) + sSymbolValue
                    ElseIf sType = LocalStrings.GetText(7513) Then

                        Dim pFill As IFillSymbol = CType(pSymbol, IFillSymbol)
                        Dim pOLSymbolColor As String = UnlistedTransparentColor(pFill.Color, sTransparency)
                        Dim pLine As ILineSymbol = pFill.Outline
                        Dim pSymbolColor As String = UnlistedTransparentColor(pLine.Color, sTransparency)
                        Dim pSize As String = pLine.Width.ToString

                        sSymbolValue = pOLSymbolColor + LocalStrings.GetText(42628) + pSymbolColor + LocalStrings.GetText(42628) + pSize + LocalStrings.GetText(42628) + sSymbolValue

                    End If

                    fResult.Add(pLabel, sSymbolValue)
                    ' The upper bound becomes the lower bound of the next class.
                    pVal = pBreakVal
                Next


            ElseIf TypeOf (pRenderer) Is ISimpleRenderer Then

                Dim pSimpleRenderer As ISimpleRenderer = CType(pRenderer, ISimpleRenderer)
                Dim pSymbol As ISymbol

                pSymbol = pSimpleRenderer.Symbol
                ' For a simple renderer the header is just GetText(42655), and the single class
                ' uses the same text as its key. GenerateKML then gives every feature the layer
                ' name as its style without calling GetField.
                fResult.Add(LocalStrings.GetText(42609), LocalStrings.GetText(42655))


                If sType = LocalStrings.GetText(15813) Then
                    Dim pMarker As IMarkerSymbol = CType(pSymbol, IMarkerSymbol)
                    Dim pSymbolColor As String = UnlistedTransparentColor(pMarker.Color, sTransparency)
                    Dim pSize As String = CStr(pMarker.Size / 12)

                    fResult.Add(LocalStrings.GetText(42655), pSymbolColor + LocalStrings.GetText(42628) + pSymbolColor + LocalStrings.GetText(42628) + pSize)
                ElseIf sType = LocalStrings.GetText(7680) Then

                    Dim pLine As ILineSymbol = CType(pSymbol, ILineSymbol)
                    Dim pSymbolColor As String = UnlistedTransparentColor(pLine.Color, sTransparency)
                    Dim pSize As String = pLine.Width.ToString

                    fResult.Add(LocalStrings.GetText(42655), pSymbolColor + LocalStrings.GetText(42628) + pSymbolColor + LocalStrings.GetText(42628) + pSize)

                ElseIf sType = LocalStrings.GetText(7513) Then

                    Dim pFill As IFillSymbol = CType(pSymbol, IFillSymbol)
                    Dim pOLSymbolColor As String = UnlistedTransparentColor(pFill.Color, sTransparency)
                    Dim pLine As ILineSymbol = pFill.Outline
                    Dim pSymbolColor As String = UnlistedTransparentColor(pLine.Color, sTransparency)
                    Dim pSize As String = pLine.Width.ToString

                    fResult.Add(LocalStrings.GetText(42655), pOLSymbolColor + LocalStrings.GetText(42628) + pSymbolColor + LocalStrings.GetText(42628) + pSize)

                End If

            Else

                'Not one of the three expected renderer types
                pRenderer = Nothing
            End If


            Return fResult

        Catch
            ' On error, a message with the error text and stack trace is shown and Nothing is
            ' returned instead of a partial dictionary.
            Dim message As String = LocalStrings.GetText(41675) + Err.Description + getStackTrace()
            ShowMessage(message, LocalStrings.GetText(144441), False)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Returns the style reference for one feature: style (the layer name), then GetText(41477),
    ''' then the matching class key from styleField. An empty result means the feature fits no class
    ''' or an error occurred, and GenerateKML then skips the feature.
    ''' </summary>
    Private Function GetField(ByVal Row As IFeature, ByVal style As String, ByVal styleField As Dictionary(Of String, String)) As String

        Dim fieldIndex2 As Integer
        Dim fFound As Boolean
        Dim bFinalDecision As Boolean
        Dim maxc As Double
        Dim minv As Double
        Dim sum As Double
        Dim ratio As Double
        Dim sValue As Double
        Dim minc As Long
        Dim pRowFields As IFields
        Dim strBFD As String
        Dim ccValue1 As Object
        Dim ccValue As String = String.Empty
        Dim result As String = String.Empty

        Try
            Dim sStyle As String = styleField(LocalStrings.GetText(42609))
            Dim sRenderType As String = Split(sStyle, LocalStrings.GetText(42628))(0)
            Dim sField As String = Split(sStyle, LocalStrings.GetText(42628))(1)

            pRowFields = Row.Fields
            ' The renderer field is looked up in the feature's own fields; a missing field gives
            ' the feature no class.
            Dim fieldIndex As Integer = pRowFields.FindField(sField)

            If fieldIndex = -1 Then
                Return String.Empty
            End If

            ' For unique values, the feature's value as text is compared with each class key,
            ' skipping the header key. No match falls back to the default key GetText(144380).
            If sRenderType = LocalStrings.GetText(42631) Then

                ccValue1 = Row.Value(fieldIndex).ToString
                fFound = False

                'Loop through the dictionary and check 
                For Each aKey As String In styleField.Keys

                    If Not aKey = LocalStrings.GetText(42609) Then

                        If CStr(ccValue1) = aKey Then
                            fFound = True
                            ccValue = aKey
                            Exit For
                        End If
                    End If
                Next

                If Not fFound Then
                    ccValue = LocalStrings.GetText(144380)
                End If

                result = style + LocalStrings.GetText(41477) + ccValue

            ElseIf sRenderType = LocalStrings.GetText(42644) Then
                ' For class breaks, a null or DBNull value gives no class.
                If Row.Value(fieldIndex) Is Nothing OrElse IsDBNull(Row.Value(fieldIndex)) Then
                    Return String.Empty
                End If

                sValue = CDbl(Row.Value(fieldIndex))
                ' Element 2 of the header is the normalization field name, or GetText(144413) when
                ' there is none. A named field that is missing from this feature's table also
                ' turns normalization off.
                strBFD = Split(sStyle, LocalStrings.GetText(42628))(2)

                If strBFD = LocalStrings.GetText(144413) Then
                    bFinalDecision = False
                Else
                    fieldIndex2 = pRowFields.FindField(strBFD)

                    If fieldIndex2 = -1 Then
                        bFinalDecision = False
                    Else
                        bFinalDecision = True
                    End If
                End If

                ' minc counts every key visited, the header included. With keys enumerated in
                ' insertion order the header comes first, so the first class has minc 1 and the
                ' last has Count - 1.
                minc = 0

                For Each aKey As String In styleField.Keys
                    If aKey <> LocalStrings.GetText(42609) Then

                        sStyle = styleField(aKey)
                        minv = CDbl(Split(sStyle, LocalStrings.GetText(42628))(4))
                        maxc = CDbl(Split(sStyle, LocalStrings.GetText(42628))(5))

                        If bFinalDecision Then
                            'Normalized by a field
                            If Row.Value(fieldIndex2) Is Nothing OrElse IsDBNull(Row.Value(fieldIndex2)) Then
                                Return String.Empty
                            End If
                            ' A null or zero normalizing value gives no class, which avoids a
                            ' division by zero.
                            sum = CDbl(Row.Value(fieldIndex2))
                            If sum = 0 Then
                                Return String.Empty
                            End If
                            ' Example: a value of 50 normalized by 200 gives a ratio of 0.25.
                            ratio = sValue / sum

                            ' With normalization, the first class takes every ratio up to its
                            ' upper bound and the last takes every ratio from its lower bound.
                            ' Ratios below the minimum break or above the maximum still get a
                            ' class. Middle classes need both bounds, and both are inclusive.
                            If minc = 1 Then
                                If ratio <= maxc Then
                                    ccValue = aKey
                                    result = style + LocalStrings.GetText(41477) + ccValue
                                    Exit For
                                End If
                            ElseIf minc = styleField.Count - 1 Then
                                If ratio >= minv Then
                                    ccValue = aKey
                                    result = style + LocalStrings.GetText(41477) + ccValue
                                    Exit For
                                End If
                            ElseIf ratio >= minv And ratio <= maxc Then
                                ccValue = aKey
                                result = style + LocalStrings.GetText(41477) + ccValue
                                Exit For
                            End If

                        Else
                            'Only the field value
                            If sValue >= minv And sValue <= maxc Then
                                ' Without normalization, both bounds are inclusive for every
                                ' class, and values outside all classes get none. A value on a
                                ' shared break, such as 10 with classes 0-10 and 10-20, goes to
                                ' the first class reached, 0-10.
                                ccValue = aKey
                                result = style + LocalStrings.GetText(41477) + ccValue
                                Exit For
                            End If
                        End If
                    End If
                    ' minc is incremented after every key, including the header and the keys
                    ' before a match.
                    minc += 1
                Next

            Else
                ' Any other render type, the simple one included, gets no class here.
                Return String.Empty
            End If

            Return result

        Catch
            Dim message As String = LocalStrings.GetText(41675) + Err.Description + getStackTrace()
            ShowMessage(message, LocalStrings.GetText(144486), False)
            Return String.Empty 'Return empty, if error
        End Try

    End Function

    ''' <summary>
    ''' Chooses a field to name features. It takes 'Name' if present, then the GetText(7489) field,
    ''' and otherwise the first field whose type comes before esriFieldTypeDate. Returns empty when
    ''' no field qualifies or on error.
    ''' </summary>
    Private Function GetNameField(ByVal cLayer As IFeatureClass) As String

        Dim sNameField As String = String.Empty

        Try

            Dim fIndexName As Integer = cLayer.FindField("Name")

            If fIndexName <> -1 Then
                Return "Name"
            End If

            Dim fIndexDesc As Integer = cLayer.FindField(LocalStrings.GetText(7489))
            If fIndexDesc <> -1 Then
                Return LocalStrings.GetText(7489)
            End If

            'Evaluate a string value field
            Dim pFields As IFields = cLayer.Fields
            Dim pField As IField

            For i As Integer = 0 To pFields.FieldCount - 1
                pField = pFields.Field(i)
                ' In esriFieldType the small integer, integer, single, double and string types
                ' come before Date, so this comparison picks exactly those.
                If pField.Type < esriFieldType.esriFieldTypeDate Then
                    'Assign the first numeric or string field in the table
                    sNameField = pField.Name
                    Exit For
                End If
            Next

            Return sNameField

        Catch
            Dim message As String = LocalStrings.GetText(41675) + Err.Description + getStackTrace()
            ShowMessage(message, LocalStrings.GetText(144521), False)
            Return String.Empty 'Return empty, if error
        End Try

    End Function

    ''' <summary>
    ''' Returns a cursor over the features sorted on the single field fClause. The GetText(143678)
    ''' and GetText(143685) options sort the selection set; every other option sorts the table filtered
    ''' by qf. Returns Nothing after a message on error.
    ''' </summary>
    Private Function GetFeatures(ByVal pFClass As IFeatureClass, ByVal fClause As String, ByVal sortOrder As Integer, ByVal selectionType As String, ByVal pSelection As ISelectionSet, ByVal qf As IQueryFilter) As IFeatureCursor
        Try

            Dim pTable As ITable = CType(pFClass, ITable)
            'Sort with a TableSort object
            Dim tableSort As ITableSort = New TableSort


            With tableSort

                ' Sorting the selection set limits the sort to the selected rows; otherwise the
                ' whole feature class is sorted.
                If selectionType = LocalStrings.GetText(143678) Or selectionType = LocalStrings.GetText(143685) Then
                    .SelectionSet = pSelection
                Else
                    .Table = pTable
                End If
                ' qf is Nothing for the selection options and for the all-features option, so the
                ' filter restricts rows only in the definition-query case.
                .QueryFilter = qf

                'sortOrder = 1: ascending; otherwise descending
                If sortOrder = 1 Then
                    .Ascending(fClause) = True
                Else
                    .Ascending(fClause) = False
                End If

                ' Fields is set to the single renderer field whose Ascending flag was just set.
                .Fields = fClause
            End With
            ' Sort(Nothing) runs without a progress tracker, and Rows can be read only after it.
            tableSort.Sort(Nothing)


            ' Rows is an ICursor over the feature class's rows. It is cast so that GenerateKML can
            ' call NextFeature.
            Dim pFCursor As IFeatureCursor = CType(tableSort.Rows, IFeatureCursor)

            Return pFCursor

        Catch
            Dim message As String = LocalStrings.GetText(41675) + Err.Description + getStackTrace()
            ShowMessage(message, LocalStrings.GetText(144564), False)
            Return Nothing
        End Try

    End Function

    Private Sub dg_MouseCellMouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles pFlexGrid.CellMouseUp
    End Sub


    Private Sub dg_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles pFlexGrid.CellContentClick
    End Sub

    Private Sub dg_CellLeave(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles pFlexGrid.CellLeave
    End Sub


    ''' <summary>
    ''' Handles each grid click. It normalizes the numeric columns, remembers the clicked cell in
    ''' cIndex and cIndexRow, and then, by column, opens lstOptions or lstSymbols over the cell or
    ''' locks, unlocks or fills cells so that the row's Z, altitude, extrude and label settings stay
    ''' consistent. Any exception is swallowed.
    ''' </summary>
    Private Sub dg_CellClick1(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles pFlexGrid.CellClick

        Dim objKMLLayer As KMLLayer

        Try

            cIndex = e.ColumnIndex
            cIndexRow = e.RowIndex

            'Reset the non numeric values of transparency, constant and scale
            For i As Integer = 0 To pFlexGrid.RowCount - 1
                ' Every click rewrites columns 2, 4 and 10 in all rows. An empty or non-numeric
                ' value becomes 0, 0 and 0.8 respectively.
                If pFlexGrid.Rows(i).Cells(2).Value IsNot Nothing Then
                    If Not IsNumeric(pFlexGrid.Rows(i).Cells(2).Value) Then
                        pFlexGrid.Rows(i).Cells(2).Value = 0
                    End If
                Else
                    pFlexGrid.Rows(i).Cells(2).Value = 0
                End If

                If pFlexGrid.Rows(i).Cells(4).Value IsNot Nothing Then
                    If Not IsNumeric(pFlexGrid.Rows(i).Cells(4).Value) Then
                        pFlexGrid.Rows(i).Cells(4).Value = 0
                    End If
                Else
                    pFlexGrid.Rows(i).Cells(4).Value = 0
                End If

                If pFlexGrid.Rows(i).Cells(10).Value IsNot Nothing Then
                    If Not IsNumeric(pFlexGrid.Rows(i).Cells(10).Value) Then
                        pFlexGrid.Rows(i).Cells(10).Value = 0.8
                    End If
                Else
                    pFlexGrid.Rows(i).Cells(10).Value = 0.8
                End If
            Next

            ' A header click (row -1) only hides the list; the cleanup above has already run.
            If cIndexRow < 0 Then
                lstOptions.Visible = False
                Exit Sub
            End If

            ' The current cell text is used to preselect the matching entry when a list opens.
            Dim lcyColumnValue As String = pFlexGrid(cIndex, cIndexRow).Value.ToString
            lstOptions.Visible = False


            lstSymbols.Visible = False

            Dim cellRect As System.Drawing.Rectangle
            cellRect = pFlexGrid.GetCellDisplayRectangle(cIndex, cIndexRow, True)
            Dim sLayerName As String = pFlexGrid(0, cIndexRow).Value.ToString

            ' The left and top offsets of the wizard, the page, the grid and the cell are added
            ' together to place the popup over the clicked cell.
            Dim lX As Integer = Wizard1.Left + WizardPage2.Left + pFlexGrid.Left + cellRect.Left
            Dim iY As Integer = Wizard1.Top + WizardPage2.Top + pFlexGrid.Top + cellRect.Top

            Dim cWidth As Integer = pFlexGrid(cIndex, cIndexRow).Size.Width

            'Handle the Z field
            Dim arrZfrom As New List(Of String)
            Dim arrZValue() As String = {LocalStrings.GetText(43099), LocalStrings.GetText(43085), LocalStrings.GetText(144240), LocalStrings.GetText(49872)}
            Dim arrManualValue() As String = {LocalStrings.GetText(43085), LocalStrings.GetText(144240), LocalStrings.GetText(49872)}
            Dim arrZUnits() As String = {LocalStrings.GetText(76476), LocalStrings.GetText(41416)}

            ' arrZfrom is a List so that options can be removed per layer below. Its four entries
            ' are the Z sources tested by the column 4, 6 and 7 branches.
            arrZfrom.Add(LocalStrings.GetText(43099))
            arrZfrom.Add(LocalStrings.GetText(43085))
            arrZfrom.Add(LocalStrings.GetText(144240))
            arrZfrom.Add(LocalStrings.GetText(49872))


            ' The altitude modes offered in column 6; LaunchKMLMaker maps each one to an altitude
            ' mode string.
            Dim arrAltitude() As String = {LocalStrings.GetText(86192), LocalStrings.GetText(86209)}

            'Retrieve the current layer object and fields to populate the dropdowns
            objKMLLayer = CType(cvLayers.Item(sLayerName), KMLLayer)

            ' Column 1 lists the layer's field names, with the current name preselected.
            If cIndex = 1 Then

                'Handle name fields dropdown
                lstOptions.DataSource = objKMLLayer.layerFields
                Dim numHeight As Integer
                ' The list is 80 pixels high for more than five items and 15 pixels per item
                ' otherwise, so three items give 45.
                If lstOptions.Items.Count > 5 Then
                    numHeight = 80
                Else
                    numHeight = lstOptions.Items.Count * 15
                End If

                lstOptions.Location = New System.Drawing.Point(lX, iY)
                lstOptions.Width = cWidth + 40
                lstOptions.Height = numHeight
                lstOptions.SelectedItem = lcyColumnValue
                lstOptions.Visible = True
                lstOptions.BringToFront()
            ElseIf cIndex = 3 Then

                'Handle Z fields dropdown
                If Not (objKMLLayer.hasZ) Then arrZfrom.Remove(LocalStrings.GetText(43099))
                ' Column 3 offers GetText(43099) only for layers with Z values and GetText(43085)
                ' only when the layer has numeric fields. The other two sources are always
                ' offered.
                If objKMLLayer.numFields.Count < 1 Then arrZfrom.Remove(LocalStrings.GetText(43085))
                lstOptions.DataSource = arrZfrom

                Dim numHeight As Integer

                If lstOptions.Items.Count > 5 Then
                    numHeight = 80
                Else
                    numHeight = lstOptions.Items.Count * 15
                End If


                lstOptions.Location = New System.Drawing.Point(lX, iY)
                lstOptions.Width = cWidth + 40
                lstOptions.Height = numHeight
                lstOptions.SelectedItem = lcyColumnValue
                lstOptions.Visible = True
                lstOptions.BringToFront()

            ElseIf cIndex = 4 Then

                'Handle Z Values dropdown
                Dim zFromValue As String = pFlexGrid(3, cIndexRow).Value.ToString 'Get the value of the column to the left

                ' Column 4 depends on the Z source in column 3. The GetText(43099) and
                ' GetText(49872) sources fill it with their own text and lock it. GetText(43085)
                ' opens the numeric field list. GetText(144240) unlocks the cell so a number can
                ' be typed.
                If zFromValue = LocalStrings.GetText(43099) Then

                    pFlexGrid(cIndex, cIndexRow).Value = LocalStrings.GetText(43099)
                    pFlexGrid(cIndex, cIndexRow).ReadOnly = True

                ElseIf zFromValue = LocalStrings.GetText(43085) Then

                    'Set up Numeric Value dropdown
                    lstOptions.DataSource = objKMLLayer.numFields
                    Dim numHeight As Integer

                    If lstOptions.Items.Count > 5 Then
                        numHeight = 80
                    Else
                        ' With zero or one numeric field, the list still gets 30 pixels instead of
                        ' 0 or 15.
                        If lstOptions.Items.Count <= 1 Then
                            numHeight = 30
                        Else
                            numHeight = lstOptions.Items.Count * 15
                        End If
                    End If

                    lstOptions.Location = New System.Drawing.Point(lX, iY)
                    lstOptions.Width = cWidth + 40
                    lstOptions.Height = numHeight
                    ' The current value is preselected only when it is one of the numeric fields;
                    ' after a switch from another Z source it may not be one.
                    If lstOptions.Items.Contains(lcyColumnValue) Then lstOptions.SelectedItem = lcyColumnValue

                    lstOptions.Visible = True
                    lstOptions.BringToFront()
                ElseIf zFromValue = LocalStrings.GetText(144240) Then

                    'Set up manual value entry textbox
                    pFlexGrid(cIndex, cIndexRow).Selected = True
                    ' Keys typed in this cell are then filtered as a double by
                    ' TextBox_InputChar_Action.
                    pFlexGrid(cIndex, cIndexRow).ReadOnly = False

                ElseIf zFromValue = LocalStrings.GetText(49872) Then

                    pFlexGrid(cIndex, cIndexRow).Value = LocalStrings.GetText(49872)
                    pFlexGrid(cIndex, cIndexRow).ReadOnly = True
                End If

            ElseIf cIndex = 5 Then
                'Handle Units dropdown
                lstOptions.DataSource = arrZUnits

                Dim numHeight As Integer

                If lstOptions.Items.Count > 5 Then
                    numHeight = 80
                Else
                    numHeight = lstOptions.Items.Count * 15
                End If

                lstOptions.Location = New System.Drawing.Point(lX, iY)
                lstOptions.Width = cWidth + 40
                lstOptions.Height = numHeight
                lstOptions.SelectedItem = lcyColumnValue
                lstOptions.Visible = True
                lstOptions.BringToFront()
            ElseIf cIndex = 6 Then

                'Handle Altitude Mode Dropdown
                Dim pUnitField As String
                pUnitField = pFlexGrid(3, cIndexRow).Value.ToString 'Get the value of the column to the left
                ' Column 6 offers the altitude modes for the first three Z sources. Any other
                ' column 3 value forces the mode to GetText(49872).
                If pUnitField = LocalStrings.GetText(43099) Or pUnitField = LocalStrings.GetText(43085) Or pUnitField = LocalStrings.GetText(144240) Then
                    lstOptions.DataSource = arrAltitude
                    Dim numHeight As Integer
                    If lstOptions.Items.Count > 5 Then
                        numHeight = 80
                    Else
                        numHeight = lstOptions.Items.Count * 15
                    End If


                    lstOptions.Location = New System.Drawing.Point(lX, iY)
                    lstOptions.Width = cWidth + 40
                    lstOptions.Height = numHeight
                    lstOptions.SelectedItem = lcyColumnValue
                    lstOptions.Visible = True
                    lstOptions.BringToFront()
                Else
                    pFlexGrid(cIndex, cIndexRow).Value = LocalStrings.GetText(49872)
                End If
            ElseIf cIndex = 7 Then

                'Handle Extrude
                Dim zFromValue As String = pFlexGrid(3, cIndexRow).Value.ToString
                ' Column 7 (extrude) is forced off and locked for the GetText(49872) source;
                ' LaunchKMLMaker also ignores extrusion for that source.
                If zFromValue = LocalStrings.GetText(49872) Then
                    pFlexGrid(cIndex, cIndexRow).Value = False
                    pFlexGrid(cIndex, cIndexRow).ReadOnly = True
                Else
                    pFlexGrid(cIndex, cIndexRow).ReadOnly = False
                End If
            ElseIf cIndex = 8 Then

                'Points are always labelled
                If objKMLLayer.layerType = LocalStrings.GetText(15813) Then
                    pFlexGrid(cIndex, cIndexRow).Value = True
                    pFlexGrid(cIndex, cIndexRow).ReadOnly = True
                    Exit Sub
                Else

                    ' EditedFormattedValue gives the check state being edited, which Value may not
                    ' hold yet. A checked box sets column 9 to GetText(49872), and a cleared box
                    ' sets it to GetText(44622).
                    If CBool(pFlexGrid.Item(cIndex, cIndexRow).EditedFormattedValue) Then
                        pFlexGrid(9, cIndexRow).Value = LocalStrings.GetText(49872)
                    Else
                        pFlexGrid(9, cIndexRow).Value = LocalStrings.GetText(44622)
                    End If

                End If

            ElseIf cIndex = 9 Then

                ' If label is checked or the layer has points, show the symbols list
                Dim bLabel As Boolean = CBool(pFlexGrid(8, cIndexRow).Value)

                ' The symbol list opens for GetText(15813) layers or when column 8 is checked;
                ' otherwise a click on column 9 does nothing.
                If Not (objKMLLayer.layerType = LocalStrings.GetText(15813)) And Not bLabel Then Exit Sub


                lstSymbols.Location = New System.Drawing.Point(lX, iY)
                lstSymbols.Width = cWidth + 40
                lstSymbols.Height = 80
                lstSymbols.Visible = True
                lstSymbols.BringToFront()

            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Handles a click in lstOptions. It writes the picked text into the cell remembered by
    ''' dg_CellClick1 and hides the list. When column 3 changed, it adjusts columns 4, 6 and 7 by
    ''' the same rules the click handler uses for display. Exceptions are swallowed.
    ''' </summary>
    Private Sub dgcombo_DblClick(ByVal sender As Object, ByVal e As EventArgs) Handles lstOptions.Click


        Try

            Dim rStringItem As KMLLayer
            pFlexGrid(cIndex, cIndexRow).Value = lstOptions.Text
            lstOptions.Visible = False

            Dim oCName As String = pFlexGrid(0, cIndexRow).Value.ToString
            rStringItem = CType(cvLayers.Item(oCName), KMLLayer)

            If cIndex = 3 Then
                If lstOptions.Text = LocalStrings.GetText(43099) Then
                    ' The GetText(43099) source copies its text into column 4. An altitude mode of
                    ' GetText(49872) is switched to GetText(86192), because column 6 holds
                    ' GetText(49872) only together with that Z source.
                    pFlexGrid(4, cIndexRow).Value = LocalStrings.GetText(43099)
                    If pFlexGrid(6, cIndexRow).Value.ToString = LocalStrings.GetText(49872) Then
                        pFlexGrid(6, cIndexRow).Value = LocalStrings.GetText(86192)
                    End If
                ElseIf lstOptions.Text = LocalStrings.GetText(43085) Then

                    Dim lcValue As String = pFlexGrid(4, cIndexRow).Value.ToString

                    ' A previous value that is not a numeric field name is cleared, so a field
                    ' must be picked from the column 4 list.
                    If Not rStringItem.numFields.Contains(lcValue) Then pFlexGrid(4, cIndexRow).Value = String.Empty         'New numeric field

                    If pFlexGrid(6, cIndexRow).Value.ToString = LocalStrings.GetText(49872) Then
                        pFlexGrid(6, cIndexRow).Value = LocalStrings.GetText(86192)
                    End If
                ElseIf lstOptions.Text = LocalStrings.GetText(144240) Then
                    ' A non-numeric previous value, such as a field name, is replaced by
                    ' GetText(44994).
                    If Not IsNumeric(pFlexGrid(4, cIndexRow).Value) Then pFlexGrid(4, cIndexRow).Value = LocalStrings.GetText(44994) 'First time
                    If pFlexGrid(6, cIndexRow).Value.ToString = LocalStrings.GetText(49872) Then
                        pFlexGrid(6, cIndexRow).Value = LocalStrings.GetText(86192)
                    End If
                ElseIf lstOptions.Text = LocalStrings.GetText(49872) Then
                    ' Choosing GetText(49872) sets the Z value and the altitude mode to that text
                    ' and turns extrusion off, in line with what dg_CellClick1 enforces for
                    ' columns 4, 6 and 7.
                    pFlexGrid(4, cIndexRow).Value = LocalStrings.GetText(49872)
                    pFlexGrid(6, cIndexRow).Value = LocalStrings.GetText(49872)
                    pFlexGrid(7, cIndexRow).Value = False
                End If
            End If
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Writes the picked symbol name, one of the cSymbolStyles keys, into the cell remembered by
    ''' dg_CellClick1, and hides the list.
    ''' </summary>
    Private Sub dgListView_Click(ByVal sender As Object, ByVal e As EventArgs) Handles lstSymbols.Click

        Dim slstSymbolsItemSelected As ListViewItem = lstSymbols.SelectedItems(0)


        pFlexGrid(cIndex, cIndexRow).Value = slstSymbolsItemSelected.Text
        lstSymbols.Visible = False

    End Sub


    ''' <summary>
    ''' Shows help text for each column while the mouse is over it; CellMouseLeave puts back the
    ''' general hint.
    ''' </summary>
    Private Sub dg_CellEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles pFlexGrid.CellMouseEnter
        Select Case e.ColumnIndex
            Case 0
                labHelp.Text = LocalStrings.GetText(144597)
            Case 1
                labHelp.Text = LocalStrings.GetText(144907)
            Case 2
                labHelp.Text = LocalStrings.GetText(145139)
            Case 3
                labHelp.Text = LocalStrings.GetText(145419)
            Case 4
                labHelp.Text = LocalStrings.GetText(146065)
            Case 5
                labHelp.Text = LocalStrings.GetText(146569)
            Case 6
                labHelp.Text = LocalStrings.GetText(146935)
            Case 7
                labHelp.Text = LocalStrings.GetText(147495)
            Case 8
                labHelp.Text = LocalStrings.GetText(147757)
            Case 9
                labHelp.Text = LocalStrings.GetText(148091)
            Case 10
                labHelp.Text = LocalStrings.GetText(148491)
            Case Else
                labHelp.Text = String.Empty
        End Select
    End Sub
    Private Sub dg_CellLeave1(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles pFlexGrid.CellMouseLeave
        labHelp.Text = LocalStrings.GetText(144597)
    End Sub


    ''' <summary>
    ''' A click on the grid hides both popups.
    ''' </summary>
    Private Sub EndEdit(ByVal sender As Object, ByVal e As System.EventArgs) Handles pFlexGrid.Click
        lstOptions.Visible = False
        lstSymbols.Visible = False

    End Sub


    ''' <summary>
    ''' The grid reuses its editing TextBox across cells, so the handler is removed before it is
    ''' added again. Without that, each edit would attach one more KeyPress handler.
    ''' </summary>
    Private Sub TextBox_PreviewKeyDown(ByVal sender As Object, ByVal e As DataGridViewEditingControlShowingEventArgs) Handles pFlexGrid.EditingControlShowing
        Dim editTextBox As TextBox = TryCast(e.Control, TextBox)
        If editTextBox IsNot Nothing Then
            RemoveHandler CType(e.Control, TextBox).KeyPress, AddressOf TextBox_InputChar_Action
            AddHandler CType(e.Control, TextBox).KeyPress, AddressOf TextBox_InputChar_Action
        End If
    End Sub

    ''' <summary>
    ''' Filters keys typed into grid cells. It goes by cIndex, the column of the last click, not by
    ''' the cell being edited.
    ''' </summary>
    Private Sub TextBox_InputChar_Action(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        'Handle the boxes
        Dim sKey As Char
        Dim editTextBox As TextBox = CType(sender, TextBox)
        sKey = e.KeyChar

        If cIndex = 2 Then
            'Handle numeric values only for the transparency
            e.Handled = HandleKeyforDecimalTextBox(editTextBox, sKey)
            ' The test appends the key to the end of the text. With '10' typed, '5' makes '105',
            ' which is over 100, so the key is rejected.
            If IsNumeric(editTextBox.Text & sKey) Then
                If CInt(editTextBox.Text & sKey) > 100 Then e.Handled = True
            End If
        ElseIf cIndex = 4 Or cIndex = 10 Then
            ' Columns 4 and 10 accept double values through HandleKeyForDoubleTextBox; keys in
            ' other columns are not filtered.
            e.Handled = HandleKeyForDoubleTextBox(editTextBox, sKey, False)
        End If

    End Sub

    ''' <summary>
    ''' Writes one GetText(46871) element per layer, plus one nested element per class for
    ''' non-simple renderers, and the features through WriteFeature. The caller's closing of
    ''' Document and root relies on every element opened here being closed. Any exception is passed
    ''' on to the caller.
    ''' </summary>
    Private Sub GenerateKML(ByRef objKMLLayer As KMLLayer, ByRef pFeatCursor As IFeatureCursor, ByVal nFeatures As Integer, ByRef cWriter As XmlTextWriter, _
                                ByVal nPrec As Integer, ByVal dZConstant As Double, ByVal sAltitudeMode As String, ByVal sExtrude As String, _
                                ByVal sTessellate As String, ByRef resultCollection As Collection)

        Try
            Dim sLastFolder As String
            Dim nCount As Integer = 0

            ' The layer element holds its name and a GetText(87692) element set to GetText(44994).
            ' It stays open until the end of this method.
            cWriter.WriteStartElement(LocalStrings.GetText(46871))
            cWriter.WriteElementString(LocalStrings.GetText(42872), objKMLLayer.layerName)
            cWriter.WriteElementString(LocalStrings.GetText(87692), LocalStrings.GetText(44994))

            Dim oFeat As IFeature

            'Progress dialog initialization
            Dim pStepPro As IStepProgressor = CType(cProgressDialog, IStepProgressor)
            Dim sRenderType As String
            Dim sStyleName As String
            Dim sFolderName As String
            With pStepPro
                ' The progressor runs from 0 to nFeatures in steps of 1. Features skipped for
                ' having no class still advance it.
                .MinRange = 0
                .MaxRange = nFeatures
                .StepValue = 1
            End With


            'Write features
            oFeat = pFeatCursor.NextFeature()

            ' Read once per layer. The simple type writes every feature with the layer name as its
            ' style; the other types nest features in one element per class.
            sRenderType = Split(objKMLLayer.styleDictionary(LocalStrings.GetText(42609)), LocalStrings.GetText(42628))(0)

            ' sLastFolder holds the class of the open class element and is empty while none is
            ' open.
            sLastFolder = String.Empty

            Do While oFeat IsNot Nothing
                ' The message shows the features written so far against the total, before the
                ' current one is written.
                pStepPro.Message = CStr(nCount) + LocalStrings.GetText(87856) + CStr(nFeatures) + LocalStrings.GetText(87865)

                ' The cancel state is read and the bar stepped before the check. A cancel
                ' therefore stops the loop before this feature is written, and the open elements
                ' are still closed below.
                cContinue = cTrackCancel.Continue()

                pStepPro.Step()

                If Not cContinue Then Exit Do

                sStyleName = String.Empty

                If sRenderType = LocalStrings.GetText(42655) Then
                    sStyleName = objKMLLayer.layerName
                Else
                    'One folder per class
                    sStyleName = GetField(oFeat, objKMLLayer.layerName, objKMLLayer.styleDictionary)
                    ' A feature without a class is skipped: it is not written, not counted and
                    ' opens no element.
                    If sStyleName = String.Empty Then
                        oFeat = pFeatCursor.NextFeature()
                        Continue Do
                    End If
                    ' The class name is the part after GetText(41477) in GetField's result, which
                    ' is the matching style key.
                    sFolderName = Split(sStyleName, LocalStrings.GetText(41477))(1)
                    ' A new class element opens whenever the class changes, and the previous one
                    ' is closed first. With a cursor sorted on the renderer field each class gets
                    ' one element, while unsorted input would give repeated elements for the same
                    ' class.
                    If sFolderName <> sLastFolder Then
                        If sLastFolder <> String.Empty Then cWriter.WriteEndElement()
                        sLastFolder = sFolderName
                        cWriter.WriteStartElement(LocalStrings.GetText(46871))
                        cWriter.WriteElementString(LocalStrings.GetText(42872), sLastFolder)
                        cWriter.WriteElementString(LocalStrings.GetText(87692), LocalStrings.GetText(44994))
                    End If
                End If

                ' WriteFeature receives the style reference (the layer name, or the layer name
                ' plus the class), the altitude, extrude and tessellate settings chosen in
                ' LaunchKMLMaker, and the WGS 1984 reference.
                WriteFeature(oFeat, objKMLLayer, cWriter, nPrec, dZConstant, sAltitudeMode, sExtrude, sTessellate, sStyleName, cSpatialReference)

                nCount = nCount + 1 'ADD TO TOTAL FEATURE COUNTER

                'Unlicensed version exports a limited number of features
                If Not cLicensed AndAlso nCount > 100 Then
                    ' The check comes after the write, so an unlicensed export holds 101 features
                    ' per layer. The message is shown once per wizard instance.
                    If Not cLimitShown Then
                        ShowMessage(LocalStrings.GetText(149007), LocalStrings.GetText(149319), False)
                        cLimitShown = True
                    End If
                    Exit Do
                End If

                oFeat = pFeatCursor.NextFeature()

            Loop

            ' Hides the step progressor; the next layer's call sets its range again.
            pStepPro.Hide()

            ' This closes the last class element, if one was opened; the next line closes the layer element.
            If sRenderType <> LocalStrings.GetText(42655) AndAlso sLastFolder <> String.Empty Then
                cWriter.WriteEndElement()
            End If
            cWriter.WriteEndElement()

        Catch ex As Exception
            ' The exception is rethrown unchanged, and the elements opened here stay open.
            ' LaunchKMLMaker's Catch reports the failure, and its Finally closes the writer.
            Throw
        End Try
    End Sub

End Class
End Namespace
