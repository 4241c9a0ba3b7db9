' Drives a two-page ArcMap wizard that overlays one event table on another by linear referencing,
' either as plain overlay events or as dynamic segmentation, depending on the function string
' given at construction. The first page takes the base table and an output location, and the
' second takes the overlay table and the overlay mode. Next is enabled only when both a base table
' and an output path are set, and Finish only when an overlay table is chosen. On Finish, the
' shared output info, the table names, the route flag and the mode go to
' ET_linear.ET_RunOverlayEvents, and a result dialog reports the outcome before the wizard closes.
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Namespace RaldeLia
Public Class OverlayEventsWizard

    ''' <summary>
    ''' Output target filled in by EF_OpenDialog when the output button is clicked, and read again
    ''' on Finish for the path and the replace check.
    ''' </summary>
    Private _sout1 As ModuleMain.OutputInfo
    Private lrs As ESRI.ArcGIS.Geometry.ISpatialReference
    Private ET_linear As etgw_100_92.ETLinearRef
    Private m_FunName As String

    ''' <summary>
    ''' The function string sets both the window and help titles here and, through m_FunName, the
    ''' route flag used on Finish.
    ''' </summary>
    Public Sub New(ByVal sFun As String)
        MyBase.New()
        Application.DoEvents()
        'This call is required by the Win Form Designer.
        InitializeComponent()
        'Add any initialization after the InitializeComponent() call
        m_FunName = sFun
        Dim i, n As Integer
        Dim mycol As New Collection
        mycol = GetTableFromMap(3 * 1024) 'Only input tables
        ' With no tables, or fewer than two, the user is told and the form is asked to close
        ' before the overlay engine is created.
        If mycol Is Nothing Then
            Dim result As MsgBoxResult
            result = MsgBox("No event layers found!", MsgBoxStyle.OkOnly, "Information")
            Me.Close()
            Exit Sub
        End If
        n = mycol.Count
        If n < 2 Then
            Dim result As MsgBoxResult
            result = MsgBox("Only when there are two event layers, can conduct overlay events", MsgBoxStyle.OkOnly, "Information")
            Me.Close()
            Exit Sub
        End If
        For i = 1 To n
            Me.cmbLay.Items.Add(mycol.Item(i))
        Next
        ET_linear = New etgw_100_92.ETLinearRef
        If sFun = "Linear referencing overlay events" Then
            Me.Text = "Linear referencing - Overlay Events"
            Me.Wizard1.HelpTitle = "Overlay Events"
            Me.WizardPage1.HelpText = "Step 2 - Specify the first event file to be handled."
        ElseIf sFun = "Linear referencing overlay dynamic segmentation" Then
            Me.Text = "Linear referencing - Dynamic Segmentation"
            Me.Wizard1.HelpTitle = "Dynamic Segmentation"
            Me.WizardPage1.HelpText = "Step 2 - Specify the base event file to be handled."
        End If
        ' Page 2 reuses page 1's help text, so it follows whichever function branch ran; an
        ' unmatched function string leaves the designer text in place.
        Me.WizardPage2.HelpText = Me.WizardPage1.HelpText
    End Sub

    Private Sub OverlayEventsWizard_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode
            Case Windows.Forms.Keys.F1
                ' F1 and the wizard's Help button open the same topic.
                EF_ShowHelp(Me.Handle.ToInt32, "ET_GW_OverlayEvent.htm")
        End Select
    End Sub

    Private Sub Wizard1_HelpClick() Handles Wizard1.HelpClick

        EF_ShowHelp(Me.Handle.ToInt32, "ET_GW_OverlayEvent.htm")
    End Sub

    Private Sub Wizard1_CancelClick() Handles Wizard1.CancelClick
        'Step 1 - Close the userform
        Dim result As MsgBoxResult
        result = MsgBox("Are you sure to quit?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Confirm")
        Select Case result
            Case MsgBoxResult.Yes
                Me.Close()
        End Select
    End Sub

    Private Sub Wizard1_OnMoveNext(ByVal NewIndex As NorlaTro.WizardPage) Handles Wizard1.OnMoveNext
        ' Finish availability is recomputed on arrival at page 2, so a choice kept from an earlier
        ' visit enables it at once.
        Select Case NewIndex Is WizardPage2
            Case True
                setFinishEnabled()
        End Select
    End Sub

    Private Sub Wizard1_FinishClick() Handles Wizard1.FinishClick
        Dim bRou As Boolean
        Dim outPath As String
        Dim pApp As IApplication = CType(RaldeLia.ModuleMain.CurrentApplication, IApplication)
        Dim pMxDoc As IMxDocument = pApp.Document
        Dim pMap As IMap = pMxDoc.FocusMap

        Dim option1 As String
        Dim tbase As String = cmbLay.Text
        Dim pagetitle As String = Me.Text
        Dim tOverlay As String = cmbLay1.Text
        outPath = _sout1.fullName
        ' When replacing an existing output that is still loaded in the map, the run is aborted,
        ' the message is shown in red, and the output box is cleared so that a new target must be
        ' chosen.
        If _sout1.classReplace Then
            Dim bExistInMap As Boolean
            bExistInMap = EF_ExistInMap(_sout1.locationPath, _sout1.baseName, _sout1.locationCategory)
            If bExistInMap = True Then
                Me.Wizard1.labDescription.Text = "the output table " + _sout1.fullName + " has been exist in current map" + vbLf + "Please use other method or other names for output table."
                Me.Wizard1.labDescription.ForeColor = System.Drawing.Color.Red
                Me.txtResult.Text = ""
                Exit Sub
            End If
        End If
        ' Only the exact overlay-events string gives bRou = False; dynamic segmentation, or any
        ' other string, gives True.
        If m_FunName = "Linear referencing overlay events" Then
            bRou = False
        Else
            bRou = True
        End If

        ' If neither radio button is checked, the mode is passed as an empty string.
        If op0.Checked Then
            option1 = "Intersection"
        ElseIf op1.Checked Then
            option1 = "Partition"
        Else
            option1 = "" 'can optional parameters be declared by BLANK?
        End If

        Dim _sJion As String
        _sJion = String.Empty
        Dim outputTable As String
        outputTable = "Events"
        Dim sCaption, sTitle As String
        sTitle = "ET GeoWizards"
        sCaption = pagetitle
        Dim b1 As Boolean
        ' The window title is used as the caption in this first call, before the run.
        b1 = ET.SetStringToRegedit(sTitle, sCaption, True)

        Dim b As Boolean = ET_linear.ET_RunOverlayEvents(tbase, tOverlay, outPath, bRou, option1, pMap, _sJion)
        Dim pFRM As New ETGWResultForm
        pFRM.Text = sCaption
        If b = True Then
            pFRM.Box.Text = "Output results successfully!"
            'Write information into register
            sCaption = "SucceedTable"
            ET.SetStringToRegedit(sTitle, sCaption, True)
            sCaption = "ET_Output Events"
            ET.SetStringToRegedit(sTitle, sCaption, False)
        Else
            ' On failure, _sJion is shown if it is not empty; otherwise a generic failure message
            ' appears.
            If _sJion = String.Empty Then
                pFRM.Box.Text = "Output events failed"
            Else
                pFRM.Box.Text = _sJion
            End If

            'Write information into registor
            sCaption = "FailedTable"
            ET.SetStringToRegedit(sTitle, sCaption, True)
            sCaption = "ET_Output Events"
            ET.SetStringToRegedit(sTitle, sCaption, False)
        End If

        ' The result dialog opens at the wizard's top-left corner, and the wizard stays open until
        ' that dialog is dismissed.
        pFRM.StartPosition = FormStartPosition.Manual
        pFRM.Left = Me.Left
        pFRM.Top = Me.Top
        Dim result As DialogResult = pFRM.ShowDialog()
        pFRM.Dispose()

        ' The document and map references are released after the form closes, so nothing after
        ' this point may use pMxDoc or pMap.
        Me.Close()
        ComObjects.Release(pMxDoc)
        ComObjects.Release(pMap)
    End Sub

    ''' <summary>
    ''' Runs when the base selection changes. It rebuilds the overlay list from the map's tables,
    ''' leaving out the base by its display text, so the same table cannot be picked twice. It also
    ''' reveals the controls that stay hidden until a base is chosen.
    ''' </summary>
    Private Sub OnDropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged
        Dim mycol As Collection = New Collection()
        Me.cmbLay1.Items.Clear()
        Me.cmbLay1.Text = String.Empty
        mycol = GetTableFromMap(3 * 1024)
        Dim i, n As Integer
        n = mycol.Count
        For i = 1 To n
            If Me.cmbLay.Text <> CStr(mycol.Item(i)) Then
                Me.cmbLay1.Items.Add(mycol.Item(i))
            End If
        Next

        cmdResultShape.Visible = True
        txtResult.Visible = True
        labS1.Visible = True
        labS2.Visible = True
        cmbLay1.Visible = True

        setNextEnable()
    End Sub

    Private Sub cmdResultShape_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdResultShape.Click
        ' The output dialog is refused until a base table is selected. A cancelled dialog clears
        ' the path, which turns Next off again.
        If Me.cmbLay.SelectedIndex < 0 Then
            Dim result As MsgBoxResult
            result = MsgBox("Please specify the input event file.", MsgBoxStyle.OkOnly, "ET GeoWizards")
        Else
            Dim str As String
            str = "Output events"
            If EF_OpenDialog(str, _sout1, Me) = True Then
                txtResult.Text = _sout1.fullName
            Else
                txtResult.Text = String.Empty
            End If
            setNextEnable()
        End If
    End Sub

    ''' <summary>
    ''' Worked case: base selected with an empty path gives Next off; base selected with a path
    ''' gives Next on; no base gives Next off whatever the path.
    ''' </summary>
    Private Sub setNextEnable()

        If Me.cmbLay.SelectedIndex < 0 Then
            Me.Wizard1.CurrentPage.NextEnabled = False
        ElseIf Me.txtResult.Text = String.Empty Then
            Me.Wizard1.CurrentPage.NextEnabled = False
        Else
            Me.Wizard1.CurrentPage.NextEnabled = True
        End If
    End Sub

    Private Sub setFinishEnabled()

        If Me.cmbLay1.SelectedIndex < 0 Then
            Me.Wizard1.CurrentPage.FinishEnabled = False
        Else
            Me.Wizard1.CurrentPage.FinishEnabled = True
        End If
    End Sub

    ''' <summary>
    ''' Picking an overlay table switches Finish on, and clearing the list in OnDropDown switches it
    ''' off.
    ''' </summary>
    Private Sub cmbLay1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLay1.SelectedIndexChanged
        setFinishEnabled()
    End Sub
End Class
End Namespace
