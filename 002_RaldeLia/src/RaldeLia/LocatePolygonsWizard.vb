' Runs a two-page wizard that locates polygons against line layers through ETLinearRef. The
' constructor fills the first combo with polygon layers. Choosing one stores its spatial
' reference, refills the line-layer combo and lists candidate id fields. The output class is
' picked through cmdResultShape into locNewLayer. CheckIfOkNow gates Next on page one and
' CheckPostWizardOk gates Finish on page two, so by Finish locNewLayer and every combo hold a
' value. Finish runs the location, shows a report dialog and closes the form.
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports etgw_100_92

Namespace RaldeLia
Public Class LocatePolygonsWizard

    ''' <summary>
    ''' Fills the polygon-layer combo and stops early when the map offers no such layer.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        Call Application.DoEvents()
        InitializeComponent()
        '
        ' Controlla che esistano layer selezionabili
        '
        Dim intFor As Integer
        Dim arrCampi As New Collection
        arrCampi = ET_Map.GetLayerList(gIdLayerPoligoni)
        ' A missing list and an empty list both end construction early with the same message,
        ' leaving cmbLay empty and locPartRef unset.
        If arrCampi Is Nothing Then
            MsgBox(gErrFileEventiMinim, MsgBoxStyle.OkOnly, gMsgTitle)
            Me.Close()
            Exit Sub
        End If
        If arrCampi.Count = 0 Then
            MsgBox(gErrFileEventiMinim, MsgBoxStyle.OkOnly, gMsgTitle)
            Me.Close()
            Exit Sub
        End If
        '
        ' Carica l'elenco dei layer presenti in mappa
        '
        For intFor = 1 To arrCampi.Count
            cmbLay.Items.Add(arrCampi(intFor))
        Next intFor
        ' Created only once the layer check passes; the Finish handler relies on it.
        locPartRef = New ETLinearRef
        '
        ' carica i tips
        '
        WizardPage1.HelpText = gTipCreaLayer
        ' Both pages show the same help text.
        WizardPage2.HelpText = WizardPage1.HelpText

    End Sub

    ''' <summary>
    ''' Filled by gpRoutes_getName when the output button is clicked; Finish reads its fullName,
    ''' classReplace and location members.
    ''' </summary>
    Dim locNewLayer As ClassArgs
    ''' <summary>
    ''' Set each time a polygon layer is selected.
    ''' </summary>
    Dim locSpatialReference As ESRI.ArcGIS.Geometry.ISpatialReference
    Dim locPartRef As ETLinearRef

    ''' <summary>
    ''' F1 opens the same help topic as the wizard's Help button.
    ''' </summary>
    Private Sub LocateEventWizard_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Dim KeyCode As System.Windows.Forms.Keys = e.KeyCode
        Select Case KeyCode
            Case Windows.Forms.Keys.F1
                ET_Win32.WinHelp(Me.Handle.ToInt32(), gHelpFile & gStrHelpDoc)
        End Select
    End Sub

    Private Sub Wizard1_HelpClick() Handles Wizard1.HelpClick
        ET_Win32.WinHelp(Me.Handle.ToInt32(), gHelpFile & gStrHelpDoc)
    End Sub

