' This form is a two-page wizard. It picks a TIN layer from the focus map and an output name, sets
' options through five check boxes and two number boxes, and passes everything to
' WGEFrom.ET_AnalyseTINRun. The constructor fills the layer list, or closes the form when the map
' has none. Changing the layer or the output name runs checkTxtResult, which controls Next.
' Changing a check box or a number box runs setFinishEnabled, which controls Finish.
' nameLayerResultShape is set by the output dialog and read again when Finish is clicked, where
' the run's outcome is shown in a VectorR dialog before the wizard closes.
Option Strict Off
Option Explicit On

Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Editor


Imports System
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports VB = Microsoft.VisualBasic
Imports Microsoft.Win32


Namespace RaldeLia
Partial Public Class AnalizeTINWizard
    Inherits System.Windows.Forms.Form
    ' Variables for Layers.
    Private nameLayerResultShape, nameLayerResultFields As LayerNameInfo

    'Created classes from framework
    Private WGEFrom As etgw_100_92.WGTEGeneralFR

    ''' <summary>
    ''' If findLayersInMap returns Nothing or an empty collection, a message is shown, Close is
    ''' called and the constructor returns early, so WGEFrom and the help texts are never set.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        System.Windows.Forms.Application.DoEvents()
        InitializeComponent()
        Dim itemCounterList As Integer


        Dim cLayers As Collection
        cLayers = New Collection

        ' This replaces the empty collection created just above, so the Nothing test below still
        ' matters.
        cLayers = findLayersInMap(nameTinLayerType)
        If (cLayers Is Nothing) Then
            Dim answerNoLayer As MsgBoxResult = MsgBox((nameMsgNoTINLayer), MsgBoxStyle.OkOnly, nameTagThereIsNot)
            Me.Close()
            Exit Sub
        ElseIf cLayers.Count = 0 Then
            Dim answerNoLayer As MsgBoxResult = MsgBox((nameMsgNoTINLayer), MsgBoxStyle.OkOnly, nameTagThereIsNot)
            Me.Close()
            Exit Sub
        End If

        ' VB Collection items are 1-based, so the loop runs from 1 to Count. Each item is added to
        ' cmbLay in the order findLayersInMap returned it.
        For itemCounterList = 1 To cLayers.Count
            Dim itemIndex As Integer = cmbLay.Items.Add(cLayers.Item(itemCounterList))
        Next itemCounterList


        ' One instance is created per form and used only in Wizard1_FinishClick.
        WGEFrom = New etgw_100_92.WGTEGeneralFRClass

        ' Both pages show the same help text.
        WizardPage1.HelpText = translate(59224)
        WizardPage2.HelpText = WizardPage1.HelpText

    End Sub

    Private Sub AnalizeTINWizard_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Dim KeyCode As System.Windows.Forms.Keys = eventArgs.KeyCode
        Select Case KeyCode
            Case System.Windows.Forms.Keys.F1
                ' F1 opens the same help topic (suffix "179") as the wizard's Help button.
                Call ShowWizardHelp(Me.Handle.ToInt32, nameTagMenuWizardHelp & "179")
        End Select
    End Sub

    Private Sub Form_Help() Handles Wizard1.HelpClick
        Call ShowWizardHelp(Me.Handle.ToInt32, nameTagMenuWizardHelp & "179")
    End Sub

    Private Sub Wizard1_CancelClick() Handles Wizard1.CancelClick
        ' Only a Yes answer closes the form. No leaves the wizard and all its entries unchanged.
        Dim answerBoxCancel As MsgBoxResult = MsgBox((translate(58263)), MsgBoxStyle.YesNo Or MsgBoxStyle.Question, (translate(58277)))
        Select Case answerBoxCancel
            Case MsgBoxResult.Yes
                Me.Close()
        End Select
    End Sub

    Private Sub Wizard1_OnMoveNext(ByVal page As NorlaTro.WizardPage) Handles Wizard1.OnMoveNext
        ' setFinishEnabled only writes to the page that is current when it runs, so the Finish
        ' state is worked out again on this move.
        If page Is WizardPage2 Then
            setFinishEnabled()
        End If
    End Sub

    Private Sub Wizard1_FinishClick() Handles Wizard1.FinishClick
        Dim outVal As Boolean
        Dim Pchk1, Pchk2, Pchk3, Pchk4, Pchk5 As Boolean
        Dim Pvalue, Pvalue2 As Double
        Dim docMxd As IMxDocument
        Dim actMap As IMap
        Dim Resp As String
        Dim pApp As IApplication
        Dim additionParam As String
        Dim temp_nameTinLayer As String

        pApp = arcMapApplication

        docMxd = pApp.Document
        actMap = docMxd.FocusMap

        Dim ModuleName As String

        ModuleName = Me.Text


        temp_nameTinLayer = Me.cmbLay.Text

        ' The run is blocked only when replacement is flagged and the name already exists, that
        ' is, when NOTexists_FileNameInDirectory returns False. Clearing txtResult makes the user
        ' choose a name again.
        If nameLayerResultShape.classReplace = True AndAlso _
            NOTexists_FileNameInDirectory(nameLayerResultShape.locationPath, _
                        nameLayerResultShape.baseName, _
                        nameLayerResultShape.locationCategory) = False Then
            Wizard1.labDescription.Text = ("Layer ") & nameLayerResultShape.fullName & (" is already included in this directory; select another name")
            Wizard1.labDescription.ForeColor = System.Drawing.Color.Red
            txtResult.Text = ""
            Exit Sub
        Else

            ' With Option Strict Off, CheckState turns into a Boolean. Unchecked (0) gives False,
            ' while Checked (1) and Indeterminate (2) both give True.
            Pchk5 = chkSlope.CheckState
            Pchk3 = chkHill.CheckState
            Pchk2 = chkAspect.CheckState
            Pchk1 = chkArea.CheckState
            Pchk4 = chkElevation.CheckState

            ' Both boxes are parsed when they hold a number, even when hillshade is unchecked, and
            ' they keep their designer defaults of 315 and 1 unless edited.
            If IsNumeric(txtAzimuth.Text) Then Pvalue2 = CDbl(txtAzimuth.Text)
            If IsNumeric(txtAltitude.Text) Then Pvalue = CDbl(txtAltitude.Text)

            ' additionParam is read after the run. Any non-empty text left in it replaces the
            ' generic failure line in the result list.
            additionParam = String.Empty

            Resp = "0"
            MsgValue(translate(49939), ModuleName, True)

            ' The arguments run in this order: slope, hill, aspect and area flags, then azimuth
            ' and altitude, then the elevation flag. This is not the order in which the flags are
            ' read above, so keep positions matched when editing.
            outVal = WGEFrom.ET_AnalyseTINRun(temp_nameTinLayer, nameLayerResultShape.fullName, Resp, Pchk5, Pchk3, Pchk2, Pchk1, Pvalue2, Pvalue, Pchk4, actMap, additionParam)


            Dim VecR As New VectorR
            VecR.Text = ModuleName

            ' A True result adds a fixed success line. A False result adds additionParam if it is
            ' set, or else a generic line.
            If outVal Then


                VecR.olb.Items.Add("Process finalized successfully .")
            Else
                If additionParam <> String.Empty Then
                    VecR.olb.Items.Add(additionParam)
                Else
                    VecR.olb.Items.Add("It has not been possible to finish the process ...")
                End If

                MsgValue("Details", ModuleName, True)
            End If

            ' The result dialog opens at the wizard's own top-left corner instead of being placed
            ' by the system.
            VecR.StartPosition = FormStartPosition.Manual
            VecR.Left = Me.Left
            VecR.Top = Me.Top

            ' ShowDialog blocks until the user closes the result list. The dialog is then disposed
            ' before the wizard closes.
            Dim ResDialg As DialogResult = VecR.ShowDialog()
            VecR.Dispose()

            Me.Close()
            ' Release memory.
            releaseObject(docMxd)
            ' The document and map references taken at the start of Finish are released after the
            ' form has closed.
            releaseObject(actMap)

        End If

    End Sub

    ''' <summary>
    ''' Choosing a layer shows the output name controls, looks up the layer by the combo text, and
    ''' then re-evaluates Next.
    ''' </summary>
    Private Sub cmbLay_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbLay.SelectedIndexChanged
        Dim layTin As IFeatureClass
        Dim layer As IFeatureLayer
        Dim geoDataset As IGeoDataset
        Dim spatialReference As ISpatialReference2
        ' Display name and expand Layer Result.
        labS1.Visible = True
        txtResult.Visible = True
        cmdResultShape.Visible = True
        ' Save the Input Layer Tin.
        layer = getLayerByName(cmbLay.Text)
        ' This line dereferences the value returned by getLayerByName for the combo text without
        ' testing it for Nothing.
        layTin = layer.FeatureClass
        geoDataset = layTin
        spatialReference = geoDataset.SpatialReference
        'Determine new layer name.
        checkTxtResult()
    End Sub

    Private Sub cmdResultShape_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdResultShape.Click
        'Verify if a layer is selected.
        If cmbLay.SelectedIndex < 0 Then
            ' Display warning message.
            Dim message_NoLayerSelected As MsgBoxResult = MsgBox((translate(58356)), MsgBoxStyle.OkOnly, (translate(214)))
            ' Exit this sub.
            Exit Sub
        End If
        ' Choose Result Output (Shapefile), if is selected, display a dialog form to save the new feature class.
        If getNameAndPathFromDialog((translate(58460)), nameLayerResultShape, Me) = True Then
            ' display a dialog form to save the new feature class.
            txtResult.Text = nameLayerResultShape.fullName
        Else
            ' A cancelled or failed dialog clears the name, so checkTxtResult then turns Next off.
            txtResult.Text = String.Empty
        End If

        checkTxtResult()
    End Sub

    ''' <summary>
    ''' Next is on only when a layer is selected and txtResult is not empty. For example, a selected
    ''' layer with a blank result name leaves Next off.
    ''' </summary>
    Private Sub checkTxtResult()
        Dim name As String = String.Empty

        If cmbLay.SelectedIndex < 0 Then
            Wizard1.CurrentPage.NextEnabled = False
            Exit Sub
        End If

        If txtResult.Text = String.Empty Then
            Wizard1.CurrentPage.NextEnabled = False
            Exit Sub
        End If

        Wizard1.CurrentPage.NextEnabled = True

    End Sub

    Private Sub txtAzimuth_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtAzimuth.KeyPress
        Dim keyChar As Char
        Dim senderBox As System.Windows.Forms.TextBox = eventSender
        keyChar = eventArgs.KeyChar
        ' Handled is set from tdbNumberDotKeyPress, so a key it rejects never reaches the text
        ' box.
        eventArgs.Handled = tdbNumberDotKeyPress(senderBox, keyChar, False)
    End Sub

    Private Sub txtAzimuth_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtAzimuth.TextChanged
        ' Editing the azimuth can change whether Finish is allowed while hillshade is checked.
        setFinishEnabled()
    End Sub

    Private Sub txtAltitude_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtAltitude.KeyPress
        Dim keyChar As Char
        Dim senderBox As System.Windows.Forms.TextBox = eventSender
        keyChar = eventArgs.KeyChar
        eventArgs.Handled = tdbNumberDotKeyPress(senderBox, keyChar, False)
    End Sub

    ''' <summary>
    ''' Finish needs a selected layer and at least one function. When hillshade is checked, both
    ''' azimuth and altitude must also be numbers. Any failed rule disables Finish on the current
    ''' page.
    ''' </summary>
    Private Sub setFinishEnabled()

        If cmbLay.SelectedIndex < 0 Then
            Wizard1.CurrentPage.FinishEnabled = False
            Exit Sub
        End If


        ' If all five boxes are unchecked, the Or gives False and Finish is disabled.
        If (chkElevation.Checked Or chkSlope.Checked Or chkAspect.Checked Or chkHill.Checked Or chkArea.Checked) = False Then
            Wizard1.CurrentPage.FinishEnabled = False
            Exit Sub
        End If

        If chkHill.Checked = True Then
            ' The plain Or tests both boxes. For example, azimuth "315" with an empty altitude
            ' still disables Finish.
            If Not IsNumeric(txtAzimuth.Text) Or Not IsNumeric(txtAltitude.Text) Then
                Wizard1.CurrentPage.FinishEnabled = False
                Exit Sub
            End If
        End If



        Wizard1.CurrentPage.FinishEnabled = True


    End Sub

    Private Sub chkHill_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkHill.CheckedChanged

        If chkHill.Checked = True Then
            ' The azimuth and altitude frame is visible only while hillshade is checked.
            ' Unchecking it hides the frame but keeps its values, which are still parsed at
            ' Finish.
            fraHill.Visible = True
        Else
            fraHill.Visible = False
        End If
        ' Checking hillshade adds the numeric test for both boxes, so Finish must be worked out
        ' again.
        setFinishEnabled()
    End Sub

    Private Sub chkElevation_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkElevation.CheckedChanged
        ' Each option box re-runs the same rule, since any single checked box is enough to allow
        ' Finish.
        setFinishEnabled()
    End Sub


    Private Sub chkSlope_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkSlope.CheckedChanged
        ' Unchecking slope may leave no option selected, which disables Finish.
        setFinishEnabled()
    End Sub


    Private Sub chkAspect_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkAspect.CheckedChanged
        ' Aspect takes part in the same any-checked test.
        setFinishEnabled()
    End Sub

    Private Sub chkArea_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkArea.CheckedChanged
        ' Area takes part in the same any-checked test.
        setFinishEnabled()
    End Sub

    Private Sub txtAltitude_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtAltitude.TextChanged
        ' Clearing the altitude while hillshade is checked disables Finish.
        setFinishEnabled()
    End Sub
End Class
End Namespace
