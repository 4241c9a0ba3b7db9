' A two-page wizard that turns point features into circular pie segments. The user picks a point
' layer from the focus map, three numeric fields for direction, distance and angle, an output
' feature class, a direction type and a unit. The constructor fills the layer list, or warns and
' closes when there are no point layers. Each change to the layer, output or field choices
' re-checks whether Next may be enabled. Finish turns the options into strings, runs
' ET_PointsToCircularPieSegmentsRun on the shared WGTEGeneralFR object, logs and shows the
' outcome, then closes the form.
Imports ESRI.ArcGIS.ArcMapUI 'for IMxDocument
Imports ESRI.ArcGIS.Geometry 'for ISpatialReference2
Imports ESRI.ArcGIS.Carto 'for IFeatureLayer and IMap
Imports ESRI.ArcGIS.Geodatabase 'for IFeatureClass
Imports ESRI.ArcGIS.Framework 'pour IApplication

Namespace RaldeLia
Public Class Points2PiesWizard

    'result feature class
    Dim AddAttSelResultshapefile As t_ArcLayerRecord
    Dim PointLayerRecord As t_ArcLayerRecord
    ''' <summary>
    ''' Created in the constructor once the layer list is filled, and used by the Finish handler to
    ''' run the pie segment conversion.
    ''' </summary>
    Private WGTobj As etgw_100_92.WGTEGeneralFR 'used in CreatePies


#Region "New"
    Sub New()
        System.Windows.Forms.Application.DoEvents()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        Dim i As Integer

        'looking for point layers only
        Dim myPointLayers As New Collection
        ' The collection made above is replaced by this call. Nothing and an empty collection are
        ' handled the same way: a warning, then the form closes before the list is filled or
        ' WGTobj is created.
        myPointLayers = GetPointLayers("")
        If myPointLayers Is Nothing Then
            '--avertissement 
            Dim Reply As MsgBoxResult
            Reply = MsgBox(DefPar05TextPasDeCouche, MsgBoxStyle.OkOnly, DefPar05CaptionPasDeCouche)
            Me.Close()
            Exit Sub
        ElseIf myPointLayers.Count = 0 Then
            '--avertissement 
            MsgBox(DefPar05TextPasDeCouche, MsgBoxStyle.OkOnly, DefPar05CaptionPasDeCouche)
            Me.Close()
            Exit Sub
        End If

        ' A VB Collection is 1-based, so the loop runs from 1 to Count.
        For i = 1 To myPointLayers.Count
            cmbLay.Items.Add(myPointLayers(i))
        Next

        WGTobj = New etgw_100_92.WGTEGeneralFR

        '==== label and text standard, customized for each wizard
        WizardPage1.HelpText = DefTT80
        ' Both pages show the same help text.
        WizardPage2.HelpText = WizardPage1.HelpText

    End Sub
#End Region

