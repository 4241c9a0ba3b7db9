' Runs a wizard that thins the points of a chosen point layer into a result shapefile, using a
' tolerance distance the user enters. The constructor fills the layer list. Picking a layer
' records the smaller side of that layer's extent in dx, lists its numeric fields and enables Next
' once an output path exists. The tolerance box is checked against dx/5, and that check decides
' whether Finish is enabled. On Finish the run stops if CheckInTOCAndOpen reports true for the
' chosen output; otherwise pFR.ET_ThinPointsRun does the work, the outcome is logged and shown in
' frmResults, and the wizard closes.
Imports ESRI.ArcGIS
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.Geoprocessing
Imports System
Imports System.Runtime.InteropServices
Imports etgw_100_92
Imports ESRI.ArcGIS.Editor

Namespace RaldeLia
Public Class ThinPointsWizard
    ''' <summary>
    ''' Set by SaveFileHelput when the output button is clicked; the Finish handler reads its
    ''' classReplace flag, location, base name and full name.
    ''' </summary>
    Private helFileName As IHELFileName

    ''' <summary>
    ''' Created once in the constructor and used only on Finish to run the thinning.
    ''' </summary>
    Dim pFR As WGTEGeneralFR

    ''' <summary>
    ''' F1 opens the same help topic as the wizard's Help button.
    ''' </summary>
    Private Sub WGTESimpleJoin_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Select Case e.KeyCode
            Case Keys.F1
                OpenHelpTopic(Me.Handle.ToInt32, hm_Help & loc_ThinPntHelp)
        End Select
    End Sub

    Sub New()


        Application.DoEvents()
        InitializeComponent()
        Dim AddedItem As Integer
        Dim lay As Collection = New Collection
        ' GetPointLayer may return Nothing or an empty collection; both cases show the same
        ' warning and close the form.
        lay = GetPointLayer("")
        If lay Is Nothing Then
            MsgBox(geenpntlays, MsgBoxStyle.OkOnly, warn)
            Me.Close()
            Exit Sub
        End If
        If lay.Count = 0 Then
            MsgBox(geenpntlays, MsgBoxStyle.OkOnly, warn)
            Me.Close()
            Exit Sub
        Else
            ' VB Collection indexing starts at 1, so the loop runs from 1 to Count.
            For AddedItem = 1 To lay.Count
                cmbLay.Items.Add(lay(AddedItem))
            Next AddedItem
        End If

        Me.pFR = New WGTEGeneralFRClass

        ' Both pages share one help text, which CheckAlphaNumInput puts back into labDescription
        ' after a warning is cleared.
        WizardPage1.HelpText = ThinPnt_FillDist
        WizardPage2.HelpText = WizardPage1.HelpText

    End Sub
#Region "Form something"
    Private Sub Wizard1_CancelClick() Handles Wizard1.CancelClick
        Dim message As String = tnuZeker
        ' The Yes/No flags are combined and cast back to MsgBoxStyle; only a Yes answer closes the
        ' wizard.
        Dim result As MsgBoxResult = MsgBox(message, CType(MsgBoxStyle.YesNo + _
                MsgBoxStyle.Question, MsgBoxStyle), sluitenOf)
        If result = MsgBoxResult.Yes Then
            Me.Close()
        End If
    End Sub

    Private Sub Wizard1_HelpClick() Handles Wizard1.HelpClick

        OpenHelpTopic(Me.Handle.ToInt32, hm_Help & loc_ThinPntHelp)

    End Sub


    Private Sub Wizard1_OnMoveNext(ByVal e As NorlaTro.WizardPage) Handles Wizard1.OnMoveNext
        ' Runs the tolerance check again for WizardPage2, so Finish reflects the current text even
        ' if the box was never edited.
        If e Is Me.WizardPage2 Then
            CheckAlphaNumInput()
        End If
    End Sub

