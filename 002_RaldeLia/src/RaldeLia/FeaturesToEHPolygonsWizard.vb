' A wizard form lets the user pick an input feature class and an output table, then runs one of
' several polygon-building or geometry-fixing tools, chosen by a mode string passed to the
' constructor. The constructor fills the layer combo box and sets the title and help text for that
' mode. FinishButt keeps Finish disabled until a layer is selected and an output path is shown. On
' Finish, the output target is checked against the map and the clip mode is refined by the
' orientation option. WGTEGeneralFR then runs the tool, and the result is shown in a finalp dialog
' before the wizard closes.
Imports esriSystem = ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.SystemUI
Imports System
Imports System.Drawing
Imports System.ComponentModel
Imports System.Windows.Forms
Imports etgw_100_92
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Carto
Imports System.Runtime.InteropServices.Marshal
Imports Microsoft.VisualBasic.DateAndTime
Namespace RaldeLia
Public Class FeaturesToEHPolygonsWizard
    ''' <summary>
    ''' Set only by BrowseForSaveTable in cmdResultShape_Click. FinishClick reads its name, location
    ''' and replace flag, and relies on FinishButt to keep Finish disabled until a browse has filled
    ''' txtResult.
    ''' </summary>
    Private pSaveTb As etSaveTableSaveTable


    Private m_Tool As WGTEGeneralFR
    ''' <summary>
    ''' Mode string that picks the input filter, titles, help page and run method. FinishClick may
    ''' rewrite it into a clip variant just before running.
    ''' </summary>
    Private m_sFun As String
    Public Sub New(ByVal sFun As String)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        System.Windows.Forms.Application.DoEvents()
        InitializeComponent()
        m_sFun = sFun


        ' The filter passed to GetInputFCs depends on the mode: clip and polyelim each use their
        ' own, and every other mode shares a third. When nothing is found, whether the result is
        ' Nothing or empty, the user is told and the form closes before the combo box or m_Tool is
        ' set up.
        Dim pColl As New Collection
        Select Case m_sFun
            Case "clipzonefeatures"
                pColl = GetInputFCs(GetString(49159))
            Case "polyelim"
                pColl = GetInputFCs(GetString(49181))
            Case Else
                pColl = GetInputFCs(GetString(49168))
        End Select
        If pColl Is Nothing Then
            Dim res As MsgBoxResult = _
            MsgBox(GetString(109534), MsgBoxStyle.OkOnly, GetString(109593))

            Me.Close()
            Exit Sub
        End If
        If pColl.Count = 0 Then
            Dim res As MsgBoxResult = _
            MsgBox(GetString(109534), MsgBoxStyle.OkOnly, GetString(109593))

            Me.Close()
            Exit Sub
        End If
        ' Collection is 1-based, so the loop runs from 1 to Count.
        For i As Integer = 1 To pColl.Count
            cmbLay.Items.Add(pColl.Item(i))
        Next

        m_Tool = New WGTEGeneralFR
        ' Only clipzonefeatures shows the orientation frame, since FinishClick reads those options
        ' only in that mode. A mode not listed here keeps the designer's title and help text.
        Select Case m_sFun
            Case "banding"
                fraOrient.Visible = False
                Me.Text = GetString(165107)

                Wizard1.HelpTitle = GetString(165164)
                WizardPage1.HelpText = GetString(165207)
            Case "heatming"
                fraOrient.Visible = False
                Me.Text = GetString(165523)

                Wizard1.HelpTitle = GetString(165592)
                WizardPage1.HelpText = GetString(165623)
            Case "bufflines"
                fraOrient.Visible = False
                Me.Text = GetString(165917)

                Wizard1.HelpTitle = GetString(165980)
                WizardPage1.HelpText = GetString(166013)
            Case "clipzonefeatures"
                fraOrient.Visible = True
                Me.Text = GetString(166335)

                Wizard1.HelpTitle = GetString(166388)
                WizardPage1.HelpText = GetString(166427)
            Case "polyelim"
                fraOrient.Visible = False
                Me.Text = GetString(166849)

                Wizard1.HelpTitle = GetString(57848)
                WizardPage1.HelpText = GetString(166888)
        End Select

    End Sub


    ''' <summary>
    ''' F1 opens the same help page as the wizard's Help button for the current mode. A mode not
    ''' listed opens nothing.
    ''' </summary>
    Private Sub FeaturesToEHPolygonsWizzard_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown

        Select Case e.KeyCode
            Case Keys.F1
                Select Case m_sFun
                    Case "banding"
                        ShowWindow(Me.Handle.ToInt32, "ASMTAllGUI\HTMLViewer;WGTBEHPolygons.htm")
                    Case "heatming"
                        ShowWindow(Me.Handle.ToInt32, "ASMTAllGUI\HTMLViewer;WGTHEHPolygons.htm")
                    Case "bufflines"
                        ShowWindow(Me.Handle.ToInt32, "ASMTAllGUI\HTMLViewer;WGTBuffLines.htm")
                    Case "clipzonefeatures"
                        ShowWindow(Me.Handle.ToInt32, "ASMTAllGUI\HTMLViewer;WGTClipZone.htm")
                    Case "polyelim"
                        ShowWindow(Me.Handle.ToInt32, "ASMTAllGUI\HTMLViewer;WGTPolyElim.htm")
                End Select
        End Select


    End Sub

    Private Sub Wizard1_HelpClick() Handles Wizard1.HelpClick
        Select Case m_sFun
            Case "banding"
                ShowWindow(Me.Handle.ToInt32, "ASMTAllGUI\HTMLViewer;WGTBEHPolygons.htm")
            Case "heatming"
                ShowWindow(Me.Handle.ToInt32, "ASMTAllGUI\HTMLViewer;WGTHEHPolygons.htm")
            Case "bufflines"
                ShowWindow(Me.Handle.ToInt32, "ASMTAllGUI\HTMLViewer;WGTBuffLines.htm")
            Case "clipzonefeatures"
                ShowWindow(Me.Handle.ToInt32, "ASMTAllGUI\HTMLViewer;WGTClipZone.htm")
            Case "polyelim"
                ShowWindow(Me.Handle.ToInt32, "ASMTAllGUI\HTMLViewer;WGTPolyElim.htm")
        End Select
    End Sub

    ''' <summary>
    ''' Cancel asks for confirmation, and only a Yes answer closes the wizard.
    ''' </summary>
    Private Sub Wizard1_CancelClick() Handles Wizard1.CancelClick
        Select Case MsgBox(GetString(109046), _
                        MsgBoxStyle.YesNo + _
                        MsgBoxStyle.Question, _
                        GetString(109131))

            Case MsgBoxResult.Yes
                Me.Close()
        End Select

    End Sub

    Private Sub Wizard1_OnMoveNext(ByVal e As NorlaTro.WizardPage) Handles Wizard1.OnMoveNext

    End Sub

    Private Sub Wizard1_FinishClick() Handles Wizard1.FinishClick
        Dim bOK As Boolean
        Dim sOutput As String
        Dim sErr As String

        Dim pApp As ESRI.ArcGIS.Framework.IApplication
        pApp = CType(My.ThisApplication, ESRI.ArcGIS.Framework.IApplication)

        Dim pMxDoc As ESRI.ArcGIS.ArcMapUI.IMxDocument
        pMxDoc = CType(pApp.Document, ESRI.ArcGIS.ArcMapUI.IMxDocument)
        Dim pMap As ESRI.ArcGIS.Carto.IMap
        pMap = pMxDoc.FocusMap


        Dim sOutputName As String
        sOutputName = Me.Text
        Dim sLayer As String = cmbLay.Text
        Dim sOutputGDBFC As String = pSaveTb.FullName
        ' When replacing an existing class that is already a layer in the focus map, the run is
        ' refused. A red warning naming the target is shown, the path is cleared, and FinishButt
        ' disables Finish, so the user must browse again.
        If pSaveTb.ClassReplace = True Then
            If CheckLayerInMap(pSaveTb.LocationPath, pSaveTb.BaseName, pSaveTb.LocationCategory) = True Then
                Wizard1.SetHelpTitle(GetString(110463) & pSaveTb.FullName & GetString(110498))
                Wizard1.SetHelpForeColor(Color.Red)
                txtResult.Text = ""
                FinishButt()
                Exit Sub
            End If
        End If
        ' The clip mode is split into three variants by the orientation buttons. If none is
        ' checked, the mode stays "clipzonefeatures".
        If m_sFun = "clipzonefeatures" Then
            If opOrient1.Checked = True Then
                m_sFun = "clipzonefeaturesbyorient"
            ElseIf opOrient2.Checked = True Then
                m_sFun = "clipzonefeaturesbyfeatorient"
            ElseIf opOrient0.Checked = True Then
                m_sFun = "clipzonefeaturesparallel"
            End If
        End If


        ' sOutput starts empty so that a still-empty value afterwards means the tool returned no
        ' message. sErr is preset to a default and handed to the run method.
        sOutput = String.Empty

        sErr = GetString(109163)
        WriteString(GetString(109206), sOutputName, True)

        ' polyelim goes to ET_FixGeometryRun. Every other mode passes its, possibly refined, mode
        ' string to ET_FeaturesToEHPolygonRun along with the input layer name, output path and
        ' map.
        If m_sFun = "polyelim" Then
            bOK = m_Tool.ET_FixGeometryRun(sLayer, sOutputGDBFC, sErr, pMap, sOutput)
        Else
            bOK = m_Tool.ET_FeaturesToEHPolygonRun(sLayer, sOutputGDBFC, GetString(113999), m_sFun, sErr, pMap, sOutput)

        End If

        ' The result dialog opens at the wizard's top-left corner. On failure it shows a fixed
        ' message. On success it shows sOutput, or a fallback text when sOutput is empty. Either
        ' way a finish entry and a closing line are written with WriteString.
        Dim frmP As New finalp
        frmP.Text = sOutputName
        If bOK = False Then
            frmP.labDescription.Text = GetString(53674)
            WriteString(GetString(109219), sOutputName, True)
            WriteString(GetString(109238), "", False)
        Else
            If sOutput = String.Empty Then
                frmP.labDescription.Text = GetString(109329)
            Else
                frmP.labDescription.Text = sOutput
            End If
            WriteString(GetString(109519), sOutputName, True)
            WriteString(GetString(109238), "", False)
        End If
        frmP.StartPosition = FormStartPosition.Manual
        frmP.Left = Me.Left
        frmP.Top = Me.Top
        Dim result As DialogResult = frmP.ShowDialog()
        frmP.Dispose()

        ' The wizard closes only after the modal result dialog is dismissed. The document and map
        ' COM references are released afterwards.
        Me.Close()

        ReleaseComObject(pMxDoc)
        ReleaseComObject(pMap)
    End Sub

    ''' <summary>
    ''' Choosing a layer reveals the output controls and rechecks whether Finish may be enabled.
    ''' </summary>
    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged


        labS1.Visible = True
        txtResult.Visible = True
        cmdResultShape.Visible = True

        FinishButt()


    End Sub

    Private Sub cmdResultShape_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdResultShape.Click
        ' An output table can only be chosen after a layer is selected. Cancelling the browse
        ' clears the shown path, which disables Finish.
        If cmbLay.SelectedIndex < 0 Then
            Dim resp As MsgBoxResult = _
            MsgBox(GetString(110688), MsgBoxStyle.OkOnly, GetString(214))
            Exit Sub
        End If

        If BrowseForSaveTable(GetString(110739), pSaveTb, Me) = True Then
            txtResult.Text = pSaveTb.FullName
        Else
            txtResult.Text = String.Empty
        End If
        FinishButt()
    End Sub

    ''' <summary>
    ''' Finish is enabled only when both a layer index of 0 or more and a non-empty output path are
    ''' present. Otherwise it is disabled.
    ''' </summary>
    Private Sub FinishButt()
        If cmbLay.SelectedIndex >= 0 Then
            If txtResult.Text <> String.Empty Then
                Wizard1.CurrentPage.FinishEnabled = True
            Else
                Wizard1.CurrentPage.FinishEnabled = False
            End If
        Else
            Wizard1.CurrentPage.FinishEnabled = False
        End If
    End Sub



End Class
End Namespace
