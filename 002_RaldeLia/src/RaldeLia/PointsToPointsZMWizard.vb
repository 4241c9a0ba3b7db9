' Runs a wizard that takes a point layer from the current map, one or two attribute fields for Z
' and/or M values and an output feature class, then hands them to the WGTEGeneralFR engine to
' build the output points. The constructor fills the layer list. Choosing a layer fills both field
' lists through fillctrls. Every control change re-runs setFinishEnabled, which gates the Finish
' button. cmdResultShape_Click passes pOutLayer to GetFileName and shows its fullName in
' txtResult, and Wizard1_FinishClick reads pOutLayer again to run the tool, show a ResultFrm
' dialog and close the wizard.
Imports System.Runtime.InteropServices
Imports System.IO


Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.DataSourcesGDB

Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.esriSystem
Imports etgw_100_92

Namespace RaldeLia
Public Class PointsToPointsZMWizard

    ''' <summary>
    ''' Describes the chosen output target; Wizard1_FinishClick reads its full name and, when it
    ''' replaces an existing class, its location and base name.
    ''' </summary>
    Dim pOutLayer As FeatureLayerInfo
    Dim inputLayer As FeatureLayerInfo
    ''' <summary>
    ''' Engine object created in the constructor and used only by Wizard1_FinishClick to run the
    ''' conversion.
    ''' </summary>
    Dim mWG3DFRS As WGTEGeneralFR
    Dim saveExt As String

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        Application.DoEvents()
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        Dim lyscoll As New Collection
        lyscoll = GetTocFeatureLayerNames("Point")
        ' A missing collection and an empty one get the same message and the same close, so later
        ' code can assume at least one point layer name.
        If lyscoll Is Nothing Then
            Dim resp As MsgBoxResult = MsgBox("There are no Point Layers in the Current Map", MsgBoxStyle.OkOnly, "No Layers")
            Me.Close()
            Return
        End If
        If lyscoll.Count = 0 Then
            Dim resp As MsgBoxResult = MsgBox("There are no Point Layers in the Current Map", MsgBoxStyle.OkOnly, "No Layers")
            Me.Close()
            Return
        End If

        'fill first combo
        Dim ll As Integer
        ' Visual Basic Collection indexing starts at 1, so the loop runs from 1 to Count
        ' inclusive.
        For ll = 1 To lyscoll.Count
            Dim icx As Integer = cmbLay.Items.Add(lyscoll(ll))
        Next

        'initialize
        mWG3DFRS = New WGTEGeneralFRClass

        WizardPage1.HelpText = "Choose a point layer, the fields holding the Z and/or M values and the output feature class."

    End Sub

    ''' <summary>
    ''' F1 opens the same help topic as the wizard's Help button.
    ''' </summary>
    Private Sub PointsToPointsZMWizard_KeyDown(ByVal sender As Object, _
                    ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Select Case e.KeyCode
            Case Keys.F1
                OpenHtmlHelp(Me.Handle.ToInt32, "near_and_spatjoin.htm")
        End Select
    End Sub


    Private Sub Wizard1_HelpClick() Handles Wizard1.HelpClick

        OpenHtmlHelp(Me.Handle.ToInt32, "near_and_spatjoin.htm")

    End Sub

    ''' <summary>
    ''' The wizard closes only on Yes; No leaves every choice in place.
    ''' </summary>
    Private Sub Wizard1_CancelClick() Handles Wizard1.CancelClick
        Dim resp As MsgBoxResult = MsgBox("Are you sure you want to exit?", _
                                        MsgBoxStyle.YesNo + MsgBoxStyle.Question, "Exit")
        If resp = MsgBoxResult.Yes Then
            Me.Close()
        End If

    End Sub

    Private Sub Wizard1_OnMoveNext(ByVal CurrentPage As NorlaTro.WizardPage) Handles Wizard1.OnMoveNext
    End Sub

    Private Sub Wizard1_FinishClick() Handles Wizard1.FinishClick

        'get current map
        Dim pApp As IApplication
        Dim pMxDoc As IMxDocument
        Dim pMap As IMap
        pApp = Wg3dGpApp
        pMxDoc = CType(pApp.Document, IMxDocument)
        pMap = pMxDoc.FocusMap

        Dim app As String = Me.Text

        Dim analCmbLay As String = cmbLay.Text
        Dim analOutName As String = pOutLayer.fullName

        ' An output chosen for replacement may have been deleted since it was picked. The run then
        ' stops with a red message, and clearing txtResult makes the user choose the output again.
        If pOutLayer.classReplace Then
            If Not ExistFClass(pOutLayer.locationPath, pOutLayer.baseName, _
                    pOutLayer.locationCategory) Then
                Wizard1.labDescription.Text = "FeatureClass " + pOutLayer.fullName + " not available anymore to overwrite..."
                Wizard1.labDescription.ForeColor = Color.Red
                txtResult.Text = ""
                Exit Sub
            End If
        End If

        Dim tmpFieldZ = String.Empty
        Dim tmpFieldM = String.Empty

        ' The Z argument carries the mode and the M argument the field names. For example, with
        ' both boxes checked and fields Elev and Meas, the engine gets "Z_M" and "Elev Meas". With
        ' neither box checked both stay empty, but setFinishEnabled keeps Finish disabled in that
        ' case.
        If chkZ.Checked And chkM.Checked Then
            tmpFieldZ = "Z_M"
            tmpFieldM = cmbZ.Text + " " + cmbM.Text
        ElseIf chkZ.Checked Then
            tmpFieldZ = "Z"
            tmpFieldM = cmbZ.Text
        ElseIf chkM.Checked Then
            tmpFieldZ = "M"
            tmpFieldM = cmbM.Text
        End If

        Dim outname As String = String.Empty
        Dim DispMsg As String = "Point to Points by ZM"

        WriteToLog("Process started", app, True)
        ' On failure a non-empty outname is shown in place of the plain "Failed" text.
        Dim bret = mWG3DFRS.ET_PointToPointZMRun(analCmbLay, analOutName, DispMsg, tmpFieldM, tmpFieldZ, pMap, outname)
        ' If ok get name and read table else display fail
        Dim frmF As New ResultFrm
        frmF.Text = app
        If bret = True Then
            frmF.analResult.Text = "OK"
            WriteToLog("Add layers map", app, True)
            WriteToLog("layer: ", "", False)
        Else
            If outname = String.Empty Then
                frmF.analResult.Text = "Failed"
            Else
                frmF.analResult.Text = outname
            End If
            WriteToLog("Process failed", app, True)
            WriteToLog("layer: ", "", False)
        End If
        ' Places the result dialog over the wizard's top-left corner.
        frmF.StartPosition = FormStartPosition.Manual
        frmF.Left = Me.Left
        frmF.Top = Me.Top
        frmF.ShowDialog()
        frmF.Dispose()

        Me.Close()

        'release com object so it does not lock file
        releaseObject(pMxDoc)
        releaseObject(pMap)
    End Sub

    ''' <summary>
    ''' Picking a layer reveals the output and Z/M controls and rebuilds the field lists, which
    ''' drops any earlier field choice.
    ''' </summary>
    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged


        labS1.Visible = True
        txtResult.Visible = True
        cmdResultShape.Visible = True
        chkZ.Visible = True
        chkM.Visible = True

        fillctrls(cmbLay.Text)

        setFinishEnabled()

    End Sub

    ''' <summary>
    ''' An output can be chosen only after an input layer. A cancelled or failed save dialog clears
    ''' txtResult, which turns Finish off.
    ''' </summary>
    Private Sub cmdResultShape_Click(ByVal sender As System.Object, _
                ByVal e As System.EventArgs) Handles cmdResultShape.Click
        Dim indx As Integer = cmbLay.SelectedIndex
        If indx < 0 Then
            Dim resp As MsgBoxResult = MsgBox("Please choose a layer to assign this process to !", MsgBoxStyle.OkOnly, "Error...")
            Exit Sub
        End If

        If GetFileName("Save Output Point Feature Class", pOutLayer, Me) Then
            txtResult.Text = pOutLayer.fullName
        Else
            txtResult.Text = String.Empty
        End If
        setFinishEnabled()

    End Sub

    ''' <summary>
    ''' Finish is enabled only when a layer is selected, an output name is shown, at least one of Z
    ''' or M is checked and every checked box has a field chosen. For example, Z checked with a
    ''' field and M checked without one leaves Finish disabled.
    ''' </summary>
    Private Sub setFinishEnabled()

        Dim indx As Integer = cmbLay.SelectedIndex
        If indx < 0 Then
            Wizard1.CurrentPage.FinishEnabled = False
            Exit Sub
        End If


        If txtResult.Text = String.Empty Then
            Wizard1.CurrentPage.FinishEnabled = False
            Exit Sub
        End If

        If chkZ.Checked Or chkM.Checked Then
            If chkZ.Checked Then
                If cmbZ.SelectedIndex < 0 Then
                    Wizard1.CurrentPage.FinishEnabled = False
                    Exit Sub
                End If
            End If
            If chkM.Checked Then
                If cmbM.SelectedIndex < 0 Then
                    Wizard1.CurrentPage.FinishEnabled = False
                    Exit Sub
                End If
            End If
        Else
            Wizard1.CurrentPage.FinishEnabled = False
            Exit Sub
        End If

        Wizard1.CurrentPage.FinishEnabled = True

    End Sub

    ''' <summary>
    ''' Lists the feature class fields of the named layer in both combos. String, date, blob, GUID,
    ''' raster, global ID, XML, geometry and OID fields are skipped, so only the other types, such
    ''' as numeric ones, can be picked. Errors inside the loop are swallowed, and the COM objects
    ''' are released whatever happens.
    ''' </summary>
    Private Sub fillctrls(ByVal lname As String)

        Dim pFLay As IFeatureLayer = qiLayerByName(lname)
        Dim pFld As IField = Nothing
        Dim pFC As IFeatureClass = pFLay.FeatureClass
        Dim pF As IFields = pFC.Fields
        Try
            ' Clearing resets both SelectedIndex values to -1, so setFinishEnabled disables Finish
            ' until fields are chosen again.
            cmbZ.Items.Clear()
            cmbM.Items.Clear()
            Dim i As Integer
            For i = 0 To pF.FieldCount - 1
                pFld = pF.Field(i)
                Select Case pFld.Type
                    Case esriFieldType.esriFieldTypeString, esriFieldType.esriFieldTypeDate, esriFieldType.esriFieldTypeBlob, _
                        esriFieldType.esriFieldTypeGUID, esriFieldType.esriFieldTypeRaster, _
                        esriFieldType.esriFieldTypeGlobalID, esriFieldType.esriFieldTypeXML
                        Continue For
                    Case esriFieldType.esriFieldTypeGeometry, esriFieldType.esriFieldTypeOID
                        Continue For
                    Case Else
                        cmbZ.Items.Add(pFld.Name)
                        cmbM.Items.Add(pFld.Name)
                End Select
            Next
        Catch
        Finally
            releaseObject(pFLay)
            releaseObject(pFC)
            releaseObject(pF)
            releaseObject(pFld)
        End Try

    End Sub

    ''' <summary>
    ''' Unchecking only hides the Z combo and keeps its selection, but setFinishEnabled ignores an
    ''' unchecked box.
    ''' </summary>
    Private Sub chkZ_CheckedChanged(sender As Object, e As EventArgs) Handles chkZ.CheckedChanged

        If chkZ.Checked Then
            labZ.Visible = True
            cmbZ.Visible = True
        Else
            labZ.Visible = False
            cmbZ.Visible = False
        End If
        setFinishEnabled()
    End Sub

    ''' <summary>
    ''' Same show and hide rule as chkZ, applied to the M label and combo.
    ''' </summary>
    Private Sub chkM_CheckedChanged(sender As Object, e As EventArgs) Handles chkM.CheckedChanged

        If chkM.Checked Then
            labM.Visible = True
            cmbM.Visible = True
        Else
            labM.Visible = False
            cmbM.Visible = False
        End If
        setFinishEnabled()

    End Sub

    ''' <summary>
    ''' A field choice can complete the required inputs, so Finish is re-evaluated.
    ''' </summary>
    Private Sub cmbZ_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbZ.SelectedIndexChanged
        setFinishEnabled()
    End Sub

    ''' <summary>
    ''' Same re-check as for the Z field.
    ''' </summary>
    Private Sub cmbM_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbM.SelectedIndexChanged
        setFinishEnabled()
    End Sub
End Class
End Namespace
