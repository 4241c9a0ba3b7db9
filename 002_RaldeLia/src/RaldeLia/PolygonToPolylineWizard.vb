Namespace RaldeLia
Public Class PolygonToPolylineWizard
    ''' <summary>
    ''' Filled only by Create_Layer when the user defines the result layer; FinishClick reads its
    ''' name, replace flag and location from here.
    ''' </summary>
    Dim NewLay As DefLayerToCreate
    Dim TorvaRia As etgw_100_92.WGTEGeneralFR
    'NewLay: guarda la información de la creación de la capa de destino
    'TorvaRia: Clase general con funciones de geoprocesamiento
    'txtResult: TextBox de resultado, contiene solo un nombre de capa

    'Cuando se crea el formulario
    Public Sub New()
        System.Windows.Forms.Application.DoEvents()
        InitializeComponent()
        'Iniciar el array de capas
        Dim ColLay As New Collection
        ColLay = modPublic.GetLayers("")
        ' A missing collection and an empty one both end the same way, before TorvaRia is created.
        If ColLay Is Nothing Then
            MsgBox("No input layer contains polygon features.", MsgBoxStyle.OkOnly, "Polygon to Polyline")
            Me.Close()
            Exit Sub
        End If
        Select Case ColLay.Count
            Case 0
                MsgBox("No input layer contains polygon features.", MsgBoxStyle.OkOnly, "Polygon to Polyline")
                Me.Close()
                Exit Sub
            Case Else
                Dim i As Integer
                For i = 1 To ColLay.Count
                    cmbLay.Items.Add(ColLay.Item(i))
                Next
        End Select
        TorvaRia = New etgw_100_92.WGTEGeneralFR
        Me.WizardPage1.HelpText = "Ready"
    End Sub

#Region "Evento del formulario de la ayuda"

    Private Sub PolygonToPolylineWizard_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Select Case e.KeyCode
            Case Windows.Forms.Keys.F1
                ' This works while a child control has focus because KeyPreview is set, so the
                ' form sees the key first.
                Call LaunchHelpForTopic(Me.Handle.ToInt32, "Polygon_to_Polyline.htm")
        End Select
    End Sub

#End Region

