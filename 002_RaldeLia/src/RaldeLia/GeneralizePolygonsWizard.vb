' Runs a two-page wizard that collects a polygon layer, an output location and a tolerance, then
' passes them to a generalization routine and reports the result. The constructor fills the layer
' list and closes the form when the map offers none. Choosing a layer shows the output controls
' and the layer's units. Picking an output fills m_OutLayer, which Finish later reads, so Next
' stays disabled until both a layer and an output path exist. Finish needs a non-zero numeric
' tolerance; it then optionally deletes the old output, runs the routine, shows the outcome in a
' modal form and closes the wizard.
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports etgw_100_92

Namespace RaldeLia
Public Class GeneralizePolygonsWizard

    Private m_InLayer As clsGlobal.GxTable
    ''' <summary>
    ''' Filled only by getFileSelectRes in cmdResultShape_Click; Finish reads its name, path,
    ''' category and replace flag.
    ''' </summary>
    Private m_OutLayer As clsGlobal.GxTable
    ''' <summary>
    ''' Created at the end of the constructor and used only by Finish to run the generalization.
    ''' </summary>
    Private m_GeneralFR As WGTEGeneralFR

    Sub New()
        System.Windows.Forms.Application.DoEvents()

        InitializeComponent()
        Dim colListLayers As New Collection
        Dim str1 As String = clsTranslatedText.GetText(7513)
        ' The lookup may return Nothing or an empty collection; both cases get the same message
        ' below.
        colListLayers = clsTable.GetTablesInMapEX(str1)
        Dim Ldt As Collection = colListLayers
        If Ldt Is Nothing Then
            Dim Mydialog As MsgBoxResult
            Mydialog = MsgBox(clsTranslatedText.GetText(109534), MsgBoxStyle.OkOnly, clsTranslatedText.GetText(109593))
            ' Returning here skips filling the list, creating m_GeneralFR and setting the help
            ' texts.
            Me.Close()
            Return
        ElseIf colListLayers.Count = 0 Then
            Dim Mydialog As MsgBoxResult
            Mydialog = MsgBox(clsTranslatedText.GetText(109534), MsgBoxStyle.OkOnly, clsTranslatedText.GetText(109593))
            Me.Close()
            Return
        Else

            'Layer list
            For ind As Integer = 1 To colListLayers.Count
                ' The VB Collection is 1-based, so the loop runs from 1 to Count inclusive.
                cmbLay.Items.Add(colListLayers(ind))
            Next ind
        End If

        m_GeneralFR = New WGTEGeneralFRClass
        WizardPage1.HelpText = clsTranslatedText.GetText(194296)
        ' Both pages show the same help text.
        WizardPage2.HelpText = WizardPage1.HelpText

    End Sub

    Private Sub GeneralizePolygonsWizard_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Dim KeyCode As Integer = eventArgs.KeyCode
        ' F1 opens the same help topic as the wizard's Help button.
        If KeyCode = System.Windows.Forms.Keys.F1 Then
            clsWinAPI.ShowChm(Me.Handle.ToInt32, clsTranslatedText.GetText(194251))
        End If
    End Sub

    Private Sub Wizard1_HelpClick() Handles Wizard1.HelpClick
        clsWinAPI.ShowChm(Me.Handle.ToInt32, clsTranslatedText.GetText(194251))
    End Sub

    Private Sub Wizard1_CancelClick() Handles Wizard1.CancelClick
        Dim Q As MsgBoxResult
        ' The wizard closes only on Yes; No leaves every entry as it was.
        Q = MsgBox(clsTranslatedText.GetText(109046), MsgBoxStyle.Question + MsgBoxStyle.YesNo, clsTranslatedText.GetText(109131))
        If Q = MsgBoxResult.Yes Then
            Me.Close()
        End If
    End Sub


    Private Sub Wizard1_OnMoveNext(ByVal CurrentPage As NorlaTro.WizardPage) Handles Wizard1.OnMoveNext
        ' Leaving WizardPage2 recomputes the Finish state from the current tolerance and layer.
        If CurrentPage Is WizardPage2 Then
            EnableFin()
        End If
    End Sub

    Private Sub Wizard1_FinishClick() Handles Wizard1.FinishClick
        Dim pApplication As IApplication = CType(clsGlobal.appAO, IApplication)
        Dim pMxDocument As IMxDocument = CType(pApplication.Document, IMxDocument)
        Dim pActiveView As IMap = pMxDocument.FocusMap

        Dim sWaiting As String = Me.Text
        Dim MiCapa As String = cmbLay.Text

        Dim SaveOut As String = m_OutLayer.fullName
        Dim Overwrite As Boolean = m_OutLayer.classReplace

        ' When the output is to be replaced, the old table is deleted first. If the delete fails,
        ' a red message is shown, the output path is cleared and nothing runs.
        If Overwrite = True Then
            If clsGlobal.DeleteTable(m_OutLayer.locationPath, m_OutLayer.baseName, m_OutLayer.locationCategory) = True Then
            Else
                Wizard1.labDescription.Text = clsTranslatedText.GetText(110463) & m_OutLayer.fullName & clsTranslatedText.GetText(110498)
                Wizard1.labDescription.ForeColor = System.Drawing.Color.Red
                txtResult.Text = ""
                Return
            End If
        End If

        ' EnableFin only enables Finish after Double.TryParse succeeds with a non-zero value, and
        ' both use the current culture, so this conversion gets the same text that passed that
        ' check.
        Dim Tolerance As Double = Convert.ToDouble(txtTolerance.Text)

        Dim StandAlone As Boolean
        If chkStandAlone.Checked = True Then
            StandAlone = True
        Else
            StandAlone = False
        End If
        Dim ErrorMessage As String = String.Empty

        Dim nomesUnidades As String = clsTranslatedText.GetText(109163)

        ETGWLog.WriteToLog(clsTranslatedText.GetText(109206), sWaiting, True)

        Dim Resultado As Boolean = m_GeneralFR.ET_GeneralizePolygonsRun(MiCapa, SaveOut, Tolerance, StandAlone, nomesUnidades, pActiveView, ErrorMessage)
        Dim Ffrm As New frmInfo
        Ffrm.Text = sWaiting
        If Resultado = True Then
            Ffrm.Box.Text = clsTranslatedText.GetText(53674)
            ETGWLog.WriteToLog(clsTranslatedText.GetText(109219), sWaiting, True)
            ETGWLog.WriteToLog(clsTranslatedText.GetText(109238), "", False)
        Else
            ' ErrorMessage starts empty; a failed run that leaves it empty shows a generic
            ' translated message instead.
            If ErrorMessage = String.Empty Then
                Ffrm.Box.Text = clsTranslatedText.GetText(109329)
            Else
                Ffrm.Box.Text = ErrorMessage
            End If
            ETGWLog.WriteToLog(clsTranslatedText.GetText(109519), sWaiting, True)
            ETGWLog.WriteToLog(clsTranslatedText.GetText(109238), "", False)
        End If

        ' The result form opens at the wizard's top-left corner rather than at a default position.
        Ffrm.StartPosition = FormStartPosition.Manual
        Ffrm.Left = Me.Left
        Ffrm.Top = Me.Top

        Dim rs As DialogResult = Ffrm.ShowDialog()
        Ffrm.Dispose()

        ' The wizard closes only after the result form is dismissed. The map document and map are
        ' then released.
        Me.Close()

        clsGeneral.ReleaseObject(pMxDocument)
        clsGeneral.ReleaseObject(pActiveView)

    End Sub


    Private Sub cmbLay_SelectedIndexChanged1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged
        labS1.Visible = True
        txtResult.Visible = True
        cmdResultShape.Visible = True
        Dim pFeatureClass As IFeatureClass
        Dim pFeatureLayer As IFeatureLayer
        Dim pGeoDataset As IGeoDataset
        Dim pSpatialReference As ISpatialReference2
        ' The layer is looked up by its displayed name, and its spatial reference gives the units
        ' text shown beside the tolerance.
        pFeatureLayer = clsTable.GetFeatureLayer(cmbLay.Text)
        pFeatureClass = pFeatureLayer.FeatureClass
        pGeoDataset = pFeatureClass
        pSpatialReference = pGeoDataset.SpatialReference
        labUnits.Text = clsGeneral.GetUnits(pSpatialReference)
        EnableNXT()
    End Sub

    Private Sub cmdResultShape_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdResultShape.Click
        ' Guards against choosing an output before any layer is selected.
        If cmbLay.SelectedIndex < 0 Then
            Dim Mydialog As MsgBoxResult
            Mydialog = MsgBox(clsTranslatedText.GetText(110688), MsgBoxStyle.OkOnly, "Error")
            Return
        End If
        ' A cancelled or failed selection clears the path, which in turn disables Next.
        If clsGlobal.getFileSelectRes(clsTranslatedText.GetText(110739), m_OutLayer, Me) = True Then
            Me.txtResult.Text = m_OutLayer.fullName
        Else
            Me.txtResult.Text = String.Empty
        End If
        EnableNXT()
    End Sub
    ''' <summary>
    ''' Next is enabled only when a layer is selected and an output path has been chosen.
    ''' </summary>
    Private Sub EnableNXT()
        Dim cad As String = String.Empty
        If cmbLay.SelectedIndex < 0 Then
            Me.Wizard1.CurrentPage.NextEnabled = False
            Return
        End If
        If txtResult.Text = String.Empty Then
            Me.Wizard1.CurrentPage.NextEnabled = False
        Else
            Me.Wizard1.CurrentPage.NextEnabled = True
        End If
    End Sub
    Private Sub txtIN_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtTolerance.KeyPress
        Dim KeyChar As Char
        Dim txtBox As TextBox = CType(sender, TextBox)
        KeyChar = e.KeyChar
        ' Setting Handled to True drops the typed character, so only what ValidateNumbers accepts
        ' reaches the tolerance box.
        e.Handled = clsGeneral.ValidateNumbers(txtBox, KeyChar, False)
    End Sub


    Private Sub EnableFin()
        If cmbLay.SelectedIndex < 0 Then
            Me.Wizard1.CurrentPage.FinishEnabled = False
            Return
        End If
        If Me.txtTolerance.Text = String.Empty Then
            Me.Wizard1.CurrentPage.FinishEnabled = False
            Return
        End If
        Dim tolerance As Double
        ' For example, "abc" fails to parse and "0" or "0.0" parse to zero, so Finish stays
        ' disabled; "2.5" enables it.
        If Not Double.TryParse(txtTolerance.Text, tolerance) OrElse tolerance = 0 Then
            Me.Wizard1.CurrentPage.FinishEnabled = False
        Else
            Me.Wizard1.CurrentPage.FinishEnabled = True
        End If
    End Sub

    Private Sub txtTolerance_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtTolerance.TextChanged
        ' Each edit of the tolerance re-evaluates Finish, so clearing the box disables it at once.
        EnableFin()
    End Sub

End Class
End Namespace