#Region "Events"

    ''' <summary>
    ''' F1 opens the same help topic as the Help button, keyed to this window's handle.
    ''' </summary>
    Private Sub Points2PiesWizard_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Dim KeyCode As Windows.Forms.Keys = e.KeyCode
        Select Case KeyCode
            Case Windows.Forms.Keys.F1
                QuickKeyHelp(Me.Handle.ToInt32, HelpESRIKeyword)
        End Select
    End Sub

    Private Sub WizardControl1_HelpClick() Handles Wizard1.HelpClick
        QuickKeyHelp(Me.Handle.ToInt32, HelpESRIKeyword)
    End Sub
    Private Sub WizardControl1_CancelClick() Handles Wizard1.CancelClick
        Dim REPLY As MsgBoxResult
        ' Cancel only closes on Yes; No leaves the wizard open and unchanged.
        REPLY = MsgBox(DefTT46, MsgBoxStyle.YesNo + MsgBoxStyle.Question, DefTT47)
        If REPLY = MsgBoxResult.Yes Then
            'OK
            Me.Close() 'End
        End If
    End Sub
    Private Sub WizardControl1_OnMoveNext( _
           ByVal wizPage As NorlaTro.WizardPage) Handles Wizard1.OnMoveNext
        ' Finish is enabled on the wizard's current page only when the event's page is
        ' WizardPage2.
        Select Case wizPage Is WizardPage2
            Case True
                EditWizard1_FinishVisibility()
        End Select
    End Sub
    Private Sub WizardControl1_FinishClick() Handles Wizard1.FinishClick
        '==============================================================================================================
        ' Fill the new shapefile attributes with CreatePies function in etgw_100_92.dll using WGTEGeneralFR class .

        Dim Retour As Boolean '(true = OK, false = erreur)
        ' Finish collects every option as a string, runs the conversion against the focus map, and
        ' reports the result in a modal feedback form.
        Dim pApp As IApplication = CType(gApp, IApplication)
        Dim pMap As IMap
        Dim pDoc As IMxDocument = CType(pApp.Document, IMxDocument)
        pMap = pDoc.FocusMap

        Dim InputLayerName As String = Me.cmbLay.Text

        ' This holds the form caption. It becomes the feedback title and is passed to
        ' ETGWLog.WriteToLog.
        Dim WhereClause As String = Me.Text

        'define the output shapefile parameters :
        Dim Def01NameV1 As String = AddAttSelResultshapefile.fullName 'r
        ' With replace chosen, the target feature class must already exist. Otherwise a red
        ' message is shown, txtResult is cleared and the wizard stays open.
        If AddAttSelResultshapefile.classReplace = True Then
            If Not IsFileGDBFeatureClassExisting(AddAttSelResultshapefile.locationPath, AddAttSelResultshapefile.baseName, AddAttSelResultshapefile.locationCategory) Then
                Wizard1.labDescription.Text = DefTT78 & AddAttSelResultshapefile.fullName & DefTT79
                Wizard1.labDescription.ForeColor = Color.Red
                txtResult.Text = ""
                Exit Sub
            End If
        End If

        'Parameter 3 : Valid, Stretch, Interrupted or Invalid
        Dim Def01NameV2 As String 'Direction parameter field
        ' opType3, or no button checked, gives "Invalid". For example, opType1 checked sends
        ' "Stretch".
        If opType0.Checked = True Then
            Def01NameV2 = "Valid"
        ElseIf opType1.Checked = True Then
            Def01NameV2 = "Stretch"
        ElseIf opType2.Checked = True Then
            Def01NameV2 = "Interrupted"
        Else
            Def01NameV2 = "Invalid"
        End If

        'Option 6 : direction unit
        Dim Def01NameV4 As String
        ' opUnit4, or no button checked, falls through to "g". For example, opUnit2 checked sends
        ' "dms".
        If opUnit0.Checked = True Then
            Def01NameV4 = "d" 'Degrees
        ElseIf opUnit1.Checked = True Then
            Def01NameV4 = "r" 'Radians
        ElseIf opUnit2.Checked = True Then
            Def01NameV4 = "dms"
        ElseIf opUnit3.Checked = True Then
            Def01NameV4 = "dm"
        Else
            Def01NameV4 = "g" 'gon =Grade
        End If

        ' Fields are passed by the names shown in the combos, not by index.
        Dim Def01NameV5 As String = cmbDir.Text
        Dim Def01NameV6 As String = cmbDist.Text
        Dim Def01NameV7 As String = cmbAng.Text

        Dim Def01ReturnMessage As String = String.Empty
        '==============================================================================================================
        Dim Param_WindowsTitle As String = ""
        ' An entry headed by the form caption is logged before the run.
        Dim err As Boolean = ETGWLog.WriteToLog("", WhereClause, True)
        ' Argument order differs from the variable numbering: layer, output, distance field (V6),
        ' direction field (V5), angle field (V7), type, unit, map, then the message that is
        ' checked afterwards.
        Retour = WGTobj.ET_PointsToCircularPieSegmentsRun(InputLayerName, Def01NameV1, Def01NameV6, Def01NameV5, Def01NameV7, Def01NameV2, Def01NameV4, pMap, Def01ReturnMessage)
        '==============================================================================================================

        'Display Error Msg if Problem occured
        Dim FeedBackForm As New t_FeedBack
        FeedBackForm.Text = WhereClause

        ' On success the feedback shows DefTT37 and DefTT51 is logged. On failure it shows the
        ' returned message, or DefTT42 when that message is empty.
        If Retour = True Then '(true = OK, false = erreur)
            '###Success
            FeedBackForm.lblOptionReturnsMessage.Text = DefTT37
            '==============================================================================================================
            Dim MyResultText As String = DefTT51 'add the resulting shape
            Dim MyResultText2 As String = ""
            ETGWLog.WriteToLog(MyResultText, WhereClause, True)
            ETGWLog.WriteToLog(MyResultText2, "", False)
            '==============================================================================================================
        Else
            If Def01ReturnMessage = String.Empty Then '"" then
                FeedBackForm.lblOptionReturnsMessage.Text = DefTT42
            Else
                FeedBackForm.lblOptionReturnsMessage.Text = Def01ReturnMessage
            End If
            ETGWLog.WriteToLog("", WhereClause, True)
            ETGWLog.WriteToLog("", "", False)
        End If
        ' The feedback form opens at the wizard's top-left corner.
        FeedBackForm.StartPosition = FormStartPosition.Manual
        FeedBackForm.Left = Me.Left
        FeedBackForm.Top = Me.Top
        'Display the result box and wait ok is clicked
        Dim Reply As System.Windows.Forms.DialogResult = FeedBackForm.ShowDialog
        FeedBackForm.Dispose()
        Me.Close()
        ' Cleanup
        ReleaseCOMObject(pDoc)
        ReleaseCOMObject(pMap)
    End Sub

    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged
        'Point shapefile
        Dim PointShpFile As ESRI.ArcGIS.Geodatabase.IFeatureClass
        'Point layer :
        Dim PointLayer As ESRI.ArcGIS.Carto.IFeatureLayer
        Dim PointGeoDataset As ESRI.ArcGIS.Geodatabase.IGeoDataset
        Dim Def02SpatialReference As ESRI.ArcGIS.Geometry.ISpatialReference2

        ' The layer is looked up by the name shown in the combo.
        PointLayer = GetFeatureLayerByName(cmbLay.Text)
        PointShpFile = PointLayer.FeatureClass
        PointGeoDataset = CType(PointShpFile, IGeoDataset)
        Def02SpatialReference = CType(PointGeoDataset.SpatialReference, ISpatialReference2)
        'Fill the direction, distance and angle field lists from the selected layer
        FillCmbDirDistAngByLayerName(cmbLay.Text)

        ' The output and field controls are shown once a layer is chosen.
        labS1.Visible = True
        txtResult.Visible = True
        cmdResultShape.Visible = True
        labS2.Visible = True
        labS3.Visible = True
        labS4.Visible = True
        cmbDir.Visible = True
        cmbDist.Visible = True
        cmbAng.Visible = True

        ' The three field combos were just cleared, so their SelectedIndex is -1. Next stays
        ' disabled until a direction, a distance and an angle field are picked again.
        EditSetOKRunBooleanOnNextButton()

    End Sub
    Private Sub cmdResultShape_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdResultShape.Click
        Dim NumeroLayer As Integer
        NumeroLayer = cmbLay.SelectedIndex
        ' SelectedIndex is -1 when no layer is chosen, so no output can be set before a layer.
        If NumeroLayer < 0 Then
            '--avertissement,  cmbLay.text non selected
            Dim Reply As MsgBoxResult
            Reply = MsgBox(DefTT25, MsgBoxStyle.OkOnly, DefTT26)
            Exit Sub
        End If

        Dim ARParam_Title As String = "Select shapefile :"
        ' The dialog fills AddAttSelResultshapefile. On failure txtResult is emptied, which
        ' disables Next in the check below.
        If ChooseDataAddDialogToSaveFileGDBWS(ARParam_Title, AddAttSelResultshapefile, Me) = True Then
            'From feature class fullname write txtResult :
            txtResult.Text = (AddAttSelResultshapefile.fullName)
        Else
            'from error message
            txtResult.Text = String.Empty
        End If

        EditSetOKRunBooleanOnNextButton()

    End Sub
    ''' <summary>
    ''' The checks run in order and stop at the first missing choice: layer, output path, direction,
    ''' distance, angle. Next is enabled only when all five are set. The same field may be used for
    ''' all three roles.
    ''' </summary>
    Private Sub EditSetOKRunBooleanOnNextButton()
        If cmbLay.SelectedIndex < 0 Then
            Wizard1.CurrentPage.NextEnabled = False
            Exit Sub
        End If

        If txtResult.Text = String.Empty Then
            Wizard1.CurrentPage.NextEnabled = False
            Exit Sub
        End If

        If cmbDir.SelectedIndex < 0 Then
            Wizard1.CurrentPage.NextEnabled = False
            Exit Sub
        End If
        If cmbDist.SelectedIndex < 0 Then
            Wizard1.CurrentPage.NextEnabled = False
            Exit Sub
        End If
        If cmbAng.SelectedIndex < 0 Then
            Wizard1.CurrentPage.NextEnabled = False
            Exit Sub
        End If

        Wizard1.CurrentPage.NextEnabled = True
    End Sub
    Private Sub EditWizard1_FinishVisibility()
        Wizard1.CurrentPage.FinishEnabled = True
    End Sub
