' A two-page wizard form for running a feature distance operation on a map layer. The constructor
' fills cmbLay with the names returned by getLayers. Picking a layer shows the result controls and
' the unit label. cmdResultShape fills pResultCls. The Next button depends on both of these
' choices, and the Finish button depends on a nonzero value in txtInterval. On Finish, the form
' checks whether the result name may be replaced, writes to the log, calls
' WFC.ET_FeatureDistanceSame on the focus map, shows the outcome in frmResults and then closes.
Namespace RaldeLia
Public Class FeatureDistanceWizard

    ''' <summary>
    ''' Set only through getResultFeatureClass in cmdResultShape_Click. Finish reads its fullName,
    ''' classReplace and location fields without a Nothing check.
    ''' </summary>
    Dim pResultCls As ResultClassInfo
    Dim pSourceCls As ResultClassInfo

    ''' <summary>
    ''' Created at the end of the constructor and used only in Finish to run the operation.
    ''' </summary>
    Dim WFC As etgw_100_92.WGTEGeneralFR
    Public Sub New()

        System.Windows.Forms.Application.DoEvents()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Dim c As Integer
        Dim temp As String

        Dim ResultLayers As New Collection
        ' The resource string is passed to getLayers as the filter that selects which layers are
        ' offered.
        temp = LoadResStrings(49181)  'This is all ShapeType
        '
        ResultLayers = getLayers(temp)

        ' A Nothing result and an empty collection end construction the same way, so WFC is never
        ' created and the help texts are never assigned.
        If ResultLayers Is Nothing Then
            MsgBox(LoadResStrings(109534), MsgBoxStyle.OkOnly, LoadResStrings(109593))
            Me.Close()
            Exit Sub
        End If

        c = ResultLayers.Count
        If c = 0 Then
            MsgBox(LoadResStrings(109534), MsgBoxStyle.OkOnly, LoadResStrings(109593))
            Me.Close()
            Exit Sub
        End If


        ' Collection indexes start at 1, so the loop runs from 1 to Count and keeps the
        ' collection's order in the combo.
        For i = 1 To ResultLayers.Count
            Me.cmbLay.Items.Add(ResultLayers.Item(i))
        Next


        WFC = New etgw_100_92.WGTEGeneralFRClass

        ' Both pages show the same help text.
        Me.WizardPage1.HelpText = LoadResStrings(133718)
        Me.WizardPage2.HelpText = Me.WizardPage1.HelpText

    End Sub

#Region " KeyDown Event"
    Private Sub FeatureDistanceWizard_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Dim KeyCode As System.Windows.Forms.Keys = e.KeyCode

        ' Only F1 is handled, and it opens the same help topic as the Help button; every other key
        ' passes through unchanged.
        Select Case KeyCode
            Case System.Windows.Forms.Keys.F1   'HELP
                Call ET_Help(Me.Handle.ToInt32, "ET_GeoWizards_Bg_2.chm > hidp")
        End Select

    End Sub
#End Region

#Region "Help Procedure"

    Private Sub Wizard1_HelpClick() Handles Wizard1.HelpClick

        Call ET_Help(Me.Handle.ToInt32, "ET_GeoWizards_Bg_2.chm > hidp")

    End Sub

#End Region

#Region "Cancel Procedure"
    Private Sub Wizard1_CancelClick() Handles Wizard1.CancelClick

        Dim response As Short

        response = MsgBox(LoadResStrings(109046), MsgBoxStyle.Question + MsgBoxStyle.YesNo, LoadResStrings(109131)) '"Are you sure that you want to cancel the Wizard ?"

        If response = MsgBoxResult.Yes Then
            Me.Close()
        End If

    End Sub
#End Region
#Region "OnMoveNext Event Procudeure"
    ''' <summary>
    ''' The Finish state is re-evaluated when page two is reached (the page the event passes).
    ''' </summary>
    Private Sub Wizard1_OnMoveNext(ByVal currentPage As NorlaTro.WizardPage) Handles Wizard1.OnMoveNext

        If currentPage Is WizardPage2 Then
            Call checkFinishBtn()
        End If

    End Sub
