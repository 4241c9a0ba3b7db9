' A wizard form gathers three choices (a layer, one of its fields, and an output location) and
' then runs the adjacency job through a WGTEGeneralFR object, showing the outcome in an FEasyTrace
' dialog. The constructor fills the layer list. Picking a layer refills the field list. The browse
' button stores the chosen output in m_UIDialogHelper and echoes its full name into txtResult.
' changeState, called after each of these steps, enables Finish only once all three choices exist.
' Finish reads the stored output, logs the run, shows the result and closes the form.
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Carto
Imports etgw_100_92


Namespace RaldeLia
Partial Public Class GetAdjacentPolygonsWizard
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Filled by getFileToSave in cmdResultShape_Click and read by Wizard1_FinishClick. Finish can
    ''' only be enabled after txtResult was set from a successful getFileToSave, so this holds a
    ''' chosen output by then.
    ''' </summary>
    Private m_UIDialogHelper As SaveDialogInfo

    Dim myGeneralForm As WGTEGeneralFR

    Public Sub New()
        MyBase.New()
        System.Windows.Forms.Application.DoEvents()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        Dim i As Integer
        Dim C As New Collection
        ' The new Collection is replaced by this result. A Nothing or empty result shows a message
        ' and closes the form before myGeneralForm is created.
        C = ET_GETLineLayers(Language_File_String(7513))
        If C Is Nothing Then
            Dim r = MsgBox(Language_File_String(109534), MsgBoxStyle.OkOnly, Language_File_String(109593))
            Me.Close()
            Exit Sub
        End If
        If C.Count = 0 Then
            Dim r = MsgBox(Language_File_String(109534), MsgBoxStyle.OkOnly, Language_File_String(109593))
            Me.Close()
            Exit Sub
        End If
        ' VB Collection items are indexed from 1, so the loop runs from 1 to Count.
        For i = 1 To C.Count
            Me.cmbLay.Items.Add(C.Item(i))
        Next


        myGeneralForm = New WGTEGeneralFRClass

        WizardPage1.HelpText = Language_File_String(40748)
    End Sub

    Private Sub GetAdjacentPolygonsWizard_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Select Case eventArgs.KeyCode
            Case Windows.Forms.Keys.F1
                ShowHelp(Me.Handle.ToInt32, "Get_Adjacent_Polygons")
        End Select
    End Sub

    Private Sub Wizard1_HelpClick() Handles Wizard1.HelpClick
        ShowHelp(Me.Handle.ToInt32, "Get_Adjacent_Polygons")
    End Sub

    Private Sub Wizard1_CancelClick() Handles Wizard1.CancelClick
        Dim x = MsgBox(Language_File_String(109046), MsgBoxStyle.Question Or MsgBoxStyle.YesNo, Language_File_String(109131))
        Select Case x
            Case MsgBoxResult.Yes
                Me.Close()
        End Select
    End Sub

    Private Sub Wizard1_OnMoveNext(ByVal nextPage As NorlaTro.WizardPage) Handles Wizard1.OnMoveNext
    End Sub

    Private Sub Wizard1_FinishClick() Handles Wizard1.FinishClick
        Dim p_Application As ESRI.ArcGIS.Framework.IApplication
        p_Application = ThisApplication
        Dim pDoc As IMxDocument
        pDoc = p_Application.Document
        Dim pmap As IMap
        pmap = pDoc.FocusMap
        Dim msgTitle As String
        msgTitle = Me.Text

        Dim eLay As String
        Dim eField As String

        eLay = cmbLay.Text
        eField = cmbField.Text

        Dim r As Boolean

        Dim resultFile As String
        Dim strAnswer As String

        Dim outFileName As String
        outFileName = m_UIDialogHelper.fullName

        ' Writability is checked only when the output replaces an existing class. On failure the
        ' description turns red and txtResult is cleared, so the user must pick the output again.
        If m_UIDialogHelper.classReplace Then
            If Not pFunk_IsWriteable(m_UIDialogHelper.locationPath, m_UIDialogHelper.baseName, m_UIDialogHelper.locationCategory) Then
                Me.Wizard1.labDescription.Text = Language_File_String(110463) + m_UIDialogHelper.fullName + Language_File_String(110498)
                Me.Wizard1.labDescription.ForeColor = Color.Red
                txtResult.Text = ""
                Exit Sub
            End If
        End If

        'do the geo job
        resultFile = String.Empty

        strAnswer = Language_File_String(109163)
        Call ETGWLog.WriteToLog(Language_File_String(109206), msgTitle, True)

        ' r reports success. On failure, resultFile may carry text that is shown in place of the
        ' generic failure message.
        r = myGeneralForm.ET_DefineAdjacencyRun _
                (eLay, _
                outFileName, _
                eField, _
                strAnswer, _
                pmap, _
                resultFile)

        ' display the result of the run
        Dim frm As New FEasyTrace
        frm.Text = msgTitle

        If r = True Then
            frm.dlgmsg.Text = Language_File_String(53674)
            Call ETGWLog.WriteToLog(Language_File_String(109219), msgTitle, True)
            Call ETGWLog.WriteToLog("PrevText", "", False)
        Else
            If resultFile = String.Empty Then
                frm.dlgmsg.Text = Language_File_String(109329)
            Else
                frm.dlgmsg.Text = resultFile
            End If
            Call ETGWLog.WriteToLog(Language_File_String(109519), msgTitle, True)
            Call ETGWLog.WriteToLog("PrevText", "", False)
        End If

        ' Manual start position places the result dialog exactly over the wizard's top-left
        ' corner.
        frm.StartPosition = FormStartPosition.Manual
        frm.Left = Me.Left
        frm.Top = Me.Top
        frm.ShowDialog()
        frm.Dispose()
        Me.Close()

        'release all objects 
        ReleaseObj(pDoc)
        ' Both objects are released only after the result dialog has closed and the form has been
        ' told to close.
        ReleaseObj(pmap)
    End Sub

    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged
        labS1.Visible = True
        txtResult.Visible = True
        cmdResultShape.Visible = True
        labS2.Visible = True
        cmbField.Visible = True
        ' Change_Fields clears cmbField, which leaves no field selected, so the following
        ' changeState disables Finish until a field is chosen again.
        Call Change_Fields(cmbLay.Text)
        changeState()
    End Sub

    Private Sub cmdResultShape_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdResultShape.Click

        ' Without a layer there is nothing to save against, so the browse is refused.
        If cmbLay.SelectedIndex < 0 Then
            MsgBox(Language_File_String(110688), MsgBoxStyle.OkOnly, Language_File_String(214))
            Exit Sub
        End If

        If getFileToSave(Language_File_String(110739), m_UIDialogHelper, Me) = True Then
            txtResult.Text = m_UIDialogHelper.fullName
        Else
            txtResult.Text = String.Empty
        End If
        changeState()
    End Sub
    ''' <summary>
    ''' Finish requires a selected layer, a non-empty output path and a selected field, checked in
    ''' that order. Any one missing disables it.
    ''' </summary>
    Private Sub changeState()
        If cmbLay.SelectedIndex < 0 Then
            Me.Wizard1.CurrentPage.FinishEnabled = False
        Else
            If txtResult.Text = String.Empty Then
                Me.Wizard1.CurrentPage.FinishEnabled = False
            Else
                If cmbField.SelectedIndex < 0 Then
                    Me.Wizard1.CurrentPage.FinishEnabled = False
                Else
                    Me.Wizard1.CurrentPage.FinishEnabled = True
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Lists the fields whose esriFieldType is at or below String (the small integer, integer,
    ''' single, double and string types), plus the ObjectID field. Any error is swallowed, leaving
    ''' whatever was added so far. The COM objects are released in Finally, where pField is the last
    ''' field read.
    ''' </summary>
    Private Sub Change_Fields(ByVal LayName As String)

        Dim pFeatureLayer As IFeatureLayer
        pFeatureLayer = FL_FromLayerName(LayName)
        Dim pField As IField = Nothing

        Dim pFeatureClass As IFeatureClass = pFeatureLayer.FeatureClass
        Dim pFields As IFields = pFeatureClass.Fields

        Try
            cmbField.Items.Clear()
            Dim i As Integer
            For i = 0 To pFields.FieldCount - 1
                pField = pFields.Field(i)
                If pField.Type <= esriFieldType.esriFieldTypeString Or pField.Type = esriFieldType.esriFieldTypeOID Then
                    cmbField.Items.Add(pField.Name)
                End If
            Next
        Catch
            'do not notify about cmbField errors

        Finally
            ReleaseObj(pFeatureLayer)
            ReleaseObj(pFeatureClass)
            ReleaseObj(pFields)
            ReleaseObj(pField)
        End Try

    End Sub

End Class
End Namespace
