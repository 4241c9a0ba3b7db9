' A wizard form that densifies a polyline layer from the focus map into a new output class. The
' constructor fills the layer combo and creates the conversion object. Picking a layer and naming
' the output through the result button enable Next, via EntradasPaso2. The interval and deviation
' boxes enable Finish, via ValidateData. WizardFinish may first replace an existing output class,
' then calls ET_Densify with the chosen mode and values, shows the outcome in a modal report and
' closes the wizard. The output name is held in myNewFullClassName between the naming step and
' Finish.
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI


Namespace RaldeLia
Public Class DensifyWizard
    ''' <summary>
    ''' Filled by PedirNombreObjeto when the result button is clicked, then read in WizardFinish for
    ''' the output name and for whether an existing class must be replaced.
    ''' </summary>
    Private myNewFullClassName As FullClassName
    Private inputFullClassName As FullClassName
    ''' <summary>
    ''' Created only at the end of the constructor, after the layer checks, so it stays Nothing when
    ''' the wizard closes early for lack of polyline layers.
    ''' </summary>
    Dim pGConver As etgw_100_92.WGTEGeneralFR

    Public Sub New()
        System.Windows.Forms.Application.DoEvents()
        InitializeComponent()

        Dim lyFeatLayer As Collection
        lyFeatLayer = New Collection
        ' LayersToCombo returns polyline layers only. A Nothing result and an empty collection are
        ' handled the same way below: a message, then the form closes.
        lyFeatLayer = LayersToCombo(esriGeometryType.esriGeometryPolyline)

        If lyFeatLayer Is Nothing Then
            Dim dlgRes As MsgBoxResult
            dlgRes = MsgBox("No existen capas de polilíneas en el TOC.", MsgBoxStyle.OkOnly, "Asitente de densificación")
            Me.Close() : Exit Sub
        End If

        If lyFeatLayer.Count = 0 Then
            Dim dlgRes As MsgBoxResult
            dlgRes = MsgBox("No existen capas de polilíneas en el TOC.", MsgBoxStyle.OkOnly, "Asitente de densificación")
            Me.Close() : Exit Sub
        End If

        ' A VB Collection is 1-based, so the loop runs from 1 to Count inclusive.
        For i As Integer = 1 To lyFeatLayer.Count
            cmbLay.Items.Add(lyFeatLayer(i))
        Next

        pGConver = New etgw_100_92.WGTEGeneralFRClass

        WizardPage1.HelpText = "Seleccione la capa de polilínea sobre la que se van a generar los vértices."
        WizardPage2.HelpText = WizardPage1.HelpText

    End Sub

    Private Sub DensifyWizard_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        'ayuda
        If e.KeyCode = Windows.Forms.Keys.F1 Then

            RaldeLia.modUtilidadesGenerales.msHTMLHelp(Me.Handle.ToInt32, "Datamanagement_4.htm")

        End If

    End Sub

    'Ayuda 

    Private Sub WizardHelp_Click() Handles Wizard1.HelpClick
        RaldeLia.modUtilidadesGenerales.msHTMLHelp(Me.Handle.ToInt32, "Datamanagement_4.htm")
    End Sub
    Private Sub WizardCancel_Click() Handles Wizard1.CancelClick

        Dim Res As MsgBoxResult = MsgBox("Va a abandonar el asistente y no se guardarán los parámetros establecidos." & vbNewLine & "¿Está seguro que desea hacerlo?", CType(MsgBoxStyle.YesNo + MsgBoxStyle.Question, MsgBoxStyle), "Cancelar")

        If Res = MsgBoxResult.Yes Then
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Leaving page 2 re-runs ValidateData, so Finish reflects the current interval and deviation
    ''' text.
    ''' </summary>
    Private Sub OnMoveNext(ByVal CurrentPage As NorlaTro.WizardPage) Handles Wizard1.OnMoveNext
        If CurrentPage Is WizardPage2 Then
            ValidateData()
        End If
    End Sub
    Private Sub WizardFinish() Handles Wizard1.FinishClick

        Dim theApplication As IApplication = AplicacionGeodatabaseEntrada
        Dim theDocument As IMxDocument = theApplication.Document
        Dim theMap As ESRI.ArcGIS.Carto.IMap = theDocument.FocusMap

        Dim prmName As String = Me.Text
        Dim prmInFL As String = cmbLay.Text
        Dim prmOutFL As String = myNewFullClassName.fullName

        ' When the chosen output replaces an existing class, ReplaceClass must succeed first. On
        ' failure, a red notice is shown and the output name is cleared, and the wizard stays open
        ' without running the densify.
        If myNewFullClassName.classReplace Then
            If Not ReplaceClass(myNewFullClassName.locationPath, myNewFullClassName.baseName, myNewFullClassName.locationCategory) Then
                Wizard1.labDescription.Text = "Es necesario eliminar previamente " & myNewFullClassName.fullName & " no editable"
                Wizard1.labDescription.ForeColor = Drawing.Color.Red
                txtResult.Text = ""
                Exit Sub
            End If
        End If

        Dim sAngle As String
        ' The option button picks the densify mode string: "ANGLE" when checked, otherwise
        ' "DISTANCE".
        If opAngle.Checked Then
            sAngle = "ANGLE"
        Else
            sAngle = "DISTANCE"
        End If

        Dim prmMaxDeviation As Double = Double.Parse(txtDeviation.Text)
        Dim prmMaxSeg As Double = Double.Parse(txtTolerance.Text)

        Dim prmOnlySel As Boolean = chkSel.Checked
        Dim prmOutputField As String = String.Empty
        Dim prmUnitsIn As String = "UNKNOWN"
        Dim prmbShowLog As Boolean = True
        ' Arguments in order are input layer name, output full name, mode, maximum deviation,
        ' maximum segment, the unit string "Metros", the only-selected flag and the focus map. The
        ' Boolean result picks the report text below.
        Dim bRes As Boolean = pGConver.ET_Densify(prmInFL, prmOutFL, sAngle, prmMaxDeviation, prmMaxSeg, "Metros", prmOnlySel, theMap)

        Dim frmF As New WizardReport
        frmF.Text = prmName

        If bRes = True Then

            frmF.Box.Text = "Operación realizada con éxito." & vbCrLf

            MsgError(prmName & " - Operación realizada con éxito." & vbCrLf)

        Else
            If (prmOutputField = String.Empty) Then
                frmF.Box.Text = "Se produjeron errores en el proceso." & vbCrLf
            Else
                frmF.Box.Text = prmOutputField
            End If
            MsgError(prmName & " - Se produjeron errores en el proceso." & vbCrLf)

        End If

        ' The report opens at the wizard's top-left corner and is shown modally. It is disposed
        ' once the user closes it, and only then does the wizard close.
        frmF.StartPosition = Windows.Forms.FormStartPosition.Manual
        frmF.Left = Me.Left
        frmF.Top = Me.Top
        frmF.ShowDialog()
        frmF.Dispose()

        Me.Close()

        ComObjects.Release(theDocument)
        ComObjects.Release(theMap)

    End Sub

    ''' <summary>
    ''' The layer is looked up by its combo text, and its spatial reference's linear units are shown
    ''' in lblUnits. The only-selected box is enabled only when the layer has selected features, and
    ''' it is unchecked otherwise, so a stale check from a previous layer is never sent.
    ''' </summary>
    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged

        Dim pFeatureLayer As IFeatureLayer
        pFeatureLayer = DevuelveCapa_dePolig2(cmbLay.Text)
        Dim pFeatureClass As IFeatureClass = pFeatureLayer.FeatureClass
        Dim pData As IGeoDataset
        pData = CType(pFeatureClass, IGeoDataset)
        Dim pSpatialRefC As ISpatialReference2
        pSpatialRefC = CType(pData.SpatialReference, ISpatialReference2)

        lblUnits.Text = TraduceUnidadesLineales(pSpatialRefC)

        Dim pFeatureSelection As IFeatureSelection = CType(pFeatureLayer, IFeatureSelection)
        Dim pSelectionSet As ISelectionSet = pFeatureSelection.SelectionSet
        chkSel.Enabled = (pSelectionSet.Count > 0)
        If Not chkSel.Enabled Then chkSel.Checked = False

        labS1.Visible = True
        txtResult.Visible = True

        cmdResultShape.Visible = True

        EntradasPaso2()

    End Sub

    Private Sub cmdResultShape_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdResultShape.Click
        ' Naming an output needs an input layer, so with SelectedIndex -1 the user is warned and
        ' nothing changes.
        If cmbLay.SelectedIndex < 0 Then
            MsgBox("Seleccione una capa del documento de entrada o introduzca un nombre para la clase de salida.", MsgBoxStyle.OkOnly, "AVISO")
            Exit Sub
        End If
        ' When naming is cancelled, the text is cleared, which makes EntradasPaso2 disable Next.
        If PedirNombreObjeto("Crear nueva polilínea de salida", myNewFullClassName, Me) Then
            txtResult.Text = myNewFullClassName.fullName
        Else
            txtResult.Text = String.Empty
        End If
        EntradasPaso2()

    End Sub

    ''' <summary>
    ''' Next is enabled only when both a layer is selected and an output name is present. For
    ''' example, a layer chosen with an empty txtResult leaves Next off.
    ''' </summary>
    Private Sub EntradasPaso2()

        If cmbLay.SelectedIndex < 0 Then
            Me.Wizard1.CurrentPage.NextEnabled = False
            Exit Sub
        End If

        If txtResult.Text = String.Empty Then
            Me.Wizard1.CurrentPage.NextEnabled = False
        Else
            Me.Wizard1.CurrentPage.NextEnabled = True
        End If

    End Sub

    Private Sub txtTolerance_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtTolerance.KeyPress

        Dim CajaDeTexto As TextBox = CType(sender, TextBox)

        ' A True result from SoloNumerosYDecimal sets Handled, so the key is dropped and never
        ' reaches the box.
        e.Handled = SoloNumerosYDecimal(CajaDeTexto, e.KeyChar, False)


    End Sub

    Private Sub txtTolerance_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtTolerance.TextChanged
        ValidateData()

    End Sub
    Private Sub txtDeviation_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtDeviation.KeyPress
        Dim CajaDeTexto As TextBox = CType(sender, TextBox)
        e.Handled = SoloNumerosYDecimal(CajaDeTexto, e.KeyChar, False)

    End Sub

    Private Sub txtDeviation_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtDeviation.TextChanged
        ValidateData()
    End Sub

    Private Sub ValidateData()

        ' A zero interval or text that is no number disables Finish, while for the deviation only
        ' text that is no number does, so zero is accepted.
        Dim value As Double
        ' For example, an interval of "0" or "abc" disables Finish, while "5" passes on to the
        ' deviation check.
        If Not Double.TryParse(txtTolerance.Text, value) OrElse value = 0 Then
            Wizard1.CurrentPage.FinishEnabled = False
            Exit Sub
        End If
        If Not Double.TryParse(txtDeviation.Text, value) Then
            Wizard1.CurrentPage.FinishEnabled = False
            Exit Sub
        End If
        ' Restoring the page help text in normal colour also clears the red replace-failure notice
        ' set in WizardFinish.
        Wizard1.labDescription.Text = Wizard1.CurrentPage.HelpText
        Wizard1.labDescription.ForeColor = System.Drawing.SystemColors.ControlText
        Wizard1.CurrentPage.FinishEnabled = True
    End Sub

End Class
End Namespace