#End Region

    Private Sub Wizard1_FinishClick() Handles Wizard1.FinishClick
        Dim app As IApplication
        app = rapp
        Dim mxDoc As IMxDocument
        mxDoc = app.Document
        Dim currentMap As IMap
        currentMap = mxDoc.FocusMap

        Dim caption As String
        caption = Me.Text

        Dim sLayerN As String
        sLayerN = Me.cmbLay.Text

        Dim resultPath As String
        resultPath = helFileName.fullName

        Dim uitvoer As String
        Dim rslt As Boolean
        Dim Dis As Double
        Dim errMsg As String
        Dim cmp As String


        'check if the result shapefile already exists
        If helFileName.classReplace Then
            Dim chk As Boolean
            ' If the check returns true, the run is refused and the output path is cleared, so the
            ' user must pick a new file.
            chk = CheckInTOCAndOpen(helFileName.locationPath, helFileName.baseName, helFileName.locationCategory)
            If chk Then
                Me.Wizard1.labDescription.Text = shptext & helFileName.fullName & shpTextEnd
                Me.Wizard1.labDescription.ForeColor = Drawing.Color.Red
                txtResult.Text = ""
                Exit Sub
            End If
        End If

        ' The values are read again here; the path actually used is the text box contents, not
        ' helFileName.fullName.
        caption = Me.Text
        sLayerN = Me.cmbLay.Text
        resultPath = txtResult.Text
        Dis = System.Convert.ToDouble(txtTolerance.Text)
        errMsg = String.Empty

        cmp = loc_ThinPointsResult
        uitvoer = "Result of Thin Duplicate Points"
        ETGWLog.WriteToLog(uitvoer, caption, True)
        uitvoer = ""

        ' errMsg is inspected afterwards; if it is still empty on failure, the generic errOccured
        ' text is shown instead.
        rslt = pFR.ET_ThinPointsRun(sLayerN, resultPath, Dis, uitvoer, currentMap, errMsg)

        ' notification of the end and handling the releases not needed anymore
        Dim form As New frmResults
        form.Text = caption
        If rslt = True Then
            form.lblResults.Text = finished

            uitvoer = "Result of Thin Duplicate Points"
            ETGWLog.WriteToLog(uitvoer, caption, True)
            uitvoer = " The result is saved as a shapefile."
            ETGWLog.WriteToLog(uitvoer, "", False)

        Else
            If errMsg = String.Empty Then
                form.lblResults.Text = errOccured
            Else
                form.lblResults.Text = errMsg
            End If

            uitvoer = ""
            ETGWLog.WriteToLog(uitvoer, caption, True)
            uitvoer = " The result is saved as a shapefile."
            ETGWLog.WriteToLog(uitvoer, "", False)
        End If

        ' Places the results dialog at the wizard's top-left corner.
        form.StartPosition = FormStartPosition.Manual
        form.Left = Me.Left
        form.Top = Me.Top

        Dim res As DialogResult = form.ShowDialog
        form.Dispose()

        ' The wizard is closed before the document and map COM references are released.
        Me.Close()

        ReleaseObjects(mxDoc)
        ReleaseObjects(currentMap)

    End Sub
