' A wizard form that lets the user pick an input layer, a second layer of the same feature class
' type and an output shapefile, then runs a duplicate-removal routine and reports the outcome. The
' constructor fills the input combo box from the map's table of contents. Choosing an input
' refills the second combo box, and choosing the output stores its details in temp.
' EnableFinishButton runs after each of these steps, so Finish is offered only once an input layer
' and an output name are both set. Finish passes the three choices to Wiz10Global, logs the start
' and the result, shows a result dialog and closes the wizard.
Imports System.Windows.Forms
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Geodatabase
Imports System.IO
Imports ESRI.ArcGIS
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports System
Imports System.Runtime.InteropServices.Marshal
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.DataSourcesFile
Imports RaldeLia.ModuleCore
Imports RaldeLia.modUtility
Imports RaldeLia.modUIControls
Imports RaldeLia.modGeneral
Imports RaldeLia.modConstants

Namespace RaldeLia
Public Class RemoveExactDuplicatesWizard

#Region "Variables Declaration"

    ''' <summary>
    ''' Output shapefile details, filled by ETSelectShapefile in cmdResultShape_Click; Finish reads
    ''' their full name, base name, location, category and replace flag.
    ''' </summary>
    Private temp As OutputShapeInfo
    ''' <summary>
    ''' Created at the end of the constructor and used only by the Finish handler to run the
    ''' operation.
    ''' </summary>
    Private Wiz10Global As etgw_100_92.WGTEGeneralFR

#End Region

#Region "Constructor"

    Public Sub New()
        MyBase.New()
        ' This call is required by the Windows Form Designer.
        Application.DoEvents()
        InitializeComponent()
        ' The layer list is checked both for Nothing and for zero items, and either case shows the
        ' no-layer message and closes the form before Wiz10Global is created. Items are read from
        ' index 1 because a VB Collection is one-based.
        Dim collectionMapLayers As New Collection
        collectionMapLayers = ShapeFilesFromTOC(ET.constXFL)
        If collectionMapLayers Is Nothing Then
            Dim vbmesg As MsgBoxResult
            vbmesg = MsgBox(ET.pStrNolayer, vbOKOnly, ET.pStrInfo)
            Me.Close()
            Exit Sub
        Else
            If collectionMapLayers.Count = 0 Then
                Dim vbmesg As MsgBoxResult
                vbmesg = MsgBox(ET.pStrNolayer, vbOKOnly, ET.pStrInfo)
                Me.Close()
                Exit Sub
            Else
                Dim i As Integer
                For i = 1 To collectionMapLayers.Count
                    cmbLay.Items.Add(collectionMapLayers.Item(i))
                Next
            End If
        End If

        Wiz10Global = New etgw_100_92.WGTEGeneralFR
        WizardPage1.HelpText = "save to disk and test coincidence"
    End Sub
   
#End Region

#Region "Form Key Events control"

    Private Sub RemoveExactDuplicatesWizard_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        Dim keyCode As Keys = e.KeyCode
        Select Case keyCode
            ' F1 opens the same help page as the wizard's Help button.
            Case Keys.F1 : Call OfflineHelpBtn(Me.Handle.ToInt32, "RemoveExactDuplicates.htm")
        End Select
    End Sub

#End Region

#Region "cancel the wizard"
    Private Sub Wizard1_Help_Click() Handles Wizard1.HelpClick
        Call OfflineHelpBtn(Me.Handle.ToInt32, "RemoveExactDuplicates.htm")
    End Sub

    Private Sub Wizard1_Cancel_Click() Handles Wizard1.CancelClick

        Dim pmsgbox As MsgBoxResult
        pmsgbox = MsgBox(ET.pStrExit, vbYesNo + vbQuestion, ET.pStrCanWiz)
        ' The wizard closes only on Yes; No leaves every entry as it was.
        If pmsgbox = vbYes Then
            Me.Close()
        End If

    End Sub

#End Region

    Private Sub Wizard1_OnMoveNext(ByVal WP As NorlaTro.WizardPage) Handles Wizard1.OnMoveNext
 
    End Sub