#Region "Evento del formulario de wizard"
    'Evento del formulario de wizard
    Private Sub Wizard1_HelpClick() Handles Wizard1.HelpClick
        Call LaunchHelpForTopic(Me.Handle.ToInt32, "Polygon_to_Polyline.htm")
    End Sub
    'boton de cancelación
    Private Sub Wizard1_CancelClick() Handles Wizard1.CancelClick
        'salir del formulario wizard
        Dim r As MsgBoxResult
        ' Only Yes closes the wizard; No leaves it open with its state unchanged.
        r = MsgBox("Confirm exit?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "Polygon to Polyline")
        If r = MsgBoxResult.Yes Then
            Me.Close()
            Exit Sub
        Else
            Exit Sub
        End If
    End Sub

    'evento de avance
    Private Sub Wizard1_OnMoveNext(ByVal NextPage As NorlaTro.WizardPage) Handles Wizard1.OnMoveNext

    End Sub

    'boton de completar
    Private Sub Wizard1_FinishClick() Handles Wizard1.FinishClick
        'Función de paso a polilínea
        'convierte las áreas a líneas
        '---------------------------
        Dim boolPasar2Line As Boolean
        Dim strInicial As String
        Dim FrMsg As WGTEMsg
        Dim RefApp As ESRI.ArcGIS.Framework.IApplication = CType(Application, ESRI.ArcGIS.Framework.IApplication)
        Dim m_Map As ESRI.ArcGIS.Carto.IMap
        Dim RefM As ESRI.ArcGIS.ArcMapUI.IMxDocument = CType(RefApp.Document, ESRI.ArcGIS.ArcMapUI.IMxDocument)
        m_Map = RefM.FocusMap

        Dim NombreFormulario As String = Me.Text
        Dim SelLayer As String
        SelLayer = Me.cmbLay.Text
        Dim salida As String
        Dim NewLayer As String
        NewLayer = NewLay.fullName

        'Si se reemplaza una capa existente, eliminarla primero
        If NewLay.classReplace Then
            ' An existing layer that is being replaced is deleted first; if that fails the run is
            ' aborted, its name is shown in red and the result name is cleared.
            If Not Delete_Layer(NewLay.locationPath, NewLay.baseName, NewLay.locationCategory) Then
                Me.Wizard1.labDescription.Text = "" & NewLay.fullName & ""
                Me.Wizard1.labDescription.ForeColor = Color.Red
                txtResult.Text = ""
                Exit Sub
            End If
        End If

        salida = String.Empty
        strInicial = "--------------------------------------------"
        Dim strProcessing As String = "Processing..."

        '-----------------------------------------------------------------
        'Lanzar proceso de cambio de polígonos a líneas
        Dim tempDatasets As Boolean = WriteText(strProcessing, NombreFormulario, True)
        ' salida starts empty; when the run fails and salida is still empty, the user is pointed
        ' to the log file instead.
        boolPasar2Line = TorvaRia.ET_PolygonToPolylineRun(SelLayer, NewLayer, m_Map, salida)
        FrMsg = New WGTEMsg
        FrMsg.Text = NombreFormulario
        If boolPasar2Line Then
            FrMsg.txtmsg.Text = "Process succesfully finished!"
            Dim bolDatasets As Boolean = WriteText("", NombreFormulario, True)
            WriteText("...", "", False)
        Else
            If salida = String.Empty Then
                FrMsg.txtmsg.Text = "See attached log file for more details."
            Else
                FrMsg.txtmsg.Text = salida
            End If
            Dim bolDatasets02 As Boolean = WriteText("--------------------------------------------", NombreFormulario, True)
            Dim bolDatasets022 As Boolean = WriteText("...", "", False)
        End If
        ' Manual placement puts the message at the wizard's top-left corner.
        FrMsg.StartPosition = FormStartPosition.Manual
        FrMsg.Left = Me.Left
        FrMsg.Top = Me.Top
        Dim r As DialogResult = FrMsg.ShowDialog()
        FrMsg.Dispose()
        '-----------------------------------------------------------------
        Me.Close()

        'Quitar referencias basura
        FreeObject(RefM)
        FreeObject(m_Map)
    End Sub

    'Caja de Selección de Capa
    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged
        'Activar los controles del nombre de la capa de resultados
        labS1.Visible = True
        ' The result controls start hidden and appear once a source layer is chosen.
        txtResult.Visible = True
        cmdResultShape.Visible = True
        CheckFinish()
    End Sub

    'Botón de creación de la nueva capa
    Private Sub cmdResultShape_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdResultShape.Click
        ' The result layer can only be defined after a source layer is chosen.
        If cmbLay.SelectedIndex < 0 Then
            Dim r As MsgBoxResult
            r = MsgBox("Select first the layer with the polygons to be converted.", , "ArcGIS Error")
            Exit Sub
        End If
        Dim NameLayerToCreate As String = "Polyline"
        'Sacar la ventana de creación de capa
        If Create_Layer(NameLayerToCreate, NewLay, Me) Then 'True, se ha definido la capa
            txtResult.Text = NewLay.fullName
        Else
            txtResult.Text = String.Empty
        End If
        'Chequear el botón terminar
        CheckFinish()
    End Sub

    'Chequear el botón terminar
    Private Sub CheckFinish()
        ' Chequear si hay una capa elegida para el resultado
        If cmbLay.SelectedIndex < 0 Then
            ' Finish needs both a source layer and a non-empty result name; this runs after every
            ' change to either.
            Me.Wizard1.CurrentPage.FinishEnabled = False
            Exit Sub
        End If
        ' Chequear si se ha definido el nombre del archivo de resultado
        Select Case txtResult.Text
            Case String.Empty
                Me.Wizard1.CurrentPage.FinishEnabled = False
                Exit Sub
        End Select
        Me.Wizard1.CurrentPage.FinishEnabled = True
    End Sub
#End Region

End Class
End Namespace
