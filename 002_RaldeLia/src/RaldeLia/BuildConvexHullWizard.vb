' Wizard form that builds a convex hull feature class from a point, line or polygon layer in the
' current map, with an optional buffer distance. The constructor fills the layer combo box.
' Choosing a layer shows the output controls and the layer's linear units. The output button fills
' myReqResultShape, and checkconditions enables Next once both a layer and an output exist.
' Leaving the second page and editing the buffer box run checkBufferConditions, which gates
' Finish. Finish reads myReqResultShape, refuses an existing class, calls ET_ConvexHullRun,
' reports the outcome in a frm_Help dialog and then closes the wizard.
Imports System.Windows.Forms
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Catalog
Imports System.IO
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.esriSystem
Imports etgw_100_92

Namespace RaldeLia
Public Class BuildConvexHullWizard

    ''' <summary>
    ''' Output feature class description, filled by ET_defineReqFileNameS in cmdResultShape_Click
    ''' and read in Wizard1_FinishClick for the full name, location and replace flag.
    ''' </summary>
    Dim myReqResultShape As IReqNewFileName2
    Dim myReqOutShape As IReqNewFileName2

    ''' <summary>
    ''' Created in the constructor and used only to run the convex hull in Wizard1_FinishClick.
    ''' </summary>
    Dim myGGInputLayer As WGTEGeneralFR 'Use WGTE general to get the input DataLayer

    Sub New()
        System.Windows.Forms.Application.DoEvents()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        Dim LayerCollection As New Collection
        ' Builds a comma-separated list of the numeric geometry-type codes for point, polyline and
        ' polygon and strips any spaces, so GetLayers receives a filter such as "a,b,c".
        LayerCollection = BasiclineModule.GetLayers(Replace(ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPoint & "," & ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPolyline & "," & ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPolygon, " ", ""))
        ' A Nothing result and an empty collection get the same message and close the form.
        If LayerCollection Is Nothing Then
            Dim ResultMeas As MsgBoxResult
            ResultMeas = MsgBox("No LineLayers in the TOC! ", MsgBoxStyle.OkOnly, "Watch Out!")
            Me.Close()
            Exit Sub
        End If

        'Check the count of the layers
        If LayerCollection.Count = 0 Then
            MsgBox("No LineLayers in the TOC! ", MsgBoxStyle.OkOnly, "Watch Out!")
            Me.Close()
            Exit Sub
        Else

            'Insert all the layers to the combobox
            Dim LayerNumber As Integer
            ' Collection is 1-based, so items are added in the order GetLayers returned them.
            For LayerNumber = 1 To LayerCollection.Count
                Me.cmbLay.Items.Add(LayerCollection.Item(LayerNumber))
            Next

        End If

        myGGInputLayer = New WGTEGeneralFR
        ' Both pages share one help text.
        Me.WizardPage1.HelpText = "This wizard creates Feature which is an enclosed polygon of the " & vbCr & _
        "external bounds of input Feature - A Convex Hull. This wizards takes" & vbCr & _
        "as input Polygon or Line Feature."

        Me.WizardPage2.HelpText = Me.WizardPage1.HelpText


    End Sub

    ''' <summary>
    ''' F1 opens the same help topic as the wizard's Help button.
    ''' </summary>
    Private Sub KeyF1(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode
            Case Keys.F1
                modHelp.OpenHelpTopic(Me.Handle.ToInt32, "tbxConvexHullWizard.htm")
        End Select
    End Sub

    Private Sub Wizard1_HelpClick() Handles Wizard1.HelpClick
        modHelp.OpenHelpTopic(Me.Handle.ToInt32, "tbxConvexHullWizard.htm")
    End Sub
    Private Sub Wizard1_CancelClick() Handles Wizard1.CancelClick

        Dim ReplyOK As MsgBoxResult
        ' The wizard closes only on Yes; No leaves every page as it was.
        ReplyOK = MsgBox("Do you want to quit the Wizard ?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "ET GeoWizards")
        If ReplyOK = MsgBoxResult.Yes Then
            Me.Close()
        End If
    End Sub

    Private Sub Wizard1_OnMoveNext(ByVal prevPage As NorlaTro.WizardPage) Handles Wizard1.OnMoveNext
        ' Finish availability is recomputed only when leaving the second page, so it reflects the
        ' layer and buffer box at that moment.
        If prevPage Is WizardPage2 Then
            Me.checkBufferConditions()
        End If
    End Sub
    Private Sub Wizard1_FinishClick() Handles Wizard1.FinishClick

        Dim FR As Boolean
        Dim addRes As Boolean
        Dim bufferDist As Double
        Dim tolerance As Double
        Dim addedRes As String
        Dim readResult As String

        'Get the current Application
        Dim pApp As IApplication
        pApp = My.ArcMap.Application

        ' Get the current view.
        Dim pDoc As IMxDocument
        pDoc = pApp.Document
        Dim pMap As IMap
        pMap = pDoc.FocusMap

        Dim WizardName As String = Me.Text

        Dim InputLayer As String = Me.cmbLay.Text
        Dim ResultFeatureCat As String = ""
        Dim ResultFeature As String = ""
        Dim ResultFeatureLocCat As String = ""
        Dim ResultFeatureLoc As String = ""

        Dim myOutResultFeature As IReqNewFileName2
        Dim myReqParam As IReqNewFileName2


        ' Finish relies on myReqResultShape having been set through cmdResultShape_Click, which
        ' Next is gated on via a non-empty txtResult.
        ResultFeature = Me.myReqResultShape.fullName
        ResultFeatureLoc = Me.myReqResultShape.locationPath
        ResultFeatureLocCat = Me.myReqResultShape.locationCategory
        myOutResultFeature = Me.myReqResultShape

        'Check to see if the Result feature already exists then show a message
        If Me.myReqResultShape.classReplace = True Then

            ' When the replace flag is set, a False from ET_CheckForFeatureClass is reported as an
            ' existing class. The wizard stays open and txtResult is cleared, so the user must
            ' choose a new output.
            If Not ET_CheckForFeatureClass(ResultFeatureLoc, Me.myReqResultShape.baseName, Me.myReqResultShape.locationCategory) Then

                Me.Wizard1.labDescription.Text = "Feature Class : " & Me.myReqResultShape.fullName & " already exist."
                Me.Wizard1.labDescription.ForeColor = Drawing.Color.Red
                Me.txtResult.Text = ""
                Exit Sub

            End If

        End If

        FR = Me.chkBuffer.Checked

        ' An unchecked box always gives distance 0, whatever the hidden text holds. When checked,
        ' the text goes through CDbl, so "2.5" becomes 2.5.
        If Me.chkBuffer.Checked = True Then
            bufferDist = CDbl(Me.txtTolerance.Text)
        Else
            bufferDist = 0
        End If


        tolerance = Nothing
        addedRes = String.Empty
        readResult = "No"
        Dim progMsg As String = "ConvexHulll..." & InputLayer 'This message is not used now but I need it to pass it to ET_ConvexHullRun

        Dim visibility As Boolean
        visibility = RaldeLia.modGeneralFunctions.SetDialogsToInvisible(WizardName, False)

        Dim fromTable As Boolean

        'Call the function : ET_ConvexHullRun

        Dim run As Boolean
        ' Success or failure of the hull run decides which message the help form shows and how the
        ' dialogs are shown again.
        run = myGGInputLayer.ET_ConvexHullRun(InputLayer, ResultFeature, FR, bufferDist, progMsg, pMap)

        Dim myFrm As New frm_Help

        myFrm.Text = WizardName
        If run = True Then

            myFrm.Box.Text = "The Convex Shape was created Successfully: " & ResultFeature

            visibility = RaldeLia.modGeneralFunctions.SetDialogsToInvisible(WizardName, True)
            visibility = RaldeLia.modGeneralFunctions.SetDialogsToInvisible("", False)

            Dim ReplyAdd As MsgBoxResult
            ReplyAdd = MsgBox("Do you want to open the Resulted Feature ?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, WizardName)
            If ReplyAdd = MsgBoxResult.Yes Then
                ' Answering Yes repeats the call with True; answering No leaves the earlier False
                ' call in effect.
                visibility = RaldeLia.modGeneralFunctions.SetDialogsToInvisible("", True)
            End If
        Else

            If (addedRes = String.Empty) Then
                ' On failure the message names the geometry type of the input layer, read through
                ' getFeatureLayer and ET_CheckFeatureGeometry.
                myFrm.Box.Text = "You have selected a feature class with a " & ET_CheckGeometryTypeNumberName(ET_CheckFeatureGeometry(getFeatureLayer(InputLayer)))
            Else
                myFrm.Box.Text = addedRes
            End If

            visibility = RaldeLia.modGeneralFunctions.SetDialogsToInvisible(WizardName, False)
            visibility = RaldeLia.modGeneralFunctions.SetDialogsToInvisible("", True)

        End If

        ' Places the result dialog at the wizard's top-left corner.
        myFrm.StartPosition = FormStartPosition.Manual
        myFrm.Left = Me.Left
        myFrm.Top = Me.Top

        Dim myReply As DialogResult
        ' The dialog is modal, so the wizard closes only after the user dismisses it.
        myReply = myFrm.ShowDialog()
        myFrm.Dispose()

        Me.Close()

        ' Document and map COM references are released after the form has closed.
        ComObjects.Release(pDoc)


        ComObjects.Release(pMap)

    End Sub

    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged
        ' Output controls stay hidden until a layer is chosen.
        Me.labS1.Visible = True
        Me.txtResult.Visible = True
        Me.cmdResultShape.Visible = True


        'get the input feature spatial reference
        Dim pFeatLayer As IFeatureLayer
        Dim pFClass As IFeatureClass
        Dim pGeoDataset As IGeoDataset
        Dim pSpatRef As ISpatialReference2

        pFeatLayer = getFeatureLayer(Me.cmbLay.Text)
        pFClass = pFeatLayer.FeatureClass
        pGeoDataset = pFClass
        ' The layer's spatial reference supplies the unit name shown beside the buffer distance.
        ' For example, a projected layer in metres would label the box with that unit.
        pSpatRef = pGeoDataset.SpatialReference

        Me.labUnits.Text = ET_SpatialReferenceToLinearUnit(pSpatRef)

        checkconditions()
    End Sub

    Private Sub cmdResultShape_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdResultShape.Click
        ' Without a selected layer no output name can be defined.
        If Me.cmbLay.SelectedIndex < 0 Then
            Dim ReplyOK As MsgBoxResult
            ReplyOK = MsgBox("Please select a layer from the TOC", MsgBoxStyle.OkOnly, "Info")
            Exit Sub
        End If


        'Call the Function to define the result File 
        If ET_defineReqFileNameS("Please define the result shapefile", Me.myReqResultShape, Me) = True Then

            'set the shapefilepath in the Textbox
            Me.txtResult.Text = Me.myReqResultShape.fullName
        Else
            Me.txtResult.Text = String.Empty
        End If

        Me.checkconditions()
    End Sub

    ''' <summary>
    ''' Next is enabled only when a layer is selected and txtResult is non-empty; either check
    ''' failing disables it and stops.
    ''' </summary>
    Private Sub checkconditions()
        Dim TestForNextEnabled As String = String.Empty

        'check if the required info is entered to let the next button enabled 
        If cmbLay.SelectedIndex < 0 Then
            Me.Wizard1.CurrentPage.NextEnabled = False
            Exit Sub
        End If

        If Me.txtResult.Text = String.Empty Then
            Me.Wizard1.CurrentPage.NextEnabled = False
            Exit Sub
        End If

        Me.Wizard1.CurrentPage.NextEnabled = True

    End Sub

    Private Sub txtResult_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim tmptextbox As TextBox
        tmptextbox = CType(sender, TextBox)
        ' ET_AllowOnlyNumbers decides whether the key is swallowed; a True result discards the
        ' character.
        e.Handled = ET_AllowOnlyNumbers(tmptextbox, e.KeyChar, False)
    End Sub


    ''' <summary>
    ''' Finish is enabled only when a layer is selected and txtTolerance holds a number. The box
    ''' starts as "0", so a layer choice alone is enough.
    ''' </summary>
    Private Sub checkBufferConditions()
        'check if the required info is entered to let the next button enabled 
        If Me.cmbLay.SelectedIndex < 0 Then
            Me.Wizard1.CurrentPage.FinishEnabled = False
            Exit Sub
        End If

        ' The text is tested even when the buffer box is unchecked, so Finish still depends on the
        ' hidden box holding a number.
        If Not IsNumeric(Me.txtTolerance.Text) Then
            Me.Wizard1.CurrentPage.FinishEnabled = False
            Exit Sub
        End If

        Me.Wizard1.CurrentPage.FinishEnabled = True

    End Sub

    Private Sub txtTolerance_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtTolerance.KeyPress
        Dim tmptextbox As TextBox
        tmptextbox = CType(sender, TextBox)
        e.Handled = ET_AllowOnlyNumbers(tmptextbox, e.KeyChar, False)
    End Sub

    Private Sub txtTolerance_TextChanged(ByVal s As Object, ByVal e As EventArgs) Handles txtTolerance.TextChanged
        ' Every edit re-evaluates Finish, so clearing the box to "" disables it until a number is
        ' typed.
        Me.checkBufferConditions()
    End Sub


    Private Sub chkBuffer_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkBuffer.CheckedChanged

        ' Label, units and distance box are shown and hidden together.
        If Me.chkBuffer.Checked = True Then
            Me.labBuffer.Visible = True
            Me.labUnits.Visible = True
            Me.txtTolerance.Visible = True


        Else
            Me.labBuffer.Visible = False
            Me.labUnits.Visible = False
            Me.txtTolerance.Visible = False
            ' Finish is re-evaluated only on unchecking. On checking it waits for the next edit of
            ' the distance box or for leaving the second page.
            Me.checkBufferConditions()

        End If

    End Sub
End Class
End Namespace