#Region "On finish command"
    Private Sub Wizard1_Last_Click() Handles Wizard1.FinishClick

        Dim ERRbl As Boolean
        Dim strmsg As String
        Dim pMxDocument As IMxDocument
        Dim pMap As IMap

        pMxDocument = CType(ET.ArcMap.Application.Document, IMxDocument)
        pMap = pMxDocument.FocusMap

        'read the informations entered by the user

        Dim WizardTitle As String = Me.Text
        Dim IntersectLayer As String
        IntersectLayer = cmbLay.Text ' Selected

        Dim NameOUT As String

        NameOUT = temp.fullName
        ' When the replace flag is set, a False result from CheckClassName means the name is
        ' already taken at that location. The description turns red, the output text is cleared
        ' and the handler returns, so the wizard stays open for another name.
        If temp.classReplace = True Then
            Dim Res1 As Boolean
            Res1 = CheckClassName(temp.locationPath, temp.baseName, temp.locationCategory)
            If Res1 = False Then
                Wizard1.labDescription.Text = "A file with that name already exists on directory: " & temp.fullName & vbNewLine & "Please select other name"

                Wizard1.labDescription.ForeColor = Color.Red
                Me.txtResult.Text = ""

                Exit Sub
            End If
        End If
        Dim stryes As String = cmbLay1.Text
        Dim fldNam As String

        ' fldNam starts empty, and strmsg starts as the no-input message before the run. If the
        ' run leaves text in fldNam, that text is shown as the failure explanation; otherwise a
        ' generic error message is used.
        fldNam = String.Empty
        strmsg = ET.pStrNoinput
        Dim str As String
        str = ET.pStrStart
        ' The log gets a start entry here, then a success or error entry. Each of these is
        ' followed by a log-end entry written with an empty title and False.
        ETGWLog.WriteToLog(str, WizardTitle, True)
        ERRbl = Wiz10Global.ET_RemoveDuplicatesRun(IntersectLayer, stryes, NameOUT, strmsg, pMap, fldNam)

        Dim dlgProgress As New frmResultDisplayWithSpacer
        dlgProgress.Text = WizardTitle
        Dim dlgResult As DialogResult
        Dim blnResult As Boolean
        If ERRbl = True Then
            dlgProgress.lblExpln.Text = "The tool executed successfully"
            str = ET.pStrVv
            blnResult = ETGWLog.WriteToLog(str, WizardTitle, True)
            str = ET.pStrLogEnd
            ETGWLog.WriteToLog(str, "", False)
        Else
            If fldNam = String.Empty Then
                dlgProgress.lblExpln.Text = ET.pStrErrex
            Else
                dlgProgress.lblExpln.Text = fldNam
            End If

            str = ET.pStrErrlog
            blnResult = ETGWLog.WriteToLog(str, WizardTitle, True)
            str = ET.pStrLogEnd
            ETGWLog.WriteToLog(str, "", False)
        End If

        ' The result dialog opens at the wizard's top-left corner rather than the default
        ' position.
        dlgProgress.StartPosition = FormStartPosition.Manual
        dlgProgress.Left = Me.Left
        dlgProgress.Top = Me.Top
        dlgResult = dlgProgress.ShowDialog()
        dlgProgress.Dispose()
        ' The wizard closes only after the result dialog is dismissed, and the document and map
        ' references are released after that.
        Me.Close()

        ' free pMxDocument and pMap
        FreeReleaseMap(pMxDocument)
        FreeReleaseMap(pMap)
    End Sub
#End Region

#Region "function combo box"
    Private Sub cmbLay_SelectedIndexChanged(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles cmbLay.SelectedIndexChanged
        Dim index As Integer
        index = cmbLay.SelectedIndex

        Dim i As Integer
        ' A negative index means nothing is selected, so no layer lookup is attempted.
        If index < 0 Then
            Exit Sub
        End If

        Dim CL As String

        Dim pFClass As IFeatureClass
        Dim pFeatureLayer As IFeatureLayer

        ' The layer is found by its displayed name, and its feature class type string CL both
        ' gates this step and filters the second list.
        pFeatureLayer = GetFeatureLayerByName(cmbLay.Text)
        pFClass = pFeatureLayer.FeatureClass
        CL = FeatureClassType(pFClass)

        ' When the type equals linee, the line-geometry message is shown, and the second list and
        ' the remaining controls are left unchanged.
        If CL = linee Then
            Dim vbmesg As MsgBoxResult
            vbmesg = MsgBox("The Input Feature Class must be of line geometry.", vbOKOnly, ET.pStrInfo)
            Exit Sub
        End If

        Dim collectionMapLayers As New Collection

        ' The second list is cleared each time so that it holds only layers of the current type.
        ' The input layer itself is skipped by comparing names.
        cmbLay1.Items.Clear()
        cmbLay1.Text = String.Empty
        collectionMapLayers = ShapeFilesFromTOC(CL)

        If Not collectionMapLayers Is Nothing Then
            For i = 1 To collectionMapLayers.Count
                'check that input layer can not be selected in parameter class
                '(no self intersection allowed)
                If Not cmbLay.Text = collectionMapLayers.Item(i).ToString Then
                    cmbLay1.Items.Add(collectionMapLayers.Item(i))
                End If
            Next
        End If

        ' These controls are revealed only after an input layer passes the type check.
        labS1.Visible = True
        cmbLay1.Visible = True
        labS2.Visible = True
        txtResult.Visible = True
        cmdResultShape.Visible = True
        '
        EnableFinishButton()
    End Sub
#End Region

    Private Sub cmdResultShape_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdResultShape.Click
        Dim index As Integer
        index = cmbLay.SelectedIndex

        ' An output cannot be chosen before an input layer is selected.
        If index < 0 Then
            Dim vbmesg As MsgBoxResult
            vbmesg = MsgBox("Please select the Layer", vbOKOnly, ET.pStrInfo)
            Exit Sub
        End If
        Dim dlgResult As Boolean
        dlgResult = ET.ETSelectShapefile(ET.constOutputShp, temp, Me)

        ' On cancel or failure the text box is emptied, which keeps Finish disabled.
        If dlgResult = True Then
            txtResult.Text = temp.fullName
        Else
            txtResult.Text = String.Empty
        End If
        '
        EnableFinishButton()
    End Sub

    Private Sub txtBox_KeyPress(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs)
        Dim KeyAscii As Char
        Dim txtBoxObj As TextBox
        txtBoxObj = CType(eventSender, TextBox)
        KeyAscii = eventArgs.KeyChar
        ' Handled takes the result of ValidateKeyPress, and a True result drops the typed
        ' character from the text box.
        eventArgs.Handled = ValidateKeyPress(txtBoxObj, KeyAscii, False)
    End Sub

    Private Sub EnableFinishButton()
        Dim index As Integer
        index = cmbLay.SelectedIndex

        ' Finish needs both an input selection and output text; if either is missing, the button
        ' is disabled.
        If index < 0 Then
            Wizard1.CurrentPage.FinishEnabled = False
            Exit Sub
        End If

        If txtResult.Text = String.Empty Then
            Wizard1.CurrentPage.FinishEnabled = False
            Exit Sub
        End If

        Wizard1.CurrentPage.FinishEnabled = True

    End Sub
End Class
End Namespace
