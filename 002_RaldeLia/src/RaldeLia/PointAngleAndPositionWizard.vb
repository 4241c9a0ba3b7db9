' A two-page wizard form that collects two point layers from the current map, an output feature
' class and a snap tolerance, then runs a point angle and position routine and shows its outcome
' in a results dialog. The constructor fills both layer lists and closes the form if either list
' comes back empty. Picking the first layer and an output class enables Next through
' CheckNexOutputLayer. Picking the second layer proposes a tolerance, and SnapTolerance then
' enables Finish. Finish reads the output class stored in myLayCreate, checks whether it can be
' replaced, runs the routine on myTXT and then closes the wizard.
Imports NorlaTro.Wizard

Imports ESRI.ArcGIS
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.DataSourcesGDB

Imports ESRI.ArcGIS.esriSystem

Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Catalog

Namespace RaldeLia
Public Class PointAngleAndPositionWizard
    ''' <summary>
    ''' Filled by AppUtil.GetOutputClass in cmdResultShape_Click. Finish reads its fullName and
    ''' replace settings, so a successful GetOutputClass call must come first.
    ''' </summary>
    Private myLayCreate As AppUtil.OutputClassInfo
    ''' <summary>
    ''' Runs the actual computation in Finish. It is created only after both layer lists are filled,
    ''' because every earlier failure exits the constructor first.
    ''' </summary>
    Private myTXT As etgw_100_92.WGTEGeneralFR

    Public Sub New()
        MyBase.New()

        Application.DoEvents()

        'Chiamata necessaria per il Progettazione Windows Form.
        InitializeComponent()

        'Cerco i layers puntuali della vista
        Dim cLayer As Collection = New Collection
        Dim sString As String
        sString = FileIdc.msg15813
        ' Each of the two calls passes a different filter string and fills its own combo. A
        ' Nothing result and an empty collection are handled the same way: a message is shown, the
        ' form is closed and the constructor exits.
        cLayer = LayerUtil.getPointLayerAll(sString)
        If cLayer Is Nothing Then
            Dim msgResult As MsgBoxResult
            msgResult = MsgBox(FileIdc.msg109534, MsgBoxStyle.OkOnly, FileIdc.msg109593)
            Me.Close()
            Exit Sub
        Else
            If cLayer.Count = 0 Then
                Dim msgResult As MsgBoxResult
                msgResult = MsgBox(FileIdc.msg109534, MsgBoxStyle.OkOnly, FileIdc.msg109593)
                Me.Close()
                Exit Sub
            Else
                Dim i As Integer
                ' VB Collection items are 1-based, so the loop runs from 1 to Count inclusive.
                For i = 1 To cLayer.Count
                    Me.cmbLay.Items.Add(cLayer.Item(i))
                Next

                Dim cLayer1 As Collection
                Dim sString1 As String
                sString1 = FileIdc.msg7680
                cLayer1 = LayerUtil.getPointLayerAll(sString1)
                If cLayer1 Is Nothing Then
                    Dim msgResult As MsgBoxResult
                    msgResult = MsgBox(FileIdc.msg109534, MsgBoxStyle.OkOnly, FileIdc.msg109593)
                    Me.Close()
                    Exit Sub
                Else
                    If cLayer1.Count = 0 Then
                        Dim msgResult As MsgBoxResult
                        msgResult = MsgBox(FileIdc.msg109534, MsgBoxStyle.OkOnly, FileIdc.msg109593)
                        Me.Close()
                        Exit Sub
                    Else
                        For i = 1 To cLayer1.Count
                            Me.cmbLay1.Items.Add(cLayer1.Item(i))
                        Next
                    End If
                End If
            End If
        End If


        myTXT = New etgw_100_92.WGTEGeneralFR
        Me.WizardPage1.HelpText = FileIdc.msg174667
        ' Both pages show the same help text in the wizard description label.
        Me.WizardPage2.HelpText = Me.WizardPage1.HelpText

    End Sub

    Private Sub Form2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Dim i As Integer
        i = e.KeyCode
        Select Case i
            Case Keys.F1
                ' F1 opens the same help topic as the wizard Help button.
                Call HelpUtil.ShowHTMLHelpByTopic(Me.Handle.ToInt32, FileIdc.msg174616)
        End Select
    End Sub
    Private Sub Wizard1_HelpClick() Handles Wizard1.HelpClick
        Call HelpUtil.ShowHTMLHelpByTopic(Me.Handle.ToInt32, FileIdc.msg174616)
    End Sub
    Private Sub Wizard1_CancelClick() Handles Wizard1.CancelClick
        Dim msgResult As MsgBoxResult
        msgResult = MsgBox(FileIdc.msg109046, MsgBoxStyle.Question + MsgBoxStyle.YesNo, FileIdc.msg109131)

        If msgResult = MsgBoxResult.Yes Then
            Me.Close()
        End If
    End Sub
    Private Sub Wizard1_OnMoveNext(ByVal curpage As NorlaTro.WizardPage) Handles Wizard1.OnMoveNext
        ' Leaving the second page re-evaluates whether Finish may be enabled.
        If curpage Is Me.WizardPage2 Then
            SnapTolerance()
        End If
    End Sub

    Private Sub Wizard1_FinishClick() Handles Wizard1.FinishClick
        Dim RetVal As Boolean
        Dim pTXT As ResultsForm
        Dim mstrError As String

        'Prendo l'istanza ad Arcmap 
        Dim pApp As ESRI.ArcGIS.Framework.IApplication
        pApp = AppUtil.ThisApp

        'prendo il corrente documento
        Dim pDoc As ESRI.ArcGIS.ArcMapUI.IMxDocument
        pDoc = pApp.Document

        'prendo la collection dei layer del documento corrente
        Dim pMap As ESRI.ArcGIS.Carto.IMap
        pMap = pDoc.FocusMap
        'chiamo la routine

        Dim mTitle As String = Me.Text
        Dim vLayerName As String = Me.cmbLay.Text
        Dim vLayerName1 As String = Me.cmbLay1.Text

        ' Converts the text typed in txtTolerance, whose KeyPress handler limits input to numeric
        ' characters.
        Dim SnapTolerance As Double = CDbl(Me.txtTolerance.Text)
        Dim OutPutQualifiedClassName As String

        OutPutQualifiedClassName = myLayCreate.fullName

        'se il layer di output deve essere sovrascritto controllo se e' utilizzato con lock condivisi
        If myLayCreate.classReplace Then
            If Not AppUtil.CanReplaceClass(myLayCreate.locationPath, myLayCreate.baseName, myLayCreate.locationCategory) Then
                Me.Wizard1.labDescription.Text = FileIdc.msg110463 & myLayCreate.fullName & FileIdc.msg110498
                Me.Wizard1.labDescription.ForeColor = Color.Red
                Me.txtResult.Text = ""
                Exit Sub
            End If
        End If

        mstrError = String.Empty
        Dim myref As String = FileIdc.msg109163
        Dim mtit As String = FileIdc.msg109206
        ' The start of the operation is logged before the run. One of two outcome messages is
        ' logged after it.
        Call UIUtil.LogOperation(mtit, mTitle, True)

        ' The routine returns a Boolean and can report text through mstrError. False shows a
        ' failure message. True with an empty mstrError shows a success message. True with text in
        ' mstrError shows that text instead.
        RetVal = myTXT.ET_PointAngleAndPositionRun(vLayerName, vLayerName1, OutPutQualifiedClassName, myref, SnapTolerance, pMap, mstrError)

        pTXT = New ResultsForm
        pTXT.Text = mTitle
        If RetVal = False Then
            pTXT.txtResult.Text = FileIdc.msg53674
            Call UIUtil.LogOperation(FileIdc.msg109219, mTitle, True)
            Call UIUtil.LogOperation(FileIdc.msg109238, "", False)
        Else
            If mstrError = String.Empty Then
                pTXT.txtResult.Text = FileIdc.msg109329
            Else
                pTXT.txtResult.Text = mstrError
            End If
            Call UIUtil.LogOperation(FileIdc.msg109519, mTitle, True)
            Call UIUtil.LogOperation(FileIdc.msg109238, "", False)
        End If
        ' Manual positioning puts the results dialog on the wizard's top-left corner rather than
        ' letting Windows choose a place.
        pTXT.StartPosition = FormStartPosition.Manual
        pTXT.Left = Me.Left
        pTXT.Top = Me.Top

        pTXT.ShowDialog()
        pTXT.Dispose()

        ' The wizard closes only after the modal results dialog is dismissed. The COM references
        ' to the document and map are then released.
        Me.Close()

        Call UtilAO.ReleaseCOM(pDoc)
        Call UtilAO.ReleaseCOM(pMap)

    End Sub

    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged


        ' Choosing the first layer reveals the output-class controls and rechecks whether Next is
        ' allowed.
        Me.cmdResultShape.Visible = True
        Me.txtResult.Visible = True
        Me.labS1.Visible = True
        CheckNexOutputLayer()

    End Sub

    Private Sub cmdResultShape_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdResultShape.Click

        ' An output class can only be chosen after a first layer is selected.
        If Me.cmbLay.SelectedIndex < 0 Then
            Dim msgResult As MsgBoxResult
            msgResult = MsgBox(FileIdc.msg110688, MsgBoxStyle.OkOnly, FileIdc.msg214)
            Exit Sub
        Else
            If AppUtil.GetOutputClass(FileIdc.msg110739, myLayCreate, Me) Then
                Me.txtResult.Text = myLayCreate.fullName
            Else
                Me.txtResult.Text = String.Empty
            End If

            CheckNexOutputLayer()

        End If

    End Sub

    Private Sub CheckNexOutputLayer()
        ' Next is enabled on the current page only when a first layer is selected and an output
        ' name is present. Any other state keeps it disabled.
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


    ''' <summary>
    ''' Proposes a default tolerance from the combined extent of both layers, measured in the first
    ''' layer's spatial reference.
    ''' </summary>
    Private Sub cmbLay1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLay1.SelectedIndexChanged
        'recupeo la classe
        Try


            Dim pFeatureLayer As ESRI.ArcGIS.Carto.IFeatureLayer
            Dim pFeatureClass As ESRI.ArcGIS.Geodatabase.IFeatureClass
            pFeatureLayer = LayerUtil.getLayerByName(cmbLay.Text)
            pFeatureClass = pFeatureLayer.FeatureClass
            Dim pSourceDS As ESRI.ArcGIS.Geodatabase.IGeoDataset = pFeatureClass
            Dim sourceSpatialReference As ESRI.ArcGIS.Geometry.ISpatialReference = pSourceDS.SpatialReference
            Dim sourceExtent As ESRI.ArcGIS.Geometry.IEnvelope = pSourceDS.Extent
            ' If either layer's extent is empty, the form closes and explains why, since no
            ' tolerance can be derived.
            If sourceExtent.IsEmpty Then
                Me.Close()
                Dim msgResult As MsgBoxResult
                msgResult = MsgBox(FileIdc.msg172661, MsgBoxStyle.Information, FileIdc.msg214)
                Exit Sub
            End If

            Dim FeatureLayer1 As ESRI.ArcGIS.Carto.IFeatureLayer
            FeatureLayer1 = LayerUtil.getLayerByName(cmbLay1.Text)
            Dim pSourceDS1 As ESRI.ArcGIS.Geodatabase.IGeoDataset = FeatureLayer1
            Dim sourceExtent1 As ESRI.ArcGIS.Geometry.IEnvelope = pSourceDS1.Extent
            If sourceExtent1.IsEmpty Then
                Me.Close()
                Dim msgResult As MsgBoxResult
                msgResult = MsgBox(FileIdc.msg172732, MsgBoxStyle.Information, FileIdc.msg214)
                Exit Sub
            End If
            Dim RowSpatialReference As ESRI.ArcGIS.Geometry.ISpatialReference = pSourceDS.SpatialReference

            ' The second extent is projected into the first layer's reference before the union, so
            ' both envelopes share units.
            sourceExtent1.Project(sourceSpatialReference)
            sourceExtent.Union(sourceExtent1)
            Dim x As Double
            ' The tolerance is the longer side divided by 50. For example, a width of 5000 and a
            ' height of 2000 give 5000 / 50 = 100.
            If sourceExtent.Width > sourceExtent.Height Then
                x = sourceExtent.Width / 50
            Else
                x = sourceExtent.Height / 50
            End If


            'Tolerance
            Dim sSis As String
            sSis = UtilAO.MapUnitsName(sourceSpatialReference)
            ' The value is formatted with a resource format string, and the unit label comes from
            ' the first layer's spatial reference.
            Me.txtTolerance.Text = x.ToString(FileIdc.msg52153)
            Me.lblUnits.Text = sSis

            Me.txtTolerance.Visible = True
            Me.labTolerance.Visible = True
            Me.lblUnits.Visible = True
            SnapTolerance()
        Catch ex As Exception
            ' Any error while deriving the tolerance is shown in a message box, and the form stays
            ' open.
            Dim msgResult As MsgBoxResult
            msgResult = MsgBox(ex.Message, MsgBoxStyle.Exclamation, FileIdc.msg214)
        End Try
    End Sub

    Private Sub txtTolerance_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtTolerance.KeyPress
        Dim KeyChar As Char
        Dim SenderCauto As System.Windows.Forms.TextBox = sender
        KeyChar = e.KeyChar
        ' UtilAO.KeyAscii_Double decides whether the keystroke is rejected. Setting Handled to
        ' True discards it.
        e.Handled = UtilAO.KeyAscii_Double(SenderCauto, KeyChar, False)
    End Sub

    Private Sub txtTolerance_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTolerance.TextChanged
        ' Every edit of the tolerance re-evaluates the Finish button.
        SnapTolerance()
    End Sub

    Private Sub SnapTolerance()
        ' Finish is enabled only when a second layer is chosen and the tolerance text is
        ' non-empty. When both hold, the description label goes back to the page help text in the
        ' normal colour, replacing any red message left by Finish.
        If Me.cmbLay1.SelectedIndex < 0 Then
            Me.Wizard1.CurrentPage.FinishEnabled = False
            Exit Sub
        End If
        If Me.txtTolerance.Text = String.Empty Then
            Me.Wizard1.CurrentPage.FinishEnabled = False
            Exit Sub
        End If
        'Valore ammissibile
        Me.Wizard1.labDescription.Text = Me.Wizard1.CurrentPage.HelpText
        Me.Wizard1.labDescription.ForeColor = SystemColors.ControlText
        Me.Wizard1.CurrentPage.FinishEnabled = True
    End Sub

End Class
End Namespace
