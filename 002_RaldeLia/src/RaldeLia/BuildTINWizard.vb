' Runs a wizard that builds a TIN from a layer in the ArcMap focus map. The constructor fills
' cmbLay from CollLayersArc, and closes the form if no layers come back. Picking a layer loads its
' numeric fields into cmbZ. The output button fills arClasRes through a save dialog. enabledisable
' turns Finish on only once a layer, an output and a Z field are all set. Finish passes these to
' ET_TinRun, writes start and outcome entries to the log, and shows the result in a WizardReport
' before closing.
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports NorlaTro

Namespace RaldeLia
Public Class BuildTINWizard
    ''' <summary>
    ''' Filled by App.DoSaveFileDialog in cmdResultShape_Click; Finish reads its full name, replace
    ''' flag and location from here.
    ''' </summary>
    Dim arClasRes As app.ClassToReturn
    Dim arClasPrj As app.ClassToReturn
    ''' <summary>
    ''' Created at the end of the constructor and used only at Finish to run the TIN build.
    ''' </summary>
    Dim wgtef As etgw_100_92.WGTEGeneralFR
    Dim Lastzname As String

    Public Sub New()
        MyBase.New()
        System.Windows.Forms.Application.DoEvents()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        Dim ll As New Collection
        Dim var As String
        var = SLang.NSName(49181)
        ' Both a Nothing result and an empty collection show the same message and close the wizard
        ' before wgtef is created.
        ll = CollLayersArc(var)
        If ll Is Nothing Then
            MsgBox(SLang.NSName(109534), MsgBoxStyle.OkOnly, SLang.NSName(109593)) 'MsgBox
            Me.Close()
            Exit Sub
        ElseIf ll.Count = 0 Then
            Dim result As MsgBoxResult = MsgBox(SLang.NSName(109534), MsgBoxStyle.OkOnly, SLang.NSName(109593)) 'MsgBox
            Me.Close()
            Exit Sub
        Else
            Dim i As Integer
            ' VB Collection indexes start at 1, so the loop runs from 1 to Count.
            For i = 1 To ll.Count
                Me.cmbLay.Items.Add(ll.Item(i))
            Next
        End If
        wgtef = New etgw_100_92.WGTEGeneralFRClass

        'Add API help "What's this" capability
        WizardPage1.HelpText = SLang.NSName(210238)
    End Sub

''' <summary>
''' F1 opens the same help topic as the wizard's Help button.
''' </summary>
Private Sub BuildTINWizard_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        'Support for the HELP key
    Select Case e.KeyCode
        Case Windows.Forms.Keys.F1
            Handles_h_et_win32api_showtopic(Me.Handle.ToInt32, SLang.NSName(210213))
    End Select
