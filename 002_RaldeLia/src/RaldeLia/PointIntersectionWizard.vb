' A Windows Forms wizard for ArcMap that asks for a point layer, a second layer, an output feature
' class and a fuzzy tolerance, then runs a point intersection through wgteLib. The constructor
' fills cmbLay with point layers. Picking one refills cmbLay1, computes a default tolerance with
' its units and reveals the remaining controls. cmdResultShape fills pResultFCDDName, which
' FinishClick later reads. UptadeFinishButton gates Finish on all inputs, and FinishClick shows
' the outcome in frmIconView before closing the wizard.
Imports System.math
Imports System.ComponentModel

Imports ESRI.ArcGIS
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.SystemUI

Namespace RaldeLia
Public Class PointIntersectionWizard
    ''' <summary>
    ''' FinishClick reads its fullName, classReplace, locationPath, baseName and locationCategory.
    ''' Finish is reachable only after txtResult is filled, and that happens only when
    ''' ManageShapeSave5 succeeds in cmdResultShape_Click.
    ''' </summary>
    Private pResultFCDDName As TorvaRiaWizDataElement
    Private wgteLib As etgw_100_92.WGTEGeneralFR

    Public Sub New()
        ' Lets pending window messages run before the form is built.
        Application.DoEvents()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        Dim pPointLayerNames As Collection
        Dim vLayerFilter As String
        vLayerFilter = ListOfLayer_Point

        pPointLayerNames = GetFeatureLayers(vLayerFilter)

        ' A Nothing result and an empty collection get the same message and close, so the wizard
        ' never opens with an empty first combo.
        If pPointLayerNames Is Nothing Then
            Dim lR As MsgBoxResult
            lR = MsgBox(sArray(38), MsgBoxStyle.OkOnly, sArray(21))
            Me.Close()
            Exit Sub
        End If

        If pPointLayerNames.Count = 0 Then
            Dim lR As MsgBoxResult
            lR = MsgBox(sArray(38), MsgBoxStyle.OkOnly, sArray(21))
            Me.Close()
            Exit Sub
        End If

        ' The VB Collection is 1-based, so the loop runs from 1 to Count inclusive.
        For i As Integer = 1 To pPointLayerNames.Count
            Dim xz As Integer
            xz = cmbLay.Items.Add(pPointLayerNames(i))
        Next

        ' Created only once point layers exist; FinishClick calls ET_PointIntersectionRun on it.
        wgteLib = New etgw_100_92.WGTEGeneralFR

        WizardPage1.HelpText = sArray(251)


    End Sub

    Private Sub PointIntersectionWizard_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode
            Case System.Windows.Forms.Keys.F1
                ApplicationHelp(Me.Handle.ToInt32(), "PointIntersectionWizard.htm")
        End Select
    End Sub

    Private Sub Wizard1_HelpClick() Handles Wizard1.HelpClick
        ApplicationHelp(Me.Handle.ToInt32(), "PointIntersectionWizard.htm")
    End Sub

    Private Sub Wizard1_CancelClick() Handles Wizard1.CancelClick
        ' The wizard closes only on Yes; No leaves all inputs as they were.
        Dim Result As MsgBoxResult = MsgBox(sArray(50), MsgBoxStyle.YesNo Or MsgBoxStyle.Question, sArray(53))
        If Result = MsgBoxResult.Yes Then Me.Close()
    End Sub


    Private Sub Wizard1_OnMoveNext(ByVal NewPage As NorlaTro.WizardPage) Handles Wizard1.OnMoveNext


    End Sub


    Private Sub Wizard1_FinishClick() Handles Wizard1.FinishClick
        Dim vBLayer As String
        Dim pMap As IMap
        Dim resultName As String
        Dim pMxDoc As IMxDocument
        Dim pApp As IApplication

        Dim vInputLayer As String
        Dim vResult As Boolean
        Dim vMessages As String
        Dim vLayer As String
        Dim vOperationType As String
        Dim vFuzzy As String
        Dim fuzzyValue As Double


        pApp = CType(My.ArcMap.Application, IApplication)
        pMxDoc = CType(pApp.Document, IMxDocument)

        pMap = pMxDoc.FocusMap

        vBLayer = Me.Text

        vInputLayer = cmbLay.Text
        resultName = pResultFCDDName.fullName
        ' When the output replaces an existing class, CheckExistingFeatureClass must return True.
        ' Otherwise a red message is shown, the output path is cleared and nothing runs.
        If pResultFCDDName.classReplace = True Then
            If CheckExistingFeatureClass(pResultFCDDName.locationPath, pResultFCDDName.baseName, pResultFCDDName.locationCategory) = False Then
                Wizard1.labDescription.Text = sArray(123) & pResultFCDDName.fullName & sArray(124)
                Wizard1.labDescription.ForeColor = Color.Red
                txtResult.Text = ""
                Exit Sub
            End If
        End If


        vLayer = cmbLay1.Text
        If txtFuzzy.Text <> String.Empty Then
            fuzzyValue = Convert.ToDouble(txtFuzzy.Text)
        Else : fuzzyValue = 0.0
        End If


        vMessages = String.Empty
        vOperationType = "Intersect"
        ' vFuzzy is reused as a tag for HideInputDialog. VBINGETRESULTS goes before the run, then
        ' VBEINPUTS and VBEENDTIME go after it on both outcomes.
        vFuzzy = "VBINGETRESULTS"
        Dim wn As Boolean = True
        HideInputDialog(vFuzzy, vBLayer, wn)

        vResult = wgteLib.ET_PointIntersectionRun(vInputLayer, vLayer, resultName, vOperationType, pMap, vMessages, fuzzyValue)



        Dim frm As frmIconView
        frm = New frmIconView
        frm.Text = vBLayer

        ' Both branches make the same HideInputDialog calls; only the text put in Label2 differs.
        If vResult = True Then
            frm.Label2.Text = OutputResults

            vFuzzy = "VBEINPUTS"
            wn = True
            HideInputDialog(vFuzzy, vBLayer, wn)
            vFuzzy = "VBEENDTIME"
            Dim tX As String
            tX = ""
            wn = False
            HideInputDialog(vFuzzy, tX, wn)


        Else
            ' If the run failed without returning a message, the generic sArray(65) text is shown
            ' instead.
            If vMessages = String.Empty Then
                frm.Label2.Text = sArray(65)
            Else : frm.Label2.Text = vMessages
            End If
            vFuzzy = "VBEINPUTS"
            wn = True
            HideInputDialog(vFuzzy, vBLayer, wn)
            vFuzzy = "VBEENDTIME"
            Dim tX As String
            tX = ""
            wn = False
            HideInputDialog(vFuzzy, tX, wn)
        End If

        ' Opens the result form at the wizard's own position. The wizard closes after the modal
        ' dialog returns, and the COM references are released last.
        frm.StartPosition = FormStartPosition.Manual
        frm.Left = Me.Left
        frm.Top = Me.Top
        Dim dr As DialogResult
        dr = frm.ShowDialog()
        frm.Dispose()
        Me.Close()
        ReleaseComObject(pMxDoc)
        ReleaseComObject(pMap)


    End Sub

    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged
        Dim pLayerNames As Collection
        Dim vLayerFilter As String
        Dim vBaseLayer As String
        Dim pPtLayer As IFeatureLayer
        Dim pFeatCls As IFeatureClass
        Dim pGeoDS As IGeoDataset
        Dim pSpaRef As ISpatialReference
        Dim fuzzyValue As Double
        Dim xz As Integer


        pLayerNames = New Collection
        ' Clearing first keeps a choice made for an earlier first layer from carrying over.
        Me.cmbLay1.Items.Clear()
        Me.cmbLay1.Text = String.Empty

        vLayerFilter = ListOfLayer_Point
        pLayerNames = GetFeatureLayers(vLayerFilter)
        If pLayerNames IsNot Nothing Then
            For i As Integer = 1 To pLayerNames.Count
                ' The point list skips the layer picked in cmbLay, so a point layer is not offered
                ' against itself. The second list is added without that filter.
                If cmbLay.Text <> pLayerNames(i).ToString() Then
                    xz = cmbLay1.Items.Add(pLayerNames(i))
                End If
            Next
        End If

        vBaseLayer = ListOfLayer_PointLine_
        pLayerNames = GetFeatureLayers(vBaseLayer)
        If pLayerNames IsNot Nothing Then
            For i As Integer = 1 To pLayerNames.Count
                xz = cmbLay1.Items.Add(pLayerNames(i))
            Next
        End If

        ' The tolerance and units come from the first layer's feature class and its spatial
        ' reference.
        pPtLayer = GetFeatureLayerByName(cmbLay.Text)
        pFeatCls = pPtLayer.FeatureClass

        fuzzyValue = ComputefuzzyTolerance(pFeatCls)
        ' The format keeps up to 15 decimals and drops trailing zeros, e.g. 0.00012 shows as
        ' "0.00012" and 2.5 as "2.5". Setting the text fires TextChanged, which re-runs the Finish
        ' check.
        txtFuzzy.Text = CStr(fuzzyValue.ToString("0.###############"))

        pGeoDS = CType(pFeatCls, IGeoDataset)
        pSpaRef = pGeoDS.SpatialReference

        lblUnits.Text = PrintUnitDistance(pSpaRef)

        ' These controls stay hidden until a first layer is chosen, so the later steps follow that
        ' choice.
        labS1.Visible = True
        cmbLay1.Visible = True
        labS2.Visible = True
        txtResult.Visible = True
        cmdResultShape.Visible = True
        labS3.Visible = True
        txtFuzzy.Visible = True
        lblUnits.Visible = True

        UptadeFinishButton()

    End Sub

    Private Sub cmdResultShape_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdResultShape.Click

        ' The output can only be picked after a first layer, and the same order keeps Finish
        ' disabled.
        If cmbLay.SelectedIndex < 0 Then
            Dim xr As MsgBoxResult
            xr = MsgBox(sArray(41), MsgBoxStyle.OkOnly, sArray(9))
            Exit Sub
        End If

        Dim pResultName As String
        pResultName = sArray(58)
        ' On failure the path is cleared, and the empty txtResult keeps Finish disabled.
        If ManageShapeSave5(pResultName, pResultFCDDName, Me) Then
            txtResult.Text = pResultFCDDName.fullName
        Else
            txtResult.Text = String.Empty
        End If

        UptadeFinishButton()

    End Sub

    Private Sub txtFuzzy_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtFuzzy.KeyPress
        Dim tb As TextBox = CType(sender, TextBox)
        Dim keyChar As Char = e.KeyChar

        ' A True result from NumericCheck sets Handled, which drops the key before it reaches the
        ' box.
        e.Handled = NumericCheck(tb, keyChar, False)
    End Sub

    Private Sub txtFuzzy_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFuzzy.TextChanged
        UptadeFinishButton()
    End Sub

    Private Sub UptadeFinishButton()

        Dim sC As String = String.Empty

        ' Each missing input disables Finish and returns early, before the tolerance check runs.
        If cmbLay.SelectedIndex < 0 Then Wizard1.CurrentPage.FinishEnabled = False : Exit Sub
        If cmbLay1.SelectedIndex < 0 Then Wizard1.CurrentPage.FinishEnabled = False : Exit Sub
        If txtResult.Text = String.Empty Then Wizard1.CurrentPage.FinishEnabled = False : Exit Sub
        If txtFuzzy.Text = String.Empty Then Wizard1.CurrentPage.FinishEnabled = False : Exit Sub

        Dim bool As Boolean
        ' CheckFuzzyTolerance may write a message into sC. True with a message shows a red warning
        ' but still enables Finish. False shows the message as an error and keeps Finish disabled.
        bool = CheckFuzzyTolerance(cmbLay.Text, txtFuzzy.Text, sC)
        If bool Then
            If sC.Length > 0 Then
                Wizard1.labDescription.Text = sC
                Wizard1.labDescription.ForeColor = Color.Red
            Else
                Wizard1.labDescription.Text = Wizard1.CurrentPage.HelpText
                Wizard1.labDescription.ForeColor = System.Drawing.SystemColors.ControlText
            End If
        Else
            Wizard1.labDescription.Text = sC
            Wizard1.labDescription.ForeColor = Color.Red
            Wizard1.CurrentPage.FinishEnabled = False
            Exit Sub
        End If

        Wizard1.CurrentPage.FinishEnabled = True

    End Sub

End Class
End Namespace
