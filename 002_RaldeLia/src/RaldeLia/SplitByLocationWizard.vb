' Drives a two-page wizard that fills two layer combo boxes from the map and collects an output
' target, a numeric tolerance, a prefix and a field. When Finish is clicked, it passes them to
' m_GP.ET_ClipWithPolygonsRun. The constructor loads both lists. Choosing the first layer reveals
' the output controls and fills the field list, and choosing the second layer seeds the tolerance
' from both layers' default tolerances. SetFinishEnabled gates Next on the first layer and a valid
' output target, and SetFinishEnabled2 gates Finish on the second layer and a numeric tolerance.
' The outcome, or the error text returned in sError, is shown in a ResultForm placed over the
' wizard, and then the wizard closes.
Option Explicit On

Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.DataSourcesFile
Imports Common

Namespace RaldeLia
Public Class SplitByLocationWizard
    ''' <summary>
    ''' Filled by ArcMapSession.SelectOutput. Its wsValid gates Next, its wsName is displayed and
    ''' passed to the run, and its wsCategory selects the category string used at Finish.
    ''' </summary>
    Private m_myplygonSelect As ArcMapSession.OutputTarget
    Private m_GP As etgw_100_92.WGTEGeneralFR


    Sub New()
        MyBase.New()

        '-----------------------------------------------------------------
        ' This call is required by the Windows Form Designer.
        '-----------------------------------------------------------------
        System.Windows.Forms.Application.DoEvents()
        InitializeComponent()
        Dim _avPoly As New Collection
        _avPoly = LayerUtils.GetLayerNames(StringTable.GetString(49181))
        ' A Nothing result and an empty collection are treated alike: a message is shown and the
        ' form closes before cmbLay receives any item.
        If _avPoly Is Nothing Then
            MsgBox(StringTable.GetString(109534), , StringTable.GetString(109593))
            Me.Close()
            Exit Sub
        End If

        'check if there is any layer available
        If _avPoly.Count = 0 Then
            Dim aa As MsgBoxResult = MsgBox(StringTable.GetString(109534), , StringTable.GetString(109593))
            Me.Close()
            Exit Sub
        End If

        Dim c As Integer
        ' Collection indexing is 1-based, so the loop runs from 1 to Count rather than from 0.
        For c = 1 To _avPoly.Count
            Me.cmbLay.Items.Add(_avPoly(c))
        Next c

        ' The same variable is reused for the second query, so if this check fails and closes the
        ' form, cmbLay keeps the items it has already received.
        _avPoly = LayerUtils.GetLayerNames(StringTable.GetString(7513))

        If _avPoly Is Nothing Then
            Dim bb As MsgBoxResult = MsgBox(StringTable.GetString(109534), , StringTable.GetString(109593))
            Me.Close()
            Exit Sub
        End If

        Select Case _avPoly.Count
            Case 0
                MsgBox(StringTable.GetString(109534), , StringTable.GetString(109593))
                Me.Close()
                Exit Sub
            Case Else
                For c = 1 To _avPoly.Count
                    Me.cmbLay1.Items.Add(_avPoly(c))
                Next c
        End Select
        ' Created only after both lists are non-empty; any earlier exit leaves m_GP as Nothing.
        m_GP = New etgw_100_92.WGTEGeneralFRClass


        WizardPage1.HelpText = StringTable.GetString(129390)
        WizardPage2.HelpText = StringTable.GetString(140145)


    End Sub


    Private Sub SplitByLocationWizard_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Dim KeyCode As Integer = eventArgs.KeyCode
        Select Case KeyCode
            Case System.Windows.Forms.Keys.F1
                HelpUtils.ShowHelp(Me.Handle.ToInt32, StringTable.GetString(140106))
        End Select
    End Sub


    Private Sub Wizard1_HelpClick() Handles Wizard1.HelpClick
        HelpUtils.ShowHelp(Me.Handle.ToInt32, StringTable.GetString(140106))
    End Sub

    Private Sub Wizard1_CancelClick() Handles Wizard1.CancelClick
        Dim ans As MsgBoxResult = MsgBox(StringTable.GetString(109046), MsgBoxStyle.YesNo + MsgBoxStyle.Question, StringTable.GetString(109131))
        If ans = MsgBoxResult.Yes Then
            Me.Close()
        End If
    End Sub


    ''' <summary>
    ''' Moving next from or onto WizardPage2 recomputes Finish, so its state matches whatever second
    ''' layer and tolerance are already entered.
    ''' </summary>
    Private Sub Wizard1_OnMoveNext(ByVal Page As NorlaTro.WizardPage) Handles Wizard1.OnMoveNext

        If Page Is WizardPage2 Then
            SetFinishEnabled2()
        End If
    End Sub

    Private Sub Wizard1_FinishClick() Handles Wizard1.FinishClick
        Dim pApp As IApplication = ArcMapSession.App
        Dim pMxDoc As IMxDocument
        Dim pMap As IMap

        pMxDoc = pApp.Document
        pMap = pMxDoc.FocusMap

        Dim strTitle As String
        Dim strLayer As String
        Dim strLayer1 As String
        Dim strResultName As String
        Dim pDst As Double
        strResultName = String.Empty

        strTitle = Me.Text

        strLayer = cmbLay.Text
        strLayer1 = cmbLay1.Text

        '-------------------------
        'set up all parameters
        '-------------------------
        strTitle = Me.Text

        Dim strCategory As String

        ' The conversion relies on SetFinishEnabled2, which leaves Finish disabled unless
        ' IsNumeric accepts the tolerance text.
        pDst = CType(Me.txtFuzzy.Text, Double)

        strCategory = String.Empty
        ' Translates the output workspace category into the category string sent to the run; any
        ' category that matches none of the three cases falls to the default.
        Select Case m_myplygonSelect.wsCategory
            Case StringTable.GetString(46975)
                strCategory = StringTable.GetString(41531)
            Case StringTable.GetString(47008)
                strCategory = StringTable.GetString(41129)
            Case StringTable.GetString(46871)
                strCategory = StringTable.GetString(41662)
            Case Else
                strCategory = StringTable.GetString(41638)
        End Select

        Dim sError As String
        sError = String.Empty

        LogUtils.WriteLog(StringTable.GetString(109206), strTitle, True)

        Dim _bResult As Boolean
        ' Returns True on success, and sError is read afterward as the failure message.
        _bResult = m_GP.ET_ClipWithPolygonsRun(strLayer, strLayer1, m_myplygonSelect.wsName, pDst, Me.txtPrefix.Text, Me.lstFields.Text, Me.chkLoad.Checked, StringTable.GetString(109163), strCategory, pMap, sError)

        Dim fin As New ResultForm

        fin.Text = strTitle
        If _bResult = True Then
            fin.labResult.Text = StringTable.GetString(53674)
            LogUtils.WriteLog(StringTable.GetString(109219), strTitle, True)
            LogUtils.WriteLog(StringTable.GetString(109238), "", False)
        Else
            ' A failure that produced no message falls back to a generic result text.
            If sError = String.Empty Then
                fin.labResult.Text = StringTable.GetString(109329)
            Else
                fin.labResult.Text = sError
            End If
            LogUtils.WriteLog(StringTable.GetString(109519), strTitle, True)
            LogUtils.WriteLog(StringTable.GetString(109238), "", False)
        End If

        ' A manual start position lets the result form open exactly at the wizard's top-left
        ' corner.
        fin.StartPosition = FormStartPosition.Manual
        fin.Left = Me.Left
        fin.Top = Me.Top
        Dim fin_result As DialogResult = fin.ShowDialog
        fin.Dispose()
        ' The wizard closes only after the modal result form is dismissed, and the document and
        ' map references are released after that.
        Me.Close()

        GeoUtils.ReleaseObject(pMxDoc)
        GeoUtils.ReleaseObject(pMap)

    End Sub

    Private Sub cmbLay_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbLay.SelectedIndexChanged
        labS1.Visible = True
        Me.txtResult.Visible = True
        Me.cmdResultShape.Visible = True

        ' The prefix is reset to the input layer name on every selection change, overwriting any
        ' prefix already typed.
        Me.txtPrefix.Text = Me.cmbLay.Text

        ' Fills the field list from the split layer if one is chosen, else from the input layer.
        ' Choosing a split layer later replaces it, since setlstFields clears the list first.
        If cmbLay1.SelectedIndex >= 0 Then
            setlstFields(Me.cmbLay1.Text)
        Else
            setlstFields(Me.cmbLay.Text)
        End If

        SetFinishEnabled()
    End Sub


    Private Sub cmdResultShape_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdResultShape.Click
        Dim _selItem As Integer
        _selItem = cmbLay.SelectedIndex
        If _selItem < 0 Then
            Dim Ans As MsgBoxResult = MsgBox(StringTable.GetString(110688), , StringTable.GetString(214))
            Exit Sub
        End If
        ' SelectOutput updates m_myplygonSelect and reports whether a target was picked. A
        ' cancelled pick blanks the text box, and SetFinishEnabled then reads wsValid to decide
        ' Next.
        If ArcMapSession.SelectOutput(StringTable.GetString(67269), m_myplygonSelect, Me) Then
            Me.txtResult.Text = m_myplygonSelect.wsName
        Else
            Me.txtResult.Text = String.Empty

        End If
        SetFinishEnabled()

    End Sub

    ''' <summary>
    ''' Enables Next only when a first layer is selected and the output target is valid; each
    ''' failing check exits early and leaves Next disabled.
    ''' </summary>
    Private Sub SetFinishEnabled()

        Dim _selItem As Integer

        _selItem = cmbLay.SelectedIndex

        If _selItem < 0 Then
            Wizard1.CurrentPage.NextEnabled = False
            Exit Sub
        End If

        If m_myplygonSelect.wsValid = False Then
            Wizard1.CurrentPage.NextEnabled = False
            Exit Sub
        End If
        Wizard1.CurrentPage.NextEnabled = True

    End Sub


    Private Sub cmbLay1_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbLay1.SelectedIndexChanged
        Dim _selItem As Integer
        Dim fldl As Double
        Dim fld2 As Double

        _selItem = cmbLay1.SelectedIndex

        ' Clearing the selection (index -1) only rechecks Finish, which then becomes disabled.
        If _selItem = -1 Then
            SetFinishEnabled2()
            Exit Sub
        End If

        Dim pFeatr1 As IFeatureClass
        Dim pFeatr2 As IFeatureClass
        Dim pFeatl2 As IFeatureLayer
        Dim pFeatl1 As IFeatureLayer

        pFeatl1 = LayerUtils.GetFeatureLayer(cmbLay.Text)
        pFeatr1 = pFeatl1.FeatureClass
        fldl = GeoUtils.GetDefaultTolerance(pFeatr1)
        Dim pGeoDs2 As IGeoDataset = pFeatr1
        ' The units label comes from the input layer's spatial reference, not from the split
        ' layer's.
        Dim pSpatRef1 As ISpatialReference2 = pGeoDs2.SpatialReference

        Dim strUnit As String
        strUnit = GeoUtils.GetUnitsName(pSpatRef1)

        Me.lblUnits.Text = strUnit

        pFeatl2 = LayerUtils.GetFeatureLayer(cmbLay1.Text)
        pFeatr2 = pFeatl2.FeatureClass
        fld2 = GeoUtils.GetDefaultTolerance(pFeatr2)


        ' The larger of the two default tolerances becomes the suggested value; for example, 0.001
        ' and 0.0005 give 0.001. The "r" format keeps round-trip precision, so the text parses
        ' back to the same Double.
        If fld2 > fldl Then
            Me.txtFuzzy.Text = fld2.ToString("r")
        Else
            Me.txtFuzzy.Text = fldl.ToString("r")
        End If
        ' Rebuilds the field list from the split layer, replacing any list built earlier from the
        ' input layer.
        setlstFields(Me.cmbLay1.Text)
        Me.labS3.Visible = True
        Me.labPrefix.Visible = True
        Me.labField.Visible = True

        Me.txtPrefix.Visible = True
        Me.lstFields.Visible = True
        Me.labS4.Visible = True

        Me.txtFuzzy.Visible = True
        Me.lblUnits.Visible = True
        Me.chkLoad.Visible = True

        SetFinishEnabled2()

    End Sub
    Private Sub txtFuzzy_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtFuzzy.KeyPress
        Dim txtBox As System.Windows.Forms.TextBox = CType(eventSender, System.Windows.Forms.TextBox)
        Dim KeyAscii As Char = eventArgs.KeyChar
        ' Handled takes ValidateNumericKey's result, so when it returns True the keystroke is
        ' suppressed.
        eventArgs.Handled = GeoUtils.ValidateNumericKey(txtBox, KeyAscii, False)

    End Sub

    Private Sub txtFuzzy_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtFuzzy.TextChanged
        ' Every edit rechecks Finish, so clearing the box or typing non-numeric text disables it
        ' immediately.
        SetFinishEnabled2()

    End Sub


    ''' <summary>
    ''' Enables Finish only when a second layer is chosen and IsNumeric accepts the tolerance. For
    ''' example, "0.5" enables Finish, while "" or "abc" disables it.
    ''' </summary>
    Private Sub SetFinishEnabled2()

        Dim _selItem As Integer

        _selItem = cmbLay1.SelectedIndex

        If _selItem < 0 Then
            Wizard1.CurrentPage.FinishEnabled = False
            Exit Sub
        End If

        If Not IsNumeric(Me.txtFuzzy.Text) Then
            Wizard1.CurrentPage.FinishEnabled = False
            Exit Sub
        End If

        Wizard1.CurrentPage.FinishEnabled = True

    End Sub


    '
    'to set item in liststFields
    '
    Private Sub setlstFields(ByVal strLayer As String)
        Dim pFeaturelayer As IFeatureLayer
        Dim pField As IField
        Dim i As Integer
        pField = Nothing
        pFeaturelayer = LayerUtils.GetFeatureLayer(strLayer)
        Dim pFields As IFields
        Dim pFClass As IFeatureClass
        pFClass = pFeaturelayer.FeatureClass
        pFields = pFClass.Fields
        ' Clearing first means the list reflects only the most recent layer passed in.
        Me.lstFields.Items.Clear()


        For i = 0 To pFields.FieldCount - 1
            pField = pFields.Field(i)
            ' Blob, geometry and date fields are excluded from the list. An object-ID field also
            ' becomes the default selection, and if several appear, the last one listed stays
            ' selected.
            If pField.Type <> esriFieldType.esriFieldTypeBlob And pField.Type <> esriFieldType.esriFieldTypeGeometry And pField.Type <> esriFieldType.esriFieldTypeDate Then
                Me.lstFields.Items.Add(pField.Name)
                If pField.Type = esriFieldType.esriFieldTypeOID Then
                    Me.lstFields.Text = pField.Name
                End If

            End If
        Next



    End Sub

End Class
End Namespace
