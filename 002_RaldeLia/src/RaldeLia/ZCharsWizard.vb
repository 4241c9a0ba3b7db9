' A wizard form that runs a Z characteristics analysis on a point layer of the current ArcMap map.
' The constructor fills cmbLay with the map's point layers. Each input change calls etat_form,
' which turns the Finish button on or off. cmdResultShape_Click fills FCOutput with the chosen
' output class, and wz1Fin reads it, passes everything to ET_GetZCharacteristicsRun from the ETGW
' library, and shows the outcome in a modal frmResult dialog. etgwFR is created only after the
' layer check passes, so the form closes with etgwFR still Nothing when the map has no point
' layers.
Option Explicit On

Imports System.Windows.Forms
Imports ESRI.ArcGIS.Framework
Imports System.IO
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ETGW = etgw_100_92



Namespace RaldeLia
Public Class ZCharsWizard
    ''' <summary>
    ''' Holds the output feature class picked in cmdResultShape_Click; wz1Fin reads fullName,
    ''' classReplace and the location fields from it.
    ''' </summary>
    Dim FCOutput As RaldeLia.WGTEGeneralFR.inputDataset
    Dim etgwFR As ETGW.WGTEGeneralFR
    '
    '
    '
    Public Sub New()
        MyBase.New()
        '
        ' Cette méthode est requise pour Windows Form Designer.
        '
        System.Windows.Forms.Application.DoEvents()

        InitializeComponent()


        ' contrôle de la présence de points dans arcmap
        Dim colDQLay As Collection = New Collection
        ' The list may come back as Nothing or empty, and both cases show the same error and close
        ' the form before anything else is set up.
        colDQLay = TorvaRiaWolf.cMapLay.cbolistOfFC(TorvaRiaWolf.WolfConst.constPoint)
        If colDQLay Is Nothing Then
            MsgBox(WolfConst.msgWOLFZCharsWizErr1, , WolfConst.msgWOLFZCharsWizErrTitle)
            Me.Close()
            Exit Sub
        Else

            If colDQLay.Count = 0 Then
                MsgBox(WolfConst.msgWOLFZCharsWizErr1, , WolfConst.msgWOLFZCharsWizErrTitle)
                Me.Close()
                Exit Sub
            Else
                Dim j As Integer
                ' VB Collection items are 1-based, so the loop runs from 1 to Count.
                For j = 1 To colDQLay.Count
                    cmbLay.Items.Add(colDQLay.Item(j))
                Next

            End If

        End If

        etgwFR = New ETGW.WGTEGeneralFRClass

        WizardPage1.HelpText = WolfConst.WGTEZCharsWizHelpText

    End Sub

    ''' <summary>
    ''' F1 opens the same compiled help file as the wizard's Help button, built from three
    ''' concatenated path constants.
    ''' </summary>
    Private Sub KeyDownEventHandler(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode
            Case Keys.F1
                'HTML Help (chm) 
                TorvaRiaWolf.WolfHelp.showHelpFile(Me.Handle.ToInt32, WolfConst.wolfPathHelp1 & WolfConst.WGTEPrefixPath & WolfConst.WGTEZCharsWizHelpFile)
        End Select
    End Sub

    Private Sub wz1Help() Handles Wizard1.HelpClick
        TorvaRiaWolf.WolfHelp.showHelpFile(Me.Handle.ToInt32, WolfConst.wolfPathHelp1 & WolfConst.WGTEPrefixPath & WolfConst.WGTEZCharsWizHelpFile)
    End Sub

    Private Sub wz1Cancel() Handles Wizard1.CancelClick
        Dim RetVal As MsgBoxResult
        ' Only a Yes answer closes the wizard; No leaves it open with all inputs kept.
        RetVal = MsgBox(WolfConst.msgWOLFCancelWiz1, MsgBoxStyle.Question + MsgBoxStyle.YesNo, WolfConst.msgWOLFCancelWiz2)
        Select Case RetVal
            Case MsgBoxResult.Yes
                Me.Close()
            Case MsgBoxResult.No

        End Select
    End Sub

    Private Sub moveNext(ByVal Page As NorlaTro.WizardPage) Handles Wizard1.OnMoveNext

    End Sub

    Private Sub wz1Fin() Handles Wizard1.FinishClick
        Dim suc As Boolean
        Dim SnapTol As Double
        Dim OutFCName As String
        Dim DSout As TorvaRiaWolf.frmResult
        Dim NbLine, NbCol As Integer
        ' The map comes from the host application's active document, and both COM references are
        ' released at the end of this handler.
        Dim thisApplication As ESRI.ArcGIS.Framework.IApplication = TorvaRiaWolf.cTorvaRiaWolf.currentAppli
        Dim thisDocument As ESRI.ArcGIS.ArcMapUI.IMxDocument
        thisDocument = thisApplication.Document

        Dim my_map As ESRI.ArcGIS.Carto.IMap
        my_map = thisDocument.FocusMap

        Dim OriginFCName As String = Me.Text
        ' The combo's text replaces the form caption set on the line above, so the layer name
        ' passed to the analysis is the selected item's text.
        OriginFCName = cmbLay.Text

        ' NbLine is read from txtAng and NbCol from txtLin, in that order, as the fourth and fifth
        ' arguments of the run call.
        NbLine = CInt(txtAng.Text)
        NbCol = CInt(txtLin.Text)
        ' etat_form already requires a numeric value before Finish is enabled; the fixed fallback
        ' only applies if that check was bypassed.
        If IsNumeric(txtNodata.Text) Then
            SnapTol = CDbl(txtNodata.Text)
        Else
            SnapTol = 99999999
        End If

        Dim OnSameLay As Boolean = opSame.Checked

        Dim name As String = FCOutput.fullName
        ' When the output class would replace an existing one, the location is first checked with
        ' IsGdbFileSource; on failure the description turns red, txtResult is cleared and the run
        ' is not started.
        If FCOutput.classReplace Then
            If Not TorvaRiaWolf.clsFile.IsGdbFileSource(FCOutput.locationPath, FCOutput.baseName, FCOutput.locationCategory) Then
                Wizard1.labDescription.Text = "Error : Wrong location input, " & vbCrLf & _
                "The input must be a file Geodatabase,the Feature " & vbCrLf & _
                "Dataset name must be at the end of the path and the " & vbCrLf & _
                "Feature Class name = " & FCOutput.fullName & " already used !"
                Wizard1.labDescription.ForeColor = Color.Red


                txtResult.Text = ""
                Exit Sub
            End If

        End If
        

        Dim messageLogs As String = String.Empty
        OutFCName = WolfConst.WGTEOutZChar
        ' The Boolean result alone picks the message shown below; the output name and map are
        ' passed as they stand.
        suc = etgwFR.ET_GetZCharacteristicsRun(OriginFCName, OnSameLay, name, NbLine, NbCol, SnapTol, my_map)

        DSout = New TorvaRiaWolf.frmResult
        DSout.Text = OutFCName

        ' Both branches write the same DQ report line with True, and only the second report line
        ' differs between success and failure.
        If suc Then

            DSout.txtMessage.Text = "Analysis successfull"
            TorvaRiaWolf.cTorvaRiaWolf.writeDQReportLine(TorvaRiaWolf.WolfConst.msgETDQZChar, OutFCName, True)
            TorvaRiaWolf.cTorvaRiaWolf.writELineReportLine(TorvaRiaWolf.WolfConst.msgWOLFSucessPostTreatment2, "", False)

        Else
            If messageLogs <> String.Empty Then
                DSout.txtMessage.Text = "Logs: " & vbCrLf & messageLogs
            Else
                DSout.txtMessage.Text = "Empty result, no contour points detected"
            End If
            TorvaRiaWolf.cTorvaRiaWolf.writeDQReportLine(TorvaRiaWolf.WolfConst.msgETDQZChar, OutFCName, True)
            TorvaRiaWolf.cTorvaRiaWolf.writELineReportLine(messageLogs, "", False)
        End If

        ' Manual start position puts the result dialog at the wizard's top-left corner.
        DSout.StartPosition = FormStartPosition.Manual
        DSout.Left = Me.Left
        DSout.Top = Me.Top
        ' ShowDialog blocks until the user closes the result window; only then is it disposed, the
        ' wizard closed and the COM objects released.
        Dim RetVal As DialogResult = DSout.ShowDialog()
        DSout.Dispose()
        Me.Close()
        TorvaRiaWolf.cESRIgp.ReleaseCOMObject(thisDocument)
        TorvaRiaWolf.cESRIgp.ReleaseCOMObject(my_map)

    End Sub


    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged

        ' Choosing a layer reveals the parameter controls, and the output path controls are shown
        ' only when the new-class option is checked.
        labS1.Visible = True
        lblLin.Visible = True
        txtLin.Visible = True
        lblAng.Visible = True
        txtAng.Visible = True
        labS2.Visible = True
        txtNodata.Visible = True
        labS3.Visible = True
        opSame.Visible = True
        opNew.Visible = True

        If opNew.Checked = True Then
            txtResult.Visible = True
            cmdResultShape.Visible = True
        End If

        etat_form()

    End Sub

    Private Sub cmdResultShape_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdResultShape.Click
        Dim chemin As String
        If cmbLay.SelectedIndex >= 0 Then
            chemin = WolfConst.WGTEOutZChar
            ' On success txtResult shows the chosen class's full name; otherwise it is cleared,
            ' which keeps Finish disabled in new-class mode.
            If TorvaRiaWolf.cFileGDB.gp_DataShape(chemin, FCOutput, Me) Then
                txtResult.Text = FCOutput.fullName
            Else
                txtResult.Text = String.Empty
            End If

        Else
            ' Without a selected layer the picker is not opened and etat_form is not rerun.
            MsgBox(WolfConst.msgLdQUALITY2, , "Information")
            Exit Sub

        End If

        etat_form()

    End Sub

    ''' <summary>
    ''' One handler serves both integer boxes; the helper's Boolean becomes e.Handled, so a True
    ''' result drops the keystroke.
    ''' </summary>
    Private Sub txtAng_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtAng.KeyPress, txtLin.KeyPress
        Dim tbx As TextBox = CType(sender, TextBox)
        Dim car As Char = e.KeyChar

        e.Handled = TorvaRiaWolf.WolfFunc.tbxCtrlKeyPressNbPoi(tbx, car)

    End Sub
    Private Sub txtAng_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtAng.TextChanged, txtLin.TextChanged, txtNodata.TextChanged
        etat_form()
    End Sub

    Private Sub txtNodata_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtNodata.KeyPress
        Dim tbx As TextBox = CType(sender, TextBox)
        Dim car As Char = e.KeyChar
        ' The no-data box uses a different filter helper, called with False as its third argument.
        e.Handled = TorvaRiaWolf.WolfFunc.tbxCtrlKeyPressNbNumPoi(tbx, car, False)

    End Sub






    Private Sub opSame_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles opSame.Click, opNew.Click

        ' Opening the output picker makes sense only for a new class, so the path box and its
        ' button are hidden when the same-layer option is chosen.
        If opNew.Checked = True Then
            txtResult.Visible = True
            cmdResultShape.Visible = True
        Else
            txtResult.Visible = False
            cmdResultShape.Visible = False
        End If


        etat_form()

    End Sub
    ''' <summary>
    ''' Finish is enabled only when a layer is selected, both tolerances are numbers and non-zero,
    ''' the no-data value is a number not negative, and, for a new class, an output has been picked.
    ''' </summary>
    Private Sub etat_form()
        ' Each IsNumeric test comes before its CInt call, so CInt never sees non-numeric text; the
        ' first failing check disables Finish and exits. Example: layer selected, txtLin "0" →
        ' Finish off without reading txtAng.
        If cmbLay.SelectedIndex < 0 Then
            Wizard1.CurrentPage.FinishEnabled = False
            Exit Sub
        Else
            If Not IsNumeric(txtLin.Text) Then
                Wizard1.CurrentPage.FinishEnabled = False
                Exit Sub
            Else
                If CInt(txtLin.Text) = 0 Then
                    Wizard1.CurrentPage.FinishEnabled = False
                    Exit Sub
                Else
                    If Not IsNumeric(txtAng.Text) Then
                        Wizard1.CurrentPage.FinishEnabled = False
                        Exit Sub
                    Else
                        If CInt(txtAng.Text) = 0 Then
                            Wizard1.CurrentPage.FinishEnabled = False
                            Exit Sub
                        Else
                            If Not IsNumeric(txtNodata.Text) Then
                                Wizard1.CurrentPage.FinishEnabled = False
                                Exit Sub
                            Else
                                If CInt(txtNodata.Text) < 0 Then
                                    Wizard1.CurrentPage.FinishEnabled = False
                                    Exit Sub
                                Else
                                    ' In same-layer mode txtResult is not checked, so an empty
                                    ' output path still lets Finish turn on.
                                    If opNew.Checked Then
                                        If txtResult.Text = String.Empty Then
                                            Wizard1.CurrentPage.FinishEnabled = False
                                            Exit Sub
                                        End If
                                    End If
                                    Wizard1.CurrentPage.FinishEnabled = True
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If

    End Sub



End Class
End Namespace
