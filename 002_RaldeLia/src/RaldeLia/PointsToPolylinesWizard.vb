' Runs a two-page ArcMap wizard that builds a polyline output class from a layer chosen in the
' current map, and lets the user pick an ID field, an optional order field and an optional link
' field. Picking a layer fills the three field lists and shows the output controls. The output
' name comes from ClsMain.SaveLayer and is kept in plinename. NextBtn and NextButtonEnb gate the
' Next and Finish buttons from the current selections. Finish passes the collected values to
' WGTE.ET_PointToPolylineRun, logs the outcome, shows a result dialog and closes the wizard.
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Framework

Namespace RaldeLia
Public Class PointsToPolylinesWizard
    Dim resultName As String
    Dim epsilon As Double
    ''' <summary>
    ''' Filled by ClsMain.SaveLayer in cmdResultShape_Click; Finish later reads its fullName,
    ''' classReplace, locationPath, baseName and locationCategory.
    ''' </summary>
    Dim plinename As ClsMain.ClsUserDefinedName
    Dim plineLayer As ClsMain.ClsUserDefinedName
    ''' <summary>
    ''' Created once in the constructor; Finish calls its ET_PointToPolylineRun to do the actual
    ''' build.
    ''' </summary>
    Dim WGTE As etgw_100_92.WGTEGeneralFR

    Public Sub New()
        MyBase.New()
        System.Windows.Forms.Application.DoEvents()
        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        Dim j As Integer
        Dim layerNames As New Collection
        ' The result may be Nothing or an empty collection, and both cases show the same message
        ' and close. The collection is 1-based, which is why the loop runs from 1 to Count.
        layerNames = ClsMap.GetLayersFromMap("ET_GeoWizards_Line")
        If layerNames Is Nothing Then
            Dim n As MsgBoxResult = MsgBox("No line layers in current map", MsgBoxStyle.OkOnly, "ET GeoWizards")
            Me.Close()
            Exit Sub
        ElseIf layerNames.Count <> 0 Then
            For j = 1 To layerNames.Count
                'adding names in cmblay
                Me.cmbLay.Items.Add(layerNames(j))
            Next j
        Else
            Dim n As MsgBoxResult = MsgBox("No line layers in current map", MsgBoxStyle.OkOnly, "ET GeoWizards")
            Me.Close()
            Exit Sub
        End If

        WGTE = New etgw_100_92.WGTEGeneralFRClass

        Me.WizardPage1.HelpText = "velriVan.chm::/html/ET_PointsToPolylines.htm"
        ' Both pages point at the same help topic, which is also the one opened by F1 and the Help
        ' button.
        Me.WizardPage2.HelpText = WizardPage1.HelpText

    End Sub

    Private Sub PointsToPolylinesWizard_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown

        Select Case e.KeyCode
            Case Windows.Forms.Keys.F1
                Call ClsHelp.ShowHelp(Me.Handle.ToInt32, "ET_PointsToPolylines.htm")
        End Select

    End Sub
    Private Sub Wizard1_Help() Handles Wizard1.HelpClick
        Call ClsHelp.ShowHelp(Me.Handle.ToInt32, "ET_PointsToPolylines.htm")
    End Sub
    Private Sub Wizard1_Cancel() Handles Wizard1.CancelClick
        Dim s As String
        Dim msgRes As MsgBoxResult
        Dim sc As String

        s = "Cancel build polylines shapefile from node and point shapefiles?"
        sc = "Cancel build polylines"
        msgRes = MsgBox(s, MsgBoxStyle.Question + MsgBoxStyle.YesNo, sc)
        ' Only a Yes answer closes the wizard; No leaves every selection as it was.
        If msgRes = MsgBoxResult.Yes Then
            Me.Close()
        End If
    End Sub
    Private Sub Wizard1_MoveNext(ByVal thisPage As NorlaTro.WizardPage) Handles Wizard1.OnMoveNext
        ' Leaving page 2 re-evaluates whether Finish may be enabled, using the current field
        ' choices.
        If thisPage Is WizardPage2 Then
            Call NextButtonEnb()
        End If
    End Sub
    Private Sub Wizard1_Finish() Handles Wizard1.FinishClick
        Dim chkID As Boolean
        Dim OK As Boolean
        Dim istatus As String
        Dim f1 As utlText
        Dim pApp As ESRI.ArcGIS.Framework.IApplication
        Dim pMap As ESRI.ArcGIS.Carto.IMap
        Dim poMXDocument As ESRI.ArcGIS.ArcMapUI.IMxDocument
        Dim wTextBox3 As String
        Dim wTextBox4 As String
        Dim wTextBox1 As String
        Dim strLink As String
        Dim strWhere As String
        Dim wTextBox5 As String
        Dim PointLay_layer_name As String

        'points
        pApp = ClsMain.m_application
        poMXDocument = pApp.Document
        pMap = poMXDocument.FocusMap

        wTextBox3 = Me.Text
        wTextBox1 = cmbLay.Text
        ' plinename is only set through SaveLayer, and Next on page 1 stays disabled until
        ' txtResult holds the name SaveLayer returned, so it is filled by the time Finish runs.
        PointLay_layer_name = plinename.fullName
        ' When classReplace is set, the name is checked again against its location before running.
        ' On failure the wizard stays open with a red message and an empty result box.
        If plinename.classReplace = True Then
            'check if polyline class name is valid (inside directory)
            If Not ClsMain.verifyClassName(plinename.locationPath, plinename.baseName, plinename.locationCategory) Then
                Me.Wizard1.labDescription.Text = "Error. Polyline class name: " + plinename.fullName + " not valid. Change warehouse or layer name."
                Me.Wizard1.labDescription.ForeColor = Color.Red
                txtResult.Text = ""
                Exit Sub
            End If
        End If
        wTextBox4 = cmbID.Text
        ' The order field is sent only when its box is checked, otherwise an empty string is sent.
        ' chkID is True only in the checked case.
        If chkOrder.Checked Then
            chkID = True
            wTextBox5 = cmbOrder.Text
        Else
            wTextBox5 = ""
        End If
        ' The link field follows the same rule: the chosen name when checked, an empty string
        ' otherwise.
        If chkLink.Checked Then
            strLink = cmbLink.Text
        Else
            strLink = ""
        End If
        strWhere = String.Empty
        istatus = "Building polylines shapefile from node and point shapefiles..."
        Call ClsLog.SaveLog("Start", wTextBox3, True)
        ' The call returns a success flag. It receives the chosen layer name, the output full
        ' name, the ID field, the flag, the order field, a fixed tool name, the link field, the
        ' status text, the focus map and strWhere.
        OK = WGTE.ET_PointToPolylineRun(wTextBox1, PointLay_layer_name, wTextBox4, chkID, wTextBox5, "ET_PointsToPolyline", strLink, istatus, pMap, strWhere)
        f1 = New utlText
        f1.Text = wTextBox3
        If OK Then
            f1.txtInfo.Text = "Polyline layer created"
            Call ClsLog.SaveLog("Created polyline layer", wTextBox3, True)
            Call ClsLog.SaveLog("End", "", False)
        Else
            ' strWhere is emptied before the call, so any text found here after a failed run came
            ' back from the call and is shown instead of the generic message.
            If strWhere = String.Empty Then
                f1.txtInfo.Text = "No lines built"
            Else
                f1.txtInfo.Text = strWhere
            End If
            Call ClsLog.SaveLog("No lines built", wTextBox3, True)
            Call ClsLog.SaveLog("End", "", False)
        End If

        ' The modal result dialog opens at the wizard's top-left corner and is disposed once
        ' closed; only then does the wizard close.
        f1.StartPosition = FormStartPosition.Manual
        f1.Left = Me.Left
        f1.Top = Me.Top
        Dim dlgRes As DialogResult
        dlgRes = f1.ShowDialog()
        f1.Dispose()

        Me.Close()

        ' The COM references taken from the application are released after the form has closed.
        ClsUtil.ReleaseObject(poMXDocument)
        ClsUtil.ReleaseObject(pMap)

    End Sub

    ''' <summary>
    ''' Changing the layer reveals the output controls, refills all three field lists from the new
    ''' layer and re-evaluates Next.
    ''' </summary>
    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged
        Me.labS1.Visible = True
        Me.txtResult.Visible = True
        Me.cmdResultShape.Visible = True
        Call fillCmb(Me.cmbLay.Text)
        Call NextBtn()
    End Sub

    Private Sub cmdResultShape_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdResultShape.Click
        ' Without a chosen layer no output can be named, so the save dialog is not opened.
        If Me.cmbLay.SelectedIndex < 0 Then
            Dim n As MsgBoxResult = MsgBox("Please choose a valid input", MsgBoxStyle.OkOnly, "Error")
            Exit Sub
        End If
        If ClsMain.SaveLayer("ET_GeoWizards_Line", plinename, Me) = True Then
            Me.txtResult.Text = plinename.fullName
        Else
            ' A failed or cancelled save empties the result box, which keeps Next disabled.
            Me.txtResult.Text = String.Empty
        End If
        Call NextBtn()
    End Sub
    ''' <summary>
    ''' Next is enabled only when a layer is selected and the output name box is non-empty.
    ''' </summary>
    Private Sub NextBtn()
        If Me.cmbLay.SelectedIndex < 0 Then
            Me.Wizard1.CurrentPage.NextEnabled = False
            Exit Sub
        End If
        If Me.txtResult.Text = String.Empty Then
            Me.Wizard1.CurrentPage.NextEnabled = False
        Else
            Me.Wizard1.CurrentPage.NextEnabled = True
        End If
    End Sub
    Private Sub txtResult_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        e.Handled = ClsUtil.ValidateText(CType(sender, System.Windows.Forms.TextBox), e.KeyChar, False)
    End Sub
    Private Sub cmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Call NextButtonEnb()
    End Sub
    ''' <summary>
    ''' Finish is enabled only when an ID field is chosen, plus an order field if its box is checked
    ''' and a link field if its box is checked. For example, with the order box checked and cmbOrder
    ''' at index -1, Finish stays disabled even though an ID field is chosen.
    ''' </summary>
    Private Sub NextButtonEnb()

        Dim msgErr As String
        msgErr = String.Empty
        If Me.cmbID.SelectedIndex < 0 Then
            Me.Wizard1.CurrentPage.FinishEnabled = False
            Exit Sub
        Else
            If Me.chkOrder.Checked = True Then
                If Me.cmbOrder.SelectedIndex < 0 Then
                    Me.Wizard1.CurrentPage.FinishEnabled = False
                    Exit Sub
                End If
            End If
        End If
        If Me.chkLink.Checked = True Then
            If Me.cmbLink.SelectedIndex < 0 Then
                Me.Wizard1.CurrentPage.FinishEnabled = False
                Exit Sub
            End If
        End If
        Me.Wizard1.CurrentPage.FinishEnabled = True
    End Sub

    ''' <summary>
    ''' Lists the fields of the named layer's feature class. Only double, integer, single, small
    ''' integer and string fields are added, and each goes to all three combo boxes. The lists are
    ''' cleared first so names from a previously chosen layer do not remain.
    ''' </summary>
    Private Sub fillCmb(ByVal layerName As String)
        Dim i As Integer
        Dim fFields As ESRI.ArcGIS.Geodatabase.IFields
        Dim pFieldName As ESRI.ArcGIS.Geodatabase.IField = Nothing
        Dim tFeatClass As ESRI.ArcGIS.Geodatabase.IFeatureClass
        Dim pFeatLine As ESRI.ArcGIS.Carto.IFeatureLayer

        pFeatLine = ClsMap.ReturnLayerForName(layerName)
        tFeatClass = pFeatLine.FeatureClass
        fFields = tFeatClass.Fields
        Try
            Me.cmbID.Items.Clear()
            Me.cmbOrder.Items.Clear()
            Me.cmbLink.Items.Clear()

            ' Any error while listing fields is ignored, and the combos keep whatever names were
            ' added up to that point.
            For i = 0 To fFields.FieldCount - 1
                pFieldName = fFields.Field(i)
                Select Case pFieldName.Type
                    Case esriFieldType.esriFieldTypeDouble, esriFieldType.esriFieldTypeInteger, esriFieldType.esriFieldTypeSingle, esriFieldType.esriFieldTypeSmallInteger, esriFieldType.esriFieldTypeString
                        'fill id field
                        Me.cmbID.Items.Add(pFieldName.Name)
                        'fill order field
                        Me.cmbOrder.Items.Add(pFieldName.Name)
                        'fill link field
                        Me.cmbLink.Items.Add(pFieldName.Name)
                End Select
            Next

        Catch
        Finally
            ' These COM references are released in Finally so it happens on both paths; pFieldName
            ' holds only the last field read.
            ClsUtil.ReleaseObject(pFeatLine)
            ClsUtil.ReleaseObject(tFeatClass)
            ClsUtil.ReleaseObject(fFields)
            ClsUtil.ReleaseObject(pFieldName)
        End Try

    End Sub

    Private Sub cmbID_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbID.SelectedIndexChanged
        Call NextButtonEnb()
    End Sub

    Private Sub chkOrder_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkOrder.CheckedChanged
        ' The order controls are shown only while the box is checked, and Finish is re-evaluated
        ' because an order field becomes required or optional.
        If Me.chkOrder.Checked = True Then
            Me.labOrder.Visible = True
            Me.cmbOrder.Visible = True
        Else
            Me.labOrder.Visible = False
            Me.cmbOrder.Visible = False
        End If
        Call NextButtonEnb()
    End Sub

    Private Sub chkLink_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkLink.CheckedChanged
        ' Same pattern for the link controls: visible only when checked, followed by a fresh
        ' Finish check.
        If Me.chkLink.Checked = True Then
            Me.labLink.Visible = True
            Me.cmbLink.Visible = True
        Else
            Me.labLink.Visible = False
            Me.cmbLink.Visible = False
        End If
        Call NextButtonEnb()
    End Sub

    ''' <summary>
    ''' Each field selection change re-evaluates Finish, so the button tracks the current choices.
    ''' </summary>
    Private Sub cmbOrder_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbOrder.SelectedIndexChanged
        Call NextButtonEnb()
    End Sub

    Private Sub cmbLink_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLink.SelectedIndexChanged
        Call NextButtonEnb()
    End Sub
End Class
End Namespace
