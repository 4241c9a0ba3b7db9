' A two-page wizard that gathers a point layer, an identifier field, an output dataset, a route
' layer, a distance and a method option, and passes them to the linear-referencing object's
' ET_LocatePointsRun. The constructor fills cmbLay with point layer names. Picking a point layer
' then fills the route list, the units label and the field list. VerificaValidoPaso1 gates Next on
' the first page and ChangeOptions gates Finish, and both are re-run from the control events.
' Finish checks the output dataset, runs the locate step, writes the log, shows a report and
' closes the form.
Namespace RaldeLia
Public Class LocatePointsWizard

    ''' <summary>
    ''' Spatial reference of the point layer last picked in cmbLay, set each time that selection
    ''' changes.
    ''' </summary>
    Private prj As ESRI.ArcGIS.Geometry.ISpatialReference

    'Objeto para hacer localizacion lineal
    Dim LinearRef As etgw_100_92.ETLinearRef
    ''' <summary>
    ''' Filled by OutputDataset.Choose in cmdResultShape_Click. Finish reads its full name, replace
    ''' flag, location, base name and category, so that choice must happen before Finish.
    ''' </summary>
    Private outLayer As OutputDataset
    ' Nombre de capa de salida

    ''*****
    Public Sub New()
        MyBase.New()

        ' Lets pending window messages be processed before the form's controls are built.
        System.Windows.Forms.Application.DoEvents()

        InitializeComponent()

        Dim Cont As New Collection
        Dim Lays0 As Collection
        ' The result is a 1-based Collection of layer names, which is why the loops below start at
        ' 1.
        Cont = PointLayerNames(ResourceText.GetText(7680))

        Lays0 = Cont

        ' Both a Nothing result and an empty collection mean there is no usable point layer. The
        ' user is told, the form closes, and the rest of the setup (combo fill, LinearRef, help
        ' text) is skipped.
        If Lays0 Is Nothing Then
            Dim r As MsgBoxResult = MsgBox(ResourceText.GetText(109534), MsgBoxStyle.OkOnly, ResourceText.GetText(109593))
            Me.Close()
            Exit Sub
        End If

        If Lays0.Count = 0 Then
            MsgBox(ResourceText.GetText(109534), MsgBoxStyle.OkOnly, ResourceText.GetText(109593))
            Me.Close()
            Exit Sub
        End If

        For j As Integer = 1 To Cont.Count
            Dim i0 As Integer = cmbLay.Items.Add(Cont(j))
        Next

        'Instanciar objetos
        LinearRef = New etgw_100_92.ETLinearRefClass
        ' Mensaje de  los nuevos controles
        WizardPage1.HelpText = ResourceText.GetText(160571)
        ' Both pages show the same help text.
        WizardPage2.HelpText = WizardPage1.HelpText
    End Sub

