' A wizard form that gathers the inputs for a spider attributes run and then starts it. The inputs
' are a polygon layer, a second feature layer, a link field on each, an output feature class, a
' tolerance and connection options. Each combo box change cascades: picking the polygon layer
' loads its fields and lists the other feature layers, and picking the second layer loads its
' fields and sets which connection options are shown. Every change ends in WizardST1Def, which
' enables Next only when all inputs are set. On Finish, hClass (set by the output button) and the
' control values are passed to wfa5, and the result is shown in a wizardST3 dialog.
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geodatabase.esriFieldType
Imports ESRI.ArcGIS.Geometry


Namespace RaldeLia
Public Class SpiderAttributesWizard

    ''' <summary>
    ''' Holds the output feature class chosen through GetOutputFIle in cmdResultShape_Click. The
    ''' Finish handler reads its name, location and replace flag, so it must be set before Finish
    ''' runs.
    ''' </summary>
    Private hClass As OutputClassInfo
    ''' <summary>
    ''' Created once in the constructor, and only after the layer checks pass. It runs the process
    ''' in the Finish handler.
    ''' </summary>
    Private wfa5 As etgw_100_92.WGTEGeneralFR

    Public Sub New()
        MyBase.New()

        ''''Prueba botones activex
        Application.DoEvents()

        'El Diseñador de Windows Forms requiere esta llamada.
        InitializeComponent()

        Dim fieldCollection1 As Collection
        fieldCollection1 = New Collection
        ' The collection created on the line before is replaced by the lookup result. Both Nothing
        ' and an empty collection lead to the same message and to closing the form.
        fieldCollection1 = get_UserLayers("dPolygon")

        If fieldCollection1 Is Nothing Then
            Dim mensajes1 As MsgBoxResult
            mensajes1 = MsgBox("No Feature Layers opened", vbOKOnly, "MsgNoLayersOk")
            ' Returns before wfa5 and the help texts are set, so nothing else is set up on a form
            ' being closed.
            Me.Close()
            Exit Sub
        End If

        If fieldCollection1.Count = 0 Then
            Dim mensajes1 As MsgBoxResult
            mensajes1 = MsgBox("No Feature Layers opened", vbOKOnly, "MsgNoLayersOk")
            Me.Close()
            Exit Sub
        End If

        Dim i1 As Integer

        ' VB Collection items are indexed from 1, so the loop runs 1 to Count.
        For i1 = 1 To fieldCollection1.Count
            cmbLay.Items.Add(fieldCollection1.Item(i1))
        Next i1

        wfa5 = New etgw_100_92.WGTEGeneralFR
        WizardPage1.HelpText = "statSpiderAttributesWizardForm"
        ' Both pages share one help topic, the same one opened by F1 and by the Help button.
        WizardPage2.HelpText = WizardPage1.HelpText

    End Sub

    Private Sub SpiderAttributesWizard_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Dim ctlKeyPressed As Keys = e.KeyCode
        Select Case ctlKeyPressed
            Case Keys.F1
                ShowHelp(Me.Handle.ToInt32, "statSpiderAttributesWizardForm")
        End Select
    End Sub

    Private Sub Wizard1_HelpClick() Handles Wizard1.HelpClick
        ShowHelp(Me.Handle.ToInt32, "statSpiderAttributesWizardForm")
    End Sub

    Private Sub Wizard1_CancelClick() Handles Wizard1.CancelClick
        Dim rsp As MsgBoxResult
        ' Only a Yes answer closes the form; No leaves the wizard as it is.
        rsp = MsgBox("QuestCancel", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "QuestTitleCancel")
        Select Case rsp
            Case MsgBoxResult.Yes
                Me.Close()
        End Select
    End Sub

    'Go to the next page
    Private Sub Wizard1_OnMoveNext(ByVal currentPage As NorlaTro.WizardPage) Handles Wizard1.OnMoveNext
        ' Moving on from page 2 sets FinishEnabled on whatever page Wizard1 reports as current at
        ' that moment.
        Select Case currentPage Is WizardPage2
            Case True
                WizardST1()
        End Select
    End Sub

    Private Sub Wizard1_FinishClick() Handles Wizard1.FinishClick

        Dim pApp As ESRI.ArcGIS.Framework.IApplication
        Dim pDoc As ESRI.ArcGIS.ArcMapUI.IMxDocument
        Dim pMap As ESRI.ArcGIS.Carto.IMap

        pApp = g_Application
        pDoc = pApp.Document

        pMap = pDoc.FocusMap

        Dim StrMessages As String
        Dim StrFormText As String
        Dim Name As String
        Dim Name2 As String
        Dim Value As String
        Dim Value2 As String
        Dim Tolerance As Double

        Dim ClosestOnly As Boolean
        Dim MiddlePoint As Boolean

        StrFormText = Me.Text
        Name = cmbLay.Text 'Capa Poligonos
        Name2 = cmbLay1.Text ' Capa Puntos
        Value = cmbCentersLink.Text ' Campo Puntos
        Value2 = cmbDestLink.Text

        ' Any text IsNumeric rejects gives a tolerance of 0. For example "2.5" gives 2.5, while
        ' "abc" or an empty box gives 0.
        If IsNumeric(txtTolerance.Text) = True Then
            Tolerance = Convert.ToDouble(txtTolerance.Text)
        Else
            Tolerance = 0
        End If

        Dim savepath As String

        savepath = hClass.fullName

        ' When the chosen output is to replace an existing class, that class is deleted before the
        ' run. If the delete fails, the run stops, the error is shown in red and the output box is
        ' cleared so a name must be chosen again.
        If hClass.classReplace = True Then
            If DeleteFeatureClass(hClass.locationPath, hClass.baseName, hClass.locationCategory) = False Then
                Wizard1.labDescription.Text = "Layer " & hClass.fullName & " exists. Select another name or delete layer"
                Wizard1.labDescription.ForeColor = Color.Red
                txtResult.Text = ""
                Exit Sub
            End If
        End If

        MiddlePoint = opMiddle.Checked
        ClosestOnly = chkClosest.Checked

        StrMessages = String.Empty

        Dim Ttool As String
        Ttool = "AttSpider"

        ETGWLog.WriteToLog("MsgRunning", StrFormText, True)

        Dim ProcessFinished As Boolean

        'Caso 1
        ProcessFinished = wfa5.ET_SpiderAttributesRun(Name, Value, Name2, Value2, savepath, ClosestOnly, MiddlePoint, pMap, StrMessages, Tolerance)

        Dim fiWizard5 As New wizardST3
        fiWizard5.Text = StrFormText

        ' On success a fixed message key is shown. On failure the text from StrMessages is shown,
        ' or a fallback key when the run left it empty.
        If ProcessFinished = True Then
            fiWizard5.labFinished.Text = "finishmessage"
            ETGWLog.WriteToLog("MsgFinished", StrFormText, True)
            ETGWLog.WriteToLog("MsgProcess", "", False)

        Else
            If StrMessages = String.Empty Then
                fiWizard5.labFinished.Text = "finishmessage1"
            Else
                fiWizard5.labFinished.Text = StrMessages
            End If
            ETGWLog.WriteToLog("MsgFinishedFC", StrFormText, True)
            ETGWLog.WriteToLog("MsgProcess", "", False)
        End If

        ' Places the result dialog at the wizard's top-left corner.
        fiWizard5.StartPosition = FormStartPosition.Manual
        fiWizard5.Left = Me.Left
        fiWizard5.Top = Me.Top

        Dim ds As DialogResult
        ds = fiWizard5.ShowDialog()
        fiWizard5.Dispose()
        ' The wizard closes once the result dialog is dismissed, whatever it returned.
        Me.Close()


        ' Release the supporting objects
        ReleaseObject(pDoc)
        ReleaseObject(pMap)
    End Sub

    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged
        Dim pLayer As Collection
        Dim i As Integer

        Dim pFeatureLayer As IFeatureLayer
        Dim pFeatureClass As IFeatureClass
        Dim pGeoDataset As IGeoDataset
        Dim pSpatialRef As ISpatialReference
        Dim sref As String

        Dim ws As ESRI.ArcGIS.Carto.IFeatureSelection


        pFeatureLayer = GetFeatureLayerByName(cmbLay.Text) ' avoid complications with duplicate layer names
        ' The layer's spatial reference is turned into a string that is later shown in lblUnits.
        pFeatureClass = pFeatureLayer.FeatureClass
        pGeoDataset = pFeatureClass
        pSpatialRef = pGeoDataset.SpatialReference

        sref = GetSRString(pSpatialRef)

        ws = pFeatureLayer
        LoadUserFullFields(cmbLay.Text, True)

        pLayer = New Collection
        cmbLay1.Items.Clear()
        cmbLay1.Text = String.Empty

        ' The second list is rebuilt from all feature layers, leaving out any whose name equals
        ' the polygon layer's name. A different layer that shares that name is left out too.
        pLayer = get_UserLayers("dFeatures")

        For i = 1 To pLayer.Count

            If cmbLay.Text <> CStr(pLayer.Item(i)) Then
                cmbLay1.Items.Add(pLayer.Item(i))
            End If
        Next i

        'Set label of CS
        Me.lblUnits.Text = sref

        'Polygon layer

        Me.labS1.Visible = True
        Me.cmbLay1.Visible = True
        Me.cmbCentersLink.Visible = True
        Me.labF1.Visible = True

        ' Clearing cmbLay1 leaves no second layer selected, so this check disables Next until one
        ' is picked again.
        WizardST1Def()

    End Sub

    Private Sub cmbLay1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLay1.SelectedIndexChanged
        Me.labS2.Visible = True
        Me.txtResult.Visible = True
        Me.cmdResultShape.Visible = True
        Me.labF2.Visible = True
        Me.cmbDestLink.Visible = True
        ' Fills cmbDestLink and shows or hides the connection options according to the second
        ' layer's shape type.
        LoadUserFullFields(cmbLay1.Text, False)
        WizardST1Def()


    End Sub

    Private Sub cmdResultShape_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdResultShape.Click

        ' The output dialog is only offered once a polygon layer has been selected.
        If cmbLay.SelectedIndex < 0 Then
            Dim mensajes1 As MsgBoxResult
            mensajes1 = MsgBox("MsgNoLayerSelected", MsgBoxStyle.OkOnly, "MsgError")
            Exit Sub
        End If

        ' GetOutputFIle fills hClass. When it returns False the output box is emptied, which keeps
        ' Next disabled.
        If GetOutputFIle("OutPut_SpiderAttributes", hClass, Me) = True Then
            txtResult.Text = hClass.fullName
        Else
            txtResult.Text = String.Empty
        End If

        WizardST1Def()

    End Sub

    ''' <summary>
    ''' Checks, in order, the polygon layer, the second layer, both link fields and the output name.
    ''' The first missing one disables Next and stops the check; Next is enabled only when all five
    ''' are present.
    ''' </summary>
    Private Sub WizardST1Def()

        If cmbLay.SelectedIndex >= 0 Then
        Else
            Wizard1.CurrentPage.NextEnabled = False
            Exit Sub
        End If

        If cmbLay1.SelectedIndex >= 0 Then
        Else
            Wizard1.CurrentPage.NextEnabled = False
            Exit Sub
        End If

        If cmbCentersLink.SelectedIndex >= 0 Then
        Else
            Wizard1.CurrentPage.NextEnabled = False
            Exit Sub
        End If


        If cmbDestLink.SelectedIndex >= 0 Then
        Else
            Wizard1.CurrentPage.NextEnabled = False
            Exit Sub
        End If


        If txtResult.Text <> String.Empty Then
        Else
            Wizard1.CurrentPage.NextEnabled = False
            Exit Sub
        End If
        Wizard1.CurrentPage.NextEnabled = True


    End Sub

    ''' <summary>
    ''' Passes each typed character to MapTextBox and swallows the key whenever it returns True. It
    ''' has no Handles clause, so it must be attached elsewhere to take effect.
    ''' </summary>
    Private Sub Layer_cr_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim Keyascii As Char
        Dim TextBoxValue As System.Windows.Forms.TextBox

        TextBoxValue = CType(sender, System.Windows.Forms.TextBox)
        Keyascii = e.KeyChar
        e.Handled = MapTextBox(TextBoxValue, Keyascii, False)
    End Sub

    Private Sub WizardPage2_FinishClick(ByVal sender As Object, ByVal e As System.EventArgs)
        WizardST1()
    End Sub

    ' Last pase definitions
    Private Sub WizardST1()
        Wizard1.CurrentPage.FinishEnabled = True
    End Sub

    ''' <summary>
    ''' bCenters chooses the target: True fills cmbCentersLink from the named layer, False fills
    ''' cmbDestLink and also adjusts the connection options.
    ''' </summary>
    Private Sub LoadUserFullFields(ByVal cmbx As String, ByVal bCenters As Boolean)

        Dim pFeatureLayer As ESRI.ArcGIS.Carto.IFeatureLayer
        Dim pFeatureClass As ESRI.ArcGIS.Geodatabase.IFeatureClass
        Dim pFields As ESRI.ArcGIS.Geodatabase.IFields
        Dim pField As ESRI.ArcGIS.Geodatabase.IField = Nothing
        Dim nLayerType As String
        Dim i As Integer

        pFeatureLayer = GetFeatureLayerByName(cmbx)
        pFeatureClass = pFeatureLayer.FeatureClass
        pFields = pFeatureClass.Fields

        If bCenters = True Then

            cmbCentersLink.Items.Clear()
            For i = 0 To pFields.FieldCount - 1
                pField = pFields.Field(i)
                ' In the esriFieldType enumeration the types up to String are SmallInteger,
                ' Integer, Single, Double and String, so only numeric and text fields are listed.
                ' For example, fields OBJECTID (OID), NAME (String), AREA (Double) and DATE (Date)
                ' give the list NAME, AREA, OBJECTID, with OBJECTID set as the text.
                If pField.Type <= esriFieldTypeString Then
                    cmbCentersLink.Items.Add(pField.Name)
                End If
                ' The OID field is above String in the enumeration, so it is added here and set as
                ' the default text.
                If pField.Type = esriFieldTypeOID Then
                    Dim ncen As Integer
                    ncen = cmbCentersLink.Items.Add(pField.Name)
                    cmbCentersLink.Text = pField.Name
                End If
            Next
        Else
            cmbDestLink.Items.Clear()
            For i = 0 To pFields.FieldCount - 1
                pField = pFields.Field(i)
                If pField.Type <= esriFieldTypeString Then
                    cmbDestLink.Items.Add(pField.Name)
                End If
                If pField.Type = esriFieldTypeOID Then
                    Dim nest As Integer
                    nest = cmbDestLink.Items.Add(pField.Name)
                    cmbDestLink.Text = pField.Name
                End If
            Next

            ' The shape type decides the options. Polygon and multipatch targets hide the frame,
            ' line targets show it with line/polygon labels, and point targets show it with point
            ' keys. Any other type leaves the frame as it was.
            nLayerType = GetShapeTypeName(pFeatureClass)

            If nLayerType = "dPolygon" Or nLayerType = "dMultiPatch" Then

                Me.fraConnectOptions.Visible = False

            ElseIf nLayerType = "dPolyline" Then

                Me.fraConnectOptions.Visible = True
                Me.opDestClosest.Text = "Nearest part (for line or polygon target)"
                Me.opMiddle.Text = "Middle point (for line or polygon target)"

            ElseIf nLayerType = "dPoint" Then

                Me.fraConnectOptions.Visible = True
                Me.opDestClosest.Text = "statClosest"
                Me.opMiddle.Text = "statMiddle"

            End If
        End If

    End Sub

    ''' <summary>
    ''' Choosing a link field may complete the inputs, so the Next check runs again.
    ''' </summary>
    Private Sub cmbCentersLink_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbCentersLink.SelectedIndexChanged
        WizardST1Def()
    End Sub

    Private Sub cmbDestLink_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbDestLink.SelectedIndexChanged
        WizardST1Def()
    End Sub

End Class
End Namespace
