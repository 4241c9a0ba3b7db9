' Runs one of four ZM-geometry conversions, picked by the function string given to the
' constructor, through a wizard form. The constructor fills the layer combo box and sets titles
' and help text from resource strings that match that string. The user picks an input layer, then
' names the output with cmdResultShape, which fills myClassInfo and txtResult. ControlResult turns
' on Finish only when both are set. Finish calls the matching WGTEGeneralFR method, writes the
' outcome to the log, shows it in an aerrform dialog and closes the wizard.
Option Strict Off
Option Explicit On

Imports ESRI.ArcGIS
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.Display
Imports etgw_100_92

Namespace RaldeLia
Public Class ZMToPlainWizard
    ''' <summary>
    ''' Filled only by ET_FindLayerFeatureClass in cmdResultShape_Click. Finish reads its name,
    ''' replace flag and location, so Finish depends on that click having succeeded first.
    ''' </summary>
    Dim myClassInfo As ELTools.ClassInfo
    Dim pOutShape As etgw_100_92.WGTEGeneralFR
    ''' <summary>
    ''' Shadows hides any base member with the same name. Every Select Case in the form compares
    ''' this value with resource strings, so it must equal one of those strings exactly.
    ''' </summary>
    Shadows Dim sFun As String
    'stores the function name (DetachPt, BufferPt, ...)

    Public Sub New(ByVal sFun As String)
        MyBase.New()

        System.Windows.Forms.Application.DoEvents()
        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        Me.sFun = sFun

        'choose only the ZM Geodatasets
        Dim mycoll As New Collection
        ' A Nothing result and an empty collection are handled the same way: a message appears and
        ' the form closes before the combo box or the labels are set.
        mycoll = AdditionalFunctions.ET_LayerCollection(Me.sFun)
        If mycoll Is Nothing Then
            Dim myreturn As MsgBoxResult
            myreturn = MsgBox(ReadResString(ELAN_OPENMAP_MODULE), MsgBoxStyle.OkOnly, ReadResString(ELAN_OPENMAP_HEAD))
            Me.Close()
            Exit Sub
        End If
        If mycoll.Count = 0 Then
            MsgBox(ReadResString(ELAN_OPENMAP_MODULE), MsgBoxStyle.OkOnly, ReadResString(ELAN_OPENMAP_HEAD))
            Me.Close()
            Exit Sub
        Else
            ' filling the combobox
            Dim F1 As Integer
            ' VB Collection indexes start at 1, so the loop runs from 1 to Count inclusive.
            For F1 = 1 To mycoll.Count
                cmbLay.Items.Add(mycoll.Item(F1))
            Next
        End If

        pOutShape = New etgw_100_92.WGTEGeneralFR
        ' The cases are resource strings, not constants. If sFun matches none of them, the labels
        ' and help keep their designer text.
        Select Case Me.sFun
            Case ReadResString(OTHE_FUN_15)
                labS0.Text = ReadResString(ZMTO_FUN_15_SELECT)
                Me.Text = ReadResString(ZMTO_FUN_15_WIZARD_HEAD)
                Wizard1.HelpTitle = ReadResString(ZMTO_FUN_15_HELP_HEAD)
                WizardPage1.HelpText = ReadResString(ZMTO_FUN_15_HELP_DESC)
            Case ReadResString(ZMTO_FUN_7)
                labS0.Text = ReadResString(ZMTO_FUN_7_SELECT)
                Me.Text = ReadResString(ZMTO_FUN_7_WIZARD_HEAD)
                Wizard1.HelpTitle = ReadResString(ZMTO_FUN_7_HELP_HEAD)
                WizardPage1.HelpText = ReadResString(ZMTO_FUN_7_HELP_DESC)
            Case ReadResString(ZMTO_FUN_8)
                labS0.Text = ReadResString(ZMTO_FUN_8_SELECT)
                Me.Text = ReadResString(ZMTO_FUN_8_WIZARD_HEAD)
                Wizard1.HelpTitle = ReadResString(ZMTO_FUN_8_HELP_HEAD)
                WizardPage1.HelpText = ReadResString(ZMTO_FUN_8_HELP_DESC)
            Case ReadResString(ZMTO_FUN_9)
                labS0.Text = ReadResString(ZMTO_FUN_9_SELECT)
                Me.Text = ReadResString(ZMTO_FUN_9_WIZARD_HEAD)
                Wizard1.HelpTitle = ReadResString(ZMTO_FUN_9_HELP_HEAD)
                WizardPage1.HelpText = ReadResString(ZMTO_FUN_9_HELP_DESC)

        End Select
    End Sub
    ''' <summary>
    ''' F1 opens the same help file per function as Wizard1_HelpClick. Any other key does nothing
    ''' here.
    ''' </summary>
    Private Sub ZMToPlainWizard_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Dim KeyCode As System.Windows.Forms.Keys = eventArgs.KeyCode

        Select Case KeyCode
            Case System.Windows.Forms.Keys.F1
                Select Case Me.sFun
                    Case ReadResString(OTHE_FUN_15)
                        HtmlHelp(Me.Handle.ToInt32, ReadResString(ZMTO_FUN_15_HELP_FILE))
                    Case ReadResString(ZMTO_FUN_7)
                        HtmlHelp(Me.Handle.ToInt32, ReadResString(ZMTO_FUN_7_HELP_FILE))
                    Case ReadResString(ZMTO_FUN_8)
                        HtmlHelp(Me.Handle.ToInt32, ReadResString(ZMTO_FUN_8_HELP_FILE))
                    Case ReadResString(ZMTO_FUN_9)
                        HtmlHelp(Me.Handle.ToInt32, ReadResString(ZMTO_FUN_9_HELP_FILE))
                End Select

        End Select

    End Sub

    Private Sub Wizard1_HelpClick() Handles Wizard1.HelpClick
        Select Case Me.sFun
            Case ReadResString(OTHE_FUN_15)
                HtmlHelp(Me.Handle.ToInt32, ReadResString(ZMTO_FUN_15_HELP_FILE))
            Case ReadResString(ZMTO_FUN_7)
                HtmlHelp(Me.Handle.ToInt32, ReadResString(ZMTO_FUN_7_HELP_FILE))
            Case ReadResString(ZMTO_FUN_8)
                HtmlHelp(Me.Handle.ToInt32, ReadResString(ZMTO_FUN_8_HELP_FILE))
            Case ReadResString(ZMTO_FUN_9)
                HtmlHelp(Me.Handle.ToInt32, ReadResString(ZMTO_FUN_9_HELP_FILE))

        End Select

    End Sub

    Private Sub Wizard1_CancelClick() Handles Wizard1.CancelClick
        Dim returnAnswer As MsgBoxResult

        ' The wizard closes only on Yes. No leaves the user's choices as they are.
        returnAnswer = MsgBox(ReadResString(ELAN_CANCELCONTROL), MsgBoxStyle.YesNo + MsgBoxStyle.Question, ReadResString(ELAN_CANCELCONTROL_HEAD))
        Select Case returnAnswer
            Case MsgBoxResult.Yes
                Me.Close()
        End Select
    End Sub

    ''' <summary>
    ''' Page changes need no checks, because the Finish state is handled by ControlResult.
    ''' </summary>
    Private Sub Wizard1_OnMoveNext(ByVal Page As NorlaTro.WizardPage) Handles Wizard1.OnMoveNext
        Exit Sub
    End Sub

    Private Sub Wizard1_FinishClick() Handles Wizard1.FinishClick
        Dim isDone As Boolean
        Dim Er_Message, mySTitle As String

        'set the map document and with it the focus map
        Dim myMapDoc As IMxDocument
        Dim myFocusMap As IMap
        Dim myApp As IApplication

        myApp = g_App
        myMapDoc = myApp.Document
        myFocusMap = myMapDoc.FocusMap
        'end setting the map document and with it the focus map

        mySTitle = Me.Text
        Dim lName As String
        Dim layerName As String
        lName = cmbLay.Text
        ' lName is the input layer as shown in the combo box. layerName is the output class's full
        ' name from the browse step.
        layerName = myClassInfo.fullName


        'controlla che nel caso sia già esistente, questo sia un file
        If myClassInfo.classReplace = True Then
            If ELTools.CheckExistenceGeoDataset(myClassInfo.locationPath, myClassInfo.baseName, myClassInfo.locationCategory) = False Then
                Wizard1.labDescription.Text = ReadResString(ELAN_EXISTGEO) & _
                myClassInfo.fullName & ReadResString(ELAN_EXISTGEO_1)
                Wizard1.labDescription.ForeColor = System.Drawing.Color.Red
                txtResult.Text = ""
                Exit Sub
            End If
        End If

        ' Passed to the run method. On failure, a non-empty value is shown to the user in place of
        ' the generic message.
        Dim tempLName As String
        tempLName = String.Empty
        Er_Message = ReadResString(ELAN_ERR_MESSAGE)
        ETGWLog.WriteToLog(ReadResString(ZMTO_FUN_15_MESSAGE), mySTitle, True)

        ' If sFun matches no case, no conversion runs and isDone stays False, so the failure
        ' branch below is taken.
        Select Case sFun
            Case ReadResString(OTHE_FUN_15)
                isDone = pOutShape.ET_ZMshapeToShapeRun(lName, layerName, ReadResString(OTHE_NAME_16), Er_Message, myFocusMap, tempLName)
            Case ReadResString(ZMTO_FUN_7)
                isDone = pOutShape.ET_PolygonZMToPointRun(lName, layerName, ReadResString(OTHE_NAME_16), Er_Message, myFocusMap, tempLName)
            Case ReadResString(ZMTO_FUN_8)
                isDone = pOutShape.ET_PolylineZMToPointRun(lName, layerName, ReadResString(OTHE_NAME_16), Er_Message, myFocusMap, tempLName)
            Case ReadResString(ZMTO_FUN_9)
                isDone = pOutShape.ET_PointZMToPointRun(lName, layerName, ReadResString(OTHE_NAME_16), Er_Message, myFocusMap, tempLName)
        End Select

        Dim aerform As aerrform
        aerform = New aerrform

        aerform.Text = mySTitle
        Dim L2Ris As Boolean
        ' On success, two log lines are written. On failure, the not-finished line and the closing
        ' line are written instead.
        If isDone = True Then
            aerform.TextBox1.Text = ReadResString(ELAN_DONE)
            ETGWLog.WriteToLog(ReadResString(ZMTO_FUN_15_MESSAGE_1), mySTitle, True)
            ETGWLog.WriteToLog(ReadResString(ELAN_DONE_2), "", False)
        Else
            Select Case tempLName
                Case String.Empty
                    aerform.TextBox1.Text = ReadResString(ELAN_MESSAGE_1)
                Case Else
                    aerform.TextBox1.Text = tempLName
            End Select
            L2Ris = ETGWLog.WriteToLog(ReadResString(ELAN_OPERATION_NOTFINISH), mySTitle, True)
            L2Ris = ETGWLog.WriteToLog(ReadResString(ELAN_DONE_2), "", False)
        End If

        ' Manual placement puts the result dialog at the wizard's top-left corner.
        aerform.StartPosition = FormStartPosition.Manual
        aerform.Left = Me.Left
        aerform.Top = Me.Top
        aerform.ShowDialog()
        aerform.Dispose()
        ' The wizard closes only after the result dialog is dismissed and disposed. The map
        ' references are released afterwards.
        Me.Close()

        ReleaseComObject(myMapDoc)
        ReleaseComObject(myFocusMap)

    End Sub

    Private Sub cmbLay_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbLay.SelectedIndexChanged
        ' The output controls appear once a layer is picked, even if the same index is picked
        ' again later.
        labS1.Visible = True
        txtResult.Visible = True
        cmdResultShape.Visible = True

        ControlResult()

    End Sub

    ''' <summary>
    ''' Finish is enabled only when an input layer is selected and txtResult holds an output name.
    ''' Both event handlers call this after changing either of those.
    ''' </summary>
    Private Sub ControlResult()

        'check if combobox has a item is selected
        'if it is not selected deactive the finish button
        If cmbLay.SelectedIndex < 0 Then
            Wizard1.CurrentPage.FinishEnabled = False
            Exit Sub
        End If

        If txtResult.Text = String.Empty Then
            Wizard1.CurrentPage.FinishEnabled = False
            Exit Sub
        Else
            Wizard1.CurrentPage.FinishEnabled = True
        End If

    End Sub

    Private Sub cmdResultShape_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdResultShape.Click
        Dim sSt As String

        If cmbLay.SelectedIndex < 0 Then
            Dim myreturn As MsgBoxResult
            myreturn = MsgBox(ReadResString(ELAN_FINDLAYERS), MsgBoxStyle.OkOnly, ReadResString(ELAN_FINDLAYERS_HEAD))
            Exit Sub
        End If

        sSt = ReadResString(ELAN_ADDLAYER)

        'Displays the name of the selected layer on the text box
        If ELTools.ET_FindLayerFeatureClass(sSt, myClassInfo, Me) = True Then
            txtResult.Text = myClassInfo.fullName
        Else
            txtResult.Text = String.Empty
        End If

        ControlResult()
    End Sub
End Class
End Namespace
