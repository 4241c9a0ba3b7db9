' A two-page wizard form that turns a point layer from the current map into polygons through an
' external tool. The constructor fills cmbLay with point layers. Picking a layer fills the ID,
' order and link field combos. The save dialog stores the output target in stlMap.
' FinishCondition4Pag1 and FinishCondition4Pag2 enable Next and Finish from the current
' selections. On Finish the choices are gathered, passed to ET_PointToPolygonRun on btx, logged,
' and the outcome is shown in a ResForm before the wizard closes.
#Region " INCLUDE "
Imports VB = Microsoft.VisualBasic
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geometry
#End Region
Namespace RaldeLia
Public Class PointsToPolygonsWizard
    Dim hidValue As String
    Dim startScale As Double
    ''' <summary>
    ''' Output target set by Utilities.OpenSaveDialogBox_gdb_shape in cmdResultShape_Click; Finish
    ''' reads its fullName, classReplace, locationPath, baseName and locationCategory, so it must
    ''' have been filled before Finish runs.
    ''' </summary>
    Dim stlMap As Utilities.Layer
    Dim sty As Utilities.Layer
#Region " MODULE CODE "
    ''' <summary>
    ''' Tool object created once in the constructor and used only at Finish to run the conversion.
    ''' </summary>
    Private btx As etgw_100_92.WGTEGeneralFR
    Public Sub New()
        MyBase.New()
        System.Windows.Forms.Application.DoEvents()
        InitializeComponent()

        Dim ly As New Collection
        ly = LayerUtils.GetLayerFromType("Point")
        ' Any result from GetLayerFromType that is not a Collection is handled like an empty one:
        ' the msgT0 message is shown and the constructor returns before the layer combo or btx are
        ' set up.
        If Not TypeOf (ly) Is Collection Then
            Dim ret As MsgBoxResult = MsgBox(System.Configuration.ConfigurationManager.AppSettings.Item("msgT0"), 0 + 0, System.Configuration.ConfigurationManager.AppSettings.Item("msgT1"))
            Me.Close()
            Exit Sub
        End If
        Select Case ly.Count
            Case 0
                Dim ret As MsgBoxResult = MsgBox(System.Configuration.ConfigurationManager.AppSettings.Item("msgT0"), 0 + 0, System.Configuration.ConfigurationManager.AppSettings.Item("msgT1"))
                Me.Close()
                Exit Sub
        End Select
        ' A VB Collection is 1-based, so the loop runs from 1 to Count and adds each layer in
        ' order.
        For indx As Integer = 1 To ly.Count
            Dim m_int As Integer = Me.cmbLay.Items.Add(ly(indx))
        Next
        btx = New etgw_100_92.WGTEGeneralFR
        '
        Me.WizardPage1.HelpText = System.Configuration.ConfigurationManager.AppSettings.Item("PtsToPoly_WizPage1")
        ' Both pages show the same help text, taken from the PtsToPoly_WizPage1 setting.
        Me.WizardPage2.HelpText = Me.WizardPage1.HelpText

    End Sub
#End Region

