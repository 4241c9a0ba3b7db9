Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.DataSourcesFile

Imports NorlaTro

Namespace a
''' <summary>
''' Wizard dialog whose labels, options and help texts depend on the function name passed to the
''' constructor.
''' </summary>
Friend Class af
    Inherits System.Windows.Forms.Form

#Region "Control Definition"
    ' operator shape
    Private m_sFun As String
    Private m_sOperator_Shape As i.ar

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
        pLayers = j.cs(sWS_Type)

        ' Nothing and an empty collection both end setup here, so no text below gets set.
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
        ' Collection is 1-based, so indexing runs from 1 to Count.
        For i = 1 To pLayers.Count
            cmbLay.Items.Add(pLayers(i))
        Next i

        ' build a new VelriVan Object
        m_pEmptyGeoWiz = New etgw_100_92.WGTEGeneralFR

        ' Only these two names are handled; any other name keeps the designer texts and
        ' visibility.
        If (m_sFun = mc6.sGBufferName) Then
            labFrom.Text = "Oggetto Area da bufferizzare"
            labTo.Visible = False
            ' Buffering needs one layer, so the target input and its label stay hidden.
            txtPar4.Visible = False

            labMethod.Text = "Distanza di bufferizzazione"
            labParams.Text = "A) seleziona questa opzione se hai caricato il buffer nella mappa"

            chkSel.Text = "Creami una feature class (ad esempio in un geodb)"
            op2.Text = "Crea un nuovo shapefile e caricalo in locale"

            Me.Text = "Bufferizzazione di un'area"

            Me.Wizard1.HelpTitle = mc6.sGBufferName
            Me.WizardPage1.HelpText = "In questo passaggio, vengono settati i parametri richiesti dalla funzione di bufferizzazione"
        ElseIf (m_sFun = mc6.sGEliminationName) Then
            labFrom.Text = "Oggetto Poligonale da assorbire nei poligoni oggetto"
            txtPar4.Visible = True
            labTo.Visible = True

            labMethod.Text = "Valore della Soglia"
            labParams.Text = "A) seleziona questa opzione se hai caricato il buffer nella mappa"

            chkSel.Text = "Creami una feature class (ad esempio in un geodb)"
            op2.Text = "Crea un nuovo shapefile e caricalo in locale"

            Me.Text = "Assorbimento di un'area"

            Me.Wizard1.HelpTitle = mc6.sGEliminationName
            Me.WizardPage1.HelpText = "In questo passaggio, seleziona lo shapefile da" & ControlChars.NewLine & "assorbire nei poligoni oggetto e setta un valore per il parametro" & ControlChars.NewLine & "soglia (si tratta di un'area, in unita' mappa al quadrato)"
        End If

        ' Copied after the branch so all three pages show page 1's help text.
        Me.WizardPage2.HelpText = Me.WizardPage1.HelpText
        Me.WizardPage3.HelpText = Me.WizardPage1.HelpText

        AddHandler Me.KeyDown, AddressOf af_KeyDown
    End Sub

    Private Sub af_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
        If e.KeyCode = Keys.F1 Then ShowHelpTopic(Me.Handle.ToInt32, "")
    End Sub
#End Region

#Region "menu definition"
    Dim m_pEmptyGeoWiz As etgw_100_92.WGTEGeneralFR
#End Region

End Class
End Namespace
