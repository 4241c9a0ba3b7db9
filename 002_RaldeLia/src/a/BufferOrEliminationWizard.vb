' A two-purpose wizard form collects the inputs for either a buffer run or an elimination run,
' depending on the function name given to the constructor. The constructor fills both layer combo
' boxes from the map, relabels the controls for the chosen function, wires the events, and sets
' the starting Next state. CheckPages re-evaluates page navigation whenever a layer, the value
' text or the output choice changes. FinishClick reads the combo texts, the parsed value and the
' output dataset chosen through cmdResultShape_Click, and hands them to the run object created in
' the constructor.
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.DataSourcesFile

Imports NorlaTro

Namespace a
Friend Class BufferOrEliminationWizard
    Inherits System.Windows.Forms.Form

#Region "Control Definition"
    ' operator shape
    Private m_sFun As String
    ''' <summary>
    ''' Passed to RaldeLia.OutputDataset.Choose; after a successful choice its fullName is shown in
    ''' txtResult and later given to the run as the output.
    ''' </summary>
    Private m_sOperator_Shape As RaldeLia.OutputDataset

#End Region

#Region "Form Constructors"
    Public Sub New(ByVal sFun As String)
        MyBase.New()
        Application.DoEvents()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' save the name of the function
        m_sFun = sFun

        Dim pLayers As New Collection

        Dim sWS_Type As String = "deprecate_this_12345721935"
        pLayers = RaldeLia.MapLayers.Names(sWS_Type)

        ' A Nothing collection and an empty one give the same message; Exit Sub skips filling the
        ' combos and wiring the handlers.
        If (pLayers Is Nothing) Then
            MsgBox("Request not possible, ArcMap does not contain any applicable layer to process.", MsgBoxStyle.OkOnly, "No layer found")
            Me.Close()
            Exit Sub
        End If
        If (pLayers.Count = 0) Then
            MsgBox("Request not possible, ArcMap does not contain any applicable layer to process.", MsgBoxStyle.OkOnly, "No layer found")
            Me.Close()
            Exit Sub
        End If

        ' ADD LAYERS TO COMBOBOX
        Dim i As Integer
        ' The Collection is indexed from 1. Both combos get the same items in the same order, so
        ' an index in one names the same layer in the other.
        For i = 1 To pLayers.Count
            cmbLay.Items.Add(pLayers(i))
            cmbLay1.Items.Add(pLayers(i))
        Next i

        ' build a new VelriVan Object
        m_pEmptyGeoWiz = New etgw_100_92.WGTEGeneralFR

        ' Any function name other than the two known ones leaves the designer's labels as they
        ' are.
        If (m_sFun = BufferOrElimination.sGBufferName) Then
            labFrom.Text = "Oggetto Area da bufferizzare"
            labTo.Visible = False
            txtPar4.Visible = False

            labMethod.Text = "Distanza di bufferizzazione"
            labParams.Text = "A) seleziona questa opzione se hai caricato il buffer nella mappa"

            chkSel.Text = "Creami una feature class (ad esempio in un geodb)"
            op2.Text = "Crea un nuovo shapefile e caricalo in locale"

            Me.Text = "Bufferizzazione di un'area"

            Me.Wizard1.HelpTitle = BufferOrElimination.sGBufferName
            Me.WizardPage1.HelpText = "In questo passaggio, vengono settati i parametri richiesti dalla funzione di bufferizzazione"
        ElseIf (m_sFun = BufferOrElimination.sGEliminationName) Then
            labFrom.Text = "Oggetto Poligonale da assorbire nei poligoni oggetto"
            txtPar4.Visible = True
            labTo.Visible = True

            labMethod.Text = "Valore della Soglia"
            labParams.Text = "A) seleziona questa opzione se hai caricato il buffer nella mappa"

            chkSel.Text = "Creami una feature class (ad esempio in un geodb)"
            op2.Text = "Crea un nuovo shapefile e caricalo in locale"

            Me.Text = "Assorbimento di un'area"

            Me.Wizard1.HelpTitle = BufferOrElimination.sGEliminationName
            Me.WizardPage1.HelpText = "In questo passaggio, seleziona lo shapefile da" & ControlChars.NewLine & "assorbire nei poligoni oggetto e setta un valore per il parametro" & ControlChars.NewLine & "soglia (si tratta di un'area, in unita' mappa al quadrato)"
        End If

        ' Pages 2 and 3 reuse page 1's help text for either function.
        Me.WizardPage2.HelpText = Me.WizardPage1.HelpText
        Me.WizardPage3.HelpText = Me.WizardPage1.HelpText

        AddHandler Me.KeyDown, AddressOf Form_KeyDown
        AddHandler Wizard1.HelpClick, AddressOf Wizard1_HelpClick
        AddHandler Wizard1.CancelClick, AddressOf Wizard1_CancelClick
        AddHandler Wizard1.FinishClick, AddressOf Wizard1_FinishClick
        AddHandler Wizard1.OnMoveNext, AddressOf Wizard1_OnMoveNext
        AddHandler cmdResultShape.Click, AddressOf cmdResultShape_Click
        ' txtResult has no handler of its own; cmdResultShape_Click calls CheckPages after each
        ' choice instead.
        AddHandler cmbLay.SelectedIndexChanged, AddressOf CheckPages
        AddHandler cmbLay1.SelectedIndexChanged, AddressOf CheckPages
        AddHandler txtPar1.TextChanged, AddressOf CheckPages
        AddHandler txtPar1.KeyPress, AddressOf txtPar1_KeyPress
        ' Runs once with no sender so the Next buttons match the starting controls before any
        ' event fires.
        CheckPages(Nothing, EventArgs.Empty)
    End Sub

    Private Sub Form_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
        ' F1 anywhere on the form does the same as the wizard's help button.
        If e.KeyCode = Keys.F1 Then Wizard1_HelpClick()
    End Sub

    Private Sub Wizard1_HelpClick()
        ShowHelpTopic(Me.Handle.ToInt32, "")
    End Sub

    Private Sub Wizard1_CancelClick()
        Me.Close()
    End Sub

    ''' <summary>
    ''' Runs the function on the choices: the buffer of the second page's layer by the distance, or
    ''' the first page's layer's polygons under the threshold (an area) absorbed into the second
    ''' page's layer's polygons; the run adds the output to the map. Logs and reports the outcome.
    ''' </summary>
    Private Sub Wizard1_FinishClick()
        Dim pMap As ESRI.ArcGIS.Carto.IMap = RaldeLia.MapLayers.FocusMap()
        Dim sMessage As String = String.Empty
        Dim bResult As Boolean
        RaldeLia.ETGWLog.WriteToLog(RaldeLia.ResourceText.GetText(109206), Me.Text, True)
        If m_sFun = BufferOrElimination.sGBufferName Then
            ' The buffer passes only the second page's layer; cmbLay's text is not used here. The
            ' text "25" becomes 25.0.
            bResult = m_pEmptyGeoWiz.ET_BufferRun(cmbLay1.Text, m_sOperator_Shape.fullName, CDbl(txtPar1.Text), pMap, sMessage)
        Else
            ' Any m_sFun that is not the buffer name takes this elimination branch.
            bResult = m_pEmptyGeoWiz.ET_EliminationRun(cmbLay.Text, cmbLay1.Text, m_sOperator_Shape.fullName, CDbl(txtPar1.Text), pMap, sMessage)
        End If
        RaldeLia.DialogRuns.Ended(Me, bResult, sMessage)
    End Sub

    ''' <summary>The buffer's layer on the second page starts as the one chosen on the first.</summary>
    Private Sub Wizard1_OnMoveNext(ByVal page As NorlaTro.WizardPage)
        ' Copies the index only while cmbLay1 has no selection, so a layer the user already picked
        ' is kept.
        If page Is WizardPage2 AndAlso m_sFun = BufferOrElimination.sGBufferName AndAlso cmbLay1.SelectedIndex < 0 Then cmbLay1.SelectedIndex = cmbLay.SelectedIndex
    End Sub

    Private Sub cmdResultShape_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' If Choose returns False, txtResult keeps its previous text, and the Next state is still
        ' rechecked.
        If RaldeLia.OutputDataset.Choose("", m_sOperator_Shape, Me) Then txtResult.Text = m_sOperator_Shape.fullName
        CheckPages(sender, e)
    End Sub

    ''' <summary>Next needs a layer and an output, then the second layer and a distance or threshold above zero.</summary>
    Private Sub CheckPages(ByVal sender As Object, ByVal e As EventArgs)
        WizardPage1.NextEnabled = cmbLay.SelectedIndex >= 0 AndAlso txtResult.Text <> ""
        ' AndAlso stops at IsNumeric, so text such as "abc" never reaches CDbl. "0" or "-5"
        ' disables Next, while "2.5" enables it.
        WizardPage2.NextEnabled = cmbLay1.SelectedIndex >= 0 AndAlso IsNumeric(txtPar1.Text) AndAlso CDbl(txtPar1.Text) > 0
    End Sub

    Private Sub txtPar1_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs)
        ' When KeyFilter.Reject returns True, setting Handled keeps the character out of the value
        ' box.
        e.Handled = RaldeLia.KeyFilter.Reject(sender, e.KeyChar)
    End Sub
#End Region

#Region "menu definition"
    ''' <summary>
    ''' Created once in the constructor and used only when the wizard finishes.
    ''' </summary>
    Dim m_pEmptyGeoWiz As etgw_100_92.WGTEGeneralFR
#End Region

End Class
End Namespace