#Region " FORM CODE "
    Private Sub PointsToPolygonsWizard_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Select Case e.KeyCode
            Case Windows.Forms.Keys.F1  'Help shortcut key F1 keydown event
                ' F1 opens the same help entry, Hid_PointsToPolygon, as the wizard's Help button.
                AccessingETReference(Me.Handle.ToInt32, System.Configuration.ConfigurationManager.AppSettings.Item("Hid_PointsToPolygon"))
        End Select
    End Sub
    Private Sub Wizard1_HelpClick() Handles Wizard1.HelpClick
        AccessingETReference(Me.Handle.ToInt32, System.Configuration.ConfigurationManager.AppSettings.Item("Hid_PointsToPolygon"))
    End Sub

    Private Sub Wizard1_OnCancelClick() Handles Wizard1.CancelClick
        Dim ret As MsgBoxResult = MsgBox(System.Configuration.ConfigurationManager.AppSettings.Item("msgCancel"), MsgBoxStyle.YesNo + MsgBoxStyle.Question, System.Configuration.ConfigurationManager.AppSettings.Item("msgCancelTitle"))
        Select Case ret
            ' The wizard closes only on Yes; No leaves it open with its current choices.
            Case MsgBoxResult.Yes
                Me.Close()
        End Select
    End Sub

    Private Sub Wizard1_OnMoveNext(ByVal NextPage As NorlaTro.WizardPage) Handles Wizard1.OnMoveNext
        ' Entering page 2 rechecks the Finish state, because the page-2 combos and check boxes may
        ' already hold values from an earlier visit.
        If NextPage Is WizardPage2 Then
            FinishCondition4Pag2()
        End If

    End Sub

    
    Private Sub Wizard1_OnFinishClick() Handles Wizard1.FinishClick

        Dim ptsID As String
        Dim initMap As IMap
        Dim unicID As Boolean
        Dim sort As String
        Dim link As String
        Dim outPts As String
        Dim oldSR As String
        Dim init As ESRI.ArcGIS.Framework.IApplication
        Dim docx As ESRI.ArcGIS.ArcMapUI.IMxDocument
        Dim title As String
        Dim inLayer As String
        Dim outLayer As String

        init = Utilities.AppCATID
        docx = CType(init.Document, ESRI.ArcGIS.ArcMapUI.IMxDocument)
        ' The tool receives the focus map of the running ArcMap document.
        initMap = docx.FocusMap

        title = Me.Text
        inLayer = cmbLay.Text
        outLayer = stlMap.fullName
        '
        'the output has to be replaced: stop if the existing one cannot be removed
        If stlMap.classReplace = True Then
            ' When the output is flagged for replacement and the existing class cannot be deleted,
            ' an error is shown in red in the wizard header and Finish stops, leaving the form
            ' open so another output can be chosen.
            If Utilities.DeleteExistingClass(stlMap.locationPath, stlMap.baseName, stlMap.locationCategory) = False Then
                Me.Wizard1.labDescription.Text = "Cannot replace " & stlMap.fullName & ". Please choose another output."
                Me.Wizard1.labDescription.ForeColor = Color.Red
                Me.txtResult.Text = ""
                Exit Sub
            End If
        End If
        '
        ptsID = Me.cmbID.Text
        ' unicID becomes True only when ordering is checked; otherwise it keeps its default of
        ' False and sort is empty.
        If Me.chkOrder.Checked = True Then
            unicID = True
            sort = cmbOrder.Text
        Else
            sort = System.String.Empty
        End If
        ' An empty link string tells the tool that no link field was chosen.
        If Me.chkLink.Checked = True Then
            link = cmbLink.Text

        Else
            link = System.String.Empty
        End If

        ' outPts starts empty and is passed in, so the tool can fill it with a message that is
        ' shown when the run fails.
        outPts = System.String.Empty

        '
        '::::::::::::::::::::RUNNING THE PROCEDURE::::::::::::::::::
        '
        oldSR = "1,0"
        ETGWLog.WriteToLog("Process started", title, True)
        Dim frmID As String
        frmID = "WG10_Points_to_Polygons"
        ' Arguments are passed as input layer name, output full name, ID field, order flag, order
        ' field, form id, link field, oldSR, map, and the outPts message holder.
        Dim ret As Boolean = btx.ET_PointToPolygonRun(inLayer, outLayer, ptsID, unicID, sort, frmID, link, oldSR, initMap, outPts)
        '
        Dim frmRes As New ResForm
        frmRes.Text = title
        '
        If ret = True Then
            frmRes.Box.Text = System.Configuration.ConfigurationManager.AppSettings.Item("W_wR3")
            ETGWLog.WriteToLog("Diagnostic", title, True)
            ETGWLog.WriteToLog("For more details, consult the ArcMap log.", "", False)
        Else
            'the message returned by the tool is shown when there is one
            If (outPts = String.Empty) Then
                ' A failed run with no message from the tool falls back to the W_wR0 text.
                frmRes.Box.Text = System.Configuration.ConfigurationManager.AppSettings.Item("W_wR0")
            Else
                frmRes.Box.Text = outPts
            End If
            ETGWLog.WriteToLog("Process failed", title, True)
            ETGWLog.WriteToLog("For more details, consult the ArcMap log.", "", False)
        End If
        '
        frmRes.StartPosition = FormStartPosition.Manual
        ' The result form opens at the wizard's top-left corner.
        frmRes.Left = Me.Left
        frmRes.Top = Me.Top
        frmRes.ShowDialog()
        frmRes.Dispose()

        ' The wizard closes after the result dialog is dismissed, whether or not the run
        ' succeeded, and the map and document references are then released.
        Me.Close()
        ReleaseComObject(docx)
        docx = Nothing
        ReleaseComObject(initMap)
        initMap = Nothing

    End Sub