#Region "Codice del wizard"

    Private Sub Wizard1_CancelClick() Handles Wizard1.CancelClick
        ' Only a Yes answer closes the wizard; No leaves the current page as it is.
        Dim iRes As MsgBoxResult = MsgBox(gMsgExitWizard, MsgBoxStyle.Question + MsgBoxStyle.YesNo, gMsgTitle)
        Select Case iRes
            Case MsgBoxResult.Yes
                Me.Close()
        End Select
    End Sub

    Private Sub Wizard1_OnMoveNext(ByVal NextPage As NorlaTro.WizardPage) Handles Wizard1.OnMoveNext
        ' Entering page two re-evaluates Finish so it matches the current line-layer selection.
        If NextPage Is WizardPage2 Then
            CheckPostWizardOk()
        End If
    End Sub

    Private Sub LocatePolygonsDlg_FinishClick() Handles Wizard1.FinishClick
        Dim dummyField As String
        Dim myLayer As ESRI.ArcGIS.Carto.IFeatureLayer
        Dim myFClass As ESRI.ArcGIS.Geodatabase.IFeatureClass
        Dim Rnr As Boolean
        Dim myMap As ESRI.ArcGIS.Carto.IMap
        Dim myDoc As ESRI.ArcGIS.ArcMapUI.IMxDocument
        Dim app As IApplication = gApplication
        myDoc = app.Document
        myMap = myDoc.FocusMap
        Dim lay2 As ESRI.ArcGIS.Carto.IFeatureLayer
        Dim FC2 As ESRI.ArcGIS.Geodatabase.IFeatureClass
        ' Both layers are looked up by the text shown in their combos.
        myLayer = ET_Map.GetActiveLayerFromName(cmbLay.Text)
        FC2 = myLayer.FeatureClass
        lay2 = ET_Map.GetActiveLayerFromName(cmbLay1.Text)
        FC2 = lay2.FeatureClass
        Dim tt As String
        Dim layEventi As String
        Dim FldId As String
        Dim routeFullName As String
        tt = Me.Text
        layEventi = cmbLay.Text
        dummyField = cmbLay1.Text
        FldId = cmbIdField.Text
        ' Valid because Next is enabled only after txtResult holds a name, which happens only when
        ' locNewLayer was filled.
        routeFullName = locNewLayer.fullName
        '
        ' Verifica che la Layer sia stata creata prima di eseguire il processo
        '
        If locNewLayer.classReplace Then
            If Not ET_ClassExists(locNewLayer.locationPath, locNewLayer.baseName, locNewLayer.locationCategory) Then
                Wizard1.labDescription.Text = "La classe " & locNewLayer.fullName & " non è stata creata. Il processo non può essere eseguito."
                Wizard1.labDescription.ForeColor = Color.Red
                Me.txtResult.Text = ""
                Exit Sub
            End If
        End If
        Dim parLungText As String
        ' The radio choice becomes a one-letter code: op1 gives "I", op2 gives "M", and any other
        ' state, including none checked, gives "F".
        If op1.Checked Then parLungText = "I" Else If op2.Checked Then parLungText = "M" Else parLungText = "F"
        Dim fieldNameLunghezz As String
        ' Arguments are the line layer, the polygon layer, the id field, the output name and the
        ' option code. fieldNameLunghezz starts as Nothing and is read afterward for the report.
        Rnr = locPartRef.ET_LocatePolygonsRun(dummyField, layEventi, FldId, routeFullName, parLungText, fieldNameLunghezz, myMap, "")

        Dim RndF As New Wizard20100Forms.dlgReport
        RndF.Text = tt
        If Rnr = False Then
            RndF.rtfReport.Text = gMsg3024

            ' Report sulle classi create in base dati
            '
            Call CT_Win32.AddTextToRichBoxReport(gMsg3027, tt, True)
            Call CT_Win32.AddTextToRichBoxReport(gMsg3028, "", False)
        Else
            ' In VB a Nothing string equals String.Empty, so an unset value also selects gMsg3005.
            If (fieldNameLunghezz = String.Empty) Then
                RndF.rtfReport.Text = gMsg3005
            Else
                RndF.rtfReport.Text = fieldNameLunghezz
            End If
            ' Report sulle classi create in base dati
            '
            Call CT_Win32.AddTextToRichBoxReport(gMsg3031, tt, True)
            Call CT_Win32.AddTextToRichBoxReport(gMsg3032, "", False)
        End If
        ' Places the report over the wizard's top-left corner.
        RndF.StartPosition = FormStartPosition.Manual
        RndF.Left = Me.Left
        RndF.Top = Me.Top
        Dim iRes As DialogResult = RndF.ShowDialog()
        ' The report is disposed before the wizard closes; the COM references to the document and
        ' map are released last.
        RndF.Dispose()
        Me.Close()
        ComObjects.Release(myDoc)
        ComObjects.Release(myMap)
    End Sub

