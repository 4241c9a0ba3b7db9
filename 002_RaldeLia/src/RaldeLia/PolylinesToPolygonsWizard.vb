' Builds a wizard form that turns a polyline layer from ArcMap into polygons. The constructor
' fills the layer list from the selected layers. Page 1 requires a layer and an output feature
' class; the output is picked through GETEnvironment, which fills the shared OutFeatureClass
' field. Page 2 sets chaining, forced closure and a tolerance. Finish may first delete an existing
' output, then runs PolygonCreator.ET_PolylineToPolygonRun, logs the start and the outcome through
' VisLogEvents, and shows the result in a modal ETReport before closing.
Imports System.Data.OleDb
Imports System.Windows.Forms
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Geometry

Namespace RaldeLia
Public Class PolylinesToPolygonsWizard
    Private OutFeatureClass As CreateFeatureClass
    Private outFeatSpace As CreateFeatureClass
    Private PolygonCreator As etgw_100_92.WGTEGeneralFR
    Public Sub New()
        Application.DoEvents()
        InitializeComponent()

        ' Verificamos que existan capas seleccionadas
        Dim layCol As New Collection
        ' The returned collection replaces the empty one created above. A Nothing result and an
        ' empty result both show the same message and close the form.
        layCol = CheckSelLayers(ET_Selection)
        If layCol Is Nothing Then
            Dim dd As MsgBoxResult = MsgBox(rsSelFeatur, MsgBoxStyle.OkOnly, "ET GeoWizards") : Me.Close() : Exit Sub
        End If
        If layCol.Count = 0 Then
            Dim dd As MsgBoxResult = MsgBox(rsSelFeatur, MsgBoxStyle.OkOnly, "ET GeoWizards") : Me.Close() : Exit Sub
        End If
        ' VB Collection indexes start at 1, so the loop runs from 1 to Count inclusive.
        For i As Integer = 1 To layCol.Count
            cmbLay.Items.Add(layCol.Item(i))
        Next i
        PolygonCreator = New etgw_100_92.WGTEGeneralFR
        Me.WizardPage1.HelpText = rsHelp3
        Me.WizardPage2.HelpText = Me.WizardPage1.HelpText
    End Sub

    ''' <summary>
    ''' F1 and the Help button open the same help file for this form.
    ''' </summary>
    Private Sub Key_F1(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Select Case e.KeyCode
            Case Keys.F1
                Help.ShowHelp(Me.Handle.ToInt32, HelpFileName)
        End Select
    End Sub

    Private Sub Help_Button() Handles Wizard1.HelpClick
        Help.ShowHelp(Me.Handle.ToInt32, HelpFileName)
    End Sub

    Private Sub Cancel_Button() Handles Wizard1.CancelClick
        Dim msgResult As MsgBoxResult
        ' Only Yes closes the form; No leaves the wizard on its current page.
        msgResult = MsgBox(rsQuitWizard, MsgBoxStyle.Question + MsgBoxStyle.YesNo, rsQuit)
        Select Case msgResult
            Case MsgBoxResult.Yes : Me.Close()
        End Select
    End Sub

    Private Sub Wizard1_OnMoveNext(ByVal newPage As NorlaTro.WizardPage) _
    Handles Wizard1.OnMoveNext
        ' Page 2 is validated on entry, so Finish reflects the current checkbox and tolerance
        ' before the user edits anything.
        If newPage Is WizardPage2 Then Check_WizardPage2()
    End Sub

    Private Sub Wizard1_FinishClick() Handles Wizard1.FinishClick

        ' App main variables
        Dim m_Application As IApplication = CType(ArcMap.Application, IApplication)
        Dim mxDoc As IMxDocument = CType(m_Application.Document, IMxDocument)
        Dim actMap As IMap = mxDoc.FocusMap

        Dim wName As String = Me.Text
        Dim layName As String = cmbLay.Text

        Dim OLayer As String
        Dim OPath As String
        ' OutFeatureClass is set only by cmdResultShape_Click. Check_WizardPage1 keeps Next
        ' disabled until txtResult holds that class's name, so the field is filled by the time
        ' Finish runs.
        OLayer = OutFeatureClass.fullName
        If OutFeatureClass.classReplace = True Then
            ' When replacing, the existing class is deleted before the conversion. If the delete
            ' fails, a red message appears and the wizard stays open without running.
            If delFeatureClassInGDB(OutFeatureClass.locationPath, OutFeatureClass.baseName, OutFeatureClass.locationCategory) = False Then
                Me.Wizard1.labDescription.Text = rsFailDelete & OutFeatureClass.fullName & rsFailDelete1
                Me.Wizard1.labDescription.ForeColor = Color.Red
                txtResult.Text = ""
                Exit Sub
            End If
        End If
        Dim closefeat As Boolean
        Dim featchain As Boolean
        Dim Tol As Double
        Dim Success As Boolean
        If Me.chkForce.Checked = True Then
            closefeat = True
            ' The tolerance is read only when closing is forced; otherwise Tol keeps its default
            ' of 0. Check_WizardPage2 blocks Finish while the forced tolerance box is not a number.
            Tol = Convert.ToDouble(Me.txtTolerance.Text)
        Else
            closefeat = False
        End If
        featchain = Me.chkChain.Checked
        Dim Ogeome As String = String.Empty
        OPath = rsRes0
        Dim logStartD As String = Text11
        Dim SourceStartD As Boolean = True
        ' The start event is logged with the wizard title as its source, before the conversion
        ' runs.
        Dim logStart As Boolean = VisLogEvents(logStartD, wName, SourceStartD)
        Success = PolygonCreator.ET_PolylineToPolygonRun(layName, OLayer, OPath, featchain, closefeat, Tol, actMap)

        Dim ShoW As New ETReport
        ShoW.Text = wName
        ' Both branches log an outcome line with the wizard title, then Text22 with an empty
        ' source and a False flag. They differ only in the report text and the logged message.
        If Success Then
            ShoW.tbResults.Text = Text12
            Dim log4D As String = Text13
            Dim Source4D As Boolean = True
            Dim log4 As Boolean = VisLogEvents(log4D, wName, Source4D)
            log4D = Text22
            Source4D = False
            log4 = VisLogEvents(log4D, "", Source4D)
        Else
            If Ogeome = String.Empty Then
                ShoW.tbResults.Text = Text20
            Else
                ShoW.tbResults.Text = Ogeome
            End If
            Dim log4D As String = Text14
            Dim Source4D As Boolean = True
            Dim log4 As Boolean = VisLogEvents(log4D, wName, Source4D)
            log4D = Text22
            Source4D = False
            log4 = VisLogEvents(log4D, "", Source4D)
        End If

        ' The report opens at the wizard's top-left corner, not the default position.
        ShoW.StartPosition = FormStartPosition.Manual
        ShoW.Left = Me.Left
        ShoW.Top = Me.Top
        ' The report is modal, so the wizard closes only after the user dismisses it.
        Dim drr As DialogResult = ShoW.ShowDialog()
        ShoW.Dispose()


        Me.Close()
        ' The map document and focus map are released after the form is closed.
        dReleaseObj(mxDoc)
        dReleaseObj(actMap)
    End Sub

    ' Events
    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged
        ' Picking a layer reveals the output controls, which stay hidden until a layer exists to
        ' convert.
        labS1.Visible = True
        txtResult.Visible = True
        cmdResultShape.Visible = True
        Dim pInFClass As IFeatureClass
        pInFClass = CType(GetLayerWithName(cmbLay.Text), IFeatureLayer).FeatureClass
        Dim pInDataset As IGeoDataset
        pInDataset = CType(pInFClass, IGeoDataset)
        Dim pSpatialRef As ISpatialReference2
        pSpatialRef = pInDataset.SpatialReference
        ' labUnits shows the layer's spatial reference units next to the tolerance box, so the
        ' tolerance is entered in those units.
        labUnits.Text = GetUnits(pSpatialRef)
        Check_WizardPage1()
    End Sub

    Private Sub cmdResultShape_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdResultShape.Click
        ' An output is only chosen after an input layer, matching the order page 1 enforces.
        If cmbLay.SelectedIndex < 0 Then
            MsgBox(rsNoLayerSelect, MsgBoxStyle.OkOnly, "ET GeoWizards")
            Exit Sub
        End If

        ' If GETEnvironment returns False, txtResult is cleared, which disables Next on page 1.
        If GETEnvironment(rsSelFeat, OutFeatureClass, Me) Then
            txtResult.Text = OutFeatureClass.fullName
        Else
            txtResult.Text = String.Empty
        End If
        Check_WizardPage1()
    End Sub

    Private Sub Check_WizardPage1()

        Dim localvbNewline As String = String.Empty
        If cmbLay.SelectedIndex < 0 Then
            Me.Wizard1.CurrentPage.NextEnabled = False : Exit Sub
        End If
        If txtResult.Text = String.Empty Then
            Me.Wizard1.CurrentPage.NextEnabled = False
        Else
            Me.Wizard1.CurrentPage.NextEnabled = True
        End If
    End Sub

    Private Sub OnKeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtTolerance.KeyPress
        Dim tx As System.Windows.Forms.TextBox = CType(sender, System.Windows.Forms.TextBox)
        ' KeyPressOnlyNumber decides whether the typed key is suppressed in the tolerance box.
        e.Handled = KeyPressOnlyNumber(tx, e.KeyChar, False)
    End Sub

    Private Sub Check_WizardPage2()
        If cmbLay.SelectedIndex < 0 Then
            Me.Wizard1.CurrentPage.FinishEnabled = False : Exit Sub
        End If
        If Me.chkForce.Checked = True Then
            Dim tolValue As Double
            If Not Double.TryParse(txtTolerance.Text, tolValue) Then
                Me.Wizard1.CurrentPage.FinishEnabled = False : Exit Sub
            End If
        End If
        Me.Wizard1.CurrentPage.FinishEnabled = True
    End Sub

    Private Sub txtTolerance_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtTolerance.TextChanged
        Check_WizardPage2()
    End Sub

    Private Sub chkForce_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkForce.CheckedChanged
        ' The tolerance box and its units label are shown only while closing is forced.
        If Me.chkForce.Checked = True Then
            txtTolerance.Visible = True
            labUnits.Visible = True
        Else
            txtTolerance.Visible = False
            labUnits.Visible = False
        End If
        ' Toggling closure re-runs validation, since an invalid tolerance blocks Finish only while
        ' forcing is on.
        Check_WizardPage2()
    End Sub
End Class
End Namespace
