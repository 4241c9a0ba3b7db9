' A Windows Forms wizard that lets the user pick a source layer from the map and a destination
' geodatabase feature class, then passes both to a WGTEGeneralFR object's ET_RenodeRun and shows
' the outcome. The constructor fills the layer combo box. Choosing a layer reveals the output
' controls, and the browse button fills Layer0 and the result text box.
' changeFinishButtonAvailability runs after each of those two steps, so Finish can only be used
' once a layer is selected and a destination name is shown. The finish handler relies on Layer0
' set by the browse step; it logs the start and result, shows a log form and closes the wizard.
Option Strict Off
Option Explicit On

Imports System.Math
Imports System.String
Imports System.Convert
Imports System.ArgumentException
Imports System.IO.Directory
Imports System.IO.File
Imports System.IO.DirectoryNotFoundException

Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Geoprocessing

Imports etgw_100_92

Imports Microsoft.VisualBasic.ControlChars
Imports System.Windows.Forms.DialogResult

Imports tools = RaldeLia.modTools
Imports toolsArc = RaldeLia.modToolsArc
Imports toolsMap = RaldeLia.modMap
Imports toolsDialog = RaldeLia.modDialog
Imports toolsAO = RaldeLia.modAO
Imports toolsGP = RaldeLia.modGPFunctions
Imports toolsWindows = RaldeLia.modWindows
Imports toolsGraphics = RaldeLia.modGraphics
Imports toolsMath = RaldeLia.modMath

Namespace RaldeLia
Public Class RenodeWizard
    Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "
    Public Sub New()
        MyBase.New()

        Application.DoEvents()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        '//////////////////////////////////////////////////////////////

        Dim e As Integer

        Dim rasterLayers As Collection = New Collection

        '
        ' ''add the layers to combobox
        '
        rasterLayers = getLayers(GENERAL)
        ' A missing collection and an empty one both end construction with the same message and a
        ' Close call, so in those cases the combo box stays empty and GeneralFR is never created.
        If (rasterLayers Is Nothing) Then
            Dim answer As MsgBoxResult = MsgBox(ResS.ETNoFeatureLayers, MsgBoxStyle.OkOnly, MSG_TITLE)
            Me.Close()
            Exit Sub
        End If

        Select Case rasterLayers.Count()
            Case 0
                    MsgBox(ResS.ETNoFeatureLayers, MsgBoxStyle.OkOnly, MSG_TITLE)
                    Me.Close()
                    Exit Sub
        End Select

        ' Collection indices start at 1, so the loop runs from 1 to Count; the combo box's display
        ' text for the chosen item is what the finish handler later passes to ET_RenodeRun.
        For e = 1 To rasterLayers.Count
            cmbLay.Items.Add((rasterLayers(e)))
        Next e

        '
        ' '' create and initialize the "general functions" object
        '

        GeneralFR = New WGTEGeneralFR

        WizardPage1.HelpText = "Use this page to specify the source and target feature layers."

    End Sub
