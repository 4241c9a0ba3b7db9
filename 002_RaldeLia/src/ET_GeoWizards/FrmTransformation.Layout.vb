' What the first commit's FrmTransformation lacks: its layout (InitializeComponent: three wizard pages,
' the coordinate systems and the input and output shapefiles; the kind of transformation and its
' parameters; the run), the state it keeps (the Helmert parameters' handle, whether the input's and
' output's coordinate systems are known) and the coordinate systems it lists (those of the focus map's
' layers) and the input shapefile it browses for.
Namespace ET_GeoWizards
Partial Public Class FrmTransformation
    ' The Helmert parameters that WGTEGeneralFR.GWTInitHelmertparams sets up for GWTTransformGRID.
    Private aGeorefHandle As Object
    Private mCoord_Sys_Env_Loaded As Boolean
    Private mOutput_Coord_Sys_Env_Loaded As Boolean

    ''' <summary>The coordinate systems of the focus map's layers (the map holds no projections file).</summary>
    Private Shared Function Load_Projections_File(ByVal section As String) As Collection
        Return Global.RaldeLia.MapLayers.CoordinateSystemNames()
    End Function

    ''' <summary>True when a layer of the focus map is in the coordinate system of this name.</summary>
    Private Shared Function Get_ProjParams(ByVal name As String) As Boolean
        Return Global.RaldeLia.MapLayers.CoordinateSystemNames().Contains(name)
    End Function

    ''' <summary>Asks for the input shapefile; its path, or Nothing when the user cancels.</summary>
    Private Function Browse_Projections() As Object
        Using dlg As New OpenFileDialog()
            dlg.Filter = "Shapefile (*.shp)|*.shp"
            If dlg.ShowDialog(Me) <> DialogResult.OK Then Return Nothing
            Return dlg.FileName
        End Using
    End Function

    Private Sub InitializeComponent()
        Me.Wizard1 = New NorlaTro.Wizard
        Me.WizardPage1 = New NorlaTro.WizardPage
        Me.WizardPage2 = New NorlaTro.WizardPage
        Me.WizardPage3 = New NorlaTro.WizardPage
        Me.labS0 = New Label
        Me.cmbLay = New ComboBox
        Me.labS1 = New Label
        Me.txtResult = New TextBox
        Me.cmdResultShape = New Button
        Me.Label2 = New Label
        Me.cmbLay1 = New ComboBox
        Me.labFrom = New Label
        Me.labTo = New Label
        Me.labX = New Label
        Me.labY = New Label
        Me.op1 = New RadioButton
        Me.op2 = New RadioButton
        Me.op3 = New RadioButton
        Me.Label1 = New Label
        Me.txtPar1 = New TextBox
        Me.txtPar2 = New TextBox
        Me.txtPar3 = New TextBox
        Me.txtPar4 = New TextBox
        Me.lblUnits = New Label
        Me.fraSelection = New GroupBox
        Me.chkSel = New CheckBox
        Me.Label3 = New Label
        Me.Wizard1.SuspendLayout()
        Me.SuspendLayout()

        For Each page As NorlaTro.WizardPage In New NorlaTro.WizardPage() {Me.WizardPage1, Me.WizardPage2, Me.WizardPage3}
            page.SetBounds(0, 50, 285, 200)
            Me.Wizard1.Controls.Add(page)
            Me.Wizard1.Pages.Add(page)
        Next

        Me.labS0.SetBounds(15, 8, 254, 17)
        Me.labS0.Text = "Coordinate system of the map's layers"
        Me.cmbLay.SetBounds(15, 26, 254, 22)
        Me.cmbLay.DropDownStyle = ComboBoxStyle.DropDownList
        Me.labS1.SetBounds(15, 56, 254, 17)
        Me.labS1.Text = "Input shapefile"
        Me.txtResult.SetBounds(15, 74, 223, 20)
        Me.txtResult.ReadOnly = True
        Me.cmdResultShape.SetBounds(244, 73, 25, 21)
        Me.cmdResultShape.Text = "..."
        Me.Label2.SetBounds(15, 104, 254, 17)
        Me.Label2.Text = "Output shapefile"
        Me.cmbLay1.SetBounds(15, 122, 254, 22)
        Me.labFrom.SetBounds(15, 152, 40, 17)
        Me.labX.SetBounds(60, 152, 209, 17)
        Me.labTo.SetBounds(15, 172, 40, 17)
        Me.labY.SetBounds(60, 172, 209, 17)
        Me.WizardPage1.Controls.AddRange(New Control() {Me.labS0, Me.cmbLay, Me.labS1, Me.txtResult, Me.cmdResultShape, Me.Label2, Me.cmbLay1, Me.labFrom, Me.labX, Me.labTo, Me.labY})
        Me.WizardPage1.NextEnabled = True
        Me.WizardPage1.HelpText = ""

        Me.op1.SetBounds(15, 8, 254, 20)
        Me.op1.Text = "Shift"
        Me.op2.SetBounds(15, 28, 254, 20)
        Me.op2.Text = "Shift (rotation and scale 0)"
        Me.op3.SetBounds(15, 48, 254, 20)
        Me.op3.Text = "Helmert: shift, rotation and scale"
        Me.op3.Checked = True
        Me.Label1.SetBounds(15, 76, 254, 30)
        Me.Label1.Text = "Shift X, shift Y, rotation (degrees), scale change (millionths)"
        Me.txtPar1.SetBounds(15, 110, 60, 20)
        Me.txtPar2.SetBounds(80, 110, 60, 20)
        Me.txtPar3.SetBounds(145, 110, 60, 20)
        Me.txtPar4.SetBounds(210, 110, 60, 20)
        For Each box As TextBox In New TextBox() {Me.txtPar1, Me.txtPar2, Me.txtPar3, Me.txtPar4}
            box.Text = "0"
        Next
        Me.lblUnits.SetBounds(15, 136, 254, 17)
        Me.lblUnits.Text = "Shifts in map units"
        Me.WizardPage2.Controls.AddRange(New Control() {Me.op1, Me.op2, Me.op3, Me.Label1, Me.txtPar1, Me.txtPar2, Me.txtPar3, Me.txtPar4, Me.lblUnits})
        Me.WizardPage2.BackEnabled = True
        Me.WizardPage2.NextEnabled = True
        Me.WizardPage2.HelpText = ""

        Me.chkSel.SetBounds(10, 20, 230, 20)
        Me.chkSel.Text = "Selected features only"
        Me.fraSelection.SetBounds(15, 8, 254, 50)
        Me.fraSelection.Text = "Selection"
        Me.fraSelection.Controls.Add(Me.chkSel)
        Me.Label3.SetBounds(15, 70, 254, 40)
        Me.Label3.Text = "Finish writes the output shapefile."
        Me.WizardPage3.Controls.AddRange(New Control() {Me.fraSelection, Me.Label3})
        Me.WizardPage3.BackEnabled = True
        Me.WizardPage3.FinishEnabled = True
        Me.WizardPage3.HelpText = ""

        Me.Wizard1.HelpTitle = "Transformation"
        Me.Wizard1.SetBounds(12, 12, 460, 290)
        Me.Wizard1.MinimumSize = New Size(460, 290)
        Me.Wizard1.MaximumSize = New Size(460, 290)
        Me.Wizard1.StartItemIndex = 0

        Me.ClientSize = New Size(484, 314)
        Me.Controls.Add(Me.Wizard1)
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Text = "Transformation"
        Me.Wizard1.ResumeLayout(False)
        Me.ResumeLayout(False)
    End Sub
End Class
End Namespace
