' Runs a two-page wizard that turns a point layer into lines using a direction field and a
' distance field from each point. The constructor fills the layer list from
' getFileFromDir(".mxd"). Picking a layer fills the two field lists with numeric fields, and the
' output button sets m_outputFile. ValidDirDist enables Next only when all four choices are made,
' and reaching WizardPage2 enables Finish. Finish turns the option buttons into direction and unit
' strings, runs ET_Points2LinesDirDistRun, shows the result in a modal M_Report and closes the
' wizard.
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI

Namespace RaldeLia
Public Class Points2LinesDirDistWizard

    ''' <summary>
    ''' Filled by sDialogSaveFileMXD in cmdResultShape_Click. Finish reads its fullName,
    ''' classReplace and location members, so Finish relies on an output having been chosen first.
    ''' </summary>
    Dim m_outputFile As IDEFeatureClass
    Dim m_inputFile As IDEFeatureClass
    ''' <summary>
    ''' Created in the constructor; its ET_Points2LinesDirDistRun does the actual line building in
    ''' Finish.
    ''' </summary>
    Dim m_resultID As etgw_100_92.WGTEGeneralFR

    Public Sub New()
        System.Windows.Forms.Application.DoEvents()

        InitializeComponent()

        Dim arrLay As New Collection
        arrLay = getFileFromDir(".mxd")

        ' A missing collection and an empty one get the same message, and the form closes before
        ' any further set-up runs.
        If arrLay Is Nothing Then
            MsgBox(M_Common.msgNoMXDInDirect, MsgBoxStyle.OkOnly, M_Common.msgNoMXDInDirectCaption)
            Me.Close()
            Exit Sub
        Else
            If arrLay.Count = 0 Then
                MsgBox(M_Common.msgNoMXDInDirect, MsgBoxStyle.OkOnly, M_Common.msgNoMXDInDirectCaption)
                Me.Close()
                Exit Sub
            Else
                Dim i As Integer
                ' VB Collection items are 1-based, so the loop runs from 1 to Count.
                For i = 1 To arrLay.Count
                    Me.cmbLay.Items.Add(arrLay.Item(i))
                Next
            End If
        End If

        m_resultID = New etgw_100_92.WGTEGeneralFR
        Me.WizardPage1.HelpText = RaldeLia.M_Common.msgHelpParam
        Me.WizardPage2.HelpText = Me.WizardPage1.HelpText

    End Sub

    ''' <summary>
    ''' F1 opens the help_ETGW.chm file in appPath with this_Help appended, the same target as the
    ''' wizard's Help button.
    ''' </summary>
    Private Sub _Point2LinesDirDist_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Dim KeyCode As Integer = eventArgs.KeyCode
        Select Case KeyCode
            Case System.Windows.Forms.Keys.F1
                'HELP
                HtmlHelp(Me.Handle.ToInt32, appPath & "\help_ETGW.chm" & this_Help)

        End Select
    End Sub

    Private Sub showHelp() Handles Wizard1.HelpClick
        HtmlHelp(Me.Handle.ToInt32, appPath & "\help_ETGW.chm" & this_Help)
    End Sub

    Private Sub Wizard1_CancelClick() Handles Wizard1.CancelClick

        ' Only a Yes answer closes the form; No leaves the wizard and all its choices as they
        ' were.
        Dim result As MsgBoxResult = MsgBox(M_Common.msgCancel, MsgBoxStyle.YesNo Or MsgBoxStyle.Question, M_Common.msgCancelCaption)
        Select Case result
            Case MsgBoxResult.Yes
                Me.Close()
            Case MsgBoxResult.No
                'Don't do anything
        End Select

    End Sub

    ''' <summary>
    ''' Finish becomes available only once the user moves onto WizardPage2. ValidFinish does no
    ''' checks, because page 1 already gated Next.
    ''' </summary>
    Private Sub Wizard1_OnMoveNext(ByVal nextPage As NorlaTro.WizardPage) Handles Wizard1.OnMoveNext
        If nextPage Is Me.WizardPage2 Then
            Call ValidFinish()
        End If
    End Sub

    Private Sub Wizard1_FinishClick() Handles Wizard1.FinishClick

        Dim fatto As Boolean

        Dim pMxDoc As IMxDocument
        Dim pMap As IMap

        pMxDoc = m_application.Document
        pMap = pMxDoc.FocusMap

        Dim strLay As String
        strLay = cmbLay.Text

        Dim dirUnits As String
        Dim outtype As String
        Dim directype As String
        Dim dirfld As String
        Dim distfld As String
        Dim tolerance As String

        Dim msg As String

        ' The form caption doubles as the operation name written to the log and shown as the
        ' report title.
        outtype = Me.Text
        Dim outFile As String = m_outputFile.fullName
        ' When the output is flagged for replacement, the target must already exist. Otherwise a
        ' red message is shown and Finish stops, leaving the wizard open for a new choice.
        If m_outputFile.classReplace = True Then
            If Not FeatureClassExists(m_outputFile.locationPath, _
                    m_outputFile.BaseName, _
                    m_outputFile.locationCategory) Then

                Me.Wizard1.labDescription.Text = "Output Lines " & _
                        m_outputFile.fullName & " doesn't exist! Cannot replace"

                Me.Wizard1.labDescription.ForeColor = Drawing.Color.Red
                Me.txtResult.Text = ""
                Exit Sub
            End If
        End If
        ' Each option maps to a quadrant code, for example opType1 gives "SSE". The Else branch
        ' covers opType3, and also the case where none is checked.
        If opType0.Checked Then
            directype = "NNE"
        ElseIf opType1.Checked Then
            directype = "SSE"
        ElseIf opType2.Checked Then
            directype = "SSW"
        Else
            directype = "NNW"
        End If

        ' opUnit3 gives "degrees", and anything not matched earlier, including opUnit4, falls
        ' through to "DMS".
        If opUnit0.Checked Then
            dirUnits = "radians"
        ElseIf opUnit1.Checked Then
            dirUnits = "gons"
        ElseIf opUnit2.Checked Then
            dirUnits = "mils"
        ElseIf opUnit3.Checked Then
            dirUnits = "degrees"
        Else
            dirUnits = "DMS"
        End If

        dirfld = cmbDir.Text
        distfld = cmbDist.Text

        ' tolerance starts empty. In the failure branch below, its text replaces the generic error
        ' status only if it is no longer empty after the run.
        tolerance = String.Empty


        msg = "ET.T_GW_000281"
        ETGWLog.WriteToLog("ET.T_GW_000254", outtype, True)
        fatto = m_resultID.ET_Points2LinesDirDistRun(strLay, _
                                        outFile, _
                                        distfld, dirfld, _
                                        directype, dirUnits, _
                                        pMap, _
                                        tolerance)


        ' Progress Dialog
        Dim pFRep As New M_Report
        ' The report opens modally at the wizard's top-left corner, so the wizard closes only
        ' after the report is dismissed.
        With pFRep
            .Text = outtype
            If fatto Then
                .labStatus.Text = "Done!"

                ETGWLog.WriteToLog("ET.T_GW_000255", outtype, True)
                ETGWLog.WriteToLog("See error", "", False)

            Else
                If tolerance = String.Empty Then
                    .labStatus.Text = "Error! see log."
                Else
                    .labStatus.Text = tolerance
                End If

                ETGWLog.WriteToLog("ET.T_GW_000257", outtype, True)
                ETGWLog.WriteToLog("See error", "", False)

            End If
            .StartPosition = FormStartPosition.Manual
            .Left = Me.Left
            .Top = Me.Top
            Dim dlgResult As DialogResult = pFRep.ShowDialog()
        End With
        pFRep.Dispose()

        Me.Close()

        ' The document and map references are released through DisposeInterface once the form has
        ' closed.
        Dim obj As Object
        obj = pMxDoc
        M_Utility.DisposeInterface(obj)
        obj = pMap
        M_Utility.DisposeInterface(obj)

    End Sub

    ''' <summary>
    ''' Looks up the chosen layer in the map document, refills both field lists, shows the output
    ''' and field controls and re-runs the Next check.
    ''' </summary>
    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged

        Dim pFLay As IFeatureLayer
        Dim pFclass As IFeatureClass
        Dim pGeoDataset As IGeoDataset
        Dim pSpRef As ISpatialReference2

        pFLay = M_Functions.pFeatLayerFromFileMXD(Me.cmbLay.Text)
        pFclass = pFLay.FeatureClass
        pGeoDataset = pFclass
        pSpRef = pGeoDataset.SpatialReference

        ' Both field lists are cleared and refilled, so earlier field choices are lost and Next
        ' stays disabled until new fields are picked.
        sDescribeDataset(Me.cmbLay.Text)

        Me.labS1.Visible = True
        Me.txtResult.Visible = True

        Me.cmdResultShape.Visible = True
        Me.labS2.Visible = True
        Me.labS3.Visible = True
        Me.cmbDir.Visible = True
        Me.cmbDist.Visible = True

        Call ValidDirDist()

    End Sub

    Private Sub cmdResultShape_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdResultShape.Click

        ' An input layer must be chosen before an output can be set.
        If Me.cmbLay.SelectedIndex < 0 Then
            MsgBox("Selcet the input layer", MsgBoxStyle.OkOnly, "Input Layer ?")
            Exit Sub
        End If

        ' A cancelled or failed save dialog empties txtResult, which makes ValidDirDist disable
        ' Next.
        If sDialogSaveFileMXD("point2lines_dirdist", _
                m_outputFile, Me) Then
            txtResult.Text = m_outputFile.fullName
        Else
            txtResult.Text = String.Empty
        End If

        Call ValidDirDist()

    End Sub

    ''' <summary>
    ''' Checks the layer, the output path, the direction field and the distance field in that order.
    ''' The first missing one disables Next on the current page, and only when all four pass is Next
    ''' enabled.
    ''' </summary>
    Private Sub ValidDirDist()
        Dim check1 As Integer = cmbLay.SelectedIndex
        If check1 < 0 Then
            Me.Wizard1.CurrentPage.NextEnabled = False
            Exit Sub
        End If

        Dim check2 As String = txtResult.Text
        If check2 = String.Empty Then
            Me.Wizard1.CurrentPage.NextEnabled = False
            Exit Sub
        End If

        Dim check3 As Integer = cmbDir.SelectedIndex
        If check3 < 0 Then
            Me.Wizard1.CurrentPage.NextEnabled = False
            Exit Sub
        End If

        Dim check4 As Integer = cmbDist.SelectedIndex
        If check4 < 0 Then
            Me.Wizard1.CurrentPage.NextEnabled = False
            Exit Sub
        End If

        Me.Wizard1.CurrentPage.NextEnabled = True

    End Sub

    Private Sub ValidFinish()
        Me.Wizard1.CurrentPage.FinishEnabled = True
    End Sub

    ''' <summary>
    ''' Each direction option copies its Tag text into labDirType as a description of the chosen
    ''' quadrant.
    ''' </summary>
    Private Sub optYield_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles opType0.Click
        Me.labDirType.Text = Me.opType0.Tag.ToString
    End Sub

    Private Sub optAbsolute_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles opType1.Click
        Me.labDirType.Text = Me.opType1.Tag.ToString
    End Sub

    Private Sub optApp_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles opType2.Click
        Me.labDirType.Text = Me.opType2.Tag.ToString
    End Sub

    Private Sub optR50_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles opType3.Click
        Me.labDirType.Text = Me.opType3.Tag.ToString
    End Sub

    ''' <summary>
    ''' Setting e.Handled to the OnlyDouble result drops the keystroke from the TextBox whenever
    ''' that result is True.
    ''' </summary>
    Private Sub Point2Lines_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        e.Handled = OnlyDouble(CType(sender, System.Windows.Forms.TextBox), e.KeyChar)
    End Sub

    Private Sub sDescribeDataset(ByVal layerName As String)

        Dim pFLay As IFeatureLayer
        Dim pFields As IFields
        Dim pField As IField
        Dim iField As Integer

        pFLay = M_Functions.pFeatLayerFromFileMXD(layerName)


        Dim pFClass As IFeatureClass

        pFClass = pFLay.FeatureClass

        pFields = pFClass.Fields

        Me.cmbDir.Items.Clear()
        Me.cmbDist.Items.Clear()

        For iField = 0 To pFields.FieldCount - 1
            pField = pFields.Field(iField)

            ' Only types ordered before esriFieldTypeString in esriFieldType, namely SmallInteger,
            ' Integer, Single and Double, pass this check. A text or date field is never offered,
            ' and both lists receive the same names.
            If pField.Type < esriFieldType.esriFieldTypeString Then
                Me.cmbDir.Items.Add(pField.Name)
                Me.cmbDist.Items.Add(pField.Name)
            End If

        Next
    End Sub

    ''' <summary>
    ''' Changing either field choice re-runs the same four checks that gate Next.
    ''' </summary>
    Private Sub cmbDir_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbDir.SelectedIndexChanged
        ValidDirDist()
    End Sub

    Private Sub cmbDist_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbDist.SelectedIndexChanged
        ValidDirDist()
    End Sub

End Class
End Namespace
