' Runs a two-page wizard that smooths the lines of a chosen polyline layer in the active map and
' writes the result to a new output chosen by the user. The constructor fills the layer and
' parameter lists. Choosing a layer and an output target enables Next through Check_Next_Finish.
' The distance options on the second page gate Finish through Check_Finish. Wizard1_FinishClick
' reads every control, passes the values to ET_Smooth on the shared pGeneralFR object, shows the
' outcome in a result dialog and closes the wizard.
Option Strict Off
Option Explicit On

Imports System.Windows.Forms
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI

Namespace RaldeLia
Public Class SmoothPolylinesWizard
    Inherits System.Windows.Forms.Form

    ' GP-Tool in etgw.tbx
    Dim pShapeFile As DatasetInfo
    Dim pFlaeaFilename As DatasetInfo
    ''' <summary>
    ''' Smoothing engine created once in the constructor and used only by Wizard1_FinishClick.
    ''' </summary>
    Dim pGeneralFR As etgw_100_92.WGTEGeneralFR

    Public Sub New()
        ' Processes pending window messages before the controls are built.
        System.Windows.Forms.Application.DoEvents()
        InitializeComponent()

        Dim i As Integer
        Dim j As Integer
        Dim layerList As Collection = New Collection()
        layerList = GetLayerCollection("esriGeometryPolyline")
        ' A missing collection and an empty one are handled alike: the wizard closes and the
        ' constructor returns before any list is filled.
        If layerList Is Nothing Then
            MsgBox("There are no polyline layers in the active map.", MsgBoxStyle.OkOnly, "Information")
            Me.Close()
            Exit Sub
        End If
        If layerList.Count = 0 Then
            Dim tmpResult As MsgBoxResult = MsgBox("There are no polyline layers in the active map.", MsgBoxStyle.OkOnly, "Information")
            Me.Close()
            Exit Sub
        End If

        cmbPar1.Items.Clear()
        ' The first parameter list offers 2 to 20 and starts at 5. The second offers 3 to 10 and
        ' starts at 3.
        For i = 2 To 20
            cmbPar1.Items.Add(CStr(i))
        Next
        cmbPar1.Text = CStr(5)

        For i = 3 To 10
            cmbPar2.Items.Add(CStr(i))
        Next
        cmbPar2.Text = CStr(3)

        ' VB Collection indexes start at 1, so the loop runs from 1 to Count.
        For j = 1 To layerList.Count
            cmbLay.Items.Add(layerList(j))
        Next

        pGeneralFR = New etgw_100_92.WGTEGeneralFRClass()
        WizardPage1.HelpText = "This Wizard smooths the polylines of a polyline layer and stores them in a new layer."
        WizardPage2.HelpText = WizardPage1.HelpText
    End Sub

    Private Sub SmoothPolylinesWizard_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles MyBase.KeyDown
        Dim KeyCode As Keys = e.KeyCode
        Select Case KeyCode
            Case Windows.Forms.Keys.F1
                ShowWizardHelp(Me.Handle.ToInt32(), "SmoothPolylines")
        End Select
    End Sub
    Private Sub Wizard1_HelpClick() Handles Wizard1.HelpClick
        ShowWizardHelp(Me.Handle.ToInt32(), "SmoothPolylines")
    End Sub
    Private Sub Wizard1_CancelClick() Handles Wizard1.CancelClick
        Dim Cancel As MsgBoxResult
        Cancel = MsgBox("Do you want to cancel this wizard?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Cancel")
        Select Case Cancel
            Case MsgBoxResult.Yes
                Me.Close()
        End Select
    End Sub
    Private Sub Wizard1_OnMoveNext( _
       ByVal newPage As NorlaTro.WizardPage) Handles Wizard1.OnMoveNext

        ' Finish is re-evaluated on arrival at the second page, so it reflects distance inputs
        ' entered earlier.
        If newPage Is WizardPage2 Then
            Check_Finish()
        End If
    End Sub
    Private Sub Wizard1_FinishClick() Handles Wizard1.FinishClick
        ' GP-Tool in etgw.tbx
        '
        'Funktioniert auch auf Network-Datasets mit unterschiedlichen Layer-Namen.
        '
        ' Eingabe
        'Layer:       Popup-liste der geöffneten Polylinelayern
        '
        ' Ausgabe
        'Ergebnis:   Neue Shapedatei oder Layer im ActiveView
        '
        Dim mappingSucceeded As Boolean
        '=================================================
        ' Parameters
        '=================================================
        Dim pApp As IApplication
        pApp = CType(RaldeLia.m_application, IApplication)

        Dim pMxDoc As IMxDocument
        pMxDoc = CType(pApp.Document, IMxDocument)

        Dim pMap As IMap
        pMap = pMxDoc.FocusMap

        Dim Title As String = Me.Text
        '================================================
        Dim InputFeatureLayer As String = cmbLay.Text
        Dim geometryType As String
        ' Reaching Finish requires passing Next, and Check_Next_Finish allows that only when
        ' txtResult holds a path, which cmdResultShape_Click sets from pShapeFile after a
        ' successful pick.
        Dim OutFeatureClass As String = pShapeFile.FullName
        '***
        Dim sDistanceAttribut As String
        Dim bOnlySelected As Boolean
        Dim bExistenz As Boolean
        '***

        '== Check Existenz Shapedatei oder Tabelle ==
        If pShapeFile.ClassReplace Then
            bExistenz = FileExists(pShapeFile.LocationPath, pShapeFile.BaseName, pShapeFile.LocationCategory)

            If bExistenz Then GoTo NameExist
        Else
            GoTo NameExist
        End If
        Me.Wizard1.labDescription.Text = "The output cannot be written:" & vbCrLf & _
         pShapeFile.FullName & vbCrLf & vbCrLf & _
         "Please enter another name or location."

        Me.Wizard1.labDescription.ForeColor = Color.Red
        Me.txtResult.Text = ""
        Exit Sub
NameExist:

        Dim KeepAttributes As Boolean

        KeepAttributes = chkNetwork.Checked
        bOnlySelected = chkSel.Checked

        Dim strRegularitzation As String
        ' opBezier sends POINT_REMOVE and opB sends BEZIER_INTERPOLATION. opT, or no option
        ' checked, sends PAEK.
        If opBezier.Checked = True Then
            strRegularitzation = "POINT_REMOVE"
        ElseIf opB.Checked = True Then
            strRegularitzation = "BEZIER_INTERPOLATION"
        ElseIf opT.Checked = True Then
            strRegularitzation = "PAEK"
        Else
            strRegularitzation = "PAEK"
        End If

        '== Preserve topology ==
        Dim bPreserveTopology As Boolean

        bPreserveTopology = False

        ' Parameters
        Dim dblDistance0 As Double
        Dim dblDistance1 As Double
        Dim iIndex0 As Int16
        Dim iIndex1 As Int16

        ' Both values are read even when the second list is hidden. With the defaults, 5 and 3 are
        ' passed.
        iIndex0 = Convert.ToInt16(cmbPar1.Text)
        iIndex1 = Convert.ToInt16(cmbPar2.Text)

        ' An unchecked or blank box gives 0.0. Check_Finish has already rejected non-numeric or
        ' zero text in a checked box, so a value read here is nonzero.
        If chkDensify.Checked = True Then
            If Not txtDensify.Text = String.Empty Then
                dblDistance0 = Convert.ToDouble(txtDensify.Text)
            Else
                dblDistance0 = 0.0
            End If
        Else
            dblDistance0 = 0.0
        End If

        If chkGeneralize.Checked = True Then
            If Not txtGeneralize.Text = String.Empty Then
                dblDistance1 = Convert.ToDouble(txtGeneralize.Text)
            Else
                dblDistance1 = 0.0
            End If
        Else
            dblDistance1 = 0.0
        End If

        ' Passed empty. If it holds text after a failed run, that text replaces the generic
        ' failure message.
        sDistanceAttribut = String.Empty
        geometryType = "POLYLINE"
        ETGWLog.WriteToLog("Processing:", Title, True)

        ' The arguments are positional: the input layer name, the output path, the method, both
        ' list values, the geometry type, the flags, the map, the message string, then the densify
        ' and generalize distances.
        mappingSucceeded = pGeneralFR.ET_Smooth(InputFeatureLayer, OutFeatureClass, strRegularitzation, _
            iIndex0, iIndex1, geometryType, bOnlySelected, KeepAttributes, pMap, sDistanceAttribut, dblDistance0, dblDistance1)

        Dim InfoForm As New FormShowResults
        InfoForm.Text = Title
        If mappingSucceeded = True Then
            InfoForm.txtResult.Text = "The new polyline layer has been created."
            ETGWLog.WriteToLog("Finished:", Title, True)
            ETGWLog.WriteToLog("Result", "", False)
        Else
            If Not sDistanceAttribut = String.Empty Then
                InfoForm.txtResult.Text = sDistanceAttribut
            Else
                InfoForm.txtResult.Text = "The new polyline layer could not be created."
            End If

            ETGWLog.WriteToLog("Failed:", Title, True)
            ETGWLog.WriteToLog("Result", "", False)

        End If

        ' Opens the result dialog at the wizard's top-left corner.
        InfoForm.StartPosition = FormStartPosition.Manual
        InfoForm.Left = Me.Left
        InfoForm.Top = Me.Top

        Dim ret As DialogResult = InfoForm.ShowDialog()
        InfoForm.Dispose()

        ' The wizard closes only after the modal result dialog is dismissed. The COM references to
        ' the document and map are released after that.
        Me.Close()

        ReleaseCOMObject(pMxDoc)
        ReleaseCOMObject(pMap)

    End Sub

    ''' <summary>
    ''' Runs each time a layer is picked. It looks the layer up by its displayed name, shows the
    ''' units of its spatial reference beside the distance boxes, and reveals the output controls.
    ''' </summary>
    Private Sub cmbLay_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbLay.SelectedIndexChanged
        ' GP-Tool in etgw.tbx
        Dim pFeatClass As IFeatureClass
        Dim pFLayer As IFeatureLayer
        Dim pGeoData As IGeoDataset
        Dim pSelSet As ISelectionSet
        Dim pFSel As IFeatureSelection
        Dim pSpaRef As ISpatialReference2

        pFLayer = getFeatureLayer(cmbLay.Text)
        pFeatClass = pFLayer.FeatureClass
        pGeoData = pFeatClass
        pSpaRef = pGeoData.SpatialReference

        '***

        pFSel = pFLayer
        pSelSet = pFSel.SelectionSet
        ' "Only selected" can be used only when the layer has selected features. Otherwise it is
        ' unchecked, so Finish passes False.
        If pSelSet.Count > 0 Then
            chkSel.Enabled = True
        Else
            chkSel.Checked = False
            chkSel.Enabled = False
        End If

        '*** Bestimmung des Units ***

        labUnits.Text = GetHauptWert(pSpaRef)

        labS1.Visible = True
        txtResult.Visible = True
        cmdResultShape.Visible = True
        chkNetwork.Visible = True
        chkSel.Visible = True

        ' The output controls are now visible, so Next is re-evaluated against the current layer
        ' and output path.
        Check_Next_Finish()

    End Sub

    Private Sub cmdResultShape_Click( _
       ByVal eventSender As System.Object, _
       ByVal eventArgs As System.EventArgs) _
        Handles cmdResultShape.Click

        Dim tmpIndex As Integer
        Dim tmpResult As MsgBoxResult
        tmpIndex = cmbLay.SelectedIndex
        ' Without a chosen layer, the output picker is not opened and Next is left unchanged.
        If tmpIndex >= 0 Then
            'output_type sollte @shapefile sein
            Dim setFolder As Boolean = _
            GetShapeFileOrTable( _
               "Polyline", _
                pShapeFile, _
               Me)
            ' Cancelling the picker clears txtResult, and the Check_Next_Finish call that follows
            ' then disables Next.
            If setFolder = True Then
                txtResult.Text = pShapeFile.FullName
            Else
                txtResult.Text = String.Empty
            End If
        Else
            tmpResult = MsgBox("Please select an input layer first.", _
                               MsgBoxStyle.OkOnly, "Message")
            Exit Sub
        End If
        Check_Next_Finish()
    End Sub


    ''' <summary>
    ''' Controls Next on the current page: it is enabled only when a layer is chosen and txtResult
    ''' is nonempty.
    ''' </summary>
    Private Sub Check_Next_Finish()
        Dim tmpResult As String

        tmpResult = String.Empty

        Dim tmpIndex As Integer

        tmpIndex = cmbLay.SelectedIndex
        If tmpIndex < 0 Then
            Me.Wizard1.CurrentPage.NextEnabled = False
            Exit Sub
        End If

        If txtResult.Text = String.Empty Then
            Me.Wizard1.CurrentPage.NextEnabled = False
        Else
            Me.Wizard1.CurrentPage.NextEnabled = True
        End If
    End Sub

    Private Sub TextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim tmpTextBox As System.Windows.Forms.TextBox = CType(sender, System.Windows.Forms.TextBox)
        e.Handled = txtKeyPressEvent(tmpTextBox, e.KeyChar, False)
    End Sub

    ''' <summary>
    ''' The second list is shown for opB with the label "Overlap:" and for opT with "Windows
    ''' length:". opBezier hides it.
    ''' </summary>
    Private Sub opB_Click(sender As System.Object, e As System.EventArgs) Handles opB.Click
        Me.labPar2.Text = "Overlap:"
        Me.cmbPar2.Visible = True
        Me.labPar2.Visible = True
    End Sub

    Private Sub opBezier_Click(sender As System.Object, e As System.EventArgs) Handles opBezier.Click
        Me.cmbPar2.Visible = False
        Me.labPar2.Visible = False
    End Sub

    Private Sub opT_Click(sender As System.Object, e As System.EventArgs) Handles opT.Click
        Me.labPar2.Text = "Windows length:"
        Me.cmbPar2.Visible = True
        Me.labPar2.Visible = True
    End Sub

    ''' <summary>
    ''' Keystrokes in both distance boxes pass through txtKeyPressEvent. When it returns True, the
    ''' character is discarded.
    ''' </summary>
    Private Sub txtDensify_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtDensify.KeyPress, txtGeneralize.KeyPress
        Dim tmpTextBox As System.Windows.Forms.TextBox = CType(sender, System.Windows.Forms.TextBox)
        e.Handled = txtKeyPressEvent(tmpTextBox, e.KeyChar, False)
    End Sub

    ''' <summary>
    ''' Finish is recomputed on every edit, so clearing a box or typing 0 disables it at once.
    ''' </summary>
    Private Sub txtDensify_TextChanged(sender As Object, e As System.EventArgs) Handles txtDensify.TextChanged, txtGeneralize.TextChanged
        Check_Finish()
    End Sub

    ''' <summary>
    ''' labUnits serves both distance boxes, so it is hidden only when neither option is checked.
    ''' </summary>
    Private Sub chkDensify_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkDensify.CheckedChanged
        If chkDensify.Checked = True Then
            Me.labDensify.Visible = True
            Me.txtDensify.Visible = True
            Me.labUnits.Visible = True
        Else
            Me.labDensify.Visible = False
            Me.txtDensify.Visible = False
            If chkGeneralize.Checked = False Then Me.labUnits.Visible = False
        End If

        Check_Finish()
    End Sub

    Private Sub chkGeneralize_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkGeneralize.CheckedChanged
        If chkGeneralize.Checked = True Then
            Me.labGeneralize.Visible = True
            Me.txtGeneralize.Visible = True
            Me.labUnits.Visible = True
        Else
            Me.labGeneralize.Visible = False
            Me.txtGeneralize.Visible = False
            If chkDensify.Checked = False Then Me.labUnits.Visible = False
        End If

        Check_Finish()
    End Sub

    ''' <summary>
    ''' Finish requires a chosen layer and a nonzero number in every checked distance box.
    ''' </summary>
    Private Sub Check_Finish()
        Dim tmpIndex As Integer

        tmpIndex = cmbLay.SelectedIndex
        If tmpIndex < 0 Then
            Me.Wizard1.CurrentPage.FinishEnabled = False
            Exit Sub
        End If

        ' With Option Strict Off, the text is converted to a number before the comparison. For
        ' example, "0", "0.0" and "00" all equal 0 and disable Finish, while "2.5" passes.
        If Me.chkDensify.Checked = True Then
            If Not IsNumeric(Me.txtDensify.Text) Then
                Me.Wizard1.CurrentPage.FinishEnabled = False
                Exit Sub
            ElseIf Me.txtDensify.Text = 0.0 Then
                Me.Wizard1.CurrentPage.FinishEnabled = False
                Exit Sub
            End If
        End If

        If Me.chkGeneralize.Checked = True Then
            If Not IsNumeric(Me.txtGeneralize.Text) Then
                Me.Wizard1.CurrentPage.FinishEnabled = False
                Exit Sub
            ElseIf Me.txtGeneralize.Text = 0.0 Then
                Me.Wizard1.CurrentPage.FinishEnabled = False
                Exit Sub
            End If
        End If


        ' Reached only when a layer is chosen and each checked distance box holds a nonzero
        ' number. Unchecked boxes are ignored.
        Me.Wizard1.CurrentPage.FinishEnabled = True

    End Sub

End Class
End Namespace
