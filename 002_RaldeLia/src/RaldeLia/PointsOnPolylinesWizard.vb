' A two-page wizard form that asks for a polyline layer from the open map, an output location, a
' station distance, a side and a tolerance. It then passes them to eGP.ET_PointOnPolylineRun and
' shows the outcome in a result dialog. The constructor fills the layer list. Choosing a layer,
' and then choosing an output through cmdResultShape, fills resultShape and lets ControlPage1
' enable Next. Entering page 2 and every edit of either number box go through
' DefaultStationDistValue, which gates Finish. Finish reads the controls, logs, runs, shows the
' result and closes the wizard.
#Region " Imports "
Imports Microsoft.VisualBasic
Imports System
Imports System.Drawing
Imports System.Windows.Forms
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.DataSourcesGDB
Imports etgw_100_92
#End Region
Namespace RaldeLia
Public Class PointsOnPolylinesWizard

    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Filled by gModule.Save_File_GP in cmdResultShape_Click and read in Wizard1_FinishClick for
    ''' the output name and the replace check.
    ''' </summary>
    Dim resultShape As IResultName
    Dim resultTable As IResultName
    ''' <summary>
    ''' Created once in the constructor and used only at Finish to run the point-on-polyline
    ''' operation.
    ''' </summary>
    Dim eGP As WGTEGeneralFR

    Sub New()
        MyBase.New()
        Application.DoEvents()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        Dim i As Integer
        Dim projectLayers As New Collection
        projectLayers = getProjectLayers("")

        ' With no layer collection or an empty one, the user gets the error message and the form
        ' closes before eGP or the help texts are set up.
        If projectLayers Is Nothing Then
            MsgBox(VelriVan.modCommandLine1.msgERR001, MsgBoxStyle.OkOnly, "")
            Me.Close()
            Exit Sub
        End If
        If projectLayers.Count = 0 Then
            MsgBox(VelriVan.modCommandLine1.msgERR001, MsgBoxStyle.OkOnly, "")
            Me.Close()
            Exit Sub
        End If

        ' Collection items are 1-based, so the loop runs from 1 to Count, adding each layer entry
        ' to the combo in the order returned.
        For i = 1 To projectLayers.Count
            Me.cmbLay.Items.Add(projectLayers.Item(i))

        Next

        eGP = New WGTEGeneralFR

        ' Both pages show the same help text.
        Me.WizardPage1.HelpText = "Allows the creation of a point layer that contains locations defined by intersections and optionally by a station distance measured along a polyline layer."
        Me.WizardPage2.HelpText = Me.WizardPage1.HelpText

    End Sub

    ''' <summary>
    ''' F1 opens the same help topic as the wizard's Help button.
    ''' </summary>
    Private Sub userControl_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Select Case e.KeyCode
            Case System.Windows.Forms.Keys.F1
                modHelp.ShowContextHelp(Me.Handle.ToInt32, "ET GeoWizards Help")
        End Select
    End Sub

    Private Sub Wizard1_HelpClick() Handles Wizard1.HelpClick
        modHelp.ShowContextHelp(Me.Handle.ToInt32, "ET GeoWizards Help")
    End Sub

    ''' <summary>
    ''' Closing happens only on Yes; No leaves the wizard open.
    ''' </summary>
    Private Sub Wizard1_CancelClick() Handles Wizard1.CancelClick

        Dim MyRes As Microsoft.VisualBasic.MsgBoxResult
        MyRes = MsgBox("Do you want to Cancel ET GeoWizards?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Cancel Wizard")
        Select Case MyRes
            Case MsgBoxResult.Yes
                Me.Close()
        End Select

    End Sub

    ''' <summary>
    ''' Re-checks the station box on entering page 2, so Finish starts enabled or disabled to match
    ''' its current text.
    ''' </summary>
    Private Sub Wizard1_OnMoveNext(ByVal newPage As NorlaTro.WizardPage) Handles Wizard1.OnMoveNext
        If newPage Is Me.WizardPage2 Then
            Call DefaultStationDistValue()
        End If
    End Sub

    Private Sub Wizard1_FinishClick() Handles Wizard1.FinishClick

        Dim myStationValueDist As Double
        Dim myStationDistType As String
        Dim myToleranceValue As Double

        Dim myApplication As IApplication = gModule.m_application
        Dim myMap As IMap
        Dim myFocusMap As IMxDocument = DirectCast(myApplication.Document, IMxDocument)
        myMap = myFocusMap.FocusMap

        Dim myWinTitle As String
        Dim myCLLayerName As String
        Dim myCLFullName As String

        myWinTitle = Me.Text
        myCLLayerName = Me.cmbLay.Text

        myCLFullName = resultShape.fullName

        ' When the chosen output is flagged to replace a class that existFile does not find,
        ' Finish stops with a red message and clears the output box, so the user has to choose an
        ' output again.
        If resultShape.classReplace = True Then
            If gModule.existFile(resultShape.locationPath, resultShape.baseName, resultShape.locationCategory) = False Then
                Wizard1.labDescription.Text = "The filename " + resultShape.fullName + " is not valid. Please, try it again."
                Wizard1.labDescription.ForeColor = Color.Red
                Me.txtResult.Text = ""
                Exit Sub
            End If
        End If


        ' An empty tolerance box means a tolerance of 0.
        If Me.txtTolerance.Text <> String.Empty Then
            myToleranceValue = CDbl(Me.txtTolerance.Text)
        Else
            myToleranceValue = CDbl(0)
        End If

        ' No check is needed here only because DefaultStationDistValue disables Finish while this
        ' box holds no number.
        myStationValueDist = CDbl(Me.txtStationDist.Text)

        ' opSide0 gives "Both" and opSide1 gives "Left". Any other state, including no button
        ' checked, gives "Right".
        If Me.opSide0.Checked = True Then
            myStationDistType = "Both"
        ElseIf Me.opSide1.Checked = True Then
            myStationDistType = "Left"
        Else
            myStationDistType = "Right"
        End If

        Dim myResultID = String.Empty
        Dim myCommandLineTable = ""
        Dim myRes As Boolean

        ' A log entry headed by the window title is written before the run, and a DEBUG or ERROR
        ' line follows it depending on the result.
        UpdateLogInTextFile("", myWinTitle, True)

        myRes = eGP.ET_PointOnPolylineRun(myCLLayerName, myCLFullName, myStationValueDist, myStationDistType, myToleranceValue, myMap, myResultID)

        Dim myGPShowResult = New VelriVan.LORBEVANResult

        myGPShowResult.Text = myWinTitle

        If myRes = True Then
            myGPShowResult.txtResult.Text = modCommandLine1.scrPointsOnPolylinesTitle
            UpdateLogInTextFile("{DEBUG} " + modCommandLine1.scrPointsOnPolylinesTitle + " All Right! ", myWinTitle, True)
            UpdateLogInTextFile("{DEBUG} ", "", False)

        Else
            ' On failure, myResultID is shown when it holds text; otherwise a generic "not run!"
            ' message is shown.
            If myResultID = String.Empty Then
                myGPShowResult.txtResult.Text = modCommandLine1.scrPointsOnPolylinesTitle + " not run!"
            Else
                myGPShowResult.txtResult.Text = myResultID
            End If
            UpdateLogInTextFile("{ERROR} Geoprocessing error.", myWinTitle, True)
            UpdateLogInTextFile("{DEBUG} ", "", False)
        End If

        ' The result dialog opens at the wizard's own top-left corner.
        myGPShowResult.StartPosition = FormStartPosition.Manual
        myGPShowResult.Left = Me.Left
        myGPShowResult.Top = Me.Top

        Dim naviError As DialogResult
        naviError = myGPShowResult.ShowDialog()
        myGPShowResult.Dispose()

        ' The wizard closes after the result dialog is dismissed, whether or not the run
        ' succeeded, and then releases the document and map references.
        Me.Close()

        ReleaseObject(myFocusMap)
        ReleaseObject(myMap)
    End Sub

    ''' <summary>
    ''' The layer is looked up by the combo's text, and its spatial reference supplies the unit name
    ''' shown beside the distance boxes. The output label, box and button become visible only after
    ''' the first layer choice.
    ''' </summary>
    Private Sub cmbLay_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged
        Dim lineCLLayer As IFeatureLayer
        Dim lineCLFeatClass As IFeatureClass
        Dim geoDataset As IGeoDataset
        Dim spatialRef As ISpatialReference2
        Dim FeatSel As IFeatureSelection
        Dim selSet As ISelectionSet

        lineCLLayer = getProjectLayer(Me.cmbLay.Text)
        lineCLFeatClass = lineCLLayer.FeatureClass
        geoDataset = lineCLFeatClass
        spatialRef = geoDataset.SpatialReference

        Me.lblUnits.Text = getLinearUnitname(spatialRef)

        FeatSel = lineCLLayer
        selSet = FeatSel.SelectionSet

        Me.labS1.Visible = True

        Me.txtResult.Visible = True

        Me.cmdResultShape.Visible = True

        Call ControlPage1()

    End Sub

    Private Sub cmdResultShape_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdResultShape.Click

        ' An output can only be chosen after a layer is selected.
        If Me.cmbLay.SelectedIndex < 0 Then
            Dim MyRes As Microsoft.VisualBasic.MsgBoxResult
            MyRes = MsgBox("Please, select a layer for GeoWizard Input layer!", , "ET Geowizards")
            Exit Sub
        End If

        ' Save_File_GP fills resultShape. On success the box shows its full name; on failure the
        ' box is emptied, which keeps Next disabled.
        If gModule.Save_File_GP(PointOnPolyline.myPLSProjExtension, resultShape, Me) Then
            Me.txtResult.Text = resultShape.fullName
        Else
            Me.txtResult.Text = String.Empty
        End If
        Call ControlPage1()
    End Sub
    Private Sub ControlPage1()
        ' Next is enabled only when a layer is selected and the output box is not empty. The
        ' setting applies to whichever page is current.
        If Me.cmbLay.SelectedIndex < 0 Or Me.txtResult.Text = String.Empty Then
            Me.Wizard1.CurrentPage.NextEnabled = False
        Else
            Me.Wizard1.CurrentPage.NextEnabled = True
        End If
    End Sub
    ''' <summary>
    ''' Runs on entering page 2 and on every change to the station or tolerance box, so Finish
    ''' follows only the station text. Rewriting the text raises TextChanged again, which runs this
    ''' method once more on the new value.
    ''' </summary>
    Private Sub DefaultStationDistValue()
        If Not IsNumeric(Me.txtStationDist.Text) Then
            Me.WizardPage2.FinishEnabled = False
        Else
            ' Station distance is kept within 0 to 1: below 0 becomes "0", above 1 becomes
            ' scrNumberDef, so "0.5" stays and "1.5" is replaced. A box that holds no number
            ' disables Finish instead.
            If CDbl(Me.txtStationDist.Text) < 0 Then
                Me.txtStationDist.Text = "0"
            ElseIf CDbl(Me.txtStationDist.Text) > 1 Then
                Me.txtStationDist.Text = modCommandLine1.scrNumberDef
            End If
            Me.WizardPage2.FinishEnabled = True
        End If
    End Sub

    ''' <summary>
    ''' Both number boxes send each key to KeyPress_Numeric. A True result marks the key as handled,
    ''' so it never reaches the box.
    ''' </summary>
    Private Sub KeyPressEventsHandler(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtStationDist.KeyPress, txtTolerance.KeyPress
        Dim textBox As TextBox = CType(sender, TextBox)
        Dim KeyAscii As Char = e.KeyChar
        e.Handled = KeyPress_Numeric(textBox, KeyAscii, False)
    End Sub

    Private Sub TextChangedEventsHandler(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtStationDist.TextChanged, txtTolerance.TextChanged
        Call DefaultStationDistValue()
    End Sub
End Class
End Namespace
