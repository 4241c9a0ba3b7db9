' Runs a two-page wizard that makes random points inside the polygons of a chosen map layer. The
' constructor fills the layer list. The layer choice drives the numeric field list and the
' output-name check on page one. Page two picks either a fixed point count or a numeric attribute
' field and enables Finish. Finish removes an existing output if asked, passes the choices to
' WGTEGeneral's run method with the focus map, and reports the outcome in an info dialog before
' closing.
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Carto
Imports System.Windows.Forms
Imports System.Math
Imports RaldeLia.modUtilidades
Imports RaldeLia.modVBUtilidades
Imports RaldeLia.modGeodatabase
Imports RaldeLia.modGeoWizardSecurity
Imports RaldeLia.modGeoWizardConstants
Imports RaldeLia.modVBConstants

Namespace RaldeLia
Public Class RandomPointsInPolygonsWizard

#Region "Declarations"

    ''' <summary>
    ''' Starts as Nothing. Finish reads fullName, classReplace and the location parts, and is
    ''' reached only after page one's Next, which needs a filled txtResult.
    ''' </summary>
    Private pTableoName As PublicTable
    Private WGTEGeneral As etgw_100_92.WGTEGeneralFR
#End Region

    Public Sub New()
        MyBase.New()

        System.Windows.Forms.Application.DoEvents()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        Dim lIndex As Integer

        Dim pCollection As New Collection

        ' A Nothing result and an empty collection get the same message and close the form before
        ' any combo item or WGTEGeneral exists.
        pCollection = modUtilidades.LayersWS(GetString(7513))
        If pCollection Is Nothing Then
            MsgBox(GetString(109534), MsgBoxStyle.OkOnly, GetString(109593))
            Me.Close()
            Exit Sub
        ElseIf pCollection.Count = 0 Then
            MsgBox(GetString(109534), MsgBoxStyle.OkOnly, GetString(109593))
            Me.Close()
            Exit Sub
        End If

        ' The collection is 1-based, so the loop runs from 1 to Count inclusive.
        For lIndex = 1 To pCollection.Count
            Me.cmbLay.Items.Add(pCollection(lIndex))
        Next lIndex

        WGTEGeneral = New etgw_100_92.WGTEGeneralFRClass

        WizardPage1.HelpText = GetString(180001)
        ' Both pages share one help text, which CheckPage2 later copies back into the description
        ' label.
        WizardPage2.HelpText = WizardPage1.HelpText
    End Sub

    Private Sub RandomPointsInPolygonsWizard_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Select Case e.KeyCode
        Case Keys.F1
            ' F1 opens the same help topic as the wizard's Help button.
            ShowHelpByTopic(Me.Handle.ToInt32, GetString(179909))
        End Select
    End Sub

    Private Sub Wizard1_HelpClick() Handles Wizard1.HelpClick
        ShowHelpByTopic(Me.Handle.ToInt32, GetString(179909))
    End Sub

    Private Sub Wizard1_CancelClick() Handles Wizard1.CancelClick
        Dim Msg As MsgBoxResult
        Msg = MsgBox(GetString(109046), MsgBoxStyle.YesNo + MsgBoxStyle.Question, GetString(109131))
        If Msg = MsgBoxResult.Yes Then
            Me.Close()
        End If
    End Sub

    Private Sub Wizard1_OnMoveNext(ByVal LastPage As NorlaTro.WizardPage) Handles Wizard1.OnMoveNext
        ' Only leaving page two rechecks Finish, so that its state matches the current controls.
        If LastPage Is WizardPage2 Then
            CheckPage2()
        End If
    End Sub

    Private Sub Wizard1_FinishClick() Handles Wizard1.FinishClick
        Dim lMaxOBJECTID As Integer

        Dim bSelectionSet As Boolean

        Dim lNumberOfPoints As Integer

        Dim pAppROT As ESRI.ArcGIS.Framework.IApplication
        Dim pMxDoc As ESRI.ArcGIS.ArcMapUI.IMxDocument

        Dim pMap As ESRI.ArcGIS.Carto.IMap

        ' The focus map comes from the running application's document and is passed to the run
        ' method.
        pAppROT = CurrentApplication
        pMxDoc = pAppROT.Document
        pMap = pMxDoc.FocusMap

        Dim sTitle As String

        Dim sLayer As String
        Dim sOutputFC As String
        Dim sOutputWorkspace As String

        Dim sNumField As String

        sTitle = Me.Text

        sLayer = Me.cmbLay.Text

        sOutputFC = Me.pTableoName.fullName
        ' When the output is set to replace an existing class, it is deleted first. If that fails,
        ' the label turns red, txtResult is cleared and the form stays open, so no run happens.
        If pTableoName.classReplace Then
            If lDeleteTable(pTableoName.locationPath, pTableoName.baseName, pTableoName.locationCategory) = False Then
                Me.Wizard1.labDescription.Text = GetString(110463) & Me.pTableoName.fullName & GetString(110498)
                Me.Wizard1.labDescription.ForeColor = System.Drawing.Color.Red
                Me.txtResult.Text = ""
                Exit Sub
            End If
        End If

        sNumField = String.Empty

        ' In field mode the count passed is 0 and the field name carries the per-polygon count. In
        ' fixed mode the count comes from txtNumPoints and a localized string goes in the field
        ' slot.
        If Me.chkNumField.Checked = True Then

            sNumField = Me.lstFields.Text
            lNumberOfPoints = 0
        Else
            ' CheckPage2 already required a positive whole number here. If the text still fails
            ' IsNumeric, the count stays at its default of 0.
            If IsNumeric(Me.txtNumPoints.Text) = True Then
                lNumberOfPoints = Convert.ToInt32(Me.txtNumPoints.Text)
            End If

            sNumField = GetString(179962)
        End If

        ' An empty, non-numeric or out-of-range maximum falls back to 500, the same as the designer default.
        If Integer.TryParse(Me.txtMax.Text, lMaxOBJECTID) = False Then
            lMaxOBJECTID = 500
        End If

        sOutputWorkspace = String.Empty

        DoWriteString(GetString(109206), sTitle, True)

        ' A True return counts as success. On False, sOutputWorkspace becomes the dialog heading
        ' if it is no longer empty after the call, and a generic message is shown otherwise.
        bSelectionSet = Me.WGTEGeneral.ET_RandomPointsInPolygonsRun(sLayer, sOutputFC, sNumField, lNumberOfPoints, pMap, sOutputWorkspace, lMaxOBJECTID)

        Dim pfrmInfo As New frmInfoGW
        pfrmInfo.Text = sTitle

        If bSelectionSet = True Then

            pfrmInfo.gbListaErrores.Text = GetString(53674)

            DoWriteString(GetString(109219), sTitle, True)
            DoWriteString(GetString(109238), "", False)

        Else

            If sOutputWorkspace = String.Empty Then
                pfrmInfo.gbListaErrores.Text = GetString(109329)
            Else
                pfrmInfo.gbListaErrores.Text = sOutputWorkspace
            End If

            DoWriteString(GetString(109519), sTitle, True)
            DoWriteString(GetString(109238), "", False)

        End If

        ' The result dialog opens at the wizard's own top-left corner.
        pfrmInfo.StartPosition = FormStartPosition.Manual
        pfrmInfo.Left = Me.Left
        pfrmInfo.Top = Me.Top

        Dim resInfo As DialogResult = pfrmInfo.ShowDialog()
        pfrmInfo.Dispose()

        ' The wizard closes whatever the result of the dialog.
        Me.Close()

        ' The document and map references are released once the form is closed.
        LiberarObjetos(pMxDoc)
        LiberarObjetos(pMap)

    End Sub

    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged
        ' The output controls stay hidden until a layer is picked.
        Me.cmdResultShape.Visible = True
        Me.txtResult.Visible = True

        Me.labS1.Visible = True

        ' The numeric field list is rebuilt for the newly chosen layer, so page two always offers
        ' that layer's fields.
        LoadFields(Me.cmbLay.Text)

        CheckPage()

    End Sub

    Private Sub cmdResultShape_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdResultShape.Click

        Dim lIndex As Integer

        lIndex = Me.cmbLay.SelectedIndex

        ' Choosing the output before a layer is refused with a message.
        If lIndex < 0 Then
            MsgBox(GetString(110688), MsgBoxStyle.OkOnly, GetString(214))
            Exit Sub
        End If

        ' On success, the output name goes into txtResult. On failure, txtResult is emptied, which
        ' disables Next.
        If ToolValidateAndShareWizard(GetString(110739), pTableoName, Me) Then
            Me.txtResult.Text = pTableoName.fullName
        Else
            Me.txtResult.Text = String.Empty
        End If

        CheckPage()

    End Sub

    ''' <summary>
    ''' Enables Next only when a layer is selected and an output name is present. The layer and
    ''' cmdResultShape handlers call it.
    ''' </summary>
    Private Sub CheckPage()
        Dim lIndex As Integer

        lIndex = Me.cmbLay.SelectedIndex
        If lIndex < 0 Then
            Me.Wizard1.CurrentPage.NextEnabled = False
            Exit Sub
        ElseIf Me.txtResult.Text = String.Empty Then
            Me.Wizard1.CurrentPage.NextEnabled = False
            Exit Sub
        End If

        Me.Wizard1.CurrentPage.NextEnabled = True
    End Sub

    Private Sub chkNumField_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkNumField.CheckedChanged

        ' The checkbox picks the count source: the field list when checked, the fixed-count box
        ' when not.
        If Me.chkNumField.Checked = True Then
            Me.lstFields.Visible = True
            Me.txtNumPoints.Visible = False
        Else
            Me.lstFields.Visible = False
            Me.txtNumPoints.Visible = True
        End If

        CheckPage2()

    End Sub

    Private Sub txtNumPoints_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtNumPoints.KeyPress
        ' ValValue's return value becomes Handled, so True drops the typed key.
        e.Handled = ValValue(CType(sender, Windows.Forms.TextBox), e.KeyChar, False)
    End Sub

    Private Sub txtNumPoints_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtNumPoints.TextChanged
        CheckPage2()
    End Sub

    Private Sub lstFields_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstFields.TextChanged, lstFields.SelectedIndexChanged
        CheckPage2()
    End Sub

    ''' <summary>
    ''' txtMax is only filtered at the keyboard. Finish parses it and falls back as described there.
    ''' </summary>
    Private Sub txtMax_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtMax.KeyPress
        e.Handled = ValValue(CType(sender, Windows.Forms.TextBox), e.KeyChar, False)
    End Sub

    ''' <summary>
    ''' Finish is enabled only when a layer is selected and the count source is valid. In attribute
    ''' mode the field name must be non-blank and exist in the layer's class. In fixed mode the text
    ''' must be a whole number above zero, so "0", "-5", "2.5" or "abc" all disable it. The maximum is not
    ''' checked here.
    ''' </summary>
    Private Sub CheckPage2()
        Dim lIndex As Integer

        lIndex = Me.cmbLay.SelectedIndex
        If lIndex < 0 Then
            Me.Wizard1.CurrentPage.FinishEnabled = False
            Exit Sub
        End If

        Dim pFLayer As ESRI.ArcGIS.Carto.IFeatureLayer
        Dim pFeatClass As ESRI.ArcGIS.Geodatabase.IFeatureClass
        Dim dMaxPoints As Double

        Dim bFieldName As Boolean
        Dim sFieldName As String

        ' The layer is looked up by its display text from the combo box.
        pFLayer = LayerFromString(Me.cmbLay.Text)
        pFeatClass = pFLayer.FeatureClass

        bFieldName = Me.chkNumField.Checked
        If bFieldName = True Then
            sFieldName = Me.lstFields.Text

            If Len(Trim(sFieldName)) = 0 Then
                Me.Wizard1.CurrentPage.FinishEnabled = False
                Exit Sub
            End If

            If pFeatClass.FindField(sFieldName) = -1 Then
                Me.Wizard1.CurrentPage.FinishEnabled = False
                Exit Sub
            End If
        Else
            If Integer.TryParse(Me.txtNumPoints.Text, Nothing) = True Then
                dMaxPoints = CDbl(Me.txtNumPoints.Text)

                If dMaxPoints <= 0 Then
                    Me.Wizard1.CurrentPage.FinishEnabled = False
                    Exit Sub
                End If
            Else
                Me.Wizard1.CurrentPage.FinishEnabled = False
                Exit Sub
            End If
        End If

        ' Restores the normal help text and colour, clearing the red error that a failed delete in
        ' Finish may have left.
        Me.Wizard1.labDescription.Text = Me.Wizard1.CurrentPage.HelpText
        Me.Wizard1.labDescription.ForeColor = System.Drawing.SystemColors.ControlText

        Me.Wizard1.CurrentPage.FinishEnabled = True

        Exit Sub

    End Sub

    Private Sub LoadFields(ByVal sLayer As String)
        Dim pFLayer As ESRI.ArcGIS.Carto.IFeatureLayer
        Dim pFeatClass As ESRI.ArcGIS.Geodatabase.IFeatureClass
        Dim pFields As ESRI.ArcGIS.Geodatabase.IFields

        Dim pField As ESRI.ArcGIS.Geodatabase.IField = Nothing
        Dim lIndex As Integer

        ' The layer is found again by name each time, so the fields always come from the selected
        ' layer's current class.
        pFLayer = LayerFromString(sLayer)
        pFeatClass = pFLayer.FeatureClass
        pFields = pFeatClass.Fields

        Try

            ' Clearing first stops fields from earlier layers from piling up when the selection
            ' changes.
            Me.lstFields.Items.Clear()

            For lIndex = 0 To pFields.FieldCount - 1
                pField = pFields.Field(lIndex)
                ' Only Integer, SmallInteger, Double and Single fields are offered. Text, date and
                ' other field types never appear as count sources.
                If pField.Type = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeInteger Or _
                   pField.Type = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeSmallInteger Or _
                   pField.Type = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeDouble Or _
                   pField.Type = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeSingle Then
                    Me.lstFields.Items.Add(pField.Name)
                End If
            Next lIndex

        Catch
        Finally

        End Try

    End Sub

End Class
End Namespace