#End Region

#Region "Option2"
    ''' <summary>
    ''' Each type button shows its Tag text in labDirType, so every one of these buttons needs a
    ''' non-Nothing Tag or ToString throws.
    ''' </summary>
    Private Sub opOptiontype2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles opType0.Click
        labDirType.Text = opType0.Tag.ToString
    End Sub
    Private Sub opOptiontype1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles opType1.Click
        labDirType.Text = opType1.Tag.ToString
    End Sub
    Private Sub opOptiontype2_Click_1(ByVal sender As Object, ByVal e As System.EventArgs) Handles opType2.Click
        labDirType.Text = opType2.Tag.ToString
    End Sub
    Private Sub opOptiontype3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles opType3.Click
        labDirType.Text = opType3.Tag.ToString
    End Sub
#End Region

    Private Sub txtResult_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        ' Setting Handled to True drops the typed character from the text box.
        e.Handled = TextBoxCharNotAllowedHandled(CType(sender, System.Windows.Forms.TextBox), e.KeyChar)
    End Sub
    Private Sub FillCmbDirDistAngByLayerName(ByVal theFeatureLayer As String)
        'find the point feature layer by its name
        Dim XLayer As ESRI.ArcGIS.Carto.IFeatureLayer
        Dim XFeatureClass As ESRI.ArcGIS.Geodatabase.IFeatureClass
        Dim XFields As ESRI.ArcGIS.Geodatabase.IFields
        Dim myField As ESRI.ArcGIS.Geodatabase.IField = Nothing

        XLayer = GetFeatureLayerByName(theFeatureLayer)
        XFeatureClass = XLayer.FeatureClass
        XFields = XFeatureClass.Fields

        ' Clearing first stops fields from a previously chosen layer from building up in the
        ' lists.
        cmbDir.Items.Clear()
        cmbDist.Items.Clear()
        cmbAng.Items.Clear()

        Dim myFieldCount As Integer = XFields.FieldCount
        Dim I As Integer
        ' Fields are indexed from 0 to FieldCount - 1.
        For I = 0 To (myFieldCount - 1)
            myField = XFields.Field(I)
            'numeric fields only : SmallInteger, Integer, Single or Double
            If myField.Type < ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeString Then
                cmbDir.Items.Add(myField.Name)
                cmbDist.Items.Add(myField.Name)
                cmbAng.Items.Add(myField.Name)
            End If

        Next

    End Sub
    ''' <summary>
    ''' Each field choice re-checks whether Next can be enabled.
    ''' </summary>
    Private Sub cmbDir_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbDir.SelectedIndexChanged
        EditSetOKRunBooleanOnNextButton()
    End Sub
    Private Sub cmbDist_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbDist.SelectedIndexChanged
        EditSetOKRunBooleanOnNextButton()
    End Sub
    Private Sub CmbAng_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbAng.SelectedIndexChanged
        EditSetOKRunBooleanOnNextButton()
    End Sub

 End Class
End Namespace
