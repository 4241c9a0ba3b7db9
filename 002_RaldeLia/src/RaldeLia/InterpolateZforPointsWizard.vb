' A wizard form that asks for an input layer, a second entry from cmbLay1 and an output location,
' then runs ET_InterpolateZ and shows the outcome in a Window1 dialog. The constructor fills
' cmbLay. Picking a layer in cmbLay fills cmbLay1 and reveals the remaining controls.
' cmdResultShape stores the output target in m_resultShape. The Finish handler reads m_resultShape
' again. check_finishEnabled is called after each choice and turns Finish on once all three inputs
' are present.
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Framework
Namespace RaldeLia
Public Class InterpolateZforPointsWizard
    ''' <summary>
    ''' Output target filled by selectClassInterpoateZ. The Finish handler reads its full name,
    ''' replace flag, folder, base name and category.
    ''' </summary>
    Private m_resultShape As modFunctions.EditObjectName
    ''' <summary>
    ''' Object that performs the interpolation. It is created only after the layer check in the
    ''' constructor passes.
    ''' </summary>
    Private m_DataFr As etgw_100_92.WGTEGeneralFR

    Public Sub New()
        MyBase.New()
        ' DoEvents lets pending window messages be processed before the form's controls are built.
        System.Windows.Forms.Application.DoEvents()
        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        Dim coll As New Collection
        ' Collection items are read from index 1, as VB Collection indexing requires. A Nothing
        ' result and an empty collection both show the same message and close the form before any
        ' control is filled.
        coll = FillCollWithAllLayerNamesInToGivendataType("polygon feature class")

        If coll Is Nothing Then
            MsgBox("No point feature class was found in the map. A point feature class is needed to execute the wizard.", MsgBoxStyle.OkOnly, "No valid layer available")
            ' Exit Sub after Close keeps the constructor from going on to create m_DataFr for a
            ' form that is closing.
            Me.Close()
            Exit Sub
        Else
            If coll.Count = 0 Then
                MsgBox("No point feature class was found in the map. A point feature class is needed to execute the wizard.", MsgBoxStyle.OkOnly, "No valid layer available")
                Me.Close()
                Exit Sub
            Else
                Dim i As Integer
                For i = 1 To coll.Count
                    cmbLay.Items.Add(coll(i))
                Next
            End If
        End If

        m_DataFr = New etgw_100_92.WGTEGeneralFR

        WizardPage1.HelpText = "Interpolate Z-values to selected point feature class"
    End Sub

    Private Sub InterpolateZforPointsWizard_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Dim KeyCode As System.Windows.Forms.Keys = eventArgs.KeyCode

        If KeyCode = System.Windows.Forms.Keys.F1 Then
            ' F1 and the wizard's Help button open the same HTML help page, passing the window
            ' handle as a 32-bit integer.
            HTML.showHTMLHelpFile(Me.Handle.ToInt32, "InterpolateZforPointsWizard.html")
        End If
    End Sub
    Private Sub Wizard1_HelpClick() Handles Wizard1.HelpClick
        HTML.showHTMLHelpFile(Me.Handle.ToInt32, "InterpolateZforPointsWizard.html")
    End Sub

    Private Sub Wizard1_CancelClick() Handles Wizard1.CancelClick
        Dim r As MsgBoxResult
        ' Only a Yes answer closes the form. No leaves the wizard on its current page.
        r = MsgBox("Do you really want to cancel this wizard?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Cancel circle generating")
        If r = MsgBoxResult.Yes Then
            Me.Close()
        End If
    End Sub
    Private Sub Wizard1_MoveNext(ByVal wizPage As NorlaTro.WizardPage) Handles Wizard1.OnMoveNext
    End Sub
    Private Sub Wizard1_FinishClick() Handles Wizard1.FinishClick
        Dim aBool As Boolean
        Dim getstr As String
        Dim resultFrom As RaldeLia.Window1

        ' The focus map of the ArcMap document is passed to the interpolation. The document and
        ' map references are released after the result dialog closes.
        Dim anApplication As IApplication = CType(modFunctions.m_application, IApplication)
        Dim aMap As IMap
        Dim aglobeDoc As IMxDocument = CType(anApplication.Document, IMxDocument)
        aMap = aglobeDoc.FocusMap

        Dim aFormCaption As String = Me.Text
        Dim aInputName As String = Me.cmbLay.Text
        Dim aMessage As String
        Dim aResultName As String = m_resultShape.fullName

        ' When the replace flag is set and a shapefile already exists at the chosen location,
        ' Finish stops before any interpolation. The description turns red and txtResult is
        ' cleared.
        If m_resultShape.classReplace Then
            If modFunctions.ShapeFileExists(m_resultShape.locationPath, m_resultShape.baseName, m_resultShape.locationCategory) Then
                Me.Wizard1.labDescription.Text = "Selected file " & m_resultShape.fullName & " exists. Select another file."
                Me.Wizard1.labDescription.ForeColor = Color.Red
                Me.txtResult.Text = ""
                Exit Sub
            End If
        End If

        Dim aZValueName As String = Me.cmbLay1.Text
        ' aMessage starts empty, so on failure an unchanged empty message selects the generic text
        ' below.
        aMessage = String.Empty
        getstr = "c:\temp\test2.txt"
        addTextToTraceFile("getstr", aFormCaption, True)
        aBool = Me.m_DataFr.ET_InterpolateZ(aInputName, aZValueName, aResultName, getstr, aMap, aMessage)
        ' function should give back some error message which is displayed here
        resultFrom = New Window1
        resultFrom.Text = aFormCaption

        If aBool = True Then
            resultFrom.txtGetFileContents.Text = "LorbeVan file successfully created"
            addTextToTraceFile("resultFrom.Text", aFormCaption, True)
            addTextToTraceFile("resultFrom.getstr", "", False)
        Else
            ' On failure the dialog shows the message from ET_InterpolateZ if it supplied one, and
            ' a fixed text otherwise.
            If aMessage = String.Empty Then
                resultFrom.txtGetFileContents.Text = "Z-value interpolation to points failed"
            Else
                resultFrom.txtGetFileContents.Text = aMessage
            End If
            addTextToTraceFile("Z-value interpolation failed", aFormCaption, True)
            addTextToTraceFile("resultFrom.getstr", "", False)
        End If

        ' The result dialog opens modally at the wizard's top-left corner. The wizard closes only
        ' after the dialog is dismissed.
        resultFrom.StartPosition = FormStartPosition.Manual
        resultFrom.Left = Me.Left
        resultFrom.Top = Me.Top
        Dim dr As Windows.Forms.DialogResult
        dr = resultFrom.ShowDialog()
        resultFrom.Dispose()
        Me.Close()
        Dim comObject As Object = aglobeDoc
        InputCheck.releaseComObject(comObject)
        comObject = aMap
        InputCheck.releaseComObject(comObject)
    End Sub

    Private Sub cmbLay_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbLay.SelectedIndexChanged
        Dim i As Integer
        Dim coll As New Collection

        ' Clearing cmbLay1 on every change drops any earlier choice, so check_finishEnabled sees
        ' SelectedIndex -1 and turns Finish off. For example, picking layer A, choosing an entry,
        ' then picking layer B removes that entry.
        Me.cmbLay1.Items.Clear()
        Me.cmbLay1.Text = String.Empty
        coll = getAttributesOfLayerName("Layer name")
        If coll Is Nothing = False Then
            For i = 1 To coll.Count
                ' The entry whose text equals the selected input layer is skipped, so it cannot
                ' also be chosen in cmbLay1.
                If Me.cmbLay.Text = coll(i).ToString Then
                Else
                    Me.cmbLay1.Items.Add(coll(i))
                End If
            Next

        End If

        Me.labS1.Visible = True
        Me.cmbLay1.Visible = True
        Me.labS2.Visible = True
        Me.txtResult.Visible = True
        Me.cmdResultShape.Visible = True
        check_finishEnabled()
    End Sub

    Private Sub cmdResultShape_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdResultShape.Click
        ' An output can only be chosen after an input layer. Without one, the save dialog is not
        ' opened and txtResult stays unchanged.
        If Me.cmbLay.SelectedIndex < 0 Then
            MsgBox("Please select a point feature class in the previous step and try again.", MsgBoxStyle.OkOnly, "No point feature class selected")
            Exit Sub
        End If
        Dim caption As String = "Save layer output as ..."
        ' A declined selection clears txtResult, which makes check_finishEnabled turn Finish off.
        If (selectClassInterpoateZ(caption, m_resultShape, Me)) = True Then
            Me.txtResult.Text = m_resultShape.fullName
        Else
            Me.txtResult.Text = String.Empty
        End If
        Me.check_finishEnabled()
    End Sub

    Private Sub txtResult_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs)
        Dim KeyAscii As Char
        Dim ctrl As TextBox = CType(eventSender, TextBox)
        KeyAscii = eventArgs.KeyChar
        ' Setting Handled to True drops the character, and keypressValidation decides this for
        ' each key.
        eventArgs.Handled = InputCheck.keypressValidation(ctrl, KeyAscii, False)
    End Sub

    ''' <summary>
    ''' Finish is enabled only when an input layer is selected, a cmbLay1 entry is selected and the
    ''' output name is non-empty. The first missing input turns Finish off and returns.
    ''' </summary>
    Private Sub check_finishEnabled()
        Dim shapeName As String = String.Empty

        If Me.cmbLay.SelectedIndex < 0 Then
            Me.Wizard1.CurrentPage.FinishEnabled = False
            Exit Sub
        End If
        If Me.cmbLay1.SelectedIndex < 0 Then
            Me.Wizard1.CurrentPage.FinishEnabled = False
            Exit Sub
        End If

        If Me.txtResult.Text = String.Empty Then
            Me.Wizard1.CurrentPage.FinishEnabled = False
            Exit Sub
        Else
            Me.Wizard1.CurrentPage.FinishEnabled = True
        End If
    End Sub
End Class

End Namespace
