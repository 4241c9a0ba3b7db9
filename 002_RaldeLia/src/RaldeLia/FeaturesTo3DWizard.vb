' Provides a wizard that takes a line or polygon layer and a point layer from the current map and
' writes the result to a chosen output feature class. The constructor fills one combo box with
' line and polygon layer names and another with point layer names. The output class is picked
' through OutputTools and kept in m_flashZ. setbtnEnabled turns Finish on only when both layers
' are chosen and an output name is shown. Finish may delete an existing class, writes log entries,
' runs the processing call, shows the outcome and closes the form.
Imports etgw_100_92

Namespace RaldeLia
Public Class FeaturesTo3DWizard

#Region "Class Member Variables"
    ''' <summary>
    ''' Output class description returned by OutputTools.SelectOutputClass. It is set only through
    ''' cmdResultShape, and Finish reads its name, path and replace flag.
    ''' </summary>
    Private m_flashZ As OutputTools.OutputClassInfo
    ''' <summary>
    ''' Worker object created at the end of the constructor. Finish calls its ET_GetZFromSurfaceRun.
    ''' </summary>
    Private m_Flash3DFunctions As WGTEGeneralFR
#End Region

    Sub New()

        ' Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        System.Windows.Forms.Application.DoEvents()
        InitializeComponent()

        ' Fügen Sie beliebige Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        Dim col2 As New Collection
        ' Line and polygon layer names from the map. A Nothing result and an empty collection are
        ' both treated as having no usable layers.
        col2 = MapLayers.Names("polyline polygon")
        If col2 Is Nothing Then
            Dim mbr As MsgBoxResult
            mbr = MsgBox(ResourceText.GetText(211619), MsgBoxStyle.OkOnly, ResourceText.GetText(109593))
            Me.Close()
            Exit Sub
        ElseIf col2.Count = 0 Then
            Dim mbr As MsgBoxResult
            mbr = MsgBox(ResourceText.GetText(211619), MsgBoxStyle.OkOnly, ResourceText.GetText(109593))
            Me.Close()
            Exit Sub
        Else
            ' füllt die Combobox (Lines and Polygons)
            For i As Integer = 1 To col2.Count
                cmbLay.Items.Add(col2.Item(i))
            Next
        End If


        Dim col3 As Collection

        ' Point layer names fill the second combo box. They are checked the same way as the line
        ' and polygon layers.
        col3 = MapLayers.Names(ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPoint)

        If col3 Is Nothing Then
            Dim mbr As MsgBoxResult
            mbr = MsgBox(ResourceText.GetText(211694), MsgBoxStyle.OkOnly, ResourceText.GetText(109593))
            Me.Close()
            Exit Sub
        ElseIf col3.Count = 0 Then
            MsgBox(ResourceText.GetText(211694), MsgBoxStyle.OkOnly, ResourceText.GetText(109593))
            Me.Close()
            Exit Sub
        Else
            'füllt die Combobox (Points)
            For i As Integer = 1 To col3.Count
                cmbLay1.Items.Add(col3.Item(i))
            Next i
        End If

        ' Created only after both layer lists were found non-empty, because the earlier branches
        ' leave the constructor first.
        m_Flash3DFunctions = New WGTEGeneralFRClass()

        Me.WizardPage1.HelpText = ResourceText.GetText(211769)

    End Sub

    ''' <summary>
    ''' F1 opens the same help topic as the wizard's Help button.
    ''' </summary>
    Private Sub KeyDownHandler(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Dim KeyCode As System.Windows.Forms.Keys = e.KeyCode
        Select Case KeyCode
            Case System.Windows.Forms.Keys.F1

                Call ETGWAppSc.NewHelp(Me.Handle.ToInt32, ResourceText.GetText(211586))

        End Select
    End Sub

    Private Sub Wizard1_HelpClick() Handles Wizard1.HelpClick

        Call ETGWAppSc.NewHelp(Me.Handle.ToInt32, ResourceText.GetText(211586))

    End Sub

    Private Sub Wizard1_CancelClick() Handles Wizard1.CancelClick

        Dim Button_Pressed As MsgBoxResult

        '"Do you really want to exit?"
        Button_Pressed = MsgBox(ResourceText.GetText(109046), _
                                MsgBoxStyle.YesNo + _
                                MsgBoxStyle.Question, _
                                ResourceText.GetText(109131))


        Select Case Button_Pressed
            Case MsgBoxResult.Yes
                Me.Close()
        End Select

    End Sub

    Private Sub Wizard1_OnMoveNext(ByVal NextPage As NorlaTro.WizardPage) Handles Wizard1.OnMoveNext
    End Sub

    ''' <summary>
    ''' Runs the processing with the current selections. setbtnEnabled has already made sure both
    ''' layers and an output class are chosen.
    ''' </summary>
    Private Sub Wizard1_FinishClick() Handles Wizard1.FinishClick
        Dim _OK As Boolean
        Dim newLayer As String
        Dim fehler As String

        Dim pApplication As ESRI.ArcGIS.Framework.IApplication
        pApplication = OutputTools.ArcApplication
        Dim pMxDocument As ESRI.ArcGIS.ArcMapUI.IMxDocument
        Dim bMap As ESRI.ArcGIS.Carto.IMap

        pMxDocument = CType(pApplication.Document, ESRI.ArcGIS.ArcMapUI.IMxDocument)
        bMap = pMxDocument.FocusMap

        Dim formname As String
        formname = Me.Text

        'getting the layer with the outputfeatures
        Dim LayerName2 As String
        LayerName2 = cmbLay.Text

        Dim LayerName As String
        LayerName = cmbLay1.Text

        Dim OutFeatClassFull As String
        ' This full name is passed as the output target. Its location parts are used separately
        ' below, only when an existing class must be deleted.
        OutFeatClassFull = m_flashZ.fullName


        ' When replacement was requested and the old class cannot be deleted, the error is shown
        ' in red and the result box is cleared. setbtnEnabled then turns Finish off, because the
        ' result text is now empty.
        If m_flashZ.classReplace = True Then
            If OutputTools.DeleteExistingClass(m_flashZ.locationPath, _
                       m_flashZ.baseName, _
                       m_flashZ.locationCategory) = False Then


                Wizard1.labDescription.Text = ResourceText.GetText(110463) & _
                                                   m_flashZ.fullName & _
                                                   ResourceText.GetText(110498)

                Wizard1.labDescription.ForeColor = Color.Red
                Me.txtResult.Text = ""
                Call setbtnEnabled()
                Exit Sub
            End If
        End If

        Dim OFeatLay As String
        ' Only the point layer gets its map position passed on, as OFeatLay. The line or polygon
        ' layer is passed by name only.
        OFeatLay = MapLayers.Position(LayerName)

        newLayer = String.Empty
        fehler = ResourceText.GetText(109163)
        Dim form As String
        form = ResourceText.GetText(109206)
        ' A start entry is logged before the run. Each outcome adds a status entry and then a
        ' closing entry without a form name.
        _OK = LogTools.WriteLogEntry(form, formname, True)

        ' The line or polygon layer name goes first and the point layer name second. fehler starts
        ' with a resource text, and newLayer starts empty so the call can fill it.
        _OK = m_Flash3DFunctions.ET_GetZFromSurfaceRun(LayerName2, LayerName, OutFeatClassFull, OFeatLay, fehler, bMap, newLayer)
        Dim _frmMsg As New frmMessage
        _frmMsg.Text = formname
        If _OK = True Then
            _frmMsg.txtMessage.Text = ResourceText.GetText(53674)
            _OK = LogTools.WriteLogEntry(ResourceText.GetText(109219), formname, True)

            _OK = LogTools.WriteLogEntry(ResourceText.GetText(109238), "", False)
        Else
            ' On failure, any text the call put into newLayer is shown to the user. Otherwise a
            ' general failure message is shown.
            If newLayer = String.Empty Then
                _frmMsg.txtMessage.Text = ResourceText.GetText(109329)
            Else
                _frmMsg.txtMessage.Text = newLayer
            End If

            _OK = LogTools.WriteLogEntry(ResourceText.GetText(109519), formname, True)

            LogTools.WriteLogEntry(ResourceText.GetText(109238), "", False)
        End If

        ' The message form opens at the wizard's top-left corner. It is modal and is disposed
        ' before the wizard closes.
        _frmMsg.StartPosition = FormStartPosition.Manual
        _frmMsg.Left = Me.Left
        _frmMsg.Top = Me.Top

        Dim drv As System.Windows.Forms.DialogResult
        drv = _frmMsg.ShowDialog()
        _frmMsg.Dispose()

        'Call Close ActiveWizard
        Me.Close()

        '===releasing memory
        GeneralTools.ReleaseObject(pMxDocument)
        GeneralTools.ReleaseObject(bMap)
    End Sub

    Private Sub cmdResultShape_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdResultShape.Click
        ' An output class is only chosen after a line or polygon layer has been picked.
        If cmbLay.SelectedIndex < 0 Then
            MsgBox(ResourceText.GetText(110688), MsgBoxStyle.OkOnly, "Info")
            Exit Sub
        End If

        ' When the selection is cancelled or fails, the result box is cleared, and this keeps
        ' Finish off.
        If OutputTools.SelectOutputClass(ResourceText.GetText(110739), m_flashZ, Me) = True Then
            txtResult.Text = m_flashZ.fullName
        Else
            txtResult.Text = String.Empty

        End If

        ' enable/disable buttons
        Call setbtnEnabled()

    End Sub

    ''' <summary>
    ''' Passes the key to GeneralTools.FilterKeyPress. A True result marks the key as handled, so it
    ''' does not reach the text box.
    ''' </summary>
    Private Sub txtResult_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs)
        Dim KeyAscii As Char
        Dim txtBox As System.Windows.Forms.TextBox = CType(eventSender, System.Windows.Forms.TextBox)
        KeyAscii = eventArgs.KeyChar
        eventArgs.Handled = GeneralTools.FilterKeyPress(txtBox, KeyAscii, False)
    End Sub

    ''' <summary>
    ''' Finish needs all three inputs. The first missing one turns it off: line or polygon layer,
    ''' then point layer, then output name.
    ''' </summary>
    Private Sub setbtnEnabled()
        Dim TextOut As String
        TextOut = String.Empty

        If cmbLay.SelectedIndex < 0 Then
            Wizard1.CurrentPage.FinishEnabled = False
            Exit Sub
        End If

        If cmbLay1.SelectedIndex < 0 Then
            Wizard1.CurrentPage.FinishEnabled = False
            Exit Sub
        End If

        If txtResult.Text = String.Empty Then
            Wizard1.CurrentPage.FinishEnabled = False
            Exit Sub
        Else
            Wizard1.CurrentPage.FinishEnabled = True
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' Choosing a line or polygon layer shows the point layer and output controls, which are hidden
    ''' until then.
    ''' </summary>
    Private Sub cmbLay_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbLay.SelectedIndexChanged
        Dim bMap As New Collection
        labS1.Visible = True
        cmbLay1.Visible = True
        labS2.Visible = True
        txtResult.Visible = True
        cmdResultShape.Visible = True

        ' enable/disable buttons
        Call setbtnEnabled()

    End Sub

    ''' <summary>
    ''' Changing the point layer only re-checks whether Finish can be enabled.
    ''' </summary>
    Private Sub cmbLay1_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbLay1.SelectedIndexChanged
        ' enable/disable buttons
        Call setbtnEnabled()
    End Sub
End Class
End Namespace
