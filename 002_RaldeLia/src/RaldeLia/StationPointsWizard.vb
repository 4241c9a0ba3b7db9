' Runs a wizard that takes an input layer from the map, an output feature class, a distance and a
' spatial reference, then calls ET_StationPointsRun on the focus map and shows the outcome in a
' log window. Picking a layer in cmbLay fills inSpRef and the spatial reference labels from that
' layer's feature class, and choosing the output fills txtResult from resultFormProp; Next is
' enabled only once both are set. Finish is enabled only while txtDistance parses as a Double, and
' cmdSRef keeps a new reference only if it compares equal to the layer's. On Finish a replaced
' output is deleted first, then the tool runs, the result is logged and the wizard closes.
Imports System.Windows.Forms
Imports etgw_100_92

Namespace RaldeLia
Public Class StationPointsWizard
#Region "Declaraciones"
    'Result feature class
    Dim resultFormProp As FormProp

    'Spatial Reference
    Dim inSpRef As ESRI.ArcGIS.Geometry.ISpatialReference

    ''' <summary>
    ''' Tool form created in the constructor; its ET_StationPointsRun does the work on Finish.
    ''' </summary>
    Private _Dts As WGTEGeneralFR
#End Region
#Region "Manejador de Eventos"
    'FORM CONSTRUCTOR
    Public Sub New()
        MyBase.New()
        Application.DoEvents()
        'This call is required by the Windows Form Designer.
        InitializeComponent()

        Dim lngI As Integer
        Dim COL_Layers As New Collection
        Dim strLayName As String = Miscellaneous.VelriVanI18N(1759)
        ' Layers are looked up by a localized name; a Nothing or empty collection shows a message
        ' and closes the form before the combo box or _Dts are set up.
        COL_Layers = IDListFL(strLayName)
        If COL_Layers Is Nothing Then
            Dim ret As MsgBoxResult = MsgBox(Miscellaneous.VelriVanI18N(959), , Miscellaneous.VelriVanI18N(960))
            Me.Close()
            Exit Sub
        End If
        If COL_Layers.Count = 0 Then
            Dim ret As MsgBoxResult = MsgBox(Miscellaneous.VelriVanI18N(959), , Miscellaneous.VelriVanI18N(960))
            Me.Close()
            Exit Sub
        End If
        ' The Collection is 1-based, so items run from 1 to Count.
        For lngI = 1 To COL_Layers.Count
            cmbLay.Items.Add(COL_Layers(lngI))
        Next lngI

        _Dts = New etgw_100_92.WGTEGeneralFR

        Me.WizardPage1.HelpText = Miscellaneous.VelriVanI18N(2736)
        ' Both pages share one help text, which ChangeFinishState and cmdSRef_Click copy back into
        ' labDescription to clear an error.
        Me.WizardPage2.HelpText = Me.WizardPage1.HelpText

    End Sub

#End Region
    'HELP ON KEY DOWN
    Private Sub Wizard_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Dim KeyCode As System.Windows.Forms.Keys = eventArgs.KeyCode
        Select Case KeyCode
            Case System.Windows.Forms.Keys.F1
                ' F1 and the wizard's Help button open the same help topic, tied to this window's
                ' handle.
                ShowHelpTopic(Me.Handle.ToInt32, Miscellaneous.VelriVanI18N(80))
        End Select
    End Sub

#Region "Eventos de la Ayuda"
    'EVENTO PARA LA AYUDA
    Private Sub Wizard1_HelpClick() Handles Wizard1.HelpClick
        ShowHelpTopic(Me.Handle.ToInt32, Miscellaneous.VelriVanI18N(80))
    End Sub
#End Region

#Region "Eventos para los botones"
    'EVENTO PARA EL BOTON CANCEL
    Private Sub Wizard1_CancelClick() Handles Wizard1.CancelClick
        Dim ret As MsgBoxResult = MsgBox(Miscellaneous.VelriVanI18N(885), MsgBoxStyle.YesNo + MsgBoxStyle.Question, Miscellaneous.VelriVanI18N(956))
        ' The form closes only on Yes.
        If ret = MsgBoxResult.Yes Then
            Me.Close()
        End If
    End Sub

#End Region
    'EVENTO PARA LA NAVEGACION DEL ASISTENTE
    Private Sub Wizard1_OnMoveNext(ByVal NextWizardPage As NorlaTro.WizardPage) Handles Wizard1.OnMoveNext
        ' Finish state is recomputed on entering the second page, so it reflects whatever
        ' txtDistance already holds.
        Select Case NextWizardPage Is Me.WizardPage2
            Case True
                Call ChangeFinishState()
        End Select
    End Sub
#Region "Eventos del FINISH"
    'EVENTO DONDE SE EJECUTA LA HERRAMIENTA STATION POINTS
    Private Sub Wizard1_FinishClick() Handles Wizard1.FinishClick
        Dim sResult As Boolean
        Dim toleDist As Double
        Dim labelMessage As String

        'pam app, pam document and pam active view
        Dim pammxApp As ESRI.ArcGIS.Framework.IApplication = RaldeLia.Module1.pApp
        Dim m_mxdoc As ESRI.ArcGIS.ArcMapUI.IMxDocument = pammxApp.Document
        Dim pamMap As ESRI.ArcGIS.Carto.IMap = m_mxdoc.FocusMap

        Dim stCaption As String = CType(Me, System.Windows.Forms.Form).Text
        Dim LayName As String = Me.cmbLay.Text
        Dim strMsgError As String
        Dim inLineClass As String = resultFormProp.fullName

        ' The distance is read with the current culture's number format; text that is no number
        ' (Finish on the first page) leaves the wizard open before the replaced output is deleted.
        If Not Double.TryParse(Me.txtDistance.Text, toleDist) Then
            Me.Wizard1.labDescription.ForeColor = Color.Red
            Me.txtDistance.Focus()
            Exit Sub
        End If

        ' An existing output is deleted only when it was marked for replacement; if deletion fails
        ' the path is shown in red, txtResult is cleared and the wizard stays open without running
        ' the tool.
        If resultFormProp.classReplace Then
            If Not Module1.DeleteFeatureClass(resultFormProp.locationPath, resultFormProp.baseName, resultFormProp.locationCategory) Then
                Me.Wizard1.labDescription.Text = "" & resultFormProp.fullName & ""
                Me.Wizard1.labDescription.ForeColor = Color.Red
                txtResult.Text = ""
                Exit Sub
            End If
        End If

        ' Starting empty means that after a failed run an empty value selects the generic failure
        ' text instead of a message from the tool.
        strMsgError = String.Empty

        labelMessage = Miscellaneous.VelriVanI18N(1321)
        ' A log entry with the wizard's caption is written before the run, and a result entry and
        ' a closing entry follow it afterwards.
        Call UpdateLogFile("", stCaption, True)

        ' Runs the tool with the layer name, the output full name, the parsed distance, inSpRef
        ' and the focus map; a False result takes the failure branch below.
        sResult = _Dts.ET_StationPointsRun( _
            LayName, _
            inLineClass, _
            toleDist, _
            inSpRef, _
            pamMap, _
            strMsgError)
        'LogFile Create
        Dim obj As New WGTELogFR


        obj.Text = stCaption
        If sResult Then
            obj.txtMessages.Text = Miscellaneous.VelriVanI18N(1191)
            Call UpdateLogFile(Miscellaneous.VelriVanI18N(1909), stCaption, True)
            Call UpdateLogFile(Miscellaneous.VelriVanI18N(1910), "", False)
        Else

            If strMsgError = String.Empty Then
                obj.txtMessages.Text = Miscellaneous.VelriVanI18N(1328)
            Else
                obj.txtMessages.Text = strMsgError
            End If
            Call UpdateLogFile(Miscellaneous.VelriVanI18N(1336), stCaption, True)
            Call UpdateLogFile(Miscellaneous.VelriVanI18N(1910), "", False)
        End If


        ' The log window opens modally at the wizard's top-left corner, and the wizard closes only
        ' after it is dismissed.
        obj.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        obj.Left = Me.Left
        obj.Top = Me.Top
        obj.ShowDialog()
        obj.Dispose()
        Me.Close()

        'release p objects
        General.clearObject(m_mxdoc)
        General.clearObject(pamMap)

    End Sub

#End Region
    'SELECCION DE LA CAPA DE ENTRADA
    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged
        Dim pColum As ESRI.ArcGIS.Carto.IFeatureLayer
        Dim pGDS As ESRI.ArcGIS.Geodatabase.IGeoDataset
        Dim pFclass As ESRI.ArcGIS.Geodatabase.IFeatureClass
        Dim loSpatRef As ESRI.ArcGIS.Geometry.ISpatialReference
        'SPATIAL REFERENCE
        Dim inLayer As System.Windows.Forms.ComboBox

        inLayer = cmbLay
        ' The layer is found by the combo box text, and its feature class is cast to IGeoDataset
        ' to read the spatial reference that becomes the default output reference.
        pColum = pGetFeatureLayerClassFromName(inLayer.Text)

        pFclass = pColum.FeatureClass

        pGDS = pFclass
        loSpatRef = pGDS.SpatialReference

        'Label access and spatial reference value
        labSRef.Text = loSpatRef.Name
        labUnits.Text = General.getSpatialReferenceInfo2(loSpatRef)
        inSpRef = loSpatRef
        ' The output controls appear only after a layer has been chosen.
        cmdResultShape.Visible = True
        txtResult.Visible = True
        labS1.Visible = True

        Call ChangeWizardState()
    End Sub

#Region "Crear nuevo FeatureClass"

    'CREA UN FEATURE CLASS NUEVO 
    Private Sub cmdResultShape_Click(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles cmdResultShape.Click
        ' Without a selected layer a message is shown and no save dialog opens.
        If Me.cmbLay.SelectedIndex < 0 Then
            Dim ret As MsgBoxResult = MsgBox(Miscellaneous.VelriVanI18N(1476), , Miscellaneous.VelriVanI18N(160))
            Exit Sub
        End If

        Dim LayType As String = "SEGMENT"


        ' A cancelled or failed dialog clears txtResult, which makes ChangeWizardState disable
        ' Next.
        If Module1.ETSaveFeatureClassDlg(LayType, resultFormProp, Me) Then
            'The result is displayed in the textbox
            txtResult.Text = resultFormProp.fullName
        Else
            txtResult.Text = String.Empty
        End If
        Call ChangeWizardState()

    End Sub

#End Region

    Private Sub ChangeWizardState()
        Dim getRowCount As String = String.Empty
        ' Next is enabled only when a layer is selected and an output name is shown; for example,
        ' a layer picked but the save dialog cancelled leaves Next off.
        If Me.cmbLay.SelectedIndex >= 0 Then
            If Not txtResult.Text = String.Empty Then
                Me.Wizard1.CurrentPage.NextEnabled = True
            Else
                Me.Wizard1.CurrentPage.NextEnabled = False
            End If
        Else
            Me.Wizard1.CurrentPage.NextEnabled = False
        End If

    End Sub

#Region "Eventos del Segundo Wizard"
    'only numbers in txtDistance
    Private Sub TextBox_Validating(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtDistance.KeyPress
        Dim KeyChar As Char
        Dim txtBox As TextBox = CType(eventSender, TextBox)
        KeyChar = eventArgs.KeyChar
        ' Setting Handled to the validator's result suppresses the key whenever it returns True.
        eventArgs.Handled = General.KeyAscii_validate(txtBox, KeyChar, False)

    End Sub
    Private Sub txtMaxRndSep_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDistance.TextChanged
        Call ChangeFinishState()
    End Sub

#End Region
    'CHANGE SPATIAL REFERENCE OF THE RESULT
    Private Sub cmdSRef_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSRef.Click

        Dim set_pColum As ESRI.ArcGIS.Carto.IFeatureLayer
        Dim pGDS As ESRI.ArcGIS.Geodatabase.IGeoDataset
        Dim pFclass As ESRI.ArcGIS.Geodatabase.IFeatureClass
        Dim lo_SpatRef As ESRI.ArcGIS.Geometry.ISpatialReference
        Dim inLayer2 As System.Windows.Forms.ComboBox
        inLayer2 = cmbLay
        set_pColum = pGetFeatureLayerClassFromName(inLayer2.Text)
        pFclass = set_pColum.FeatureClass
        pGDS = pFclass

        lo_SpatRef = pGDS.SpatialReference
        ' BuildSpatialReference starts from the layer's reference and its XY, Z and M precision
        ' flags; a result that differs from the layer's is rejected: inSpRef goes back to the
        ' layer's, an error is shown in red, Next is disabled and the Finish state is left
        ' unchanged.
        inSpRef = General.BuildSpatialReference(lo_SpatRef, lo_SpatRef.HasXYPrecision, lo_SpatRef.HasZPrecision, lo_SpatRef.HasMPrecision, Me.Handle.ToInt32)
        If Not inSpRef Is Nothing Then
            If General.Compare_Spatial_Ref(lo_SpatRef, inSpRef) = False Then
                'seleccionado por el usuario DIFERENTE AL REQUERIDO
                inSpRef = lo_SpatRef
                Me.Wizard1.labDescription.Text = Miscellaneous.VelriVanI18N(2171)
                Me.Wizard1.labDescription.ForeColor = Color.Red
                Me.Wizard1.CurrentPage.NextEnabled = False
                Exit Sub
            Else
                'MISMO SISTEMA DE COORDENADAS
                Me.Wizard1.labDescription.Text = Me.Wizard1.CurrentPage.HelpText
                Me.Wizard1.labDescription.ForeColor = SystemColors.ControlText
                labUnits.Text = General.getSpatialReferenceInfo2(inSpRef)
                labSRef.Text = inSpRef.Name
            End If
        Else
            ' A Nothing result falls back to the layer's reference.
            inSpRef = lo_SpatRef
        End If
        Call ChangeFinishState()
    End Sub
    'ENABLE FINISH WHEN A DISTANCE IS GIVEN
    Private Sub ChangeFinishState()
        Dim distance As Double
        ' This uses the same current-culture parse as Finish: an empty txtDistance disables
        ' Finish, while any parsable value enables it and also clears red text left in
        ' labDescription.
        If Not Double.TryParse(txtDistance.Text, distance) Then
            Me.Wizard1.CurrentPage.FinishEnabled = False
            Exit Sub
        End If
        Me.Wizard1.labDescription.Text = Me.Wizard1.CurrentPage.HelpText
        Me.Wizard1.labDescription.ForeColor = SystemColors.ControlText
        Me.Wizard1.CurrentPage.FinishEnabled = True
    End Sub

End Class
End Namespace
