' A two-page wizard that runs an event dissolve on a map layer and shows the outcome in a summary
' dialog. The constructor fills the layer list and sets captions from the function string. Picking
' a layer loads its fields and reveals the output controls. The output dialog fills geosetST, and
' OnPage and OnMovePage2 enable Next and Finish only once the layer, output path and field have
' been chosen. finishclick then reads geosetST and the chosen options, calls ET_RunDissolveEvents,
' logs the outcome and closes the wizard.
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports etgw_100_92

Namespace RaldeLia
Public Class DissolveEventsWizard

    ''' <summary>
    ''' Output dataset chosen in OpenGeoSet; finishclick reads its fullName, classReplace and
    ''' location members, so it must be filled before Finish.
    ''' </summary>
    Dim geosetST As GeoSetInfo
    ''' <summary>
    ''' Spatial reference of the selected layer's feature class, replaced on every layer selection.
    ''' </summary>
    Dim geospatialrefST As ISpatialReference
    ''' <summary>
    ''' Runs the dissolve; it is created in the constructor only after a non-empty layer list is
    ''' found.
    ''' </summary>
    Dim pRes As ETLinearRef
    ''' <summary>
    ''' "DissolveEvent" or "SpatialDissolveEvent"; it picks the captions and the bExtents flag
    ''' passed to the dissolve.
    ''' </summary>
    Dim sFunct As String

    Public Sub New(ByVal sFun As String)

        System.Windows.Forms.Application.DoEvents()

        ' Este método es necesario para admitir el Diseñador de Windows Forms.
        InitializeComponent()

        ' Agregue cualquier inicialización después de la llamada a InitializeComponent().
        sFunct = sFun

        Dim col_Layers As New Collection
        ' Nothing and an empty collection get the same message, and the constructor returns before
        ' pRes and the captions are set.
        col_Layers = getLayerNamesWithM("ST_LAYER_FILTER")
        If col_Layers Is Nothing Then
            Dim Msg11 As Microsoft.VisualBasic.MsgBoxResult = _
            MsgBox(ReturnString(7680), vbOKOnly, ReturnString(7810))

            Me.Close()
            Exit Sub
        End If
        If col_Layers.Count = 0 Then
            Dim Msg11 As Microsoft.VisualBasic.MsgBoxResult = _
            MsgBox(ReturnString(7680), vbOKOnly, ReturnString(7810))
            Me.Close()
            Exit Sub
        End If

        ' VB Collection items are 1-based, so the loop runs from 1 to Count.
        For j = 1 To col_Layers.Count
            Me.cmbLay.Items.Add(col_Layers.Item(j))
        Next
        pRes = New ETLinearRefClass
        ' Any other function string keeps the designer's captions and help text.
        If sFunct = "DissolveEvent" Then
            Me.Text = ReturnString(53888)
            Me.Wizard1.HelpTitle = ReturnString(53933)
            Me.WizardPage1.HelpText = ReturnString(53964)
        ElseIf sFunct = "SpatialDissolveEvent" Then
            Me.Text = ReturnString(54142)
            Me.Wizard1.HelpTitle = ReturnString(54193)
            Me.WizardPage1.HelpText = ReturnString(54230)
        End If

        Me.WizardPage2.HelpText = Me.WizardPage1.HelpText

    End Sub

    Private Sub DissolveEventsWizard_KeyDown( _
    ByVal sender As Object, _
    ByVal e As System.Windows.Forms.KeyEventArgs) _
    Handles Me.KeyDown
        Select Case e.KeyCode
            Case Keys.F1
                HtmlHelp(Me.Handle.ToInt32, modVelriVan.strHTMLPath)
        End Select
    End Sub

    Private Sub HelpClick() Handles Wizard1.HelpClick
        HtmlHelp(Me.Handle.ToInt32, strHTMLPath)
    End Sub

    Private Sub CancelClick() Handles Wizard1.CancelClick
        Dim Msg11 As Microsoft.VisualBasic.MsgBoxResult = _
        MsgBox(ReturnString(5594), MsgBoxStyle.Question Or MsgBoxStyle.YesNo, ReturnString(5508))
        Select Case Msg11
            Case vbYes
                Me.Close()
                Exit Sub
        End Select
    End Sub

    ''' <summary>
    ''' Re-evaluates the button state from the current field selection whenever the event's page is
    ''' WizardPage2.
    ''' </summary>
    Private Sub OnMovePage(ByVal Page As NorlaTro.WizardPage) Handles Wizard1.OnMoveNext
        If Page Is WizardPage2 Then

            Call OnMovePage2()

        End If

    End Sub

    Private Sub finishclick() Handles Wizard1.FinishClick

        Dim bWasInEdit As Boolean
        Dim fName As String
        Dim pMx As IMxDocument = ArcMap.Application.Document
        Dim eventLayer, lay_IN As String
        Dim pMap As IMap

        pMap = pMx.FocusMap

        lay_IN = Me.cmbLay.Text
        ' eventLayer holds the window caption, not a layer name. It is passed to
        ' ETGWLog.WriteToLog and used as the summary window title.
        eventLayer = Me.Text
        Dim pAddField As String = Me.cmbIdField.Text


        Dim OutputType As String

        Dim pDstLayer As String = geosetST.fullName

        ' Check if result layer exist and is in the toc, if it is, remove it
        If geosetST.classReplace Then
            ' If an existing output cannot be removed from the map, the error is shown in red, the
            ' path is cleared and nothing runs.
            If Remove_Layer_from_TOC(geosetST.locationPath, geosetST.baseName, geosetST.locationCategory) Then
            Else
                Me.Wizard1.labDescription.Text = ReturnString(778) + geosetST.fullName + ReturnString(1104)
                Me.Wizard1.labDescription.ForeColor = Color.Red
                Me.txtResult.Text = ""
                Exit Sub
            End If
        End If

        Dim bExtents As Boolean

        ' Only "DissolveEvent" passes True; the spatial variant passes False.
        If sFunct = "DissolveEvent" Then
            bExtents = True
        Else
            bExtents = False

        End If

        ' op0 gives MERGE and op1 gives INTERSECT; with neither checked, the type falls through to
        ' UNION.
        If Me.op0.Checked = True Then

            OutputType = "MERGE"

        ElseIf Me.op1.Checked = True Then
            OutputType = "INTERSECT"


        Else
            OutputType = "UNION"


        End If

        ' Filled by ET_RunDissolveEvents; on failure, a non-empty value replaces the generic
        ' failure text in the summary.
        Dim Ouptuttable As String = String.Empty


        fName = ReturnString(5973)
        ETGWLog.WriteToLog(ReturnString(5834), eventLayer, True)

        Dim bExecuted As Boolean = pRes.ET_RunDissolveEvents(lay_IN, pDstLayer, pAddField, bExtents, OutputType, pMap, Ouptuttable)

        Dim frmResult As New frmResult


        frmResult.Text = eventLayer

        If bExecuted = True Then
            frmResult.labComp1.Text = ReturnString(1820)    ' complete
            bWasInEdit = ETGWLog.WriteToLog(ReturnString(588), eventLayer, True)
            bWasInEdit = ETGWLog.WriteToLog(ReturnString(5969), "", False)
        Else
            If Ouptuttable = String.Empty Then
                frmResult.labComp1.Text = ReturnString(5990)
            Else
                frmResult.labComp1.Text = Ouptuttable
            End If
            bWasInEdit = ETGWLog.WriteToLog(ReturnString(5814), eventLayer, True)
            bWasInEdit = ETGWLog.WriteToLog(ReturnString(5969), "", False)
        End If

        ' Places the summary dialog at the wizard's top-left corner; the wizard closes once the
        ' dialog is dismissed.
        frmResult.StartPosition = FormStartPosition.Manual
        frmResult.Left = Me.Left
        frmResult.Top = Me.Top
        Dim dr = frmResult.ShowDialog()
        frmResult.Dispose()
        Me.Close()

        ComReleaser.ReleaseCOMObject(pMx)
        ComReleaser.ReleaseCOMObject(pMap)
    End Sub

    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged

        Dim pFeatLayer As IFeatureLayer
        ' Looks up the layer by its displayed name and reads the spatial reference through
        ' IGeoDataset.
        pFeatLayer = get_FLayer(Me.cmbLay.Text)
        Dim pDtset As IFeatureClass
        pDtset = pFeatLayer.FeatureClass
        Dim pSpatial As ISpatialReference = CType(pDtset, IGeoDataset).SpatialReference
        Me.geospatialrefST = pSpatial

        ' Only FieldType 1 fills cmbIdField, so this call repopulates the field list for the new
        ' layer.
        Call FillFields(cmbLay.Text, 1)

        ' These controls are revealed only after a layer is picked.
        Me.cmdResultShape.Visible = True
        Me.txtResult.Visible = True
        Me.labS1.Visible = True
        Me.labS2.Visible = True
        Me.cmbIdField.Visible = True

        Call OnPage()

    End Sub
    Private Sub OpenGeoSet(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdResultShape.Click

        ' Without a selected layer the dialog is not opened, and geosetST stays unchanged.
        If Me.cmbLay.SelectedIndex < 0 Then
            MsgBox(ReturnString(1296), , ReturnString(57))
            Exit Sub
        End If

        ' On success the chosen full name is shown; on cancel the path is cleared, which OnPage
        ' then turns into a disabled Next.
        If openGxDialog(Me.Text, Me.geosetST, Me) Then
            Me.txtResult.Text = Me.geosetST.fullName

        Else
            Me.txtResult.Text = String.Empty
        End If

        Call OnPage()
    End Sub

    ''' <summary>
    ''' Next is enabled only when a layer is selected and an output path is present.
    ''' </summary>
    Private Sub OnPage()
        If Me.cmbLay.SelectedIndex < 0 Then
            Me.Wizard1.CurrentPage.NextEnabled = False
            Exit Sub
        End If
        If Me.txtResult.Text = String.Empty Then
            Me.Wizard1.CurrentPage.NextEnabled = False
        Else
            Me.Wizard1.CurrentPage.NextEnabled = True

        End If
    End Sub

    Private Sub OnMovePage2()

        ' With no field selected, Next and Finish are disabled.
        If Me.cmbIdField.SelectedIndex < 0 Then
            Me.Wizard1.CurrentPage.NextEnabled = False
            Me.Wizard1.CurrentPage.FinishEnabled = False
        Else
            ' With a field chosen, only Finish is enabled; the Next state is left as it was.
            Me.Wizard1.CurrentPage.FinishEnabled = True
        End If

    End Sub

    Private Sub FillFields(ByVal fclasName As String, ByVal FieldType As Integer)

        Dim pFeatLayerIN As IFeatureLayer
        Dim pFieldIN As IField = Nothing
        Dim iField As Integer

        pFeatLayerIN = get_FLayer(fclasName)
        Dim pFieldsIN As IFields
        pFieldsIN = pFeatLayerIN.FeatureClass.Fields
        If FieldType = 1 Then
            Me.cmbIdField.Items.Clear()
            ' Field indexes are 0-based, from 0 to FieldCount - 1.
            For iField = 0 To pFieldsIN.FieldCount - 1
                pFieldIN = pFieldsIN.Field(iField)

                Select Case pFieldIN.Type

                    ' esriFieldType values 0 to 4 are small integer, integer, single, double and
                    ' string; all other types are left out of the list.
                    Case 0 To 4
                        Me.cmbIdField.Items.Add(pFieldIN.Name)
                    Case Else
                End Select
            Next

        End If

    End Sub

    ''' <summary>
    ''' Each change of field selection re-checks whether Finish may be enabled.
    ''' </summary>
    Private Sub cmbIdField_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbIdField.SelectedIndexChanged
        Call OnMovePage2()
    End Sub

End Class
End Namespace
