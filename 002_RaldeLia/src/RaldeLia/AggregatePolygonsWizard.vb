' A wizard form that lets the user pick a polygon feature layer from the current map, choose an
' output feature class, and enter a tolerance and an optional maximum area, then runs a polygon
' aggregation through a WGTEGeneralFR object and reports the outcome. The constructor fills the
' layer combo. The choice of layer and output enables Next through canFinishStep1. Edits to the
' tolerance enable Finish through canFinishStep2. Finish reads mySearchResultLayer, which only
' cmdResultShape_Click fills, logs the start and end of the command, and shows a modal reporter
' before closing.
Namespace RaldeLia
Public Class AggregatePolygonsWizard

    ''' <summary>
    ''' Stays Nothing until SelectOutputFeatureClass fills it in cmdResultShape_Click; Finish relies
    ''' on it for the output name and the geodatabase check.
    ''' </summary>
    Private mySearchResultLayer As ET.AppFRMW.FRMWOutputLayer
    Private mySearchSourceLayer As ET.AppFRMW.FRMWOutputLayer
    ''' <summary>
    ''' Created in the constructor only after at least one polygon layer was found.
    ''' </summary>
    Private myWGTEGeneralFR As etgw_100_92.WGTEGeneralFR

#Region "Sub-Search aid procedures"

    Public Sub New()

        Application.DoEvents()
        InitializeComponent()

        Dim sAppRoot As String
        Dim collLayers As Collection
        Dim iCol, i As Integer

        '   Load available layers collection

        collLayers = New Collection
        sAppRoot = ET.FixedStrings.FRMWRK_POLY_FEAT_LAYERS
        collLayers = ET.General.GetPolyFeatLayers(sAppRoot)

        ' A missing collection and an empty one give the same message and close the form; Exit Sub
        ' also skips creating myWGTEGeneralFR.
        If collLayers Is Nothing Then
            MsgBox(ET.FixedStrings.MSG0024, MsgBoxStyle.OkOnly, ET.FixedStrings.TXT0543)   'no polygon feature layer in the map
            Me.Close()
            Exit Sub
        End If

        If collLayers.Count = 0 Then
            MsgBox(ET.FixedStrings.MSG0024, MsgBoxStyle.OkOnly, ET.FixedStrings.TXT0543)   'no polygon feature layer in the map
            Me.Close()
            Exit Sub
        End If

        '   Add combo items

        For i = 1 To collLayers.Count
            ' Collection indexes start at 1, so the loop runs from 1 to Count.
            iCol = Me.cmbLay.Items.Add(collLayers(i))
        Next i

        myWGTEGeneralFR = New etgw_100_92.WGTEGeneralFRClass

        ' Both pages share one help text.
        WizardPage1.HelpText = "Help"
        WizardPage2.HelpText = WizardPage1.HelpText

    End Sub

#End Region



#Region "GUI events management"

    ''' <summary>
    ''' The Help button and the F1 key open the same help file, passing the window handle as a
    ''' 32-bit integer.
    ''' </summary>
    Private Sub frmLinearWizard_HelpClick() Handles Wizard1.HelpClick
        Dim st As String = ET.FixedStrings.HELPFILE
        Call ET.AppFRMW.FRMWStartAssistant(Me.Handle.ToInt32, st)

    End Sub

    ''' <summary>
    ''' Catches KeyDown on the form; only F1 does anything.
    ''' </summary>
    Private Sub Help_Click(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode
            Case Keys.F1
                Dim st As String = ET.FixedStrings.HELPFILE
                Call ET.AppFRMW.FRMWStartAssistant(Me.Handle.ToInt32, st)
        End Select
    End Sub

    Private Sub Wizard1_CancelClick() Handles Wizard1.CancelClick
        Dim answer As MsgBoxResult

        answer = MsgBox(ET.FixedStrings.MSG0026, MsgBoxStyle.Question Or MsgBoxStyle.YesNo, ET.FixedStrings.TXT0048)                 'exits wizard ?
        ' Any answer other than Yes leaves the wizard open.
        If answer = MsgBoxResult.Yes Then
            Me.Close()
        End If

    End Sub

    Private Sub Wizard1_OnMoveNext(ByVal PageWhoseTurnsItIs As NorlaTro.WizardPage) Handles Wizard1.OnMoveNext

        ' Finish availability is recomputed when the event reports WizardPage2, since
        ' canFinishStep2 sets the flag on the current page.
        If PageWhoseTurnsItIs Is Me.WizardPage2 Then                                                                       '...to do with second page
            Call canFinishStep2()

        End If

    End Sub

    Private Sub Wizard1_FinishClick() Handles Wizard1.FinishClick

        Dim pMxDoc As ESRI.ArcGIS.ArcMapUI.IMxDocument
        Dim pMap As ESRI.ArcGIS.Carto.IMap
        Dim myAppROOT As ESRI.ArcGIS.Framework.IApplication
        Dim wizardTitle As String

        Dim myResult As Boolean
        Dim myTmpLayer As String
        Dim myOutLayer As String

        Dim myTol As Double
        Dim myMaxArea As Double
        Dim myBuildStats As String
        Dim myAlias As String
        Dim FRMWKReport As ET.frmReporter

        myAppROOT = ET.AppFRMW.GetMapApplication()
        pMxDoc = myAppROOT.Document

        '------------------ retrieve the MAP from the current application
        pMap = pMxDoc.FocusMap
        '------------------end of retrieve

        wizardTitle = Me.Text                     '   Get the Wizard title

        myTmpLayer = cmbLay.Text

        ' Set only after an output was chosen; page 1 enables Next only when txtResult is not
        ' empty.
        myOutLayer = mySearchResultLayer.fullName             '   Get the output layer

        '   Check result layer
        If mySearchResultLayer.classReplace Then                                                    '   Is the output within a folder?
            ' When classReplace is set, the output must lie in the framework geodatabase. If it
            ' doesn't, a red error is shown, the result text is cleared and the run is skipped,
            ' while the wizard stays open.
            If ET.AppFRMW.IsInFRMWKGeodatabase(mySearchResultLayer.locationPath,
                                               mySearchResultLayer.baseName,
                                               mySearchResultLayer.locationCategory) = False Then
                Wizard1.labDescription.Text = ET.FixedStrings.MSG0015 &
                                             mySearchResultLayer.fullName &
                                             ET.FixedStrings.MSG0019      'output layer out of current geodatabase error
                Wizard1.labDescription.ForeColor = Drawing.Color.Red
                txtResult.Text = ""
                GoTo myExit_2
            End If
        End If
        '   end of result layer check

        myTol = CType(txtTolerance.Text, Double)
        ' The tolerance was already checked by canFinishStep2 before Finish could be enabled. An
        ' empty area defaults to twice the tolerance squared; for example, a tolerance of 5 gives
        ' 5*5*2 = 50.
        If txtArea.Text = String.Empty Then
            myMaxArea = myTol * myTol * 2
        Else
            ' Text in the area box that isn't a number is selected for correction, and the run is
            ' skipped.
            If Not Double.TryParse(txtArea.Text, myMaxArea) Then
                txtArea.Focus()
                txtArea.SelectAll()
                GoTo myExit_2
            End If
        End If

        myAlias = String.Empty
        myBuildStats = ET.FixedStrings.ADD_FIELDS_STATS
        ' Opens the log entry; a closing separator and WriteLog_EndCommand (-1 on success, 0 on
        ' failure) end it below.
        ET.LogFile.WriteLog_Separator_Line(ET.FixedStrings.TXT0548_AggregatePolygons, wizardTitle)

        Wizard1.labDescription.Text = ET.FixedStrings.TXT0257      'Processing ...

        '------------ call the aggregation
        myResult = myWGTEGeneralFR.ET_AggregatePolygonsRun(myTmpLayer, myOutLayer, myTol, myBuildStats, pMap, myAlias, myMaxArea)
        '------------  end call

        FRMWKReport = New ET.frmReporter

        FRMWKReport.Text = wizardTitle

        If myResult Then                                            '   Report [iniziatizes]
            FRMWKReport.gdReporter.Text = ET.FixedStrings.OK         '...that it is all right
            ET.LogFile.WriteLog_Separator_Line(ET.FixedStrings.TXT0549, wizardTitle,
                                               True)     '...only positive report !!!
            ET.LogFile.WriteLog_EndCommand(-1)
        Else
            ' myAlias is handed to the run; after a failure, a non-empty value is shown in place
            ' of the generic error message.
            If myAlias = String.Empty Then
                FRMWKReport.gdReporter.Text = ET.FixedStrings.MSG0183         '...else
            Else
                FRMWKReport.gdReporter.Text = myAlias
            End If
            ET.LogFile.WriteLog_Separator_Line(ET.FixedStrings.MSG0183, wizardTitle,
                                               True)                   '...error + alias
            ET.LogFile.WriteLog_EndCommand(0)
        End If

        ' Places the reporter on the wizard's top-left corner.
        FRMWKReport.StartPosition = FormStartPosition.Manual
        FRMWKReport.Left = Me.Left
        FRMWKReport.Top = Me.Top

        Dim ResultDlg As DialogResult = FRMWKReport.ShowDialog()
        ' The reporter is modal, so it is disposed only after the user closes it, and then the
        ' wizard closes.
        FRMWKReport.Dispose()

        Me.Close()

' Reached from both early exits and the normal flow, so the document and map COM references are
' released on every path after they are obtained.
myExit_2:
        ET.AppFRMW.FRMWRelComObject(pMxDoc)
        ET.AppFRMW.FRMWRelComObject(pMap)

    End Sub

    ''' <summary>
    ''' The output controls stay hidden until a layer is chosen; the units label then shows the
    ''' layer's linear units so the tolerance can be read in them.
    ''' </summary>
    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged

        labS1.Visible = True
        txtResult.Visible = True
        cmdResultShape.Visible = True

        Dim pFClass As ESRI.ArcGIS.Geodatabase.IFeatureClass
        Dim pFLayer As ESRI.ArcGIS.Carto.IFeatureLayer
        Dim pGeoDataset As ESRI.ArcGIS.Geodatabase.IGeoDataset
        Dim pSpRef As ESRI.ArcGIS.Geometry.ISpatialReference2

        ' The layer is looked up by the combo's display text.
        pFLayer = ET.General.GetFeatureLayer(cmbLay.Text)
        pFClass = pFLayer.FeatureClass
        pGeoDataset = CType(pFClass, ESRI.ArcGIS.Geodatabase.IGeoDataset)
        pSpRef = CType(pGeoDataset.SpatialReference, ESRI.ArcGIS.Geometry.ISpatialReference2)

        labUnits.Text = ET.AppFRMW.GetLinearUnitsName(pSpRef)          '   Show the units of the layer

        Call canFinishStep1()

    End Sub

    Private Sub cmdResultShape_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdResultShape.Click

        ' An output can only be picked after an input layer.
        If cmbLay.SelectedIndex < 0 Then
            MsgBox(ET.FixedStrings.MSG_SELECT_INPUT_LAYER, MsgBoxStyle.OkOnly, ET.FixedStrings.TXT_WIZARD_TITLE)   'no input layer selected
            Exit Sub
        End If

        ' If the selection doesn't succeed, the result text is cleared, which makes canFinishStep1
        ' disable Next.
        If ET.AppFRMW.SelectOutputFeatureClass(ET.FixedStrings.TXT_SAVE_OUTPUT_AS, mySearchResultLayer, Me) Then
            txtResult.Text = mySearchResultLayer.fullName
        Else
            txtResult.Text = String.Empty
        End If

        Call canFinishStep1()

    End Sub

    ''' <summary>
    ''' Next is enabled only when both an input layer and an output name are set.
    ''' </summary>
    Private Sub canFinishStep1()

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

    Private Sub txtTolerance_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtTolerance.KeyPress
        Dim KeyAscii As Char
        Dim txtBox As TextBox = CType(sender, TextBox)

        KeyAscii = e.KeyChar
        ' CheckNumericKey's result goes to Handled; True stops the key from reaching the box.
        e.Handled = ET.AppFRMW.CheckNumericKey(txtBox, KeyAscii, False)
    End Sub

    ''' <summary>
    ''' Finish is enabled only with a selected layer and a tolerance that parses to a non-zero
    ''' number; for example, "0" or "0.0" disables it, while "2.5" enables it.
    ''' </summary>
    Private Sub canFinishStep2()

        If cmbLay.SelectedIndex < 0 Then
            Wizard1.CurrentPage.FinishEnabled = False
            Exit Sub
        End If

        If txtTolerance.Text = String.Empty Then
            Wizard1.CurrentPage.FinishEnabled = False
            Exit Sub
        End If

        Dim tolValue As Double
        If Not Double.TryParse(txtTolerance.Text, tolValue) OrElse tolValue = 0 Then
            Wizard1.CurrentPage.FinishEnabled = False
            Exit Sub
        End If

        Wizard1.CurrentPage.FinishEnabled = True

    End Sub

    Private Sub txtTolerance_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTolerance.TextChanged
        ' Re-checks on every edit, so Finish follows the tolerance text as it changes.
        Call canFinishStep2()
    End Sub

    ''' <summary>
    ''' Same key filter as the tolerance box; the area value itself is checked only when Finish is
    ''' clicked.
    ''' </summary>
    Private Sub txtArea_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtArea.KeyPress
        Dim KeyAscii As Char
        Dim txtBox As TextBox = CType(sender, TextBox)

        KeyAscii = e.KeyChar
        e.Handled = ET.AppFRMW.CheckNumericKey(txtBox, KeyAscii, False)
    End Sub


#End Region
End Class
End Namespace
