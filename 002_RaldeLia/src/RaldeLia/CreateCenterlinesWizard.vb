' A wizard form for creating centerlines: the user picks a layer from the map, chooses an output
' feature class, enters maximum and minimum distances, picks IN or OUT and a smoothing flag, and
' the form runs gpUtilents.ET_CenterlinesRun. On the first page, EnableFinish turns Next on once a
' layer and an output are chosen. On the second page, FinishEnable turns Finish on once both
' distances are valid. shapePath is filled by cmdResultShape_Click and read again in
' Wizard1_FinishClick. The outcome is shown in a modal CreateCenterlinesResults dialog, after
' which the wizard closes.
Imports System.Windows.Forms
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI

Namespace RaldeLia
Public Class CreateCenterlinesWizard

    'New controls stuff
    Private shapePath As esriDHCatalogLocation
    Private inputPath As esriDHCatalogLocation

    ''' <summary>
    ''' Created once in the constructor and used only by Wizard1_FinishClick to run the tool.
    ''' </summary>
    Dim gpUtilents As etgw_100_92.WGTEGeneralFR

    Public Sub New()
        Application.DoEvents()

        ' This call is required by the designer.
        InitializeComponent()

        Dim i As Integer
        Dim layerList As New Collection
        layerList = GetLayerList("")

        ' A Nothing result and an empty result both show a message and close the form before
        ' gpUtilents is created.
        If layerList Is Nothing Then
            MsgBox("", MsgBoxStyle.OkOnly, "")
            Me.Close()
            Exit Sub
        End If

        If layerList.Count = 0 Then
            MsgBox("", MsgBoxStyle.OkOnly, "")
            Me.Close()
            Exit Sub
        End If

        ' A VB Collection is indexed from 1, so the loop runs from 1 to Count.
        For i = 1 To layerList.Count
            cmbLay.Items.Add(layerList(i))
        Next

        gpUtilents = New etgw_100_92.WGTEGeneralFRClass

        WizardPage1.HelpText = ""
        ' Both pages share the same help text.
        WizardPage2.HelpText = WizardPage1.HelpText
    End Sub

    Private Sub CreateCenterlinesWizard_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode
            Case Keys.F1
                ' F1 opens the same help topic as the wizard's Help button.
                ShowETGHelpWindow(Me.Handle.ToInt32, "ET_CreateCenterlinesWizard.htm")
        End Select
    End Sub

    Private Sub Wizard1_HelpClick() Handles Wizard1.HelpClick

        ShowETGHelpWindow(Me.Handle.ToInt32, "ET_CreateCenterlinesWizard.htm")

    End Sub

    Private Sub Wizard1_CancelClick() Handles Wizard1.CancelClick

        Dim result As MsgBoxResult
        result = MsgBox("Cancel the Create Centerlines Wizard?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "Cancel Wizard")

        ' Only a Yes answer closes the wizard; No leaves every entry as it was.
        If result = MsgBoxResult.Yes Then
            Me.Close()

        End If

    End Sub

    Private Sub Wizard1_onMoveNext(ByVal newPage As NorlaTro.WizardPage) Handles Wizard1.OnMoveNext
        '
        If newPage Is WizardPage2 Then
            'Call function to enable finish button
            Call FinishEnable()

        End If
    End Sub

    Private Sub Wizard1_FinishClick() Handles Wizard1.FinishClick
        'code for finish button
        Dim retval As Boolean
        Dim maxD As Double
        Dim minD As Double
        Dim pType As String
        Dim smc As Boolean
        Dim rDesc As String
        Dim pfMap As IMap
        Dim form As CreateCenterlinesResults

        Dim pfApp As IApplication = DirectCast(g_pfAppROT, IApplication)
        Dim pfMxDoc As IMxDocument = DirectCast(pfApp.Document, IMxDocument)
        pfMap = pfMxDoc.FocusMap()

        Dim title As String
        Dim layerName As String
        Dim resultFeatureClassName As String
        Dim resultComment As String

        title = Me.Text
        layerName = cmbLay.Text
        resultFeatureClassName = shapePath.fullName


        ' When replacing, the target class must already exist. Otherwise the run stops before any
        ' toolbox call, with a red message and a cleared result box.
        If shapePath.classReplace = True Then
            If FeatureClassExists(shapePath.locationPath, shapePath.baseName, shapePath.locationCategory) = False Then
                Wizard1.labDescription.Text = "The result " & shapePath.fullName & " does not exist."
                Wizard1.labDescription.ForeColor = Color.Red
                txtResult.Text = ""
                Exit Sub

            End If

        End If

        ' FinishEnable only enables Finish after TryParse succeeds on both fields, so for example
        ' "12.5" converts to 12.5.
        maxD = Convert.ToDouble(txtMax.Text)

        minD = Convert.ToDouble(txtMin.Text)

        ' Only a checked opIn gives "IN"; any other state gives "OUT".
        If opIn.Checked = True Then
            pType = "IN"

        Else
            pType = "OUT"
        End If

        If chkSmooth.Checked = True Then
            smc = True
        Else
            smc = False
        End If

        resultComment = String.Empty
        rDesc = "Creating Centerlines using Toolbox"

        ' A line with the wizard title is written before the run; a status line and the call
        ' signature are written after it.
        Call WriteETGToolboxMessage("", title, True)

        ' resultComment is read afterwards as the failure text shown to the user.
        retval = gpUtilents.ET_CenterlinesRun(layerName, resultFeatureClassName, maxD, minD, True, pType, smc, rDesc, pfMap, resultComment)

        form = New CreateCenterlinesResults

        form.Text = title
        If retval = True Then

            form.resultsLabel.Text = "Success: Centerlines created."

            Call WriteETGToolboxMessage("Success: Centerlines created.", title, True)
            Call WriteETGToolboxMessage("Create_Centerlines(String layerName, String nwName, Double maxDistance, Double minDistance, String type, Boolean smooth, String desc, ByRef postmap)", "", False)

        Else

            ' If the tool gives no comment, a generic failure text is used instead.
            If resultComment = String.Empty Then
                form.resultsLabel.Text = "  Failed: Centerlines not created."
            Else
                form.resultsLabel.Text = resultComment
            End If

            Call WriteETGToolboxMessage("Failed: Centerlines not created.", title, True)
            Call WriteETGToolboxMessage("Create_Centerlines(String layerName, String nwName, Double maxDistance, Double minDistance, String type, Boolean smooth, String desc, ByRef postmap)", "", False)

        End If

        ' The results dialog opens at the wizard's top-left corner. It is modal, so the wizard
        ' closes only after the dialog is dismissed.
        form.StartPosition = FormStartPosition.Manual
        form.Left = Me.Left
        form.Top = Me.Top
        Dim coUsrReply As DialogResult = form.ShowDialog()
        form.Dispose()

        Me.Close()

        Call ReleaseObject(pfMxDoc)
        Call ReleaseObject(pfMap)


    End Sub

    ''' <summary>
    ''' Choosing a layer reveals the output controls and shows the layer's spatial reference units
    ''' next to both distance boxes.
    ''' </summary>
    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged

        Me.labS1.Visible = True
        Me.txtResult.Visible = True

        Me.cmdResultShape.Visible = True

        Dim targetLayerFC As IFeatureClass
        Dim pfProjectLayer As IFeatureLayer
        Dim pfGDset As IGeoDataset
        Dim pfSRef As ISpatialReference2

        pfProjectLayer = GetFeatureLayerByName(cmbLay.Text)
        targetLayerFC = pfProjectLayer.FeatureClass

        pfGDset = targetLayerFC
        pfSRef = pfGDset.SpatialReference

        Me.labUnits.Text = GetSrefUnits(pfSRef)
        Me.labUnits2.Text = GetSrefUnits(pfSRef)

        EnableFinish()

    End Sub


    ''' <summary>
    ''' An output can only be chosen after a layer is selected. Cancelling the picker clears
    ''' txtResult, which keeps Next disabled.
    ''' </summary>
    Private Sub cmdResultShape_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdResultShape.Click

        Dim holes As Integer
        holes = cmbLay.SelectedIndex

        If holes >= 0 Then

            If SelectOutputFeatureClass("Output Centerlines", shapePath, Me) Then


                txtResult.Text = shapePath.fullName


            Else
                txtResult.Text = String.Empty
            End If
        Else
            MsgBox("You need a Polygon Input Feature Class to run Beatle", MsgBoxStyle.OkOnly, "?")
            Exit Sub
        End If

        EnableFinish()


    End Sub
    ''' <summary>
    ''' Enables Next only when a layer is selected and txtResult is not empty. For example, index 0
    ''' with an empty result gives Next off.
    ''' </summary>
    Private Sub EnableFinish()
        Dim sString As String
        sString = String.Empty

        Dim holes As Integer
        holes = cmbLay.SelectedIndex

        If holes < 0 Then
            Me.Wizard1.CurrentPage.NextEnabled = False
            Exit Sub
        End If

        If (txtResult.Text = String.Empty) Then
            Me.Wizard1.CurrentPage.NextEnabled = False
            Exit Sub
        End If

        Me.Wizard1.CurrentPage.NextEnabled = True
    End Sub
   
    Private Sub txtMax_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtMax.KeyPress

        Dim txtBox As TextBox

        txtBox = DirectCast(sender, TextBox)
        ' When NumberandDecimalTextOnly returns True, Handled is set and the typed key is dropped.
        e.Handled = NumberandDecimalTextOnly(txtBox, e.KeyChar, False)
    End Sub

    Private Sub txtMin_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtMin.KeyPress
        Dim txtBox As TextBox

        txtBox = DirectCast(sender, TextBox)
        e.Handled = NumberandDecimalTextOnly(txtBox, e.KeyChar, False)
    End Sub


    ''' <summary>
    ''' Finish needs a selected layer and two non-empty, parseable, non-zero distances. For example,
    ''' max "5" and min "0" leaves Finish disabled.
    ''' </summary>
    Private Sub FinishEnable()
        Dim holes As Integer
        holes = cmbLay.SelectedIndex

        If holes < 0 Then
            Me.Wizard1.CurrentPage.FinishEnabled = False
            Exit Sub
        End If

        If txtMax.Text = String.Empty Or txtMin.Text = String.Empty Then
            Me.Wizard1.CurrentPage.FinishEnabled = False
            Exit Sub
        End If

        Dim maxValue As Double
        Dim minValue As Double

        ' Or, unlike OrElse, evaluates both TryParse calls every time.
        If Not Double.TryParse(txtMax.Text, maxValue) Or Not Double.TryParse(txtMin.Text, minValue) Then
            Me.Wizard1.CurrentPage.FinishEnabled = False
            Exit Sub
        End If

        ' Zero is rejected here; negative values are not checked.
        If maxValue = 0 Or minValue = 0 Then
            Me.Wizard1.CurrentPage.FinishEnabled = False
            Exit Sub
        End If

        Me.Wizard1.CurrentPage.FinishEnabled = True

    End Sub

    Private Sub txtMax_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMax.TextChanged
        ' Every edit to either distance re-evaluates Finish on the current page.
        Call FinishEnable()
    End Sub

    Private Sub txtMin_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMin.TextChanged
        Call FinishEnable()
    End Sub


End Class
End Namespace