#End Region

#Region " COMBO BOXES "
    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged
        ' The output controls appear only once a source layer has been chosen.
        Me.labS1.Visible = True
        Me.txtResult.Visible = True
        Me.cmdResultShape.Visible = True
        'call of the same function for the Source Layer:
        GetFields4Layer(cmbLay.Text)
        ' Picking a layer only rechecks Next; the output text box keeps its earlier value.
        FinishCondition4Pag1()
    End Sub

    Private Sub cmdResultShape_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdResultShape.Click

        Dim ixC As Integer = Me.cmbLay.SelectedIndex

        ' An output can only be chosen after a source layer is selected.
        If ixC < 0 Then
            Dim msg As MsgBoxResult = MsgBox(System.Configuration.ConfigurationManager.AppSettings.Item("msgT4"), 0 + 0, "Warning")
            Exit Sub
        End If

        ' If the dialog is cancelled or fails, the text box is cleared, and the check that follows
        ' disables Next.
        If Utilities.OpenSaveDialogBox_gdb_shape(System.Configuration.ConfigurationManager.AppSettings.Item("Title1FileDialog"), stlMap, Me) = True Then
            Me.txtResult.Text = stlMap.fullName
        Else
            Me.txtResult.Text = System.String.Empty
        End If

        FinishCondition4Pag1()
    End Sub
    '
    Private Sub FinishCondition4Pag1()
        '
        'also need to check the result
        'name because the user can use file dialog
        '
        '
        'if the select index is the last one, and the txtbox is empty,
        'no way to finish:
        Dim ixC As Integer = Me.cmbLay.SelectedIndex

        ' Next is enabled only when both a layer is selected and the output text is non-empty;
        ' either one missing disables it.
        If ixC < 0 Then
            Me.Wizard1.CurrentPage.NextEnabled = False
            Exit Sub
        End If
        If txtResult.Text = System.String.Empty Then
            Me.Wizard1.CurrentPage.NextEnabled = False
            Exit Sub
        End If
        Me.Wizard1.CurrentPage.NextEnabled = True
        '
    End Sub
    '
    Private Sub txtResult_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim currentCtrl As System.Windows.Forms.TextBox
        currentCtrl = CType(sender, Windows.Forms.TextBox)
        ' A key is dropped when ValidTxtBox returns True, since Handled suppresses it.
        e.Handled = ValidTxtBox(currentCtrl, e.KeyChar, False)
    End Sub
    '
    Private Sub Wizard2_PageShow(ByVal sender As Object, ByVal e As System.EventArgs)
        FinishCondition4Pag2()
    End Sub
    Private Sub FinishCondition4Pag2()
        Dim initMap As String = System.String.Empty

        ' Finish requires an ID field; the order and link combos are checked only while their
        ' check boxes are ticked. For example, with an ID chosen and chkOrder ticked but no order
        ' field selected, Finish stays disabled.
        Dim ixC As Integer = cmbID.SelectedIndex
        '
        'if the index is -1, no way for finished state:
        If ixC < 0 Then
            Me.Wizard1.CurrentPage.FinishEnabled = False
            Exit Sub
        End If
        '
        If Me.chkOrder.Checked = True Then
            'make the checking for the field to take its value from
            'point id field and make the order:
            Dim ixB As Integer = Me.cmbOrder.SelectedIndex
            If ixB < 0 Then
                Me.Wizard1.CurrentPage.FinishEnabled = False
                Exit Sub
            End If
        End If
        '
        '* * * * *   * * * * *
        If Me.chkLink.Checked = True Then
            'make the checking for the field to take its value from
            'point id field and make the order:
            Dim ixB As Integer = Me.cmbLink.SelectedIndex
            If ixB < 0 Then
                Me.Wizard1.CurrentPage.FinishEnabled = False
                Exit Sub
            End If
        End If

        Me.Wizard1.CurrentPage.FinishEnabled = True
    End Sub
    '
    Private Sub GetFields4Layer(ByVal str As String)
        Dim flx As IFeatureLayer
        ' The feature layer and its class are fetched outside the Try, so a failure there is not
        ' caught by the handler below.
        flx = LayerUtils.getFeatureLayer(str)
        Dim flds As IFields = Nothing
        Dim fld As IField = Nothing
        Dim ct As Integer
        Dim fcls As IFeatureClass = flx.FeatureClass
        flds = fcls.Fields
        Try
            ' All three lists are cleared first so that switching layers does not leave fields
            ' from the previous layer.
            Me.cmbID.Items.Clear()
            Me.cmbOrder.Items.Clear()
            Me.cmbLink.Items.Clear()
            'first get the ID:
            'based on the field type:

            For ct = 0 To flds.FieldCount - 1
                fld = flds.Field(ct)
                Select Case fld.Type
                    ' Only short and long integer, single, double and string fields are offered;
                    ' other types such as date, OID or geometry are skipped. Each listed field is
                    ' added to all three combos.
                    Case esriFieldType.esriFieldTypeSmallInteger, esriFieldType.esriFieldTypeInteger, esriFieldType.esriFieldTypeSingle, esriFieldType.esriFieldTypeDouble, esriFieldType.esriFieldTypeString
                        Dim ret0 As Integer = Me.cmbID.Items.Add(fld.Name)
                        Dim ret As Integer = Me.cmbOrder.Items.Add(fld.Name)
                        '
                        Dim ret1 As Integer = Me.cmbLink.Items.Add(fld.Name)
                End Select
            Next
        Catch ex As Exception
            ' On an error the combos keep whatever was added so far, and the Finally block still
            ' runs.
            Exit Sub
        Finally
            ' The Finally block releases every COM reference on all paths; fld holds only the last
            ' field read.
            ReleaseComObject(flx)
            ReleaseComObject(fcls)
            ReleaseComObject(flds)
            ReleaseComObject(fld)
            flx = Nothing
            fcls = Nothing
            flds = Nothing
            fld = Nothing
        End Try
    End Sub
    Private Sub cmbID_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbID.SelectedIndexChanged
        FinishCondition4Pag2()
    End Sub