#End Region

    '####################################End of Generated code ##############################################


    '///////////////////////////////////////////////////////////////////////////////////////////////
    '///////////////////////////////////////////////////////////////////////////////////////////////
    '/// VARIABLES

    ' first layer used to create target Coverage
    '--------------------------------------------
    Private Layer0 As IDTLayer
    Private Layer1 As IDTLayer
    ''' <summary>
    ''' Created in the constructor and used by the finish handler both for the tool type text and
    ''' for the run itself.
    ''' </summary>
    Private GeneralFR  As WGTEGeneralFR

    '///////////////////////////////////////////////////////////////////////////////////////////////
    '///////////////////////////////////////////////////////////////////////////////////////////////
    '/// EVENTS

    Private Sub RenodeWizard_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Dim Keyboard As System.Windows.Forms.Keys = eventArgs.KeyCode

        ' F1 opens the same help file as the wizard's Help button, using this form's window
        ' handle.
        Select Case Keyboard
            Case System.Windows.Forms.Keys.F1
                Dim hcw As Integer = Handle.ToInt32()
                Dim helpFileName As String = ResW.ETHelpFile2002

                toolsWindows.showHelp(hcw, helpFileName)

        End Select

    End Sub

    Private Sub Wizard1_HelpClick() Handles Wizard1.HelpClick
        Dim hcw As Integer = Handle.ToInt32()
        Dim helpFileName As String = ResW.ETHelpFile2002

        toolsWindows.showHelp(hcw, helpFileName)
    End Sub

    Private Sub Wizard1_CancelClick() Handles Wizard1.CancelClick
        Dim answer As MsgBoxResult = MsgBox(ResS.ETQuestionCancelWizard, MsgBoxStyle.YesNo Or MsgBoxStyle.Question, MSG_TITLE)
        ' Only a Yes answer closes the wizard; any other answer leaves every choice in place.
        Select Case answer
            Case MsgBoxResult.Yes
                Me.Close()
        End Select
    End Sub

    Private Sub Wizard1_OnMoveNext(ByVal nextPage As NorlaTro.WizardPage) Handles Wizard1.OnMoveNext

    End Sub

    Private Sub Wizard1_FinishClick() Handles Wizard1.FinishClick
            Dim RenodeOK     As Boolean
            Dim retStr       As String
            Dim app          As IApplication
            Dim mxDoc        As IMxDocument
            Dim map          As IMap

            ' The focus map of the active ArcMap document is what ET_RenodeRun receives.
            app = modToolsArc.arcApp

            mxDoc      = app.Document
            map        = mxDoc.FocusMap


            Dim titel As String = Me.Text
            Dim choosenLayer As String = cmbLay.Text

            ' Layer0 is filled by browseGDBClass in cmdResultShape_Click, the step that also puts
            ' the name in txtResult and so enables Finish.
            Dim destinationFcName As String = layer0.fullName

            ' skjekk om eksisterende feature class skal overskrives, hvis ikke spær videre behandling
            ' -------------------------------------------------------------------------------------------------------------
            If (layer0.classReplace = True) Then
                If (Not toolsArc.overWriteFeatureClass(layer0.locationPath, layer0.baseName, layer0.locationCategory)) Then
                    Wizard1.labDescription.Text = ResS.ETisLocked1 & layer0.fullName & ResS.ETisLocked2
                    Wizard1.labDescription.ForeColor = System.Drawing.Color.Red
                    Me.txtResult.Text = ""
                    Exit Sub
                End If
            End If


            ' retStr starts empty so that an empty value after the run means ET_RenodeRun gave no
            ' message of its own; the failure branch then falls back to the generic error text.
            retStr = Empty
            Dim toolType As String = GeneralFR.textNewGEO
            ' The start entry is written before the run, so the log holds a start line whatever
            ' the result.
            sAddToLogfile(ResS.LogStart, titel, True)
            RenodeOK = GeneralFR.ET_RenodeRun(choosenLayer, destinationFcName, toolType, map, retStr)

            Dim F As frmShowLog = New frmShowLog

            ' ''fill the form with info

            F.Text = titel

            ' Each branch fills the log form's text and appends a result line with the wizard
            ' title, then a second entry with an empty title and False as its last argument.
            Select Case RenodeOK

                Case (True)

                    F.txtLog.Text = ResS.MsgDissolveTextOK

                    sAddToLogfile(ResS.LogResult & " " & ResS.LogSuccess, titel, True)               'Tar inn en string som skal inn i loggisten
                    sAddToLogfile(ResS.LogFilenameNULL, "", False)                                  'Tar inn en string som skal inn i loggisten
                Case Else

                    If retStr = Empty Then
                        F.txtLog.Text = ResS.MsgRenodeTextErr
                    Else
                        F.txtLog.Text = retStr
                    End If

                    sAddToLogfile(ResS.LogResult & " " & ResS.LogErrorMsg, titel, True)              'Tar inn en string som skal inn i loggisten
                    sAddToLogfile(ResS.LogFilenameNULL, "", False)                                  'Tar inn en string som skal inn i loggisten

            End Select

            ' The log form opens at the wizard's top-left corner, and ShowDialog blocks until the
            ' user closes it; only then is it disposed and the wizard closed.
            F.StartPosition = FormStartPosition.Manual
            F.Left = Left
            F.Top = Top
            Dim answer = F.ShowDialog()
            F.Dispose()

            Me.Close()
            ' The document and map COM references are released after the wizard closes, since
            ' nothing uses them past this point.
            toolsAO.finalReleaseCOMObject(mxDoc)
            toolsAO.finalReleaseCOMObject(map)


    End Sub

    Private Sub cmbLay_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbLay.SelectedIndexChanged

        ' Selecting any layer makes the output label, text box and browse button visible.
        Me.labS1.Visible = True
        Me.txtResult.Visible = True
        Me.cmdResultShape.Visible = True

        changeFinishButtonAvailability()
    End Sub

    Private Sub cmdResultShape_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdResultShape.Click
        Dim answer As MsgBoxResult

        ' The browse dialog is only offered once a source layer is selected; otherwise a message
        ' is shown and nothing changes.
        If (Me.cmbLay.SelectedIndex >= 0) Then

        Else
             answer = MsgBox(ResS.ETnoValidLayerSelected, MsgBoxStyle.OkOnly, MSG_TITLE)
             Exit Sub
        End If

        Dim clsName As String = ResS.ETOutputFeatureClass
        ' browseGDBClass receives Layer0; on True its full name is shown, and on False the result
        ' box is emptied, which disables Finish in the call below.
        If (toolsArc.browseGDBClass(clsName, layer0, Me)) Then
            Me.txtResult.Text = Layer0.fullName
        Else
            Me.txtResult.Text = String.Empty
        End If

        changeFinishButtonAvailability()
    End Sub

    '//////////////////////////////////////////////////////////////////////////////////
    '//////////////////////////////////////////////////////////////////////////////////

    Private Sub changeFinishButtonAvailability()
        ' Finish is enabled only when a layer is selected (index 0 or more) and txtResult holds
        ' text; for example, index -1 or an empty result box both give False.
        If (Me.cmbLay.SelectedIndex < 0) Then
            Me.Wizard1.CurrentPage.FinishEnabled = False
            Exit Sub
        End If

        Select Case txtResult.Text
            Case Is = String.Empty
                Me.Wizard1.CurrentPage.FinishEnabled = False
            Case Else
                Me.Wizard1.CurrentPage.FinishEnabled = True
        End Select
    End Sub

End Class

End Namespace