#End Region

#Region "Finish Button Procedure"
    Private Sub Wizard1_FinishClick() Handles Wizard1.FinishClick

        Dim pApp As ESRI.ArcGIS.Framework.IApplication = m_application
        Dim pDoc As ESRI.ArcGIS.ArcMapUI.IMxDocument
        Dim pMap As ESRI.ArcGIS.Carto.IMap
        Dim a As Boolean
        pDoc = pApp.Document
        pMap = pDoc.FocusMap

        Dim stemp = Me.Text()
        Dim selectedLayerName As String = Me.cmbLay.Text
        Dim resultName As String = pResultCls.fullName
        ' A replace target must pass checkLayerName. If it fails, the description turns red and
        ' txtResult is cleared, and the sub exits before anything is logged or run.
        If pResultCls.classReplace Then
            Dim ch As Boolean = checkLayerName(pResultCls.locationPath, pResultCls.baseName, pResultCls.locationCategory)
            If ch = False Then
                Me.Wizard1.labDescription.Text = LoadResStrings(110463) & pResultCls.fullName & LoadResStrings(110498)
                Me.Wizard1.labDescription.ForeColor = Color.Red
                Me.txtResult.Text = ""
                Exit Sub
            End If
        End If
        Dim temp1 As String
        Dim math1 As Double = Convert.ToDouble(Me.txtInterval.Text)
        Dim outresultString As String = String.Empty
        Dim sourceLayer As String = LoadResStrings(109163)

        Dim temp As String = LoadResStrings(109206)
        ' The log header is written with the form title before the operation, so it is recorded
        ' even if the call fails.
        a = ETGWLog.WriteToLog(temp, stemp, True)
        ' The arguments are the chosen layer's display name, the result class's full name, a
        ' resource string as the source layer, the distance and the focus map.
        Dim result As Boolean = WFC.ET_FeatureDistanceSame(selectedLayerName, resultName, sourceLayer, math1, pMap)
        Dim d1 As New frmResults
        d1.Text = stemp
        If result = True Then
            d1.txtResults.Text = LoadResStrings(53674)   'Successful"
            temp = LoadResStrings(109219)   'Result Layer:
            a = ETGWLog.WriteToLog(temp, stemp, True)
            temp = LoadResStrings(109238)   'Result Spatial Reference:
            ETGWLog.WriteToLog(temp, "", False)
        Else
            ' The failure text falls back to the generic resource message whenever no output
            ' message is present.
            If outresultString = String.Empty Then
                d1.txtResults.Text = LoadResStrings(109329) 'Failed"
            Else
                d1.txtResults.Text = outresultString
            End If
            temp = LoadResStrings(109519)   'Output Messages:
            ETGWLog.WriteToLog(temp, stemp, True)
            temp = LoadResStrings(109238)   'Result Spatial Reference:
            a = ETGWLog.WriteToLog(temp, "", False)
        End If
        ' The results dialog opens at the wizard's top-left corner. ShowDialog blocks until it is
        ' closed, and only then does the wizard close.
        d1.StartPosition = FormStartPosition.Manual
        d1.Left = Me.Left
        d1.Top = Me.Top
        d1.ShowDialog()
        d1.Dispose()
        Me.Close()
        'release the objects to free memory space
        Dim pObj As Object = pDoc
        releaseObject(pObj)
        pObj = pMap
        releaseObject(pObj)

    End Sub