End Sub

    Private Sub Wizard1_HelpClick() Handles Wizard1.HelpClick
        Handles_h_et_win32api_showtopic(Me.Handle.ToInt32, SLang.NSName(210213))
    End Sub

    Private Sub Wizard1_CancelClick() Handles Wizard1.CancelClick
        ' Only a Yes answer closes the form; No leaves the wizard open with its entries.
        Dim result As MsgBoxResult = MsgBox(SLang.NSName(109046), MsgBoxStyle.Question Or MsgBoxStyle.YesNo, SLang.NSName(109131)) 'MsgBox
        Select Case result
            Case MsgBoxResult.Yes
                Me.Close()
        End Select

    End Sub
    Private Sub Wizard1_OnMoveNext(ByVal NextPage As NorlaTro.WizardPage) Handles Wizard1.OnMoveNext
    End Sub

    Private Sub Wizard1_FinishClick() Handles Wizard1.FinishClick
        Dim pMx As ESRI.ArcGIS.ArcMapUI.IMxDocument
        Dim pMxDo As ESRI.ArcGIS.Framework.IApplication
        pMxDo = App.ArcMapApplication
        pMx = pMxDo.Document
        Dim myMap As ESRI.ArcGIS.Carto.IMap
        myMap = pMx.FocusMap
        'get from name
        Dim formCaption As String = Me.Text
        Dim fLayer1Name As String = cmbLay.Text
        Dim tRes As Boolean


        Dim fLayer2Name As String
        Dim layerPrj As String
        layerPrj = arClasRes.fullName
        ' If the replace flag is set and the target shape already exists, the run is refused. A
        ' red message is shown and txtResult is cleared, which makes enabledisable turn Finish off
        ' until a new output is chosen.
        If arClasRes.classReplace = True Then
            If App.ExistsShape(arClasRes.locationPath, arClasRes.baseName, arClasRes.locationCategory) Then
                Wizard1.labDescription.Text = SLang.NSName(110463) & arClasRes.fullName & SLang.NSName(110498)
                Wizard1.labDescription.ForeColor = System.Drawing.Color.Red
                Me.txtResult.Text = ""
                enabledisable()
                Exit Sub
            End If
        End If
        Dim sfield As String = Me.cmbZ.Text
        fLayer2Name = String.Empty

        Dim tMsg1 As String = SLang.NSName(109163)

        Dim logsel As String = SLang.NSName(109206)
        Dim logResultados As Boolean = True
        ' The start entry is logged before the run, so it is written even if ET_TinRun fails.
        InsertLog(logsel, formCaption, logResultados)

        ' fLayer2Name goes in empty. On failure, a non-empty value after the call is shown as the
        ' report text; otherwise a generic failure message is used.
        tRes = wgtef.ET_TinRun(fLayer1Name, layerPrj, sfield, tMsg1, myMap, fLayer2Name)

        Dim MsgLog As New WizardReport()
        MsgLog.Text = formCaption
        ' Both branches log an outcome entry with the caption and flag True, then a closing entry
        ' with an empty second argument and flag False.
        If tRes = True Then
            'Inserta en formulario de los sms 
            MsgLog.Box.Text = SLang.NSName(53674)
            'Inserta en log
            logsel = SLang.NSName(109219)
            logResultados = True
            InsertLog(logsel, formCaption, logResultados)
            logsel = SLang.NSName(109238)
            sfield = ""
            logResultados = False
            InsertLog(logsel, sfield, logResultados)
        Else
            If fLayer2Name = String.Empty Then
                'Inserta en formulario de los sms 
                MsgLog.Box.Text = SLang.NSName(109329)
            Else
                MsgLog.Box.Text = fLayer2Name
            End If
            'Inserts Initial log
            sfield = SLang.NSName(109519)
            logResultados = True
            InsertLog(sfield, formCaption, logResultados)
            sfield = SLang.NSName(109238)
            logsel = ""
            logResultados = False
            InsertLog(sfield, logsel, logResultados)
        End If
       
        ' The report opens modally at the wizard's top-left corner. The wizard closes and COM
        ' references are released only after the report is dismissed.
        MsgLog.StartPosition = Windows.Forms.FormStartPosition.Manual
        MsgLog.Left = Me.Left
        MsgLog.Top = Me.Top
        MsgLog.ShowDialog()
        MsgLog.Dispose()
        Me.Close()
        ComReleaser(pMx)
        ComReleaser(myMap)

    End Sub

    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cmbLay.SelectedIndexChanged
        Me.labS1.Visible = True
        Me.txtResult.Visible = True
        Me.cmdResultShape.Visible = True
        Me.labZ.Visible = True
        Me.cmbZ.Visible = True
        ' get_Fields clears cmbZ, which resets its SelectedIndex to -1, so Finish stays off until
        ' a Z field is picked for the new layer.
        Me.get_Fields(cmbLay.Text)
        enabledisable()
    End Sub

    Private Sub cmdResultShape_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdResultShape.Click
        Dim id As Integer
        id = cmbLay.SelectedIndex
        ' Without a selected layer, a message is shown and no save dialog opens.
        If id < 0 Then
            Dim result As MsgBoxResult = MsgBox(SLang.NSName(110688), MsgBoxStyle.OkOnly, SLang.NSName(214)) 'MsgBox
            Exit Sub
        End If
        Dim varr As String
        varr = SLang.NSName(110739)
        If App.DoSaveFileDialog(varr, arClasRes, Me) = True Then
            txtResult.Text = arClasRes.fullName
        Else
            txtResult.Text = String.Empty
        End If
        enabledisable()
    End Sub
    ''' <summary>
    ''' Checks layer, output path and Z field in that order; the first missing one disables Finish.
    ''' </summary>
    Private Sub enabledisable()
        If cmbLay.SelectedIndex < 0 Then
            Me.Wizard1.CurrentPage.FinishEnabled = False
            Exit Sub
        End If
        If txtResult.Text = String.Empty Then
            Me.Wizard1.CurrentPage.FinishEnabled = False
            Exit Sub
        End If
        If cmbZ.SelectedIndex < 0 Then
            Me.Wizard1.CurrentPage.FinishEnabled = False
            Exit Sub
        End If
        Me.Wizard1.CurrentPage.FinishEnabled = True
    End Sub
    Private Sub get_Fields(ByVal layerName As String)
        Dim pFLayer1 As IFeatureLayer = GetLayer(layerName)
        Dim pField As ESRI.ArcGIS.Geodatabase.IField = Nothing
        Dim pFClass As IFeatureClass = pFLayer1.FeatureClass
        Dim pFields As IFields = pFClass.Fields
        Try
            cmbZ.Items.Clear()
            For i As Integer = 0 To pFields.FieldCount - 1
                pField = pFields.Field(i)
                ' Keeps fields whose esriFieldType value is below esriFieldTypeString. For
                ' example, a Double field (3) is listed, while a text field (4) or a Date field
                ' (5) is not.
                If pField.Type < ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeString Then
                    cmbZ.Items.Add(pField.Name)
                End If
            Next
        Catch
        Finally
            Call ComReleaser(pFLayer1)
            Call ComReleaser(pFClass)
            Call ComReleaser(pFields)
            ' pField holds only the last field read, so only that one is released here.
            Call ComReleaser(pField)
        End Try
    End Sub

    Private Sub cmbZ_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbZ.SelectedIndexChanged
        enabledisable()
    End Sub
End Class
End Namespace
