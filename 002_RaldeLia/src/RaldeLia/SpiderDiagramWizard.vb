' A wizard that collects a polygon layer, a point layer, an output feature class, a spatial
' reference and a distance, then passes them to the external WGTEGeneralFR spider diagram routine
' and shows the outcome in a ShowText dialog. The constructor fills the polygon list. Choosing a
' polygon layer stores its spatial reference and rebuilds the point list. Next and Finish are
' recomputed by setPage1NextEnabled and setPage2FinishEnabled whenever an input changes.
' pResultName and pResultSpRef are shared between handlers and read only in Wizard1_FinishClick.
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.Display

Imports etgw_100_92
Imports System.Runtime.InteropServices

Namespace RaldeLia
Public Class SpiderDiagramWizard
    ''' <summary>
    ''' Filled by selectNewPolygonFileName in cmdResultShape_Click; Finish reads fullName,
    ''' classReplace and the location fields, and Next stays disabled while txtResult is empty.
    ''' </summary>
    Private pResultName As ET.ResultClassInfo 'Name and location of the output feature class
    ''' <summary>
    ''' Set to the chosen polygon layer's reference, optionally replaced in cmdSRef_Click, and
    ''' passed unchanged to ET_SpiderDiagramRun.
    ''' </summary>
    Dim pResultSpRef As ISpatialReference 'Global the spatial resultence Result layer
    ''' <summary>
    ''' Created only after the polygon list is filled, so the early exits in the constructor leave
    ''' it Nothing.
    ''' </summary>
    Dim objWGTEGeneralFR As etgw_100_92.WGTEGeneralFR 'Refers to the class

    Public Sub New()
        Application.DoEvents()
        InitializeComponent()

        Dim i As Integer
        Dim colLayers As Collection = New Collection
        colLayers = returnLayerFromCurrentMap("Polygon")
        ' A Nothing result and an empty collection get the same message, and either way the
        ' constructor stops before the runner object is created.
        If colLayers Is Nothing Then
            Dim mResultLayers As MsgBoxResult = MsgBox("There are no suitable layers in the current map.", MsgBoxStyle.OkOnly, "Spider Diagram")
            Me.Close()
            Exit Sub
        End If
        If colLayers.Count = 0 Then
            MsgBox("There are no suitable layers in the current map.", MsgBoxStyle.OkOnly, "Spider Diagram")
            Me.Close()
            Exit Sub
        End If
        ' Collection is 1-based, hence the loop from 1 to Count.
        For i = 1 To colLayers.Count
            Me.cmbLay.Items.Add(colLayers.Item(i))
        Next i

        objWGTEGeneralFR = New etgw_100_92.WGTEGeneralFR
        ' Page 2 reuses page 1's help text, which is what the handlers below restore into
        ' labDescription after clearing a red message.
        Me.WizardPage1.HelpText = "Choose on the list the polygon or point layers used to perform the Spider Diagram."
        Me.WizardPage2.HelpText = Me.WizardPage1.HelpText
    End Sub

    Private Sub SpiderDiagramWizard_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode
            Case Keys.F1 'Help key
                ModGeneral.showWebHelp(Me.Handle.ToInt32, "Spider_Diagram.htm")
        End Select
    End Sub

    Private Sub Wizard1_HelpClick() Handles Wizard1.HelpClick
        ModGeneral.showWebHelp(Me.Handle.ToInt32, "Spider_Diagram.htm")
    End Sub

    Private Sub Wizard1_CancelClick() Handles Wizard1.CancelClick
        Dim mResultbuffer As MsgBoxResult = MsgBox(RaldeLia.ModWizard.pMsgStrings(24), MsgBoxStyle.YesNo Or MsgBoxStyle.Question, RaldeLia.ModWizard.pMsgStrings(25))
        If mResultbuffer = MsgBoxResult.Yes Then
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Recomputes Finish when the handler receives WizardPage2, so a distance already entered
    ''' counts without another edit.
    ''' </summary>
    Private Sub Wizard1_OnMoveNext(ByVal page As NorlaTro.WizardPage) Handles Wizard1.OnMoveNext
        If page Is Me.WizardPage2 Then
            Call setPage2FinishEnabled()
        End If
    End Sub

    Private Sub Wizard1_FinishClick() Handles Wizard1.FinishClick
        Dim pViewForm As ShowText
        Dim pResultbuffer As DialogResult
        Dim status As Boolean
        Dim mDist As Double
        Dim mArcMap As IApplication = ET.m_Application
        Dim pMxDoc As IMxDocument = mArcMap.Document
        Dim pMap As IMap = pMxDoc.FocusMap

        Dim strTitle As String = Me.Text


        Dim mStrLayerBinary As String
        Dim mStrLayerPoints As String
        Dim strResultLayer As String
        Dim strErrorMsg As String
        Dim strHistoryPath As String

        mStrLayerBinary = Me.cmbLay.Text
        mStrLayerPoints = Me.cmbLay1.Text
        strResultLayer = pResultName.fullName
        ' When the output is set to replace a class, that class must still exist at run time;
        ' otherwise a red message is shown, txtResult is cleared and nothing runs.
        If pResultName.classReplace Then
            If ClassExists(pResultName.locationPath, pResultName.baseName, pResultName.locationCategory) = False Then
                Me.Wizard1.labDescription.Text = pMsgStrings(23) & " " & pResultName.fullName & " " & pMsgStrings(26)
                Me.Wizard1.labDescription.ForeColor = Color.Red
                Me.txtResult.Text = ""
                Exit Sub
            End If
        End If


        'setCodingDist
        mDist = Convert.ToDouble(Me.txtDistance.Text)

        strErrorMsg = ""
        strHistoryPath = geoDBhisPath
        ' A start message is logged before the run, and two outcome messages follow it in either
        ' branch below.
        addMessageToArray(pMsgStrings(27), strTitle, True)
        ' The layers are passed by their combo box names; strErrorMsg is read afterwards to
        ' explain a failure.
        status = objWGTEGeneralFR.ET_SpiderDiagramRun(mStrLayerBinary, mStrLayerPoints, strResultLayer, strHistoryPath, mDist, _
                                                                   pResultSpRef, pMap, strErrorMsg)

        pViewForm = New ShowText
        pViewForm.Text = strTitle
        If status = True Then
            pViewForm.txtShowText.Text = pMsgStrings(8)
            addMessageToArray(pMsgStrings(29), strTitle, True)
            addMessageToArray(pMsgStrings(28), "", False)
        Else
            ' On failure, the routine's own message is preferred, with a generic message when it
            ' left strErrorMsg empty.
            If strErrorMsg <> String.Empty Then
                pViewForm.txtShowText.Text = strErrorMsg
            Else
                pViewForm.txtShowText.Text = pMsgStrings(30)
            End If
            addMessageToArray(pMsgStrings(31), strTitle, True)
            addMessageToArray(pMsgStrings(28), "", False)

        End If

        ' The result dialog opens modally over the wizard's top-left corner, and the wizard closes
        ' only after it is dismissed.
        pViewForm.StartPosition = FormStartPosition.Manual
        pViewForm.Left = Me.Left
        pViewForm.Top = Me.Top
        pResultbuffer = pViewForm.ShowDialog()
        pViewForm.Dispose()
        Me.Close()

        ' The document and map references obtained at the start are handed to releaseObject once
        ' the run is over.
        releaseObject(CObj(pMxDoc))
        releaseObject(CObj(pMap))
    End Sub

    'Handes the event of chooses layer in the layer combobox
    Private Sub cmbLay_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbLay.SelectedIndexChanged
        'Declare variables
        Dim pFeatLayer As IFeatureLayer
        Dim pGeoDataSet As IGeoDataset
        Dim pFeatClass As IFeatureClass
        Dim pSpRef As ISpatialReference


        Dim colRasterLayers As Collection
        Dim intCount As Integer
        Dim i As Integer


        'Retrieving the selected layer from the ComboBox 
        pFeatLayer = returnLayer(Me.cmbLay.Text)
        ' The layer is looked up by its displayed name, and its spatial reference is read through
        ' the feature class as an IGeoDataset.
        pFeatClass = pFeatLayer.FeatureClass
        pGeoDataSet = pFeatClass
        pSpRef = pGeoDataSet.SpatialReference
        'Write the spatial reference 

        Me.labSRef.Text = pSpRef.Name
        Me.labUnits.Text = returnSpRefUnit(pSpRef)

        ' Picking another polygon layer discards any reference chosen earlier through
        ' cmdSRef_Click.
        pResultSpRef = pSpRef
        Me.cmdResultShape.Visible = True
        Me.txtResult.Visible = True
        Me.labS1.Visible = True
        Me.labS2.Visible = True
        Me.cmbLay1.Visible = True

        colRasterLayers = New Collection
        ' Clearing the point list drops a point layer picked for the previous polygon layer, so
        ' Next stays off until a new one is chosen.
        Me.cmbLay1.Items.Clear()
        Me.cmbLay1.Text = String.Empty
        colRasterLayers = returnLayerFromCurrentMap("Point")

        intCount = colRasterLayers.Count
        For i = 1 To intCount
            ' Any point layer whose name equals the chosen polygon layer's name is left out of the
            ' second list.
            If Me.cmbLay.Text <> CStr(colRasterLayers.Item(i)) Then
                Me.cmbLay1.Items.Add(colRasterLayers.Item(i))
            End If
        Next i


        Call setPage1NextEnabled()
    End Sub

    'Handles the event of chooses Result layer to Spider Diagram
    Private Sub cmdResultShape_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdResultShape.Click
        ' The output picker needs a chosen polygon layer.
        If Me.cmbLay.SelectedIndex < 0 Then
            Dim mResultRasterLayer As MsgBoxResult = MsgBox(RaldeLia.ModWizard.pMsgStrings(14), MsgBoxStyle.OkOnly, RaldeLia.ModWizard.pMsgStrings(11))
            Exit Sub
        End If
        ' The selected layer name is the picker's starting point, but IIf evaluates both branches,
        ' so the workspace path lookup runs either way.
        If selectNewPolygonFileName(IIf(Me.cmbLay.Text = String.Empty, myGetCurrentLayerWorkSpacePath(True), Me.cmbLay.Text), pResultName, Me) Then
            Me.txtResult.Text = pResultName.fullName
        Else
            ' A cancelled or failed pick empties the output name, which turns Next off in the call
            ' below.
            Me.txtResult.Text = String.Empty
        End If
        Call setPage1NextEnabled()
    End Sub

    'Procedure that set if the next botom is on or of accordin if the layerbox have text  
    Private Sub setPage1NextEnabled()
        ' Next requires a polygon layer, a point layer and an output name, checked in that order.
        If Me.cmbLay.SelectedIndex < 0 Then
            Me.Wizard1.CurrentPage.NextEnabled = False
            Exit Sub
        End If
        If Me.cmbLay1.SelectedIndex < 0 Then
            Me.Wizard1.CurrentPage.NextEnabled = False
            Exit Sub
        End If
        If Me.txtResult.Text = String.Empty Then
            Me.Wizard1.CurrentPage.NextEnabled = False
        Else
            Me.Wizard1.CurrentPage.NextEnabled = True
        End If
    End Sub

    Private Sub txtDistance_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtDistance.KeyPress
        Dim KeyAscii As Char
        Dim txtBox As TextBox = CType(eventSender, TextBox)
        KeyAscii = eventArgs.KeyChar
        '--NumbersOnly
        eventArgs.Handled = NumbersOnly(txtBox, KeyAscii, False)
    End Sub

    Private Sub txtDistance_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtDistance.TextChanged
        ' Revalidated on every edit, so deleting the text disables Finish at once.
        Call setPage2FinishEnabled()
    End Sub

    Private Sub cmdSRef_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSRef.Click

        'Declare variables 
        Dim pFeatLayer As IFeatureLayer
        Dim pGeoDataSet As IGeoDataset
        Dim pFeatClass As IFeatureClass
        Dim pSpRef As ISpatialReference


        'Retrieving the selected layer from the ComboBox 
        pFeatLayer = returnLayer(Me.cmbLay.Text)
        pFeatClass = pFeatLayer.FeatureClass
        pGeoDataSet = pFeatClass
        pSpRef = pGeoDataSet.SpatialReference

        ' The user edits a copy based on the layer's reference with the same XY, Z and M precision
        ' flags. Nothing means no new reference was made, so the layer's own reference is kept.
        pResultSpRef = getNewSRefFromThis(pSpRef, pSpRef.HasXYPrecision, pSpRef.HasZPrecision, _
             pSpRef.HasMPrecision, Me.Handle.ToInt32)
        If pResultSpRef Is Nothing Then
            pResultSpRef = pSpRef
        Else
            ' A reference that compareSpatialReference rejects is reverted to the layer's
            ' reference. The red message and disabled Next then hold until another action, and
            ' Finish is not recomputed here.
            If compareSpatialReference(pSpRef, pResultSpRef) = False Then
                pResultSpRef = pSpRef
                Me.Wizard1.labDescription.Text = pMsgStrings(32)
                Me.Wizard1.labDescription.ForeColor = Color.Red
                Me.Wizard1.CurrentPage.NextEnabled = False
                Exit Sub
            Else
                Me.Wizard1.labDescription.Text = Me.Wizard1.CurrentPage.HelpText
                Me.Wizard1.labDescription.ForeColor = SystemColors.ControlText
                ' The labels show the accepted reference, so the distance units shown match what
                ' the run will use.
                Me.labUnits.Text = returnSpRefUnit(pResultSpRef)
                Me.labSRef.Text = pResultSpRef.Name
            End If
        End If
        Call setPage2FinishEnabled()
    End Sub

    Private Sub setPage2FinishEnabled()
        ' Finish depends only on the distance being a number; any red message is cleared once it
        ' is.
        Dim distance As Double
        ' An empty box or a lone "-" fails TryParse and disables Finish, while "12.5" passes;
        ' failure leaves any red message in place.
        If Not Double.TryParse(Me.txtDistance.Text, distance) Then
            Me.Wizard1.CurrentPage.FinishEnabled = False
            Exit Sub
        Else
            Me.Wizard1.labDescription.Text = Me.Wizard1.CurrentPage.HelpText
            Me.Wizard1.labDescription.ForeColor = SystemColors.ControlText
            Me.Wizard1.CurrentPage.FinishEnabled = True
        End If
    End Sub

    Private Sub labUnits_Click(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles labUnits.Click

    End Sub
End Class
End Namespace