#Region "Slect input"

    ''' <summary>
    ''' Smaller side of the selected layer's extent, in map units; it stays 0 until a layer with a
    ''' non-empty extent is picked.
    ''' </summary>
    Dim dx As Double
    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged

        Try
            With cmbLay
                Dim laynaam As IFeatureLayer
                laynaam = GetFeatureLayerA(.Text)
                Dim ifclass As IFeatureClass
                ifclass = laynaam.FeatureClass
                Dim DSet As IGeoDataset
                Dim tEnv As IEnvelope


                DSet = CType(ifclass, IGeoDataset)
                tEnv = DSet.Extent

                If Not tEnv Is Nothing Then
                    If Not tEnv.IsEmpty Then
                        ' Example: an extent 1000 wide and 400 high gives dx = 400, so tolerances
                        ' above 80 are rejected later.
                        If tEnv.Width > tEnv.Height Then dx = tEnv.Height Else dx = tEnv.Width
                        Me.cmdResultShape.Visible = True
                        Me.txtResult.Visible = True
                        Me.labS1.Visible = True
                        Call fillListBoxandCmbBox(Me.cmbLay.Text)
                        Call CheckResultShape()
                    Else
                        MsgBox(ENV_IsEmpty)
                    End If
                Else
                    MsgBox(ENV_IsEmpty)
                End If
            End With
        Catch ex As Exception
            ' Any failure while reading the layer or its fields leaves Next disabled and shows the
            ' exception text.
            Me.Wizard1.CurrentPage.NextEnabled = False
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, warn)
        End Try

    End Sub

    Private Sub cmdResultShape_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdResultShape.Click
        If cmbLay.SelectedIndex >= 0 Then
            ' A cancelled or failed save dialog clears the path, which makes CheckResultShape
            ' disable Next.
            If SaveFileHelput(sFilterShape, helFileName, Me) Then
                Me.txtResult.Text = helFileName.fullName
            Else : Me.txtResult.Text = String.Empty
            End If
            Call CheckResultShape()

        Else
            MsgBox(SelLay, MsgBoxStyle.OkOnly, "")
        End If
    End Sub

    ''' <summary>
    ''' Next is enabled only when a layer is selected and the result path text is not empty.
    ''' </summary>
    Private Sub CheckResultShape()
        Dim message As String
        message = String.Empty

        If Me.cmbLay.SelectedIndex < 0 Then
            Me.Wizard1.CurrentPage.NextEnabled = False
            Exit Sub
        End If


        If Me.txtResult.Text = String.Empty Then
            Me.Wizard1.CurrentPage.NextEnabled = False
            Exit Sub
        End If

        Me.Wizard1.CurrentPage.NextEnabled = True
    End Sub

    Private Sub KeyPressE_EventHandler(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtTolerance.KeyPress
        Dim tb As System.Windows.Forms.TextBox
        tb = CType(sender, System.Windows.Forms.TextBox)
        Dim keyAsciiChar As Char
        keyAsciiChar = e.KeyChar
        ' TBKeyPress decides whether the keystroke is swallowed; setting e.Handled to True drops
        ' the character from the box.
        e.Handled = TBKeyPress(tb, keyAsciiChar, False)
    End Sub

    Private Sub cmdRand_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTolerance.TextChanged
        CheckAlphaNumInput()
    End Sub

    ''' <summary>
    ''' Non-numeric text disables Finish. A positive value above dx/5 shows a red warning and
    ''' disables Finish. Any other number, including zero or a negative, restores the page help text
    ''' and enables Finish. With dx = 400, a value of 100 is blocked and 50 is accepted. If dx is
    ''' still 0, every positive value is blocked.
    ''' </summary>
    Private Sub CheckAlphaNumInput()
        If IsNumeric(Me.txtTolerance.Text) = True Then
            Dim width As Double
            width = CType(Me.txtTolerance.Text, Double)
            If width > 0 Then
                Dim minimumDist As Double
                minimumDist = dx / 5
                If width > minimumDist Then
                    Me.Wizard1.labDescription.Text = maxDist & " Meter, afraden minimaal deel weggegooid wordt."
                    Me.Wizard1.labDescription.ForeColor = Drawing.Color.Red
                    Wizard1.CurrentPage.FinishEnabled = False
                    Exit Sub
                End If
            End If
        Else
            Wizard1.CurrentPage.FinishEnabled = False
            Exit Sub
        End If

        Me.Wizard1.labDescription.Text = Wizard1.CurrentPage.HelpText
        Me.Wizard1.labDescription.ForeColor = Drawing.SystemColors.ControlText

        Wizard1.CurrentPage.FinishEnabled = True
    End Sub

    Private Sub fillListBoxandCmbBox(ByVal laynm As String)

        Dim ipfld As IField = Nothing
        ' These lookups sit outside the Try, so a failure here reaches the catch in
        ' cmbLay_SelectedIndexChanged.
        Dim csrpFeatureLayer As IFeatureLayer = GetFeatureLayerA(laynm)
        Dim currentFields As IFields = Nothing
        Dim FClass As IFeatureClass = csrpFeatureLayer.FeatureClass
        currentFields = FClass.Fields
        Try


            ' Cleared first, so switching layers replaces the field list instead of adding to it.
            Me.lstFields.Items.Clear()
            ' Load the numeric fields of the layer in the dropdown.
            Dim i As Integer

            For i = 0 To currentFields.FieldCount - 1
                ipfld = currentFields.Field(i)

                ' Only double, integer, single and small-integer fields are listed; errors inside
                ' the loop are swallowed by the empty Catch.
                If CType(ipfld.Type = esriFieldType.esriFieldTypeDouble _
                        Or ipfld.Type = esriFieldType.esriFieldTypeInteger _
                        Or ipfld.Type = esriFieldType.esriFieldTypeSingle _
                        Or ipfld.Type = esriFieldType.esriFieldTypeSmallInteger, Boolean) Then
                    Dim newIndex As Integer = Me.lstFields.Items.Add(ipfld.Name)
                End If
            Next i


        Catch

        Finally

        End Try
    End Sub

#End Region

End Class
End Namespace
