' A two-page wizard that turns a point layer in the focus map into a multipoint output through an
' external general-functions object. The constructor fills the layer list with point layers.
' Picking a layer loads that layer's eligible fields into the field list and reveals the output
' controls. The output dataset is chosen through a dialog into eT_GenReplacementTable, and Next is
' enabled only once both a layer and an output are set. On page two, Finish is enabled by a field
' selection; Finish clears any dataset being replaced, runs the conversion, logs the outcome and
' shows it in a GPinfo dialog.
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Carto

Namespace RaldeLia
Public Class PointsToMultipointsWizard

    Dim OutputName As String
    Dim tolerance As Double

    ''' <summary>
    ''' Filled by GetInputReplacementTable when the output button is clicked; Finish later reads its
    ''' fullName, classReplace and location fields.
    ''' </summary>
    Private eT_GenReplacementTable As ETDatasetInfo
    Private eT_GenInputTable As ETDatasetInfo

    ''' <summary>
    ''' Created at the end of the constructor and used only at Finish to run the conversion.
    ''' </summary>
    Private _GenFunctions As etgw_100_92.WGTEGeneralFR

    ''' <summary>
    ''' F1 opens the same help topic as the wizard's Help button.
    ''' </summary>
    Private Sub PointsToMultipointsWizard_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode
            Case Keys.F1 : ShowHelp(Me.Handle.ToInt32, My.Resources.str120943)
        End Select
    End Sub

    Public Sub New()
        System.Windows.Forms.Application.DoEvents()
        InitializeComponent()
        '==============================================
        'Check for layers
        '==============================================
        Dim FClasses As New Collection
        ' Both a Nothing result and an empty collection show the same message and close the form.
        FClasses = GetFeatClasses("Point")
        If FClasses Is Nothing Then
            Dim mssg As MsgBoxResult
            mssg = MsgBox(My.Resources.str109534, MsgBoxStyle.OkOnly, My.Resources.str109593)
            Me.Close()
            Exit Sub
        Else
            If FClasses.Count = 0 Then
                Dim mssg As MsgBoxResult
                mssg = MsgBox(My.Resources.str109534, MsgBoxStyle.OkOnly, My.Resources.str109593)
                Me.Close()
                Exit Sub
            End If
        End If

        'Load layers in Layers combo
        Dim N As Integer
        ' The Collection is 1-based, so the loop runs from 1 to Count.
        For N = 1 To FClasses.Count
            cmbLay.Items.Add(FClasses(N))
        Next N

        ' This is reached only when point layers exist; the early exits above leave _GenFunctions
        ' and the page help texts unset.
        _GenFunctions = New etgw_100_92.WGTEGeneralFRClass
        Me.WizardPage1.HelpText = My.Resources.str120978
        Me.WizardPage2.HelpText = WizardPage1.HelpText
    End Sub

    Private Sub cmdResultShape_Click(sender As System.Object, e As System.EventArgs) Handles cmdResultShape.Click
        ' A layer must be chosen before an output can be picked.
        If cmbLay.SelectedIndex < 0 Then
            Dim mssg As MsgBoxResult
            mssg = MsgBox(My.Resources.str110688, MsgBoxStyle.OkOnly, My.Resources.str214)
            Exit Sub
        End If

        'Collect output information
        If GetInputReplacementTable(My.Resources.str110739, eT_GenReplacementTable, Me) = True Then
            ' A non-empty txtResult is one of the two conditions ControlNavEnable checks before
            ' enabling Next.
            txtResult.Text = eT_GenReplacementTable.fullName
        Else
            'suppose user cancelled
            txtResult.Text = String.Empty
        End If
        ' Re-evaluated after every dialog, so cancelling disables Next again.
        ControlNavEnable()
    End Sub

    Private Sub PointsToMultipointsWizard_CancelClick() Handles Wizard1.CancelClick
        ' The wizard closes only if the user confirms with Yes.
        Dim msgboxresult As MsgBoxResult = MsgBox(My.Resources.str109046, MsgBoxStyle.Question + MsgBoxStyle.YesNo, My.Resources.str109131)
        If msgboxresult = MsgBoxResult.Yes Then
            Me.Close()
        End If
    End Sub

    Private Sub PointsToMultipointsWizard_HelpClick() Handles Wizard1.HelpClick
        ShowHelp(Me.Handle.ToInt32, My.Resources.str120943)
    End Sub

    Private Sub PointsToMultipointsWizard_MoveNext(ByVal newPage As NorlaTro.WizardPage) Handles Wizard1.OnMoveNext
        ' Entering page two recomputes Finish, because a field may already be selected from an
        ' earlier visit.
        If newPage Is Me.WizardPage2 Then
            cmbID_Click()
        End If
    End Sub

    Private Sub PointsToMultipointsWizard_FinishClick() Handles Wizard1.FinishClick
        Dim pApp As IApplication = CType(m_application, IApplication)
        Dim pDoc As IMxDocument
        Dim pMap As IMap
        pDoc = CType(pApp.Document, IMxDocument)
        pMap = pDoc.FocusMap

        'Info source from GP form
        Dim ToolName As String = Me.Text
        Dim InputPointLay As String
        Dim InputFieldN As String
        Dim OutputMultipointLyr As String
        'Output
        Dim outval As Boolean
        Dim flayer As String
        Dim MssgDescription As String
        Dim GPinfo As RaldeLia.GPinfo

        'Load parameters
        InputPointLay = cmbLay.Text
        OutputMultipointLyr = eT_GenReplacementTable.fullName

        ' When the chosen output replaces an existing dataset, that dataset is removed first; if
        ' removal fails, a red message is shown, txtResult is cleared and the conversion never
        ' runs.
        If eT_GenReplacementTable.classReplace = True Then
            If ET_RemoveFile(eT_GenReplacementTable.locationPath, eT_GenReplacementTable.baseName, eT_GenReplacementTable.locationCategory) = False Then
                Wizard1.labDescription.Text = My.Resources.str110463 & eT_GenReplacementTable.fullName & My.Resources.str110498
                Wizard1.labDescription.ForeColor = Color.Red
                txtResult.Text = ""
                Exit Sub
            End If
        End If

        InputFieldN = cmbID.Text
        ' Starts empty so that an empty value after the run can be told apart from a returned
        ' error text.
        MssgDescription = String.Empty
        flayer = My.Resources.str109163
        ' Logs the start of the tool before running; a success or failure line and a closing line
        ' follow below.
        Call WriteinInfoTextbox(My.Resources.str109206, ToolName, True)
        'Execute
        outval = _GenFunctions.ET_PointToMultipointRun(InputPointLay, OutputMultipointLyr, InputFieldN, flayer, pMap, MssgDescription)

        'Form for processing info
        GPinfo = New RaldeLia.GPinfo
        GPinfo.Text = ToolName
        If outval = True Then
            GPinfo.txtInfo.Text = My.Resources.str53674
            Call WriteinInfoTextbox(My.Resources.str109219, ToolName, True)
            Call WriteinInfoTextbox(My.Resources.str109238, "", False)
        Else
            ' On failure, a generic message stands in when no description came back from the run.
            If MssgDescription = String.Empty Then
                GPinfo.txtInfo.Text = My.Resources.str109329
            Else
                GPinfo.txtInfo.Text = MssgDescription
            End If
            Call WriteinInfoTextbox(My.Resources.str109519, ToolName, True)
            Call WriteinInfoTextbox(My.Resources.str109238, "", False)
        End If
        ' The result dialog opens at the wizard's own top-left corner.
        GPinfo.StartPosition = FormStartPosition.Manual
        GPinfo.Left = Me.Left
        GPinfo.Top = Me.Top
        GPinfo.ShowDialog()
        GPinfo.Dispose()
        ' The wizard closes after the result dialog is dismissed, and only then are the map and
        ' document references released.
        Me.Close()

        releaseObject(pDoc)
        releaseObject(pMap)
    End Sub

    Private Sub cmbLay_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles cmbLay.SelectedIndexChanged

        labS1.Visible = True
        txtResult.Visible = True
        cmdResultShape.Visible = True

        ' Reloads the field list for the newly chosen layer.
        PointDataAttributes(cmbLay.Text)

        ControlNavEnable()
    End Sub

    Private Sub ControlNavEnable()
        ' Next needs both a selected layer and a non-empty output path, so choosing a layer with
        ' no output yet keeps Next disabled.
        If cmbLay.SelectedIndex < 0 Then
            Wizard1.CurrentPage.NextEnabled = False
        ElseIf txtResult.Text = String.Empty Then
            Wizard1.CurrentPage.NextEnabled = False
        Else
            Wizard1.CurrentPage.NextEnabled = True
        End If
    End Sub

    Private Sub Dist_keyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim textbox As System.Windows.Forms.TextBox = sender
        Dim charnumber As Char = e.KeyChar
        e.Handled = checknumbers(textbox, charnumber, False)
    End Sub

    Private Sub WizardPage2_BeforeMoveNext(ByVal sender As Object, ByVal e As System.EventArgs)
        cmbID_Click()
    End Sub

    Private Sub cmbID_Click()
        Dim mssg As String
        mssg = String.Empty
        'Exit if no input parameters specified
        If cmbID.SelectedIndex < 0 Then
            Wizard1.CurrentPage.FinishEnabled = False
        Else
            Wizard1.CurrentPage.FinishEnabled = True
        End If
    End Sub

    Private Sub PointDataAttributes(ByVal Point_Layer As String)
        ' The layer is looked up by its displayed name from cmbLay.
        Dim ipFeatureLayer As IFeatureLayer = getFLayerFromString(Point_Layer)
        Dim ipFeatureClass As IFeatureClass = ipFeatureLayer.FeatureClass
        Dim ipFields As IFields = ipFeatureClass.Fields
        Dim ipField As IField = Nothing
        Dim N As Integer

        Try
            '==================================================
            'Load input point layer attribute information 
            'into Combo list
            '==================================================
            cmbID.Items.Clear()
            For N = 0 To ipFields.FieldCount - 1
                ipField = ipFields.Field(N)
                Select Case ipField.Type
                    ' Only short and long integer, single, double and string fields are offered;
                    ' fields of any other type are skipped.
                    Case esriFieldType.esriFieldTypeSmallInteger, esriFieldType.esriFieldTypeInteger, esriFieldType.esriFieldTypeSingle, esriFieldType.esriFieldTypeDouble, esriFieldType.esriFieldTypeString
                        cmbID.Items.Add(ipField.Name)
                End Select
            Next N

        Catch
        Finally
            ' The Finally block releases the COM references whether or not the loop completed.
            releaseObject(ipFeatureLayer)
            releaseObject(ipFeatureClass)
            releaseObject(ipFields)
            releaseObject(ipField)
        End Try
    End Sub

    Private Sub cmbID_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles cmbID.SelectedIndexChanged
        ' Selection changes go through the same Finish check as page entry.
        cmbID_Click()
    End Sub
End Class
End Namespace