#Region "Eventos de la ventana"
    Private Sub LocatePointsWizard_KeyDown(ByVal eventSender As Object, ByVal eventArgs As KeyEventArgs) Handles MyBase.KeyDown
        Dim KeyCode As Integer = eventArgs.KeyCode

        If KeyCode = System.Windows.Forms.Keys.F1 Then
            ' F1 opens the same help topic as the wizard's Help button, tied to this window's
            ' handle.
            ETGWAppSc.NewHelp(Me.Handle.ToInt32, ResourceText.GetText(160524))
        End If
    End Sub

    Private Sub Wizard1_HelpClick() Handles Wizard1.HelpClick
        ETGWAppSc.NewHelp(Me.Handle.ToInt32, ResourceText.GetText(160524))
    End Sub

    Private Sub Wizard1_CancelClick() Handles Wizard1.CancelClick
        ' Only a Yes answer closes the form; any other answer leaves the wizard as it was.
        Dim r As MsgBoxResult = MsgBox(ResourceText.GetText(109046), MsgBoxStyle.YesNo + MsgBoxStyle.Question, ResourceText.GetText(109131))

        Select Case r
            Case MsgBoxResult.Yes

                Me.Close()
        End Select
    End Sub

    Private Sub Wizard1_OnMoveNext(ByVal WP As NorlaTro.WizardPage) Handles Wizard1.OnMoveNext
        ' When the page passed in is WizardPage2, the Finish state is recomputed from the route
        ' layer and distance already entered.
        If WP Is WizardPage2 Then

            ChangeOptions()
        End If
    End Sub

    Private Sub Wizard1_FinishClick() Handles Wizard1.FinishClick
        Dim p_app As ESRI.ArcGIS.Framework.IApplication = m_application
        Dim InFeatureClass As ESRI.ArcGIS.Geodatabase.IFeatureClass
        Dim outFeatureClass As ESRI.ArcGIS.Geodatabase.IFeatureClass
        Dim pDistance As Double
        Dim poper As String
        Dim pmap As ESRI.ArcGIS.Carto.IMap
        Dim pDlg As WizardReport

        Dim pOutName As String

        Dim lTitle As String
        Dim InLocateLyr, RouteLyr, sPointIdField As String

        'Datos de entrada

        Dim CurrentDocument As ESRI.ArcGIS.ArcMapUI.IMxDocument
        'shape de puntos de entrada
        '*****
        InFeatureClass = MapLayers.Find(cmbLay.Text).FeatureClass
        '*****
        'shape de rutas de entrada
        '*****
        outFeatureClass = MapLayers.Find(cmbLay1.Text).FeatureClass
        '*****

        'Nombre de programa
        lTitle = Me.Text
        'shape de puntos de entrada
        '*****
        InLocateLyr = cmbLay.Text
        '*****
        'shape de rutas de entrada
        '*****
        RouteLyr = cmbLay1.Text
        '*****

        'Campo de localizacion de puntos
        '******
        sPointIdField = cmbIdField.Text
        '*****
        pOutName = outLayer.fullName
        '*****
        If outLayer.classReplace = False Then
            ' When replacement was not chosen, an existing dataset with the same location, base
            ' name and category stops the run. The description turns red and txtResult is emptied,
            ' but the wizard stays open.
            If OutputDataset.Exists(outLayer.locationPath, outLayer.baseName, outLayer.locationCategory) Then
                Me.Wizard1.labDescription.Text = ResourceText.GetText(110463) & outLayer.fullName & _
                ResourceText.GetText(110498)
                Me.Wizard1.labDescription.ForeColor = System.Drawing.Color.Red
                txtResult.Text = ""
                Exit Sub
            End If
        End If

        'Seleccion del método
        '*****

        If op2.Checked = True Then
            ' The checks run in the order op2, then op1, then a fallback text when neither is
            ' checked. The chosen text becomes the method argument of ET_LocatePointsRun.
            poper = ResourceText.GetText(159620)
        ElseIf op1.Checked = True Then
            poper = ResourceText.GetText(159633)
        Else
            poper = ResourceText.GetText(49872)
        End If
        '*****

        If IsNumeric(txtDistance.Text) Then
            ' Reached only for a numeric distance. If IsNumeric fails, the handler ends with no
            ' run, no message and no log entry.
            pDistance = CDbl(txtDistance.Text)
            'Ejecutar Localización
            '*****
            Dim pBasename As String
            Dim tmess, pSec As String
            Dim lResults As Boolean
            CurrentDocument = p_app.Document
            tmess = String.Empty
            pmap = CurrentDocument.FocusMap
            pBasename = ResourceText.GetText(109163)
            ' The section header is logged with the wizard title before the run, so a failed run
            ' still leaves a start entry.
            pSec = ResourceText.GetText(109206)
            'Nombre del log de resultados
            ETGWLog.WriteToLog(pSec, lTitle, True)

            ' Layers are passed by name, not as feature classes. tmess starts empty and is checked
            ' afterwards for a message describing a failure.
            lResults = Me.LinearRef.ET_LocatePointsRun _
            (InLocateLyr, RouteLyr, sPointIdField, pOutName, _
            pBasename, pDistance, poper, pmap, tmess)

            pDlg = New WizardReport
            pDlg.Text = lTitle

            ' On failure, any text left in tmess replaces the generic failure message. Each branch
            ' logs its own result line followed by the same closing line.
            If lResults = True Then
                pDlg.Box.Text = ResourceText.GetText(53674)

                pSec = ResourceText.GetText(109219)
                ETGWLog.WriteToLog(pSec, lTitle, True)
                pSec = ResourceText.GetText(109238)
                ETGWLog.WriteToLog(pSec, "", False)
            Else
                If tmess = String.Empty Then
                    pDlg.Box.Text = ResourceText.GetText(109329)
                Else
                    pDlg.Box.Text = tmess
                End If
                pSec = ResourceText.GetText(109519)
                ETGWLog.WriteToLog(pSec, lTitle, True)
                pSec = ResourceText.GetText(109238)
                ETGWLog.WriteToLog(pSec, "", False)
            End If

            ' The report opens at the wizard's top-left corner.
            pDlg.StartPosition = System.Windows.Forms.FormStartPosition.Manual
            pDlg.Left = Me.Left
            pDlg.Top = Me.Top

            ' The report is modal. Once it closes it is disposed, and the wizard closes whether
            ' the run succeeded or not.
            Dim lResp As System.Windows.Forms.DialogResult = pDlg.ShowDialog()
            pDlg.Dispose()
            Me.Close()
            'Liberar la memoria
            '*****
            ComObjects.Release(CurrentDocument)
            ' The COM references to the document and map are released only after the form has
            ' closed.
            ComObjects.Release(pmap)
        End If

    End Sub


    'Captura de objetos a tratar
    Private Sub cmbLay_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbLay.SelectedIndexChanged
        Dim pFeatLyr As ESRI.ArcGIS.Carto.IFeatureLayer
        Dim pFeatCls As ESRI.ArcGIS.Geodatabase.IFeatureClass
        Dim pGeoDs As ESRI.ArcGIS.Geodatabase.IGeoDataset
        Dim pPrj As ESRI.ArcGIS.Geometry.ISpatialReference
        Dim i As Integer
        Dim Cont As Collection
        ' The units label shows the unit name of the chosen point layer's spatial reference, which
        ' is the unit the distance field is read in.
        pFeatLyr = MapLayers.Find(cmbLay.Text)
        pFeatCls = pFeatLyr.FeatureClass
        pGeoDs = pFeatCls

        pPrj = pGeoDs.SpatialReference
        labUnits.Text = MapLayers.UnitName(pPrj)

        prj = pPrj

        Cont = New Collection
        ' The route list is cleared and refilled on every point-layer change, so any earlier route
        ' choice is lost and must be made again.
        cmbLay1.Items.Clear()
        cmbLay1.Text = String.Empty
        Cont = LayerNames(ResourceText.GetText(15813))

        For i = 1 To Cont.Count
            cmbLay1.Items.Add(Cont(i))
        Next

        ' The field list and output controls stay hidden until the first point layer is picked,
        ' and are shown from then on.
        LoadMapField(cmbLay.Text, 1)
        Me.txtResult.Visible = True
        Me.cmdResultShape.Visible = True
        Me.labS1.Visible = True
        Me.labS2.Visible = True
        Me.cmbIdField.Visible = True
        VerificaValidoPaso1()
    End Sub
    Private Sub cmdResultShape_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdResultShape.Click
        Dim i As Integer

        i = Me.cmbLay.SelectedIndex
        ' An output dataset can only be chosen after a point layer has been picked.
        If i < 0 Then
            Dim lResp As MsgBoxResult = MsgBox(ResourceText.GetText(110688), MsgBoxStyle.OkOnly, ResourceText.GetText(214))
            Exit Sub
        End If

        ' Cancelling Choose empties txtResult, and the check that follows then disables Next.
        If OutputDataset.Choose(ResourceText.GetText(159644), outLayer, Me) = True Then
            Me.txtResult.Text = outLayer.fullName
        Else
            Me.txtResult.Text = String.Empty
        End If
        VerificaValidoPaso1()
    End Sub

    ''' <summary>
    ''' Next is enabled only when a point layer, an identifier field and an output name are all set.
    ''' The first missing item found disables it.
    ''' </summary>
    Private Sub VerificaValidoPaso1()
        Dim i As Integer

        'Verificación de datos de entrada
        i = Me.cmbLay.SelectedIndex
        If i < 0 Then
            Me.Wizard1.CurrentPage.NextEnabled = False
            Exit Sub
        End If
        i = Me.cmbIdField.SelectedIndex
        If i < 0 Then
            Me.Wizard1.CurrentPage.NextEnabled = False
            Exit Sub
        End If
        If Me.txtResult.Text = String.Empty Then
            Me.Wizard1.CurrentPage.NextEnabled = False
            Exit Sub
        End If
        Me.Wizard1.CurrentPage.NextEnabled = True
    End Sub

    ''' <summary>
    ''' Finish needs a route layer and non-empty distance text. Whether the text is numeric is
    ''' checked only when Finish is clicked.
    ''' </summary>
    Private Sub ChangeOptions()
        'Verificación de datos de entrada
        If Me.cmbLay1.SelectedIndex < 0 Then
            Me.Wizard1.CurrentPage.FinishEnabled = False
            Exit Sub
        End If

        If Me.txtDistance.Text = String.Empty Then
            Me.Wizard1.CurrentPage.FinishEnabled = False
            Exit Sub
        End If
        Me.Wizard1.CurrentPage.FinishEnabled = True
    End Sub

    ''' <summary>
    ''' Only nType 1 is handled; any other value leaves every list unchanged.
    ''' </summary>
    Private Sub LoadMapField(ByVal aLayer As String, ByVal nType As _
                    Integer)

        Dim pFeatLyr As ESRI.ArcGIS.Carto.IFeatureLayer
        Dim pFeatCls As ESRI.ArcGIS.Geodatabase.IFeatureClass
        Dim pFields As ESRI.ArcGIS.Geodatabase.IFields
        Dim pField As ESRI.ArcGIS.Geodatabase.IField = Nothing
        Dim i As Integer

        pFeatLyr = MapLayers.Find(aLayer)
        pFeatCls = pFeatLyr.FeatureClass
        pFields = pFeatCls.Fields
        Select Case nType
            Case 1
                Me.cmbIdField.Items.Clear()
                ' Field indices are 0-based, unlike the layer Collections. All fields are listed
                ' except OID and blob types: fields OBJECTID (OID), Shape (geometry) and NAME
                ' (string) would list Shape and NAME.
                For i = 0 To pFields.FieldCount - 1
                    pField = pFields.Field(i)
                    If pField.Type <> ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeOID Then
                        If pField.Type <> ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeBlob Then
                            Dim I0 As Integer = Me.cmbIdField.Items.Add(pField.Name)
                        End If
                    End If
                Next
        End Select
    End Sub
#End Region

    Private Sub KeyPressEventHandler(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtDistance.KeyPress
        Dim txtObj As System.Windows.Forms.TextBox = eventSender
        ' Handled = True drops the key, so KeyFilter.Reject decides which characters reach txtDistance.
        eventArgs.Handled = KeyFilter.Reject(txtObj, eventArgs.KeyChar, False)
    End Sub
    ''' <summary>
    ''' Every edit to the distance re-evaluates whether Finish is allowed.
    ''' </summary>
    Private Sub txtDistance_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtDistance.TextChanged
        ChangeOptions()
    End Sub
    ''' <summary>
    ''' Choosing a route layer re-evaluates Finish as well.
    ''' </summary>
    Private Sub cmbLay1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLay1.SelectedIndexChanged
        ChangeOptions()
    End Sub
End Class
End Namespace
