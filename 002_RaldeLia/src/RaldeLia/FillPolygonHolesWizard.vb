' A wizard form that gathers a polygon layer from the focus map, an output dataset and a
' tolerance, and passes them to ET_FillHolesRun on a WGTEGeneralFR object. The constructor loads
' polygon layers into cmbLay and creates that object. Picking a layer shows its spatial reference
' units, and the browse button fills resultShape. setPage2Finish allows Next only once both a
' layer and an output path exist. Finish checks the replace warning, runs the operation, logs or
' reports the outcome in a frmEndResult dialog and closes the wizard.
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Carto
Imports etgw_100_92

Namespace RaldeLia
Public Class FillPolygonHolesWizard

    ''' <summary>
    ''' Created in the constructor and used only by the Finish handler to run the operation.
    ''' </summary>
    Private etFPHfr As WGTEGeneralFR

    ''' <summary>
    ''' Holds the output location, base name, category and replace flag; Finish reads fullName and
    ''' the replace settings.
    ''' </summary>
    Dim resultShape As etShapefileStruct
    Dim uvttS2 As etShapefileStruct

    Public Sub New()
        MyBase.New()

        System.Windows.Forms.Application.DoEvents()
        InitializeComponent()

        Dim _i As Integer

        Dim pAddItem As Collection = New Collection
        ' The new Collection is replaced at once by the lookup result, so both Nothing and an
        ' empty result must be handled below.
        pAddItem = getFeatureLayersByType("Polygon")

        If pAddItem Is Nothing Then
            Dim ret As MsgBoxResult
            ret = MsgBox(My.Resources.FillPolygonHolesWizard_NoPolygonLayer, MsgBoxStyle.OkOnly, My.Resources.FillPolygonHolesWizard_Caption0)
            ' Exit Sub skips filling the combo and creating etFPHfr, so the form must not go on
            ' running after this path.
            Me.Close()
            Exit Sub
        End If

        '*************************************************************
        If pAddItem.Count = 0 Then
            MsgBox(My.Resources.FillPolygonHolesWizard_NoPolygonLayer, MsgBoxStyle.OkOnly, My.Resources.FillPolygonHolesWizard_Caption0)
            Me.Close()
            Exit Sub
        End If

        ' VB Collection indexes start at 1, so the loop runs from 1 through Count.
        For _i = 1 To pAddItem.Count
            Me.cmbLay.Items.Add(pAddItem(_i))
        Next _i

        '''''''''''''''''''''''''''
        ' Create commandline object
        etFPHfr = New WGTEGeneralFRClass

        '''''''''''''''''''''''''''
        ' Set the help text of the wizard pages
        Me.WizardPage1.HelpText = My.Resources.FillSingleHoleWizard_Label2
        ' Both pages show the same help text.
        Me.WizardPage2.HelpText = Me.WizardPage1.HelpText

        '''''''''''''''''''''''''''
    End Sub

    ''' <summary>
    ''' F1 opens the same help topic as the wizard's Help button.
    ''' </summary>
    Private Sub FillPolygonHolesWizard_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Dim KeyCode As System.Windows.Forms.Keys = eventArgs.KeyCode

        Select Case KeyCode
            Case System.Windows.Forms.Keys.F1
                ETHtmlHelp10(Me.Handle.ToInt32(), My.Resources.DeleteHolesHtmlHelpString20)
        End Select
    End Sub

    Private Sub Wizard1_HelpClick() Handles Wizard1.HelpClick
        ETHtmlHelp10(Me.Handle.ToInt32(), My.Resources.DeleteHolesHtmlHelpString20)
    End Sub

    Private Sub Wizard1_CancelClick() Handles Wizard1.CancelClick
        Dim ret As MsgBoxResult = MsgBox(My.Resources.FillPolygonHolesWizard_closeDialog, MsgBoxStyle.YesNo Or MsgBoxStyle.Question, My.Resources.FillPolygonHolesWizard_Exit)
        ' Any answer other than Yes leaves the wizard open with its current entries.
        If ret = MsgBoxResult.Yes Then Me.Close()

    End Sub

    Private Sub Wizard1_OnMoveNext(ByVal CurrentPage As NorlaTro.WizardPage) Handles Wizard1.OnMoveNext
        ' yprepareDlg is called only when moving on from WizardPage2.
        If CurrentPage Is Me.WizardPage2 Then
            Call yprepareDlg()
        End If
    End Sub

    Private Sub Wizard1_FinishClick() Handles Wizard1.FinishClick
        Dim flag As Boolean
        Dim rTol As Double
        Dim retString As String
        Dim retMsg As String
        Dim etfrm As frmEndResult

        Dim pApp As IApplication = CType(My.ArcMap.Application, IApplication)
        Dim pMxDoc As IMxDocument = CType(pApp.Document, IMxDocument)
        Dim pMap As IMap = pMxDoc.FocusMap
        Dim wizCaption As String = Me.Text
        '''''''''''''''''''''''''''''''''''
        Dim dLayer1Name As String = cmbLay.Text
        Dim dShapeName As String = resultShape.fullName
        Dim retPath As String

        ' If the output already exists and the user declines the replace warning, the error is
        ' shown in red, the output path is cleared and Finish stops without running.
        If resultShape.classReplace Then
            If Not etClassReplaceWarning(resultShape.locationPath, resultShape.baseName, resultShape.locationCategory) Then
                Me.Wizard1.labDescription.Text = My.Resources.EXCEPTION_File_or_directory & resultShape.fullName & My.Resources.ET_ExceptionClassExist
                Me.Wizard1.labDescription.ForeColor = Color.Red
                Me.txtResult.Text = ""
                Exit Sub
            End If
        End If

        ' Text that does not parse becomes 0, which the next step turns into the default: "abc"
        ' gives 0.01, "-5" gives 0.01, and "0.5" stays 0.5.
        If Not Double.TryParse(txtTolerance.Text, rTol) Then rTol = 0

        ' Use a default if tolerance was blank or not positive
        If rTol <= 0 Then rTol = 0.01

        ' retPath starts empty and is filled by the run. On success it is logged as the log file
        ' path, and on failure a non-empty value is shown as the message.
        retPath = String.Empty

        retMsg = My.Resources.TooltipTool99
        ' retMsg is preset to a resource string before the call, and the layer is passed by its
        ' combo text.
        flag = etFPHfr.ET_FillHolesRun(dLayer1Name, dShapeName, rTol, retMsg, pMap, retPath)

        etfrm = New frmEndResult
        etfrm.Text = wizCaption

        If flag Then
            etfrm.l1.Text = My.Resources.strOperationSucceeded
            retString = My.Resources.ArcMap_Menu_ET_DeleteHoles_Caption & " " & My.Resources.strSucceeded
            ' Success writes two log lines: the first with the wizard caption and True, the second
            ' with the path, an empty caption and False.
            ETLogFileWrite(retString, wizCaption, True)
            retString = My.Resources.strLogFilePath & retPath
            ETLogFileWrite(retString, "", False)
        Else
            If retPath = String.Empty Then
                etfrm.l1.Text = My.Resources.strOperationFailed_SeeDetails
            Else
                etfrm.l1.Text = retPath
            End If
        End If

        ' Manual positioning places the result dialog's top-left corner on the wizard's.
        etfrm.StartPosition = FormStartPosition.Manual
        etfrm.Left = Me.Left
        etfrm.Top = Me.Top
        Dim drt = etfrm.ShowDialog()
        etfrm.Dispose()

        Me.Close()
        ' The COM document and map are released after the form closes. pApp is not passed to
        ' releaseObject.
        releaseObject(pMxDoc)
        releaseObject(pMap)
    End Sub

    Private Sub cmbLay_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbLay.SelectedIndexChanged
        Dim pFeatLayer As IFeatureLayer
        Dim pFeatClass As IFeatureClass
        Dim pGeoDS As IGeoDataset

        labS1.Visible = True
        txtResult.Visible = True
        Me.cmdResultShape.Visible = True

        ' The layer is looked up again by its displayed name, and its spatial reference supplies
        ' the units label beside the tolerance.
        pFeatLayer = getFeatureLayerByName(Me.cmbLay.Text)
        pFeatClass = pFeatLayer.FeatureClass
        pGeoDS = CType(pFeatClass, IGeoDataset)

        Dim pSR As ISpatialReference2
        pSR = CType(pGeoDS.SpatialReference, ISpatialReference2)

        labUnits.Text = getSR(pSR)

        Call setPage2Finish()
    End Sub

    Private Sub cmdResultShape_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdResultShape.Click
        Dim i As Integer = cmbLay.SelectedIndex

        ' Without a selected layer the output browser is not opened.
        If i < 0 Then
            Dim ret As MsgBoxResult
            ret = MsgBox(My.Resources.FillPolygonHolesWizard_NoPolygonLayer, MsgBoxStyle.OkOnly, My.Resources.strMsgCaption)
            Exit Sub
        End If

        ' resultShape is filled only here, and Finish reads its fullName and replace settings.
        If etDataTypeWSelect(My.Resources.FillSingleHoleWizard_FileItem0, resultShape, Me) Then
            Me.txtResult.Text = resultShape.fullName
        Else
            Me.txtResult.Text = String.Empty
        End If

        setPage2Finish()
    End Sub

    Private Sub setPage2Finish()
        Dim i As Integer = cmbLay.SelectedIndex

        ' Next is enabled only when a layer is selected and the output path is not empty.
        If i < 0 Then
            Me.Wizard1.CurrentPage.NextEnabled = False
            Exit Sub
        End If
        '''''''''''''''''''''''
        If Me.txtResult.Text = String.Empty Then
            Me.Wizard1.CurrentPage.NextEnabled = False
        Else
            Me.Wizard1.CurrentPage.NextEnabled = True
        End If
    End Sub

    Private Sub txtTolerance_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtTolerance.KeyPress
        Dim KeyChar As Char

        Dim tBox As TextBox = eventSender
        KeyChar = eventArgs.KeyChar

        ' TBPressCheck decides whether the key is kept. When Handled is True, the character is not
        ' entered into the box.
        eventArgs.Handled = TBPressCheck(tBox, KeyChar, False)
    End Sub

    Private Sub yprepareDlg()
        Me.Wizard1.CurrentPage.FinishEnabled = True
    End Sub

    Private Sub txtTolerance_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtTolerance.TextChanged

    End Sub
End Class
End Namespace
