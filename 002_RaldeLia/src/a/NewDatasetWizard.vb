' Runs a new-dataset wizard dialog. It reads its starting spatial reference from the focus map of
' the running application and lets the user pick an output, a type, Z/M flags and a grid of
' fields. Control changes move through the wired handlers: choosing the output or type decides
' whether Next is enabled. Entering page two fills the field-type list. Clicking grid cells pops
' up lists whose picks go back into the grid. Finish closes with OK and leaves the chosen values
' in the form's controls and fields for the caller.
Imports System.Runtime.InteropServices.Marshal
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.esriSystem

Namespace a
Friend Class NewDatasetWizard
    Dim pFLib As RaldeLia.OutputDataset
    Dim pFWORK As etgw_100_92.WGTEGeneralFR
    Dim mSpatial As ESRI.ArcGIS.Geometry.ISpatialReference
    Dim mNumReg As Integer
    Dim mJumpNextPage As Integer
    Dim mAuxpath As String
    ''' <summary>
    ''' Stays True unless Finish is clicked, so Cancel, or any other way of closing, leaves it True.
    ''' </summary>
    Dim Cancel As Boolean = True

    Public Sub New()
        MyBase.New()
        Application.DoEvents()
        InitializeComponent()
        ' The list order matters: index 0 must stay "Feature", because cmbType_Index enables Z and
        ' M only for index 0.
        Dim iFeature As Integer = cmbType.Items.Add("Feature")
        cmbType.Items.Add("Raster Catalog")
        Dim iRaster As Integer = cmbType.Items.Add("Raster déjà  existant")

        Dim pApp As ESRI.ArcGIS.Framework.IApplication = RaldeLia.m_application
        Dim pDoc As IMxDocument
        Dim pMap As IMap
        pDoc = pApp.Document
        pMap = pDoc.FocusMap
        ' When the map has no spatial reference, mSpatial stays Nothing and the label keeps its
        ' designer text until a .prj file is chosen.
        Dim pSpatialReference As ISpatialReference = pMap.SpatialReference
        If pSpatialReference IsNot Nothing Then
            mSpatial = pSpatialReference
            labSRef.Text = mSpatial.Name
        End If
        pFWORK = New etgw_100_92.WGTEGeneralFRClass
        pFlexGrid.RowCount = 50
        WizardPage1.HelpText = "Sélectionner le nom et le type du résultat"
        WizardPage2.HelpText = WizardPage1.HelpText
        ' The document and map are not used after this point, so their COM references are released
        ' once the spatial reference is taken.
        RaldeLia.ComObjects.Release(pDoc)
        RaldeLia.ComObjects.Release(pMap)

        AddHandler Me.KeyDown, AddressOf Form_KeyDown
        AddHandler Wizard1.FinishClick, AddressOf Wizard1_Finish
        AddHandler Wizard1.OnMoveNext, AddressOf Wizard1_OnMoveNext
        AddHandler Wizard1.CancelClick, AddressOf Wizard1_CancelClick
        AddHandler Wizard1.HelpClick, AddressOf HdlHelp
        AddHandler cmdResultShape.Click, AddressOf cmdResultShape_Click
        AddHandler cmbType.SelectedIndexChanged, AddressOf cmbType_Index
        AddHandler pFlexGrid.CellClick, AddressOf pFlexGrid_Click
        AddHandler pFlexGrid.EditingControlShowing, AddressOf pFlexGrid_EnterCell
        AddHandler lstOptions.Click, AddressOf lstOptions_Click
        AddHandler lstFields.Click, AddressOf lstFields_Click
        AddHandler cmdSRef.Click, AddressOf cmdSRef_Click
        AddHandler chkAtt.CheckedChanged, AddressOf chkAtt_CheckedChanged
    End Sub

    Private Sub Form_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
        ' F1 and the wizard's Help button both end in HdlHelp.
        If e.KeyCode = Keys.F1 Then HdlHelp()
    End Sub

    Private Sub HdlHelp()
        ShowHelpTopic(Me.Handle.ToInt32, "")
    End Sub

    Private Sub Wizard1_CancelClick()
        Me.Close()
    End Sub

    ''' <summary>The choices are made: the dialog ends with OK, its controls holding them for the caller.</summary>
    Private Sub Wizard1_Finish()
        Cancel = False
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>The fields page offers the field types for the grid's type column.</summary>
    Private Sub Wizard1_OnMoveNext(ByVal page As NorlaTro.WizardPage)
        ' The Count check fills the list only once, so coming back to page two adds no duplicates.
        If page IsNot WizardPage2 OrElse lstOptions.Items.Count > 0 Then Exit Sub
        For Each name As String In [Enum].GetNames(GetType(esriFieldType))
            ' The enum prefix is stripped, so esriFieldTypeDouble is listed as "Double".
            lstOptions.Items.Add(name.Replace("esriFieldType", ""))
        Next
    End Sub

    Private Sub cmdResultShape_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim record As RaldeLia.OutputDataset = Nothing
        If RaldeLia.OutputDataset.Choose("", record, Me) Then txtResult.Text = record.fullName
        ' This runs whether or not a dataset was chosen, so Next's state always follows the
        ' current txtResult.
        cmbType_Index(sender, e)
    End Sub

    ''' <summary>Next needs a type and an output; only a feature output has Z and M.</summary>
    Private Sub cmbType_Index(ByVal sender As Object, ByVal e As EventArgs)
        chkZ.Enabled = cmbType.SelectedIndex = 0
        chkM.Enabled = chkZ.Enabled
        ' For example, with "Raster Catalog" (index 1) and a non-empty result, Next is enabled but
        ' Z and M are not. With no type selected (index -1), Next stays disabled.
        WizardPage1.NextEnabled = cmbType.SelectedIndex >= 0 AndAlso txtResult.Text <> ""
    End Sub

    ''' <summary>A cell of the type column takes a field type, one of the paired column a field.</summary>
    Private Sub pFlexGrid_Click(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs)
        ' Clicks in any other column show no list. The picked entry is written back through
        ' lstOptions_Click or lstFields_Click.
        If e.ColumnIndex = Column2.Index Then RaldeLia.DialogLists.ShowAtCell(lstOptions, pFlexGrid, e.RowIndex, e.ColumnIndex)
        If e.ColumnIndex = PairedField.Index Then RaldeLia.DialogLists.ShowAtCell(lstFields, pFlexGrid, e.RowIndex, e.ColumnIndex)
    End Sub

    Private Sub pFlexGrid_EnterCell(ByVal sender As Object, ByVal e As DataGridViewEditingControlShowingEventArgs)
        ' Once a cell starts editing, neither pop-up list remains visible.
        lstOptions.Visible = False
        lstFields.Visible = False
    End Sub

    Private Sub lstOptions_Click(ByVal sender As Object, ByVal e As EventArgs)
        RaldeLia.DialogLists.PickForCell(lstOptions)
    End Sub

    Private Sub lstFields_Click(ByVal sender As Object, ByVal e As EventArgs)
        RaldeLia.DialogLists.PickForCell(lstFields)
    End Sub

    ''' <summary>The output's spatial reference, read from a .prj file.</summary>
    Private Sub cmdSRef_Click(ByVal sender As Object, ByVal e As EventArgs)
        Using dlg As New OpenFileDialog With {.Filter = "Projection (*.prj)|*.prj"}
            ' On cancel, mSpatial and the label keep their previous values.
            If dlg.ShowDialog(Me) <> DialogResult.OK Then Exit Sub
            ' The whole file is read as one WKT string.
            mSpatial = SpatialReference.FromWkt(IO.File.ReadAllText(dlg.FileName))
        End Using
        labSRef.Text = mSpatial.Name
    End Sub

    ''' <summary>The fields grid applies only to an output with attributes.</summary>
    Private Sub chkAtt_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs)
        pFlexGrid.Enabled = chkAtt.Checked
    End Sub

End Class

End Namespace
