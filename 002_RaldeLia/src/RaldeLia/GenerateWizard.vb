' Drives a two-page wizard that turns a delimited text file into an output feature class through
' pGenGPRFR.ET_Generate. Page one collects the source file, a generation type, the output class
' (pParameters) and an optional spatial reference (pSRout), and VI_Control enables Next only once
' the first three are set. When the attribute box is ticked, the header and first data line are
' split by the sniffed delimiter, turned into short unique field names and shown in pFlexGrid for
' editing. The pop-up list and key filters there rely on the last clicked cell, stored in xInt,
' yInt, sCellContent and sOptionSelected. On Finish, tabulateTable packs the grid into a
' dictionary, ET_Generate receives everything, and its outcome is shown in a ResultOK dialog
' before the wizard closes.
Namespace RaldeLia
Public Class GenerateWizard

    ''' <summary>
    ''' Filled by GeneralFunctions.SelectOutputClass in cmdResultShape_Click; wizard1_FinishClick
    ''' reads fullName, classReplace, locationPath, baseName and locationCategory from it.
    ''' </summary>
    Private pParameters As GeneralFunctions.OutputParameters
    Private pGenGPRFR As etgw_100_92.WGTEGeneralFR

    ''' <summary>
    ''' Stays Nothing until cmdSRef_Click runs, so ET_Generate receives Nothing when no spatial
    ''' reference was chosen.
    ''' </summary>
    Private pSRout As ESRI.ArcGIS.Geometry.ISpatialReference = Nothing
    Private FieldO As Object
    ''' <summary>
    ''' Column and row of the last clicked grid cell, set in pFlexGrid_CellClick and used by
    ''' lstOptions_Click, lstFields_Click and tb_KeyPress to know which cell they act on.
    ''' </summary>
    Private xInt As Integer
    Private yInt As Integer
    ''' <summary>
    ''' Field name (column 0) of the clicked row; an empty or blank value makes tb_KeyPress reject
    ''' keys in the size and decimals columns.
    ''' </summary>
    Private sCellContent As String = String.Empty
    ''' <summary>
    ''' Type text (column 1) of the clicked row, read by tb_KeyPress to decide whether decimals may
    ''' be typed; chkAtt_Click also uses it as a scratch value while filling the grid.
    ''' </summary>
    Private sOptionSelected As String = String.Empty

    Public Sub New()

        Application.DoEvents()

        InitializeComponent()

        ' The order of these eleven entries is the order of cmbType's indexes;
        ' cmbType_SelectedIndexChanged and VI_Control compare against the text or check only that
        ' an index is selected.
        cmbType.Items.Add(My.Resources.resComBreakLines)
        cmbType.Items.Add(My.Resources.resMultiPartFeature)
        cmbType.Items.Add(My.Resources.resDate)
        cmbType.Items.Add(My.Resources.resDoubleIntegral)
        cmbType.Items.Add(My.Resources.resDouble)
        cmbType.Items.Add(My.Resources.resInteger)
        cmbType.Items.Add(My.Resources.resPointsList)
        cmbType.Items.Add(My.Resources.resIgArcView)
        cmbType.Items.Add(My.Resources.resIgAll)
        cmbType.Items.Add(My.Resources.resSinglePartFeature)
        cmbType.Items.Add(My.Resources.resCvArcView)

        ' The generator is created once per wizard and used only in wizard1_FinishClick.
        pGenGPRFR = New etgw_100_92.WGTEGeneralFR
        WizardPage1.HelpText = My.Resources.resNDelimiters
        WizardPage2.HelpText = WizardPage1.HelpText

    End Sub

    Private Sub KeyDown_at_WizardForm(ByVal Sender As Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Dim KeyCode As Keys = eventArgs.KeyCode

        Select Case KeyCode
            ' F1 opens the same help file as the wizard's Help button.
            Case System.Windows.Forms.Keys.F1
                HelpFunctions.ShowHelp(Me.Handle.ToInt32, "ETGW.chm")
        End Select
    End Sub

    Private Sub Wizard1_HelpClick() Handles Wizard1.HelpClick
        Dim hwHtmlHelp1 As Integer
        ' define handle of the Help window
        hwHtmlHelp1 = Me.Handle.ToInt32
        HelpFunctions.ShowHelp(hwHtmlHelp1, "ETGW.chm")
    End Sub

    Private Sub wizard1_CancelClick() Handles Wizard1.CancelClick
        ' Closing happens only on Yes; any other answer leaves the wizard open.
        Dim response As MsgBoxResult = MsgBox(My.Resources.resConfirmationExit, MsgBoxStyle.YesNo Or MsgBoxStyle.Question, My.Resources.resCastError)
        Select Case response
            Case MsgBoxResult.Yes
                Me.Close()
        End Select
    End Sub

    Private Sub Wizard1_OnMoveNext(ByVal nextPage As NorlaTro.WizardPage) Handles Wizard1.OnMoveNext
        ' Reaching the attribute page enables Finish at once, so the grid may be left untouched.
        If nextPage Is WizardPage2 Then

            EnableFinish()

        End If
    End Sub

    Private Sub wizard1_FinishClick() Handles Wizard1.FinishClick

        Dim bOpenF, bResult, bParam As Boolean
        Dim sScript As String
        Dim pTable As Object
        Dim pAct As ResultOK
        Dim pApp1 As ESRI.ArcGIS.Framework.IApplication = CType(GeneralFunctions.ArcApplication, ESRI.ArcGIS.Framework.IApplication)
        Dim pMap As ESRI.ArcGIS.Carto.IMap
        Dim pMxDoc As ESRI.ArcGIS.ArcMapUI.IMxDocument = CType(pApp1.Document, ESRI.ArcGIS.ArcMapUI.IMxDocument)
        pMap = pMxDoc.FocusMap

        Dim pSName As String = Me.Text

        Dim sEdEx, sSource, result1, sResult As String
        Dim sType As String = cmbType.Text

        sSource = txtSource.Text

        ' If the user asked to replace an existing class, it is deleted first; when deletion fails
        ' the wizard shows the message in red, clears the result box and stops before anything is
        ' generated.
        sResult = pParameters.fullName
        If pParameters.classReplace Then
            If GeneralFunctions.DeleteFeatureClass(pParameters.locationPath, pParameters.baseName, pParameters.locationCategory) Then
            Else
                Wizard1.labDescription.Text = My.Resources.resResult & pParameters.fullName & My.Resources.resExistErrorNew
                Wizard1.labDescription.ForeColor = Color.Red
                txtResult.Text = ""
                Exit Sub
            End If
        End If

        bParam = chkClose.Checked

        ' The delimiter is sniffed again here, rather than reused from chkAtt_Click, so the value
        ' passed to ET_Generate matches the current source file.
        sEdEx = SniffDelimiter(txtSource.Text)

        bOpenF = chkAtt.Checked
        ' A late-bound Scripting.Dictionary is created even when attributes are off, so
        ' ET_Generate always receives an object; tabulateTable fills it only when chkAtt is ticked
        ' and returning False aborts Finish.
        pTable = CreateObject("Scripting.Dictionary")
        If bOpenF Then
            bOpenF = tabulateTable(pTable)
            If bOpenF Then
            Else : Exit Sub
            End If
        End If

        result1 = String.Empty
        sScript = My.Resources.resScriptTemple

        LogFunctions.WriteLog("Process started: ", pSName, True)

        ' bParam is the closing checkbox (visible only for the multipart, points-list and
        ' single-part types), bOpenF says whether pTable holds field definitions.
        bResult = pGenGPRFR.ET_Generate(sSource, sResult, sType, sScript, bParam, bOpenF, pTable, sEdEx, pSRout, pMap)

        pAct = New ResultOK
        pAct.Text = pSName
        If bResult Then
            pAct.labResult.Text = My.Resources.resResultTextProcessing
            LogFunctions.WriteLog("Process finished: ", pSName, True)
            LogFunctions.WriteLog("----------", "", False)
        Else
            If result1 = String.Empty Then
                pAct.labResult.Text = My.Resources.resError
            Else
                pAct.labResult.Text = result1
            End If
            LogFunctions.WriteLog("Process finished with errors: ", pSName, True)
            LogFunctions.WriteLog("----------", "", False)
        End If

        ' The result dialog is placed at the wizard's own top-left corner; after it is dismissed
        ' the wizard closes and the COM references to the document and map are released.
        pAct.StartPosition = FormStartPosition.Manual
        pAct.Left = Me.Left
        pAct.Top = Me.Top
        Dim dr As System.Windows.Forms.DialogResult

        dr = pAct.ShowDialog()
        pAct.Dispose()
        Me.Close()

        Utilities.ReleaseObject(CObj(pMxDoc))
        Utilities.ReleaseObject(CObj(pMap))
    End Sub

    Private Sub cmdResultShape_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdResultShape.Click
        ' An output class can be chosen only after a source file, because the page reveals the
        ' result controls in cmdSource_Click.
        If txtSource.Text = String.Empty Then
            MsgBox(My.Resources.resSelectFromV, , My.Resources.ResGenerate)
            Exit Sub
        End If

        ' On cancel the result box is cleared, which keeps Next disabled through VI_Control.
        Dim bRes As Boolean = GeneralFunctions.SelectOutputClass(My.Resources.resSelectResultTitle, pParameters, Me)
        If bRes Then
            txtResult.Text = pParameters.fullName
        Else
            txtResult.Text = String.Empty
        End If

        VI_Control()
    End Sub

    ''' <summary>
    ''' Next is enabled only when a source file, a type selection and an output class are all
    ''' present; each missing item disables it and returns early.
    ''' </summary>
    Private Sub VI_Control()
        If txtSource.Text = String.Empty Then
            Wizard1.CurrentPage.NextEnabled = False
            Exit Sub
        End If

        If cmbType.SelectedIndex < 0 Then
            Wizard1.CurrentPage.NextEnabled = False
            Exit Sub
        End If

        If txtResult.Text = String.Empty Then
            Wizard1.CurrentPage.NextEnabled = False
            Exit Sub
        End If

        Wizard1.CurrentPage.NextEnabled = True
    End Sub

    Private Sub txtSourceInt_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim key As Char
        Dim box As System.Windows.Forms.TextBox = CType(sender, System.Windows.Forms.TextBox)
        key = e.KeyChar

        'Only numbers
        e.Handled = Utilities.ValidateKeyPress(box, key, False)

    End Sub

    Private Sub WizardPage2_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs)
        EnableFinish()
    End Sub

    ''' <summary>
    ''' Finish is enabled on whatever page is current, which is the attribute page when called from
    ''' the grid handlers.
    ''' </summary>
    Private Sub EnableFinish()
        Wizard1.CurrentPage.FinishEnabled = True
    End Sub

    Private Sub pFlexGrid_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles pFlexGrid.CellClick
        Dim pRect As Rectangle

        'Comparing the content of the cell
        Try
            ' Clicks on the column header row (index -1) are ignored.
            If e.RowIndex = -1 Then Exit Sub
            Dim sBef, sTemp As String
            Dim sChoice() As String
            Dim xCm As Integer = Wizard1.Left + WizardPage2.Left + pFlexGrid.Left + pRect.Left
            Dim xW As Integer
            Dim yCm As Integer = Wizard1.Top + WizardPage2.Top + pFlexGrid.Top + pRect.Top
            Dim yH As Integer
            ' These early positions use the previous xInt/yInt and an empty pRect; they are
            ' recomputed below once the clicked cell is known.
            Dim sSize As System.Drawing.Size = pFlexGrid.Item(xInt, yInt).Size
            xW = sSize.Width
            sTemp = String.Empty
            sChoice = New String() {My.Resources.resText, My.Resources.resDate, My.Resources.resDoubleIntegral, My.Resources.resIntegral}

            ' The clicked cell is stored for lstOptions_Click, lstFields_Click and tb_KeyPress,
            ' which have no cell arguments of their own.
            xInt = e.ColumnIndex
            yInt = e.RowIndex

            sCellContent = String.Empty
            sOptionSelected = String.Empty
            If Me.pFlexGrid.Item(0, yInt).Value IsNot Nothing Then
                sCellContent = Me.pFlexGrid.Item(0, yInt).Value.ToString
            End If

            If Me.pFlexGrid.Item(1, yInt).Value IsNot Nothing Then
                sOptionSelected = Me.pFlexGrid.Item(1, yInt).Value.ToString
            End If

            sBef = String.Empty

            If Me.pFlexGrid.Item(xInt, yInt).Value IsNot Nothing Then
                sBef = Me.pFlexGrid.Item(xInt, yInt).Value.ToString
            End If

            ' Any open pop-up list is hidden on each click, so it stays visible only while its own
            ' cell is the last clicked one.
            lstOptions.Visible = False
            lstFields.Visible = False

            ' Rows without a field name get no pop-up, and tb_KeyPress will block size and decimal
            ' input for them.
            If Len(Trim(sCellContent)) = 0 Then
                Exit Sub
            End If

            'Determining the size of the current cell
            If yInt > -1 Then
                lstOptions.Visible = False

                ' Screen placement adds the offsets of the wizard, the page, the grid and the
                ' cell; for example 10 + 5 + 20 + 100 puts the list 135 pixels from the left.
                pRect = pFlexGrid.GetCellDisplayRectangle(xInt, yInt, True)

                xCm = Wizard1.Left + WizardPage2.Left + pFlexGrid.Left + pRect.Left
                yCm = Wizard1.Top + WizardPage2.Top + pFlexGrid.Top + pRect.Top

                sSize = pFlexGrid.Item(xInt, yInt).Size
                xW = sSize.Width

                Select Case xInt

                    ' Column 1 holds the field type, so the four choices are shown over that cell
                    ' with the current value preselected.
                    Case 1
                        lstOptions.DataSource = sChoice

                        ' Height allows 15 pixels per item, so the four choices give a 60-pixel
                        ' list.
                        yH = lstOptions.Items.Count * 15

                        lstOptions.Location = New System.Drawing.Point(xCm, yCm)
                        lstOptions.Width = xW
                        lstOptions.Height = yH

                        lstOptions.SelectedItem = sBef

                        lstOptions.Visible = True

                    ' Clicks on column 2 and any other column show no list and just leave both
                    ' lists hidden.
                    Case 2

                        Exit Select

                End Select

            End If
        Catch
            'Error
        End Try

    End Sub

    Private Sub lstOptions_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstOptions.Click

        ' The choice is written into the cell recorded by the last CellClick, which is the type
        ' cell in column 1.
        Me.pFlexGrid.Item(xInt, yInt).Value = Me.lstOptions.Text

        ' For text, date and double-integral types the decimals column is cleared; only the
        ' resIntegral choice keeps its decimals value.
        If lstOptions.Text = My.Resources.resText Or lstOptions.Text = My.Resources.resDate Or lstOptions.Text = My.Resources.resDoubleIntegral Then
            Me.pFlexGrid.Item(3, yInt).Value = String.Empty
        End If

        lstOptions.Visible = False
        EnableFinish()

    End Sub

    Private Sub lstFields_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstFields.Click
        Me.pFlexGrid.Item(xInt, yInt).Value = Me.lstFields.Text

        lstFields.Visible = False

        EnableFinish()
    End Sub

    Private Sub pFlexGrid_EditingControlShowing(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewEditingControlShowingEventArgs) Handles pFlexGrid.EditingControlShowing

        ' The editing TextBox can be reused between cells, so the handler is removed before being
        ' added to keep it from firing more than once per key.
        Dim tb As TextBox = TryCast(e.Control, TextBox)
        If tb IsNot Nothing Then
            RemoveHandler CType(e.Control, TextBox).KeyPress, AddressOf tb_KeyPress
            AddHandler CType(e.Control, TextBox).KeyPress, AddressOf tb_KeyPress
        End If

    End Sub

    ''' <summary>
    ''' Filters keys by the column of the last clicked cell; setting e.Handled to True discards the
    ''' key.
    ''' </summary>
    Private Sub tb_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)

        Dim key As Char
        Dim box As System.Windows.Forms.TextBox = CType(sender, System.Windows.Forms.TextBox)
        key = e.KeyChar

        Select Case xInt
            Case 0
                'Only letters
                e.Handled = Utilities.ValidateNameKey(box, key)

            Case 2
                'Verifying the length
                If Len(Trim(sCellContent)) = 0 Then
                    e.Handled = True
                    Exit Sub
                Else
                    e.Handled = Utilities.ValidateNumberKey(box, key)
                    Exit Sub
                End If

            Case 3
                If Len(Trim(sCellContent)) = 0 Then
                    e.Handled = True
                    Exit Sub
                Else

                    ' Decimals are accepted only for the double-integral and resIntegral types;
                    ' for any other type every key is rejected.
                    If sOptionSelected = My.Resources.resDoubleIntegral Or sOptionSelected = My.Resources.resIntegral Then
                        'Nothing
                    Else
                        e.Handled = True
                        Exit Sub
                    End If

                    e.Handled = Utilities.ValidateNumberKey(box, key)

                End If
            Case 1
                e.Handled = Utilities.ValidateNameKey(box, key)

        End Select

    End Sub

    Private Sub cmdSource_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSource.Click
        ' Choosing a file sets the type to the break-lines entry and reveals the remaining
        ' page-one controls; clearing it only disables preview.
        txtSource.Text = GeneralFunctions.SelectInputFile(My.Resources.resSelectSourceTABLES, Me)
        If txtSource.Text <> String.Empty Then
            cmdPreview.Enabled = True
            labS1.Visible = True

            cmbType.Text = My.Resources.resComBreakLines

            fraSRef.Visible = True
            cmbType.Visible = True
            labS2.Visible = True
            txtResult.Visible = True
            cmdResultShape.Visible = True
        Else
            cmdPreview.Enabled = False
        End If

        VI_Control()
    End Sub

    Private Sub cmbType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbType.SelectedIndexChanged
        ' The closing checkbox applies only to the multipart, points-list and single-part types,
        ' and is hidden for the rest.
        If cmbType.Text = My.Resources.resMultiPartFeature Or cmbType.Text = My.Resources.resPointsList Or cmbType.Text = My.Resources.resSinglePartFeature Then
            chkClose.Visible = True
        Else
            chkClose.Visible = False
        End If
        VI_Control()
    End Sub

    Private Sub cmdPreview_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPreview.Click

        Dim fVisual As New WaIniPrevisual

        ' At most 26 lines after any leading blank lines are shown in the preview form.
        Dim sCont As String = ReadFileT(txtSource.Text)

        fVisual.TextBox1.Text = sCont

        Dim dr As System.Windows.Forms.DialogResult

        dr = fVisual.ShowDialog()
        fVisual.Dispose()

    End Sub

    ''' <summary>
    ''' Skips leading empty lines, then appends up to 26 lines (Li from 0 to 25), each followed by
    ''' CRLF, stopping early at end of file; a missing file shows a message and any exception yields
    ''' an empty string.
    ''' </summary>
    Private Function ReadFileT(ByVal path As String) As String
        Dim content As MsgBoxResult
        Dim Li As Integer
        Dim myline As String
        Dim sTotal As String = String.Empty
        Try
            If My.Computer.FileSystem.FileExists(path) Then
                Dim objReader As System.IO.TextReader = New System.IO.StreamReader(path)
                myline = objReader.ReadLine()
                'Loop to read in the first line of the file that is not empty for line heading.
                If Len(myline) = 0 Then
                    ' A file with only empty lines reaches Nothing here and shows the
                    ' invalid-format message.
                    While Len(myline) = 0 And myline IsNot Nothing
                        myline = objReader.ReadLine()
                        If myline Is Nothing Then
                            content = MsgBox(My.Resources.resPreviewInvalidFormat, MsgBoxStyle.OkOnly)
                            ReadFileT = ""
                        End If
                    End While
                End If
                Li = 0
                'Starts the loop to read in the remaining lines.
                While Li <= 25
                    sTotal = sTotal & myline & vbCrLf
                    ' The test follows the append, so reaching end of file still adds one trailing
                    ' CRLF before the loop stops.
                    If myline Is Nothing Then Exit While
                    myline = objReader.ReadLine()
                    Li = Li + 1
                End While
                objReader.Close()
            Else
                content = MsgBox(My.Resources.resPreviewFile, MsgBoxStyle.OkOnly)
                ReadFileT = ""
            End If
            ReadFileT = sTotal

        Catch
            ReadFileT = String.Empty
        End Try
    End Function

    Private Sub cmdSRef_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSRef.Click
        Dim pApp1 As ESRI.ArcGIS.Framework.IApplication = CType(GeneralFunctions.ArcApplication, ESRI.ArcGIS.Framework.IApplication)
        Dim pSRef As ESRI.ArcGIS.Geometry.ISpatialReference
        Dim pMap As ESRI.ArcGIS.Carto.IMap
        Dim pMxDoc As ESRI.ArcGIS.ArcMapUI.IMxDocument = CType(pApp1.Document, ESRI.ArcGIS.ArcMapUI.IMxDocument)
        pMap = pMxDoc.FocusMap

        ' The map's spatial reference is the starting point for the dialog; a map without one
        ' starts from an unknown coordinate system so the precision queries below have an object
        ' to call.
        pSRef = pMap.SpatialReference

        Try

            If pSRef Is Nothing Then
                pSRef = New ESRI.ArcGIS.Geometry.UnknownCoordinateSystem
            End If

            pSRout = Utilities.SelectSpatialReference(pSRef, pSRef.HasXYPrecision(), pSRef.HasZPrecision(), pSRef.HasMPrecision(), Me.Handle.ToInt32)

            ' On cancel the dialog returns Nothing and pSRout falls back to the starting
            ' reference, but labSRef keeps its previous text.
            If Not pSRout Is Nothing Then
                labSRef.Text = pSRout.Name
            Else
                pSRout = pSRef
            End If

            VI_Control()

        Catch ex As Exception
            MsgBox(My.Resources.resErrorString & ex.Message)
        Finally
            ' The document and map COM references are released whether or not the dialog
            ' succeeded.
            Utilities.ReleaseObject(CObj(pMxDoc))
            Utilities.ReleaseObject(CObj(pMap))
        End Try

    End Sub

    ''' <summary>
    ''' Votes over up to 101 lines after the first non-empty one: each line votes for the separator
    ''' that splits it into the most pieces, and the winning token is the one ET_ConvertToDbfNames
    ''' maps to a split character.
    ''' </summary>
    Private Function SniffDelimiter(ByVal sFile As String) As String
        Dim iRepeatA As Integer
        Dim FInfo As System.IO.FileInfo = New System.IO.FileInfo(sFile)

        Try
            If FInfo.Exists Then

                Dim i, iRepeatS, iTyS As Integer
                Dim iFields, iValues, iNum As Long
                Dim myline As String
                Dim myArray As String()
                Dim objReader As System.IO.StreamReader = FInfo.OpenText()

                myline = objReader.ReadLine()

                ' The first non-empty line is the header; if the file ends while still skipping
                ' blanks, the semicolon token is returned.
                If Len(myline) = 0 Then
                    'Ensures no blank lines are selected as the first line for column definitions.
                    While Len(myline) = 0 And Not objReader.EndOfStream
                        myline = objReader.ReadLine()
                        If objReader.EndOfStream Then
                            objReader.Close()
                            Return My.Resources.resNoText
                        End If
                    End While
                End If

                'Sniffer routine to review the lines and determine the field delimiter
                iRepeatS = 0
                iTyS = 0
                i = 0

                ' Because the test checks EndOfStream before each pass, a file with a header and
                ' no further lines casts no votes and falls through to the tab result.
                While Not objReader.EndOfStream And i <= 100
                    myline = Utilities.RemoveSpaces(myline)
                    ' Each UBound equals the count of that separator in the line, for example
                    ' "a;b;c" gives 2 for semicolons and 0 for commas and tabs.
                    myArray = Split(myline, ";")
                    iFields = UBound(myArray)
                    myArray = Split(myline, ",")
                    iValues = UBound(myArray)
                    myArray = Split(myline, Chr(9))
                    iNum = UBound(myArray)

                    ' Lines with none of the three separators cast no vote.
                    If iFields = 0 And iValues = 0 And iNum = 0 Then
                    Else
                        ' When the locale decimal separator is "," and the line has semicolons,
                        ' the comma counts are dropped, so such a line can only vote semicolon or tab.
                        If Utilities.DecimalSeparator() = "," And iFields > 0 Then iValues = 0

                        ' Semicolons win only by beating both other counts; a tie between
                        ' semicolons and commas goes to the comma branch, and any tie with tabs
                        ' votes tab.
                        If iFields > iValues Then
                            If iFields > iNum Then
                                iRepeatS += 1
                            Else
                                iRepeatA += 1
                            End If
                        ElseIf iValues > iNum Then
                            iTyS += 1
                        Else
                            iRepeatA += 1
                        End If
                    End If

                    myline = objReader.ReadLine
                    i += 1
                End While
                objReader.Close()

                ' resNoText is returned when semicolon lines outnumber both others and is split on
                ' semicolons, resComma on commas, and resReadFrameworkSem falls to the tab split;
                ' for instance 5 semicolon, 2 comma and 0 tab votes give resNoText.
                If iRepeatS > iTyS Then
                    If iRepeatS > iRepeatA Then
                        SniffDelimiter = My.Resources.resNoText
                    Else
                        SniffDelimiter = My.Resources.resReadFrameworkSem
                    End If
                ElseIf iTyS > iRepeatA Then
                    SniffDelimiter = My.Resources.resComma
                Else
                    SniffDelimiter = My.Resources.resReadFrameworkSem
                End If
            Else
                ' A missing file or any read error also returns the semicolon token.
                SniffDelimiter = My.Resources.resNoText
            End If
        Catch
            SniffDelimiter = My.Resources.resNoText
        End Try
    End Function

    ''' <summary>
    ''' Returns the first non-empty line and passes the line after it back through sSecondLine, both
    ''' run through RemoveSpaces; a missing, all-blank or unreadable file returns an empty string.
    ''' </summary>
    Private Function readFileCVS(ByVal sInputFile As String, ByRef sSecondLine As String) As String
        Dim FInfo As System.IO.FileInfo = New System.IO.FileInfo(sInputFile)
        Try
            If FInfo.Exists Then
                Dim myline As String
                Dim objReader As System.IO.StreamReader = FInfo.OpenText()
                myline = objReader.ReadLine()

                If Len(myline) = 0 Then
                    While Len(myline) = 0 And Not objReader.EndOfStream
                        myline = objReader.ReadLine()
                    End While

                    If Len(myline) = 0 Then
                        objReader.Close()
                        Return String.Empty
                    End If
                End If

                ' The line after the header supplies the sample values that chkAtt_Click uses to
                ' guess each field type.
                sSecondLine = objReader.ReadLine()
                objReader.Close()
                myline = Utilities.RemoveSpaces(myline)
                sSecondLine = Utilities.RemoveSpaces(sSecondLine)
                Return myline
            End If
            Return String.Empty
        Catch
            Return String.Empty
        End Try
    End Function

    Private Sub chkAtt_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkAtt.Click
        Dim sDecimal, sFieldName, sValue As String
        Dim sSecondLine As String = String.Empty
        sDecimal = Utilities.DecimalSeparator()
        If chkAtt.Checked Then
            Dim dFields As Dictionary(Of String, String)
            ' The header and first data line are split with the same sniffed delimiter, so
            ' ET_ConvertToDbfNames can pair names and sample values by position.
            Dim sDelimiter As String = SniffDelimiter(txtSource.Text)
            Dim sFirstLine As String = readFileCVS(txtSource.Text, sSecondLine)

            'Creating the field dictionary here
            dFields = ET_ConvertToDbfNames(sFirstLine, sSecondLine, sDelimiter)
            ' A failed conversion unticks the box so Finish does not try to read an empty grid.
            If dFields Is Nothing Then
                chkAtt.Checked = False
                Exit Sub
            End If

            pFlexGrid.Rows.Clear()
            Dim iRow As Integer = 0
            For Each sKey As String In dFields.Keys
                pFlexGrid.Rows.Add()
                sFieldName = sKey
                sValue = dFields(sKey)

                ' Type guess from the sample value: numbers containing the locale decimal
                ' separator become resIntegral with 2 decimals, numbers longer than 5 characters
                ' become double integral, shorter ones become date with size 10, and everything
                ' else is text with size 50; for example with "," as separator "12,5" becomes
                ' resIntegral and "123456" double integral.
                If sValue = My.Resources.resText Then
                    sOptionSelected = My.Resources.resText
                    pFlexGrid.Item(2, iRow).Value = "50"
                ElseIf IsNumeric(sValue) Then
                    If InStr(sValue, sDecimal) > 0 Then
                        sOptionSelected = My.Resources.resIntegral
                        pFlexGrid.Item(3, iRow).Value = 2
                        pFlexGrid.Item(2, iRow).Value = "50"
                    ElseIf Len(sValue) > 5 Then
                        sOptionSelected = My.Resources.resDoubleIntegral
                        pFlexGrid.Item(2, iRow).Value = "50"
                    Else
                        sOptionSelected = My.Resources.resDate
                        pFlexGrid.Item(2, iRow).Value = "10"
                    End If
                Else
                    sOptionSelected = My.Resources.resText
                    pFlexGrid.Item(2, iRow).Value = "50"
                End If

                pFlexGrid.Item(0, iRow).Value = sFieldName
                pFlexGrid.Item(1, iRow).Value = sOptionSelected
                iRow += 1
            Next

            labFields.Visible = True
            pFlexGrid.Visible = True
        Else
            'Closing the attributes file
            labFields.Visible = False
            pFlexGrid.Visible = False
        End If
    End Sub