#End Region

    ''' <summary>
    ''' Refreshes everything that depends on the chosen polygon layer.
    ''' </summary>
    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged
        Dim myFClass As ESRI.ArcGIS.Geodatabase.IFeatureClass
        Dim myLayer As ESRI.ArcGIS.Carto.IFeatureLayer

        myLayer = ET_Map.GetActiveLayerFromName(cmbLay.Text)
        myFClass = myLayer.FeatureClass
        Dim myDataSet As ESRI.ArcGIS.Geodatabase.IGeoDataset
        myDataSet = myFClass
        ' Passa lo spatial reference della layer alla procedura di scrittura punti
        locSpatialReference = myDataSet.SpatialReference
        '
        ' Acquisizione delle layer lineari
        '
        Dim layerList As Collection
        Dim layString As String
        Dim intFor As Integer
        layerList = New Collection
        ' The line-layer choice is reset on every polygon change, so Finish must be re-earned on
        ' page two.
        cmbLay1.Items.Clear()
        cmbLay1.Text = String.Empty

        layString = gIdLayerLinee
        layerList = ET_Map.GetLayerListByType(layString)
        For intFor = 1 To layerList.Count
            ' Load the layer string
            cmbLay1.Items.Add(layerList(intFor))
        Next intFor
        '
        '
        LoadIdFields(cmbLay.Text, 1)
        ' Shows the output and id-field controls once a layer is chosen.
        Me.cmdResultShape.Visible = True
        Me.txtResult.Visible = True
        Me.labS1.Visible = True
        Me.labS2.Visible = True
        Me.cmbIdField.Visible = True
        CheckIfOkNow()
    End Sub

    Private Sub cmdResultShape_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdResultShape.Click
        ' An output name can be requested only after a polygon layer is selected.
        If cmbLay.SelectedIndex < 0 Then
            MsgBox(gMsgNoLayerEventi, MsgBoxStyle.OkOnly, "ET GeoWizards 60")
        Else
            ' Passare parametro in argomento
            Dim getResult As Boolean = gpRoutes_getName(gMNomeLayerEv, locNewLayer, Me)
            ' A cancelled or failed request clears the name, which disables Next.
            If getResult Then
                txtResult.Text = locNewLayer.fullName
            Else
                txtResult.Text = String.Empty
            End If
            CheckIfOkNow()
        End If
    End Sub

    ''' <summary>
    ''' Next is enabled only when a polygon layer, an id field and an output name are all present;
    ''' any one missing disables it.
    ''' </summary>
    Private Sub CheckIfOkNow()

        If cmbLay.SelectedIndex < 0 Then
            Me.Wizard1.CurrentPage.NextEnabled = False
        Else
            If cmbIdField.SelectedIndex < 0 Then
                Me.Wizard1.CurrentPage.NextEnabled = False
            Else
                If txtResult.Text = String.Empty Then
                    Me.Wizard1.CurrentPage.NextEnabled = False
                Else
                    Me.Wizard1.CurrentPage.NextEnabled = True
                End If
            End If
        End If
    End Sub

    Private Sub CheckPostWizardOk()
        If cmbLay1.SelectedIndex < 0 Then Me.Wizard1.CurrentPage.FinishEnabled = False Else Me.Wizard1.CurrentPage.FinishEnabled = True
    End Sub

    ''' <summary>
    ''' Only flag 1 is handled; other values leave cmbIdField untouched.
    ''' </summary>
    Private Sub LoadIdFields(ByVal layerName As String, ByVal flag As Integer)
        Dim myFClass As ESRI.ArcGIS.Geodatabase.IFeatureClass
        Dim myFld As ESRI.ArcGIS.Geodatabase.IField = Nothing
        Dim myFlds As ESRI.ArcGIS.Geodatabase.IFields
        Dim myLayer As ESRI.ArcGIS.Carto.IFeatureLayer
        Dim intf As Integer

        myLayer = ET_Map.GetActiveLayerFromName(layerName)
        myFlds = myLayer.FeatureClass.Fields

        Select Case flag
            Case 1

                cmbIdField.Items.Clear()
                ' Field indexes are zero-based, so the loop runs up to FieldCount - 1.
                For intf = 0 To myFlds.FieldCount - 1
                    myFld = myFlds.Field(intf)

                    Select Case myFld.Type
                        ' Only integer, small integer, string and object id fields are offered as
                        ' identifiers.
                        Case ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeInteger, ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeSmallInteger, ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeString, ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeOID
                            cmbIdField.Items.Add(myFld.Name)
                    End Select
                Next intf
        End Select
    End Sub

    ''' <summary>
    ''' Keeps Finish in step with the line-layer selection.
    ''' </summary>
    Private Sub cmbLay1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLay1.SelectedIndexChanged
        CheckPostWizardOk()
    End Sub
End Class
End Namespace
