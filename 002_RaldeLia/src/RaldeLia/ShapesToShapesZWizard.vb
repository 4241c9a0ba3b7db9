' Implements a wizard dialog that takes a point, polyline or polygon layer from the map and writes
' a new result shapefile using a chosen numeric height field. The constructor lists the suitable
' layers. Picking a layer reveals the other controls and loads that layer's numeric fields. The
' browse button stores the chosen result path in pElemName. Finish stays enabled only while a
' layer, a result path and a height field are all set. Finish passes those choices to
' fWGTEGeneralFR.ET_ShapeToShapeZRun, reports the outcome in a FrmError dialog and closes the
' wizard.
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.DataSourcesFile
Imports System.Runtime.InteropServices.Marshal
Imports System.Runtime.InteropServices
Imports System.IO
Imports Microsoft.Win32
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.esriSystem.LicenseExtensionCode
Imports ESRI.ArcGIS.Display

Namespace RaldeLia
Public Class ShapesToShapesZWizard

    ''' <summary>
    ''' Describes the result shapefile. It is filled by the browse dialog in cmdResultShape_Click
    ''' and read by Wizard1_FinishClick for the full name, replace flag and location.
    ''' </summary>
    Dim pElemName As clsGeneralFunctions.clsTableFields
    Dim pElemName0 As clsGeneralFunctions.clsTableFields

    ''' <summary>
    ''' Runs the actual conversion. It is created once in the constructor after the layer list has
    ''' been filled.
    ''' </summary>
    Dim fWGTEGeneralFR As etgw_100_92.WGTEGeneralFR
    'Help id


    Dim Help_id As String
    Public Sub New()

        MyBase.new()

        Application.DoEvents()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Dim pColList0 As New Collection
        ' The filter is the three layer-type codes joined with ";", so only polygon, polyline and
        ' point layers are offered.
        pColList0 = ClsMainMapFunctions.FillCollListRaster(CStr(CTEditLayerFilterE.CTEditLayerFilterEPolygon) _
                                                                & ";" & CStr(CTEditLayerFilterE.CTEditLayerFilterEPolyline) _
                                                                & ";" & CStr(CTEditLayerFilterE.CTEditLayerFilterEPoint))

        ' A missing collection and an empty one are handled the same way: the user is warned and
        ' construction stops before the combo box is filled.
        If pColList0 Is Nothing Then
            MsgBox("There are no suitable layers!", _
            MsgBoxStyle.OkOnly, _
            "Attention") : Me.Close() : Exit Sub
        Else
            If pColList0.Count = 0 Then
                MsgBox("There are no suitable layers!", _
                   MsgBoxStyle.OkOnly, _
                   "Attention") : Me.Close() : Exit Sub
            End If
        End If


        ' A VB Collection is 1-based, so the loop runs from 1 to Count.
        For i As Integer = 1 To pColList0.Count
            Me.cmbLay.Items.Add(pColList0.Item(i))
        Next

        fWGTEGeneralFR = New etgw_100_92.WGTEGeneralFR

        Me.WizardPage1.HelpText = "Select the source layer, the result shapefile and the height field."
        Exit Sub



    End Sub


    Private Sub Wizard1_HelpClick() Handles Wizard1.HelpClick

        clsMarshal.HelpShow(Me.Handle.ToInt32, "Poly-Z_Selection_Wizard.htm")

    End Sub
    Private Sub Wizard1_CancelClick() Handles Wizard1.CancelClick

        Dim Result As MsgBoxResult = MsgBox("Do you really want to interrupt the process ?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "Exit")
        If Result = MsgBoxResult.Yes Then
            Me.Close()
        End If

    End Sub

    ''' <summary>
    ''' The handler does nothing, so moving between pages is left entirely to the wizard control.
    ''' </summary>
    Private Sub Wizard1_OnMovingNext(ByVal Page As NorlaTro.WizardPage) Handles Wizard1.OnMoveNext
        Exit Sub
    End Sub
    Private Sub Wizard1_FinishClick() Handles Wizard1.FinishClick

        Dim pApp As IApplication
        Dim pDoc As IMxDocument
        Dim pMap As IMap
        pApp = CType(clsGeneralFunctions.ArcGISApplication, ESRI.ArcGIS.Framework.IApplication)
        pDoc = CType(pApp.Document, IMxDocument)
        pMap = pDoc.FocusMap

        Dim strResult As String
        Dim bExitCode As Boolean

        Dim strSeaLayer As String
        Dim pMosaicLayer As String
        Dim strShpDB As String

        Dim strTitle As String
        Dim strFieldType As String

        strTitle = Me.Text
        strShpDB = Me.cmbLay.Text

        ' The result shapefile's full name goes to the run as its second argument.
        pMosaicLayer = pElemName.fullName

        ' When the replace flag is set, pReplaceSHPFile decides whether the existing file may be
        ' replaced. If it returns False, the wizard stays open with a red message and the result
        ' box is cleared.
        If pElemName.classReplace Then
            'if the SHP file Result doesn't avoid the replace
            If Not clsGeneralFunctions.pReplaceSHPFile(pElemName.locationPath, pElemName.baseName, pElemName.locationCategory) Then
                Me.Wizard1.labDescription.Text = "The Shapefile : " + pElemName.fullName + " already exists"
                Me.Wizard1.labDescription.ForeColor = System.Drawing.Color.Red
                Me.txtResult.Text = ""
                Exit Sub
            End If
        End If


        strFieldType = cmbZ.Text

        strResult = String.Empty
        ' This fixed value is passed through unchanged as the fourth argument of the run.
        strSeaLayer = "FFA500"
        ETGWLog.WriteToLog("Processing ...", strTitle, True)
        ' The call receives the source layer name, the result name, the height field, the fixed
        ' value, the focus map and strResult. strResult is read afterwards as the failure message.
        bExitCode = fWGTEGeneralFR.ET_ShapeToShapeZRun(strShpDB, pMosaicLayer, strFieldType, strSeaLayer, pMap, strResult)

        Dim frm As New FrmError
        frm.Text = strTitle
        If bExitCode Then
            frm.lblTitle.Text = "Successfully executed" & " " & vbLf & vbLf
            ETGWLog.WriteToLog("Process finished", strTitle, True)
            ETGWLog.WriteToLog("Ready", "", False)
        Else
            ' An empty strResult after a failed run falls back to a generic inconsistency message.
            If strResult = String.Empty Then
                frm.lblTitle.Text = "Error : end inconsistent" & " !" & vbLf
            Else
                frm.lblTitle.Text = strResult
            End If
            ETGWLog.WriteToLog("Process failed", strTitle, True)
            ETGWLog.WriteToLog("Ready", "", False)
        End If

        ' The report dialog is placed at the wizard's top-left corner and shown modally before the
        ' wizard closes.
        frm.StartPosition = FormStartPosition.Manual
        frm.Left = Me.Left
        frm.Top = Me.Top
        frm.ShowDialog()
        frm.Dispose()

        Me.Close()

        ' The document and map references are released only after the form has closed.
        ClsComFunctions.pReleaseCOM(pDoc)
        ClsComFunctions.pReleaseCOM(pMap)

    End Sub
    Private Sub cmbLay_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbLay.SelectedIndexChanged
        labS1.Visible = True
        txtResult.Visible = True
        cmdResultShape.Visible = True
        labZ.Visible = True
        cmbZ.Visible = True
        ' Refilling clears cmbZ, so no height field is selected and Finish is turned off until one
        ' is chosen again.
        FillCombobox(Me.cmbLay.Text)
        GetOKButtonStatus()

    End Sub

    Private Sub cmdResultShape_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdResultShape.Click


        ' Browsing is refused until a source layer is selected.
        If cmbLay.SelectedIndex < 0 Then
            Dim Result As MsgBoxResult = MsgBox("Choice of feature layer unsuccessful.", MsgBoxStyle.OkOnly, "Error")
            Exit Sub
        End If

        Dim strPath As String
        strPath = "SD_WGTE_data_CVPath"
        ' On success the displayed text is taken from pElemName.fullName. On failure the box is
        ' emptied, which keeps Finish disabled.
        If clsGeneralFunctions.pPathSHP(strPath, pElemName, Me) Then
            txtResult.Text = pElemName.fullName
        Else
            txtResult.Text = String.Empty
        End If

        GetOKButtonStatus()


    End Sub

    ''=========================================================================
    ''  WHAT:   Fill the height list with the numeric fields of the layer
    ''   
    ''=========================================================================
    Private Sub FillCombobox(ByVal sSource As String)
        Dim pFLayer As IFeatureLayer
        Dim intIndx As Integer
        Dim pfd As IField = Nothing
        ' The layer is looked up by its display name, so the selected combo text must match a
        ' layer in the map.
        pFLayer = ClsMainMapFunctions.pGetPointerToFeatureLayer(sSource)
        Dim pflds As IFields
        Dim pFeatureClass As IFeatureClass = pFLayer.FeatureClass
        pflds = pFeatureClass.Fields
        Try
            cmbZ.Items.Clear()
            For intIndx = 0 To pflds.FieldCount - 1
                pfd = pflds.Field(intIndx)
                ' In the esriFieldType enumeration, the values below String are SmallInteger,
                ' Integer, Single and Double, so only numeric fields are listed.
                If pfd.Type < esriFieldType.esriFieldTypeString Then
                    cmbZ.Items.Add(pfd.Name)
                End If
            Next

        Catch
        Finally
            ' The COM references are released whether or not the loop failed; any error inside the
            ' loop is swallowed.
            ClsComFunctions.pReleaseCOM(pFLayer)
            ClsComFunctions.pReleaseCOM(pFeatureClass)
            ClsComFunctions.pReleaseCOM(pflds)
            ClsComFunctions.pReleaseCOM(pfd)
        End Try

    End Sub
    'Enable Finish only when layer, result shapefile and height field are set
    Private Sub GetOKButtonStatus()
        ' The three checks run in order, and the first missing input disables Finish and returns.
        If cmbLay.SelectedIndex < 0 Then
            Me.Wizard1.CurrentPage.FinishEnabled = False
            Exit Sub
        End If

        If txtResult.Text = String.Empty Then
            Me.Wizard1.CurrentPage.FinishEnabled = False
            Exit Sub
        End If

        If cmbZ.SelectedIndex < 0 Then
            Me.Wizard1.CurrentPage.FinishEnabled = False
            Exit Sub
        End If


        Me.Wizard1.CurrentPage.FinishEnabled = True
    End Sub

    ''' <summary>
    ''' A change of height field only re-evaluates whether Finish may be enabled.
    ''' </summary>
    Private Sub cmbResult_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbZ.SelectedIndexChanged
        GetOKButtonStatus()
    End Sub

    ''' <summary>
    ''' F1 opens the same help page as the wizard's Help button.
    ''' </summary>
    Private Sub ShapesToShapesZWizard_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown

        Select Case e.KeyCode
            Case Keys.F1
                clsMarshal.HelpShow(Me.Handle.ToInt32, "Poly-Z_Selection_Wizard.htm")
        End Select


    End Sub


End Class
End Namespace