#Region "Table Dictionary"

    ''' <summary>
    ''' Returns a dictionary from converted field name to sample value, or to the text type for
    ''' every field when the name and value counts differ; Nothing on any exception.
    ''' </summary>
    Public Function ET_ConvertToDbfNames(ByVal sFields As String, ByVal sValues As String, ByVal sDelimiter As String) As Dictionary(Of String, String)
        'sFields = field names
        'sValues = input field values
        'Return the names into dictionary form

        Dim bEqualSize As Boolean
        Dim i As Integer
        Dim iTime As Long
        Dim dNewDict As New Dictionary(Of String, String)
        Try
            'Checking the types of delimiters
            Dim sFiel() As String
            Dim sNameFinal, sNameFir As String
            Dim sVal() As String
            If sDelimiter = My.Resources.resNoText Then
                sFiel = Split(sFields, ";", -1, Microsoft.VisualBasic.CompareMethod.Binary)
                sVal = Split(sValues, ";", -1, Microsoft.VisualBasic.CompareMethod.Binary)
            ElseIf sDelimiter = My.Resources.resComma Then
                sFiel = Split(sFields, ",", -1, Microsoft.VisualBasic.CompareMethod.Binary)
                sVal = Split(sValues, ",", -1, Microsoft.VisualBasic.CompareMethod.Binary)
            Else
                sFiel = Split(sFields, Chr(9), -1, Microsoft.VisualBasic.CompareMethod.Binary)
                sVal = Split(sValues, Chr(9), -1, Microsoft.VisualBasic.CompareMethod.Binary)
            End If

            ' Values are used only when both lines split into the same number of parts, since they
            ' are matched to names by index.
            If UBound(sFiel) = UBound(sVal) Then
                bEqualSize = True
            Else
                bEqualSize = False
            End If

            For i = 0 To UBound(sFiel)
                'Extracting the field name
                sNameFir = sFiel(i)

                'Removing the empty spaces
                sNameFir = Utilities.RemoveSpaces(sNameFir)

                'Verifying the length
                If Len(sNameFir) > 10 Then

                    ' Names over 10 characters keep their first 10, with hyphens turned into
                    ' underscores.
                    sNameFinal = Strings.Left(sNameFir, 10)

                    If InStr(sNameFinal, "-") Then
                        sNameFinal = Replace(sNameFinal, "-", "_")
                    End If

                    ' Collisions are resolved by the first 8 characters plus a counter, so two
                    ' names that both cut to "TEMPERATUR" give "TEMPERATUR" and "TEMPERAT1".
                    If dNewDict.ContainsKey(sNameFinal) Then
                        iTime = 1
                        ' The counter stops after 98; if the name is still taken, Add throws and
                        ' the function returns Nothing.
                        While dNewDict.ContainsKey(sNameFinal) And iTime <= 98
                            sNameFinal = Replace(Strings.Left(sNameFir, 8), "-", "_") & iTime
                            iTime = iTime + 1
                        End While
                    End If

                Else
                    ' ID and OID both become LINK_ID and ORIG_ID becomes OIDOri; a second LINK_ID
                    ' gets a counter, giving LINK_ID1.
                    If UCase(sNameFir) = "ID" Then
                        sNameFir = "LINK_ID"
                    ElseIf UCase(sNameFir) = "OID" Then
                        sNameFir = "LINK_ID"
                    ElseIf UCase(sNameFir) = "ORIG_ID" Then
                        sNameFir = "OIDOri"
                    End If

                    ' Names of 9 or 10 characters are cut to 8 here, while only longer names keep
                    ' 10 characters.
                    If Len(sNameFir) > 8 Then
                        sNameFir = Strings.Left(sNameFir, 8)
                    End If

                    sNameFinal = sNameFir

                    If InStr(sNameFinal, "-") Then
                        sNameFinal = Replace(sNameFinal, "-", "_")
                    End If

                    If dNewDict.ContainsKey(sNameFinal) Then
                        iTime = 1

                        While dNewDict.ContainsKey(sNameFinal) And iTime <= 98
                            sNameFinal = Replace(sNameFir, "-", "_") & iTime
                            iTime = iTime + 1
                        End While

                    End If

                End If

                If bEqualSize = True Then
                    'Using the value of the first row
                    dNewDict.Add(sNameFinal, sVal(i))
                Else
                    dNewDict.Add(sNameFinal, My.Resources.resText)
                End If
            Next i
            Return dNewDict
        Catch
            Return Nothing
        Finally
            ' Clearing the local in Finally does not affect the dictionary already chosen as the
            ' return value.
            dNewDict = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Turns each grid row into a "type;size;decimals" string keyed by field name in the late-bound
    ''' dictionary; returns False on a row without a name or on any exception, such as a size that
    ''' CInt cannot convert.
    ''' </summary>
    Private Function tabulateTable(ByVal pTable As Object) As Boolean
        'Reading the grid to obtain the fields and the type of fields

        Dim sName As String
        Dim i As Integer
        Dim sMessage As String = String.Empty
        Try
            sMessage = String.Empty
            Dim sLine, sVal, sType, sFi As String

            For i = 0 To pFlexGrid.RowCount - 1

                'Verifying the row is empty
                If pFlexGrid.Rows(i).Cells(0).Value Is Nothing Then
                    MsgBox(My.Resources.resCellValuesError, , My.Resources.ResGenerate)
                    Return False
                End If

                sName = pFlexGrid.Rows(i).Cells(0).Value.ToString
                If Len(Trim(sName)) > 0 Then
                    sVal = pFlexGrid.Rows(i).Cells(1).Value.ToString

                    'Size column
                    If pFlexGrid.Rows(i).Cells(2).Value IsNot Nothing Then

                        ' An empty size or decimals cell is replaced with the resString resource
                        ' value.
                        If Len(pFlexGrid.Rows(i).Cells(2).Value) = 0 Then
                            sType = My.Resources.resString
                        Else
                            sType = pFlexGrid.Rows(i).Cells(2).Value.ToString
                        End If

                    Else
                        sType = My.Resources.resString
                    End If

                    'Decimals column
                    If pFlexGrid.Rows(i).Cells(3).Value IsNot Nothing Then

                        If Len(pFlexGrid.Rows(i).Cells(3).Value) = 0 Then
                            sFi = My.Resources.resString
                        Else
                            sFi = pFlexGrid.Rows(i).Cells(3).Value.ToString
                        End If

                    Else
                        sFi = My.Resources.resString
                    End If

                Else
                    MsgBox(My.Resources.resCellValuesError, , My.Resources.ResGenerate)
                    Return False
                End If

                ' Sizes of zero or less become "50"; for resIntegral, decimals greater than size
                ' minus one are replaced, so size 5 with decimals 6 resets decimals because 6 is
                ' more than 4.
                Select Case sVal
                    Case My.Resources.resText, My.Resources.resDoubleIntegral, My.Resources.resDate
                        If CInt(sType) <= 0 Then sType = "50"
                    Case My.Resources.resIntegral
                        If CInt(sType) <= 0 Then sType = "50"
                        If CInt(sFi) > CInt(sType) - 1 Then sFi = My.Resources.resString
                    ' Unknown types are only logged as a warning; the row is still added to the
                    ' table.
                    Case Else
                        sMessage = "Field " & sName & " has an invalid type"
                        LogFunctions.WriteLog("Warning: " & sMessage, "Fields", False)
                End Select

                sLine = sVal & ";" & sType & ";" & sFi

                ' When a name repeats, the first row is kept and later ones are only logged.
                If Not pTable.Exists(sName) Then
                    pTable.Add(sName, sLine)
                Else
                    sMessage = "Field " & sName & " is duplicated"
                    LogFunctions.WriteLog("Warning: " & sMessage, "Fields", False)
                End If

            Next

            Return True
        Catch
            Return False
        End Try

    End Function
#End Region

End Class
End Namespace