#End Region

#Region " CHECK BUTTONS "

    Private Sub chkOrder_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkOrder.CheckedChanged
        ' Showing or hiding the order field is followed by a Finish recheck, since the order combo
        ' counts only while the box is ticked.
        If Me.chkOrder.Checked = True Then
            Me.labOrder.Visible = True
            Me.cmbOrder.Visible = True
        Else
            Me.labOrder.Visible = False
            Me.cmbOrder.Visible = False
        End If
        FinishCondition4Pag2()
    End Sub
    Private Sub chkLink_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkLink.CheckedChanged
        ' Works like the order box: the link field is shown only when ticked, and Finish is
        ' rechecked.
        If Me.chkLink.Checked = True Then
            Me.labLink.Visible = True
            Me.cmbLink.Visible = True
        Else
            Me.labLink.Visible = False
            Me.cmbLink.Visible = False
        End If
        FinishCondition4Pag2()
    End Sub

#End Region

#Region " COMBO BOXES "
    ''' <summary>
    ''' Any change to the order or link field rechecks whether Finish can be enabled.
    ''' </summary>
    Private Sub cmbOrder_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbOrder.SelectedIndexChanged
        FinishCondition4Pag2()
    End Sub
    Private Sub cmbLink_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLink.SelectedIndexChanged
        FinishCondition4Pag2()
    End Sub

#End Region

End Class
End Namespace