#End Region

    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged
        labS1.Visible = True
        txtResult.Visible = True
        cmdResultShape.Visible = True

        Dim pFeatureClass As ESRI.ArcGIS.Geodatabase.IFeatureClass
        Dim pFeatureLayer As ESRI.ArcGIS.Carto.IFeatureLayer
        Dim pGeoDataset As ESRI.ArcGIS.Geodatabase.IGeoDataset
        Dim pSpatialReference As ESRI.ArcGIS.Geometry.ISpatialReference2

        ' The layer is looked up by the combo's display text, and its feature class's spatial
        ' reference supplies the unit name shown next to the interval box.
        pFeatureLayer = MapLayers.Find(Me.cmbLay.Text)
        pFeatureClass = pFeatureLayer.FeatureClass
        pGeoDataset = pFeatureClass
        pSpatialReference = pGeoDataset.SpatialReference
        Me.labUnits.Text = getUnitsName(pSpatialReference)

        Call enableFinishBtn()
    End Sub
    Private Sub cmdResultShape_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdResultShape.Click

        Dim index As Integer = Me.cmbLay.SelectedIndex
        ' An index of -1 means no layer is selected, so a result class cannot be chosen before a
        ' source layer.
        If index < 0 Then
            MsgBox(LoadResStrings(110688), MsgBoxStyle.OkOnly, LoadResStrings(214))
            Exit Sub
        End If
        ' On cancel or failure, txtResult is emptied, which makes enableFinishBtn disable Next.
        If getResultFeatureClass(LoadResStrings(110739), pResultCls, Me) Then
            Me.txtResult.Text = pResultCls.fullName
        Else
            Me.txtResult.Text = String.Empty
        End If
        Call enableFinishBtn()
    End Sub
    ''' <summary>
    ''' Sets Next on whichever page is current. It is enabled only when a layer is selected and
    ''' txtResult is not empty.
    ''' </summary>
    Private Sub enableFinishBtn()
        Dim val As String = String.Empty
        Dim Value As Double
        Dim temp As String

        If Me.cmbLay.SelectedIndex < 0 Then
            Me.Wizard1.CurrentPage.NextEnabled = False
            Exit Sub
        End If
        If Me.txtResult.Text = String.Empty Then
            Me.Wizard1.CurrentPage.NextEnabled = False
            Exit Sub
        End If

        'This function enables the NEXT command Button
        Me.Wizard1.CurrentPage.NextEnabled = True
    End Sub
    'This Procedure allows only digit to be entered into a text box that is specified
    'on the fly

    Private Sub numKeypress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim KeyAscii As Char
        Dim curTextBox As System.Windows.Forms.TextBox

        curTextBox = CType(sender, TextBox)

        KeyAscii = e.KeyChar
        ' Validate_Number returns nonzero for a rejected character. CBool turns that into Handled
        ' = True, so the keystroke is dropped.
        e.Handled = CBool(Validate_Number(curTextBox, KeyAscii, 0))
    End Sub
    Private Sub txtInterval_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtInterval.KeyPress

        Dim curTextBox As TextBox
        Dim KeyAscii As Char

        curTextBox = CType(sender, TextBox)
        KeyAscii = e.KeyChar
        e.Handled = CBool(Validate_Number(curTextBox, KeyAscii, 0))
    End Sub

    ''' <summary>
    ''' Finish needs a selected layer and a nonzero interval, and unparseable text counts as 0. For
    ''' example, "0.0" leaves Finish disabled, while "2.5" enables it.
    ''' </summary>
    Private Sub checkFinishBtn()

        If Me.cmbLay.SelectedIndex < 0 Then
            Me.Wizard1.CurrentPage.FinishEnabled = False
            Exit Sub
        End If
        If Me.txtInterval.Text = String.Empty Then
            Me.Wizard1.CurrentPage.FinishEnabled = False
            Exit Sub
        End If
        Dim val As Double
        If Not Double.TryParse(Me.txtInterval.Text, val) Then val = 0
        If val = 0 Then
            Me.Wizard1.CurrentPage.FinishEnabled = False
            Exit Sub
        End If
        Me.Wizard1.CurrentPage.FinishEnabled = True
    End Sub
    Private Sub ET_Invert_Selection_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)

        Call checkFinishBtn()

    End Sub

    ''' <summary>
    ''' Each edit of the interval re-evaluates the Finish state, so clearing the box or typing 0
    ''' disables Finish immediately.
    ''' </summary>
    Private Sub txtInterval_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtInterval.TextChanged

        Call checkFinishBtn()

    End Sub
End Class
End Namespace
