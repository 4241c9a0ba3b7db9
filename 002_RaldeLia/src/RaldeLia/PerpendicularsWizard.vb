' Runs a two-page wizard for generating perpendiculars between two feature layers of the current
' map. The constructor fills both layer combos, and page 1 then takes a first layer and an output
' dataset, stored in m_ResultFile. Choosing the second layer suggests a size from the two layers'
' combined extent. Finish passes all these values to ImageClassFR.ET_PerpendicularsRun and shows
' the outcome in an ErrorTraze dialog. Finish depends on m_ResultFile already having been filled
' by cmdResultShape_Click.
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

Namespace RaldeLia
Public Class PerpendicularsWizard

    ''' <summary>
    ''' Filled only by FileFormat in cmdResultShape_Click. Page 1's Next stays disabled until
    ''' txtResult holds a name, so Finish normally reads a populated value.
    ''' </summary>
    Private m_ResultFile As Utilities.WizardFunctions.OutputFile
    ''' <summary>
    ''' Created at the end of the constructor and used only in Wizard1_FinishClick to run the
    ''' process.
    ''' </summary>
    Private ImageClassFR As etgw_100_92.WGTEGeneralFR

    Public Sub New()
        MyBase.New()
        Application.DoEvents()
        '
        ' Required for Windows Form Designer support
        '
        InitializeComponent()

        ' Rellena el combo de los temas
        Dim resNodes As New Collection
        Dim valor As Integer
        ' The layer list is fetched separately for each combo, and each fetch is checked on its
        ' own. A missing or empty list closes the form and leaves the constructor early, so
        ' ImageClassFR is not created in that case.
        resNodes = Utilities.LayerFunctions.GetFeatureLayersOfTOC("")
        If resNodes Is Nothing Then
            MsgBox("", MsgBoxStyle.OkOnly, "")
            Me.Close()
            Exit Sub
        End If
        If (resNodes.Count = 0) Then
            MsgBox("", MsgBoxStyle.OkOnly, "")
            Me.Close()
            Exit Sub
        End If
        ' The VB Collection is 1-based, so the loop runs from 1 to Count.
        For valor = 1 To resNodes.Count
            cmbLay.Items.Add(resNodes(valor))
        Next valor
        resNodes = Utilities.LayerFunctions.GetFeatureLayersOfTOC("")
        If resNodes Is Nothing Then
            MsgBox("", MsgBoxStyle.OkOnly, "")
            Me.Close()
            Exit Sub
        End If
        If (resNodes.Count = 0) Then
            MsgBox("", MsgBoxStyle.OkOnly, "")
            Me.Close()
            Exit Sub
        End If
        For valor = 1 To resNodes.Count
            cmbLay1.Items.Add(resNodes(valor))
        Next valor

        'Entrada de datos
        ImageClassFR = New etgw_100_92.WGTEGeneralFRClass

        ' Help the user
        Me.WizardPage1.HelpText = "Seleccione un gráfico para grabar el resultado de los perpendiculares."
        ' Page 2 reuses page 1's help text. Wizard1_OnFinishButtonEnabled_2 copies
        ' CurrentPage.HelpText back into labDescription.
        Me.WizardPage2.HelpText = WizardPage1.HelpText

    End Sub

    ' Permite presionar F1 sobre la ventana
    Private Sub Form_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode
            Case System.Windows.Forms.Keys.F1
                Dim h As Integer
                ' The form's window handle is passed to the help call as its owner; F1 and the
                ' Help button make the same call.
                h = Me.Handle.ToInt32
                Utilities.HelpFunctions.ShowHelp(h, "")
        End Select
    End Sub

    Private Sub Wizard1_HelpClick() Handles Wizard1.HelpClick
        Dim h As Integer
        h = Me.Handle.ToInt32
        Utilities.HelpFunctions.ShowHelp(h, "")
    End Sub

    Private Sub Wizard1_CancelClick() Handles Wizard1.CancelClick
        ' Only a Yes answer closes the form; No leaves the wizard where it was.
        If MsgBox("", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "") = MsgBoxResult.Yes Then
            Me.Close()
        End If
    End Sub

    Private Sub Wizard1_OnMoveNext(ByVal newPage As NorlaTro.WizardPage) Handles Wizard1.OnMoveNext
        ' The Finish state is rechecked on entering page 2, because cmbLay1 and txtTolerance may
        ' already hold values from an earlier visit.
        If newPage Is WizardPage2 Then
            Wizard1_OnFinishButtonEnabled_2()
        End If
    End Sub

    Private Sub Wizard1_FinishClick() Handles Wizard1.FinishClick

        Dim bres As Boolean
        Dim estilo As String
        Dim Formulario As Utilities.ErrorTraze
        Dim mxApp As ESRI.ArcGIS.Framework.IApplication
        Dim map As IMap
        Dim mxDoc As ESRI.ArcGIS.ArcMapUI.IMxDocument
        Dim nombreformulario As String     ' Variable para el FORMULARIO donde se envia el mensaje de resultado
        Dim res_Layfl As String
        Dim Res_labS0 As String
        Dim valtransparen As String
        Dim nom_file As String
        Dim resRepVarForm As Boolean

        mxApp = Utilities.WizardFunctions.ThisApplication
        mxDoc = mxApp.Document
        map = mxDoc.FocusMap

        nombreformulario = Me.Text

        Res_labS0 = Me.cmbLay.Text
        nom_file = m_ResultFile.fullName
        ' When an existing dataset is to be replaced, it is deleted first. If deletion fails, the
        ' name is shown in red, txtResult is cleared and the process does not run.
        If m_ResultFile.classReplace Then
            If Not Utilities.WizardFunctions.DeleteDataset(m_ResultFile.locationPath, m_ResultFile.baseName, m_ResultFile.locationCategory) Then
                Wizard1.labDescription.Text = "" & m_ResultFile.fullName & ""
                Wizard1.labDescription.ForeColor = System.Drawing.Color.Red
                txtResult.Text = ""
                Exit Sub
            End If
        End If

        res_Layfl = Me.cmbLay1.Text

        Dim ResTolerance As Double

        If Me.txtTolerance.Text <> String.Empty Then
            ResTolerance = System.Convert.ToDouble(Me.txtTolerance.Text)
        Else
            ResTolerance = Nothing
        End If

        ' valtransparen is passed to the run as empty. If the run fails and valtransparen is no
        ' longer empty, its text replaces the default result label.
        valtransparen = String.Empty
        estilo = "Perpendicular"

        ' Procesando
        resRepVarForm = Utilities.ReportFunctions.RepVarForm("", nombreformulario, True)
        bres = ImageClassFR.ET_PerpendicularsRun(Res_labS0, res_Layfl, nom_file, estilo, ResTolerance, map, valtransparen)
        Formulario = New Utilities.ErrorTraze
        Formulario.Text = nombreformulario

        ' Both branches make the same RepVarForm calls and differ only in the text placed in
        ' lblResult.
        If bres = True Then
            Formulario.lblResult.Text = ""
            resRepVarForm = Utilities.ReportFunctions.RepVarForm("", nombreformulario, True)

            resRepVarForm = Utilities.ReportFunctions.RepVarForm("", "", False)
        Else
            ' Error al ejecutar el proceso
            If valtransparen = String.Empty Then
                Formulario.lblResult.Text = ""
            Else
                Formulario.lblResult.Text = valtransparen
            End If

            resRepVarForm = Utilities.ReportFunctions.RepVarForm("", nombreformulario, True)
            resRepVarForm = Utilities.ReportFunctions.RepVarForm("", "", False)
        End If

        ' Manual positioning puts the result dialog at the wizard's top-left corner.
        Formulario.StartPosition = FormStartPosition.Manual
        Formulario.Left = Me.Left
        Formulario.Top = Me.Top
        Dim dr As DialogResult
        dr = Formulario.ShowDialog()
        Formulario.Dispose()

        ' The wizard closes only after the result dialog is dismissed. mxDoc and map are released
        ' after that, while mxApp is not released here.
        Me.Close()

        Utilities.FunctionsSystem.ReleaseComObject(mxDoc)

        ' Libera la memoria
        Utilities.FunctionsSystem.ReleaseComObject(map)

    End Sub

    ''' <summary>
    ''' Requires a first layer; otherwise a message is shown and nothing changes. FileFormat
    ''' receives the default base name and the form, and on success fills m_ResultFile. Either way,
    ''' Next is re-evaluated afterwards.
    ''' </summary>
    Private Sub cmdResultShape_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdResultShape.Click
        ' Grabar resultados en un gráfico NUEVO o EXISTENTE

        If cmbLay.SelectedIndex < 0 Then
            ' Error: Seleccione el tema de poligonos a clasificar
            MsgBox("", MsgBoxStyle.OkOnly, "")
            Exit Sub
        End If

        ' Recoge la ruta de la tabla para crear el nombre del nuevo gráfico
        Dim nom_file As String
        nom_file = "shape_simbolo"
        If Utilities.WizardFunctions.FileFormat(nom_file, m_ResultFile, Me) = True Then
            txtResult.Text = m_ResultFile.fullName
            ' Habilita el botón siguiente
        Else
            txtResult.Text = String.Empty
        End If
        'Valida si se puede presentar o no el siguiente
        Wizard1_OnFinishButtonEnabled()
    End Sub

    ''' <summary>
    ''' Page 1's Next is enabled only when a first layer is selected and an output name is present.
    ''' </summary>
    Private Sub Wizard1_OnFinishButtonEnabled()
        ' Valida si se puede presentar o no el botón de resultados
        If cmbLay.SelectedIndex < 0 Then
            Wizard1.CurrentPage.NextEnabled = False
            Exit Sub
        End If
        If txtResult.Text = String.Empty Then
            Wizard1.CurrentPage.NextEnabled = False
            Exit Sub
        End If
        Wizard1.CurrentPage.NextEnabled = True

    End Sub

    Private Sub cmbLay_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbLay.SelectedIndexChanged

        ' Selecting the first layer reveals the output controls, which stay visible from then on.
        Me.cmdResultShape.Visible = True
        Me.txtResult.Visible = True
        Me.labS1.Visible = True
        Wizard1_OnFinishButtonEnabled()
    End Sub

    ''' <summary>
    ''' Both layers' extents are read, and an empty extent in either closes the wizard. The second
    ''' extent is projected into the first layer's spatial reference and unioned into env, so env
    ''' covers both layers. The suggested size is the larger side divided by 50; for example, a
    ''' width of 1000 and a height of 400 gives 20. Its unit abbreviation comes from the first
    ''' layer's spatial reference.
    ''' </summary>
    Private Sub cmbLay1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLay1.SelectedIndexChanged
        Try
            Dim fl As IFeatureLayer
            fl = Utilities.LayerFunctions.GetLayerFromCombo(cmbLay.Text)
            Dim fc As IFeatureClass
            fc = fl.FeatureClass
            Dim gds As IGeoDataset
            gds = fc
            Dim spFl As ISpatialReference
            spFl = gds.SpatialReference

            Dim env As IEnvelope
            env = gds.Extent
            If env.IsEmpty = True Then
                Me.Close()
                MsgBox("El tema no tiene datos. No es posible generar el gráfico de puntos perpendiculares", MsgBoxStyle.Information, "")
                Exit Sub
            End If

            Dim fl1 As IFeatureLayer
            fl1 = Utilities.LayerFunctions.GetLayerFromCombo(cmbLay1.Text)
            Dim gds1 As IGeoDataset
            gds1 = fl1
            Dim resenv As IEnvelope
            resenv = gds1.Extent
            If resenv.IsEmpty = True Then
                Me.Close()
                MsgBox("El tema no tiene datos. No es posible generar el gráfico del formato del bloque", MsgBoxStyle.Information, "")
                Exit Sub
            End If

            'Sugiere tamaño segun el tamaño del formato
            Dim spFl1 As ISpatialReference
            spFl1 = gds.SpatialReference
            resenv.Project(spFl)
            env.Union(resenv)

            Dim Res_texto As String
            Dim Resindice As Double
            If env.Width > env.Height Then
                Resindice = env.Width / 50
            Else
                Resindice = env.Height / 50
            End If
            Res_texto = Utilities.FunctionsSystem.GetMapUnitsAbbreviation(spFl)
            ' An empty format string gives the general numeric format.
            Me.txtTolerance.Text = Resindice.ToString("")
            Me.lblUnits.Text = Res_texto

            Me.txtTolerance.Visible = True
            Me.labTolerance.Visible = True
            Me.lblUnits.Visible = True
            ' Any exception in this block is shown in a message, leaving the size fields hidden
            ' and Finish unchanged.
            Wizard1_OnFinishButtonEnabled_2()

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "")
        End Try

    End Sub

    ''' <summary>
    ''' KeyPressNumber's result becomes Handled, and a True value stops the keystroke from reaching
    ''' the box.
    ''' </summary>
    Private Sub txtTolerance_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtTolerance.KeyPress
        ' Valida la entrada de datos numéricos
        e.Handled = Utilities.FunctionsSystem.KeyPressNumber(CType(sender, TextBox), e.KeyChar, False)
    End Sub

    ''' <summary>
    ''' Every edit rechecks Finish, so clearing the box disables it.
    ''' </summary>
    Private Sub txtTolerance_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtTolerance.TextChanged
        Wizard1_OnFinishButtonEnabled_2()
    End Sub

    ''' <summary>
    ''' Finish is enabled only when a second layer is selected and the size box is not empty.
    ''' Enabling it also restores the description label's default text and colour after a red error
    ''' set by Finish.
    ''' </summary>
    Private Sub Wizard1_OnFinishButtonEnabled_2()

        ' Valida si se puede presentar o no el botón de resultados
        If cmbLay1.SelectedIndex < 0 Then
            Wizard1.CurrentPage.FinishEnabled = False
            Exit Sub
        End If
        If txtTolerance.Text = String.Empty Then
            Wizard1.CurrentPage.FinishEnabled = False
            Exit Sub
        End If
        ' Recupera el texto de descripción por defecto de la pag 2
        Wizard1.labDescription.Text = Wizard1.CurrentPage.HelpText
        Wizard1.labDescription.ForeColor = System.Drawing.SystemColors.ControlText

        Wizard1.CurrentPage.FinishEnabled = True

    End Sub

End Class
End Namespace
