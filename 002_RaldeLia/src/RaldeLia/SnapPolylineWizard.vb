' Builds a two-page wizard that collects a source polyline layer, a target layer, an output
' feature class and a tolerance, then hands them with the chosen snap options to
' ET_PolylineGlobalSnap and reports the outcome. The constructor fills both layer combos and
' closes the form when either list comes back Nothing or empty. On page one, combo and
' output-class events call ActivateNext to gate Next. On page two, tolerance edits and the
' move-next event call UpdateWizardText2 to gate Finish. Finish turns the radio buttons and
' checkbox into flags, runs the snap, logs, shows a message dialog and closes.
Namespace RaldeLia
Public Class SnapPolylineWizard
    ''' <summary>
    ''' Filled by SelectOutputClass in cmdResultShape_Click and read at Finish for the result name,
    ''' the replace flag and the location passed to CheckOverwrite.
    ''' </summary>
    Private ipSnapFC As modGlobalWizard.OutputClassInfo


    ''' <summary>
    ''' Created at the end of the constructor and used only by Finish to run the snap.
    ''' </summary>
    Dim clsGeneral As etgw_100_92.WGTEGeneralFR


    Public Sub New()
        MyBase.New()

        Application.DoEvents()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        'Load the polyline layers into the combos

        Dim Poly As New Collection
        ' The source combo lists only layers whose shape type equals the polyline geometry
        ' constant.
        Poly = modLayers.GetLayerNames("  [shapetype] = " & CStr(ARCGIS_GEOMETRYTYPE.ARCGIS_GEOMETRY_POLYLINE))
        ' Nothing and an empty collection are treated alike: the message is shown and the
        ' constructor returns before the target combo and clsGeneral are set up.
        If Poly Is Nothing Then
            MsgBox(S404, MsgBoxStyle.OkOnly, S403)
            Me.Close()
            Exit Sub
        End If
        If Poly.Count = 0 Then
            MsgBox(S404, MsgBoxStyle.OkOnly, S403)
            Me.Close()
            Exit Sub
        End If

        ' Collection indexes start at 1, so the loop runs from 1 to Count inclusive.
        For i As Integer = 1 To Poly.Count
            cmbLay.Items.Add(Poly.Item(i))
        Next i

        ' The target combo gets its own filter built from constants, with the same empty-result
        ' handling as the source list.
        Poly = modLayers.GetLayerNames(CRFC & ",.." & CReplaceQueryType & ".." & CCheckBovine)
        If Poly Is Nothing Then
            MsgBox(S404, MsgBoxStyle.OkOnly, S403)
            Me.Close()
            Exit Sub
        End If
        If Poly.Count = 0 Then
            MsgBox(S404, MsgBoxStyle.OkOnly, S403)
            Me.Close()
            Exit Sub
        End If

        For i As Integer = 1 To Poly.Count
            cmbLay1.Items.Add(Poly.Item(i))
        Next i

        clsGeneral = New etgw_100_92.WGTEGeneralFR

        ' Both pages share one help text, which UpdateWizardText2 copies back into the description
        ' label.
        WizardPage1.HelpText = RaldeLia.En.R3907
        WizardPage2.HelpText = WizardPage1.HelpText

    End Sub

    Private Sub SnapPolylineWizard_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode
            Case Keys.F1 ' F1 Help
                ' F1 opens the same help topic as the wizard's Help button.
                modHelp.ShowHelp(Me.Handle.ToInt32, RaldeLia.En.R3908)
        End Select
    End Sub

    Private Sub Wizard1_Click() Handles Wizard1.HelpClick
        modHelp.ShowHelp(Me.Handle.ToInt32, RaldeLia.En.R3908)
    End Sub

    Private Sub Wizard1_Cancel() Handles Wizard1.CancelClick

        Dim Response As MsgBoxResult
        ' The wizard closes only on Yes; No leaves it on the current page.
        Response = MsgBox(RaldeLia.En.R3910, MsgBoxStyle.YesNo Or MsgBoxStyle.Question, RaldeLia.En.R3911)
        Select Case Response
            Case MsgBoxResult.Yes
                Me.Close()
        End Select

    End Sub

    Private Sub Wizard1_OnMoveNext(ByVal CurrentPage As NorlaTro.WizardPage) Handles Wizard1.OnMoveNext

        ' Leaving page two re-runs the tolerance check, so Finish reflects text that is already in
        ' the box.
        If CurrentPage Is WizardPage2 Then
            UpdateWizardText2()
        End If

    End Sub


    Private Sub Wizard1_Finish() Handles Wizard1.FinishClick

        Dim blnRet As Boolean
        Dim blnSel As Boolean
        Dim blnVertex As Boolean
        Dim blnEdge As Boolean
        Dim dblTolerance As Double
        Dim currentError As String
        Dim Frm As frmMessage

        Dim msgtitle As String
        Dim layourceFCName As String
        Dim layTargetFCName As String
        Dim m_Map As ESRI.ArcGIS.Carto.IMap
        Dim layResultFCName As String
        Dim layResultClassName As String



        Dim pApp As ESRI.ArcGIS.Framework.IApplication
        pApp = modGlobalWizard.g_application
        Dim mxdoc As ESRI.ArcGIS.ArcMapUI.IMxDocument
        mxdoc = pApp.Document
        m_Map = mxdoc.FocusMap
        msgtitle = Me.Text


        layourceFCName = Me.cmbLay.Text
        layTargetFCName = cmbLay1.Text
        dblTolerance = Convert.ToDouble(Me.txtTolerance.Text)


        layResultFCName = ipSnapFC.fullName

        ' Here we must check existing, overwrite may be authorized or not
        If ipSnapFC.classReplace Then
            ' If replacing is requested but CheckOverwrite refuses, the error shows in red, the
            ' result box is cleared and nothing runs; the user must choose the output again.
            If modGlobalWizard.CheckOverwrite(ipSnapFC.locationPath, ipSnapFC.baseName, ipSnapFC.locationCategory) = False Then
                Wizard1.labDescription.Text = RaldeLia.En.R3912 & ipSnapFC.fullName & RaldeLia.En.R3913
                Wizard1.labDescription.ForeColor = Drawing.Color.Red
                txtResult.Text = ""
                Exit Sub
            End If
        End If

        'Determine the snap options
        Dim snapEngSnapVertexPriority As Boolean
        ' The flag is True only for opInsert; opVertices and the fallback option both give False.
        ' The fallback alone gets error text R3915, and each GoTo skips it.
        If opInsert.Checked = True Then
            snapEngSnapVertexPriority = True
            currentError = RaldeLia.En.R3914
            GoTo rest
        End If

        If opVertices.Checked = True Then
            snapEngSnapVertexPriority = False
            currentError = RaldeLia.En.R3914
            GoTo rest
        End If


        'case opNodes:
        snapEngSnapVertexPriority = False
        currentError = RaldeLia.En.R3915



        'Determine the snap priority
rest:
        'Vertices first
        If opV1.Checked = True Then
            blnVertex = True
            blnEdge = False
            GoTo afterif
        End If

        'Nodes first
        If opE1.Checked = True Then
            blnVertex = False
            blnEdge = True
            GoTo afterif
        End If



        'case opVE:
        blnVertex = True
        ' Neither opV1 nor opE1 is checked, so both flags are set: opV1 gives (True, False), opE1
        ' gives (False, True), and the fallback gives (True, True).
        blnEdge = True


afterif:

        'Determine the selection options
        blnSel = Me.chkSel.Checked

        Dim strRes As String
        strRes = System.String.Empty

        layResultClassName = SnapResultClassName
        ' The start is logged before the call, and the result or failure is logged after it,
        ' followed by a separator.
        AddinLogger.LogMessage(LogFile, msgtitle, True)
        ' strRes starts empty; after a successful call, any text left in it replaces the default
        ' success message.
        blnRet = clsGeneral.ET_PolylineGlobalSnap(layourceFCName,
                                                            layTargetFCName,
                                                            layResultFCName,
                                                            layResultClassName,
                                                            dblTolerance,
                                                            blnVertex,
                                                            blnEdge, blnSel, snapEngSnapVertexPriority,
                                                            currentError,
                                                            m_Map, strRes)

        Frm = New frmMessage()
        Frm.Text = msgtitle

        ' A False return shows R3916 whatever strRes holds.
        If blnRet = False Then
            Frm.txtMessage.Text = RaldeLia.En.R3916
            AddinLogger.LogMessage(LogFailed, msgtitle, True)
            AddinLogger.LogMessage(LogSeparator, "", False)
        Else
            If strRes = System.String.Empty Then
                Frm.txtMessage.Text = RaldeLia.En.R3905
            Else
                Frm.txtMessage.Text = strRes
            End If
            AddinLogger.LogMessage(LogResult, msgtitle, True)
            AddinLogger.LogMessage(LogSeparator, "", False)
        End If

        ' The result dialog opens at the wizard's top-left corner.
        Frm.StartPosition = Windows.Forms.FormStartPosition.Manual
        Frm.Left = Me.Left
        Frm.Top = Me.Top

        Dim Response As System.Windows.Forms.DialogResult
        Response = Frm.ShowDialog
        Frm.Dispose()

        Me.Close()

        ' Release the reference to the ArcObjects COM object to allow the component to shutdown
        ' This in turn will allow the wizard to close
        modUtil.ReleaseObject(mxdoc)
        modUtil.ReleaseObject(m_Map)

    End Sub

    Private Sub cmbLay_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbLay.SelectedIndexChanged

        Dim m_FeatureLayer As ESRI.ArcGIS.Carto.IFeatureLayer
        m_FeatureLayer = modLayers.GetFeatureLayer(cmbLay.Text)


        Dim spatrefname As String
        ' The units label shows the unit name of the source feature class's spatial reference.
        spatrefname = modUtil.GetUnitName(CType(CType(m_FeatureLayer.FeatureClass, ESRI.ArcGIS.Geodatabase.IGeoDataset).SpatialReference, ESRI.ArcGIS.Geometry.ISpatialReference))

        'Disable snap edit selection if needed
        Dim selection As ESRI.ArcGIS.Geodatabase.ISelectionSet
        selection = CType(m_FeatureLayer, ESRI.ArcGIS.Carto.IFeatureSelection).SelectionSet
        ' Selection-only snapping is offered only when the source layer has selected features, and
        ' it is unchecked otherwise, so Finish never passes True with no features selected.
        Me.chkSel.Enabled = (selection.Count > 0)
        If Not Me.chkSel.Enabled Then Me.chkSel.Checked = False

        Me.lblUnits.Text = spatrefname
        ' The target and output controls stay hidden until a source layer has been picked.
        labS1.Visible = True
        cmbLay1.Visible = True
        Me.labS2.Visible = True
        Me.txtResult.Visible = True
        Me.cmdResultShape.Visible = True

        ActivateNext()


    End Sub

    Private Sub cmbLay1_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbLay1.SelectedIndexChanged

        ActivateNext()

    End Sub

    Private Sub cmdResultShape_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdResultShape.Click

        ' An output class can be chosen only after a source layer is selected.
        If cmbLay.SelectedIndex < 0 Then
            MsgBox(RaldeLia.En.R3917, MsgBoxStyle.OkOnly, RaldeLia.En.R214)
            Exit Sub
        End If

        Dim EnabledButtons As Boolean
        ' A True return means ipSnapFC now names an output; on False the box is cleared, which
        ' keeps Next disabled.
        EnabledButtons = modGlobalWizard.SelectOutputClass(RaldeLia.En.R3918, ipSnapFC, Me)
        If EnabledButtons = True Then
            Me.txtResult.Text = ipSnapFC.fullName
        Else
            Me.txtResult.Text = System.String.Empty
        End If

        ActivateNext()


    End Sub


    ''' <summary>
    ''' Next is enabled only when both combos have a selection and an output name is present; the
    ''' first missing item disables it.
    ''' </summary>
    Private Sub ActivateNext()

        If cmbLay.SelectedIndex < 0 Then
            Wizard1.CurrentPage.NextEnabled = False
            Exit Sub
        End If

        If cmbLay1.SelectedIndex < 0 Then
            Wizard1.CurrentPage.NextEnabled = False
            Exit Sub
        End If

        If txtResult.Text = System.String.Empty Then
            Wizard1.CurrentPage.NextEnabled = False
            Exit Sub
        End If

        Wizard1.CurrentPage.NextEnabled = True

    End Sub

    ''' <summary>
    ''' A blank, non-numeric or zero tolerance keeps Finish disabled. Otherwise the page help text
    ''' and normal colour come back.
    ''' </summary>
    Private Sub UpdateWizardText2()

        ' For example "abc" fails here, "0" or "0.0" fails the zero test below, and "0.5" passes.
        ' On failure the description label is left as it was.
        If Not IsNumeric(Me.txtTolerance.Text) Then
            Wizard1.CurrentPage.FinishEnabled = False
            Exit Sub
        End If

        Dim dblTol As Double
        If Not Double.TryParse(Me.txtTolerance.Text, dblTol) OrElse dblTol = 0 Then
            Wizard1.CurrentPage.FinishEnabled = False
            Exit Sub
        End If

        Wizard1.labDescription.Text = Wizard1.CurrentPage.HelpText
        Wizard1.labDescription.ForeColor = Drawing.SystemColors.ControlText

        Wizard1.CurrentPage.FinishEnabled = True


    End Sub

    Private Sub txtTolerance_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtTolerance.KeyPress
        Dim KeyChar As Char
        Dim OwnerForm As System.Windows.Forms.TextBox
        OwnerForm = eventSender
        KeyChar = eventArgs.KeyChar
        ' Setting Handled to True drops the keystroke; modUtil.IsInvalidKey decides which
        ' characters are rejected.
        eventArgs.Handled = modUtil.IsInvalidKey(OwnerForm, KeyChar, False)
    End Sub

    Private Sub txtTolerance_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtTolerance.TextChanged
        ' Every edit re-checks the tolerance, so Finish follows the text as it is typed.
        UpdateWizardText2()
    End Sub

End Class
End Namespace
