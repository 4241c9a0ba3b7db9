' Runs a wizard that transforms a grid from an input projection to an output projection, using up
' to four numeric parameters. The constructor fills cmbLay from the projections file. Selecting an
' item in cmbLay or cmbLay1 stores that projection's parameters in the shared
' mCoord_Sys_Env_Loaded or mOutput_Coord_Sys_Env_Loaded. The input system name comes from a browse
' dialog into txtResult. On Finish, the parameters are passed to m_GeneralFR through
' GWTInitHelmertparams, and GWTTransformGRID then runs on the same aGeorefHandle.
Imports System.Math
Imports Microsoft.Win32
Imports System.Runtime.InteropServices
Imports System.io
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.Catalog
Imports NorlaTro
Imports VelriVan.Velrivan
Imports System.Data.OleDb
Imports System.Data.OleDb.OleDbDataReader
Imports Connection
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Display
Imports etgw_100_92
Imports Shapefile

Namespace ET_GeoWizards
Partial Public Class FrmTransformation

    Private mLayer As LayerInfo
    Private mLayer1 As LayerInfo
    ''' <summary>
    ''' Created only at the end of the constructor, so it stays Nothing when the projection list
    ''' fails to load and the form closes early.
    ''' </summary>
    Private m_GeneralFR As etgw_100_92.WGTEGeneralFR

    ''' <summary>
    ''' Fills cmbLay from the projections file. If the file yields nothing or an empty list, a
    ''' message is shown and the form closes before m_GeneralFR is created.
    ''' </summary>
    Public Sub New()
        Dim aColl As Collection
        Dim lIdx As Integer
        Dim iDx As Integer


        System.Windows.Forms.Application.DoEvents()
        InitializeComponent()
        aColl = New Collection
        ' The empty Collection made just above is replaced by whatever the loader returns, which
        ' may be Nothing.
        aColl = Load_Projections_File(SEC_PROJECTIONS_SUBSEC)
        If aColl Is Nothing Then
            lIdx = MsgBox(StdMessage103, MsgBoxStyle.OkOnly, StdTitle069)
            Me.Close()
            Exit Sub
        End If
        If aColl.Count = 0 Then
            lIdx = MsgBox(StdMessage103, MsgBoxStyle.OkOnly, StdTitle069)
            Me.Close()
            Exit Sub
        End If
        ' Collection indexes start at 1, so the loop runs from 1 to Count inclusive.
        For iDx = 1 To aColl.Count
            lIdx = Me.cmbLay.Items.Add(aColl(iDx))
        Next

        m_GeneralFR = New etgw_100_92.WGTEGeneralFR
        WizardPage1.HelpText = "Translating and scaling using two points (6 parameters)"
        WizardPage2.HelpText = WizardPage1.HelpText

    End Sub

    Private Sub cmdCANC_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub
    Private Sub Wizard_Cancel() Handles Wizard1.CancelClick
        Me.Close()
    End Sub
    Private Sub Wizard1_FinishClick() Handles Wizard1.FinishClick
        Dim lResult As Integer
        Dim sResult As String
        Dim bErr As Boolean
        Dim aFields() As String
        Dim aFieldsx() As String
        Dim lQ As Integer
        Dim aTypes() As String
        Dim aLengths() As String
        Dim Idx As Integer
        Dim Counter As Integer
        Dim prgDialog As New VelriVan.Velrivan.FrmProgress

        prgDialog.Message = "Transforming Grid file"
        prgDialog.Show()
        System.Windows.Forms.Application.DoEvents()

        Idx = 0
        sResult = ""
        Dim prj1 As String
        Dim prj2 As String
        Dim dx As Double
        Dim dy As Double
        Dim sc1 As Double
        Dim sc2 As Double
        Dim rot1 As Double
        Dim rot2 As Double

        ' The array has six slots, but only the first four are filled here.
        Dim params(5) As System.String
        params(0) = Trim(txtPar1.Text)
        params(1) = Trim(txtPar2.Text)
        ' Unless op3 is checked, the third and fourth values are sent as "0" whatever the text
        ' boxes hold; Op1_Click disables those boxes in that case.
        If op3.Checked Then
            params(2) = Trim(txtPar3.Text)
            params(3) = Trim(txtPar4.Text)
        Else
            params(2) = "0"
            params(3) = "0"
        End If
        ' Both names are trimmed and lowercased. prj2 takes the whole combo text, not the part
        ' before "|" that the selection handler extracts.
        prj1 = LCase(Trim(Me.txtResult.Text))
        prj2 = LCase(Trim(Me.cmbLay1.Text))

        ' The parameters must be set on aGeorefHandle before GWTTransformGRID reads them, so this
        ' call comes first.
        Call m_GeneralFR.GWTInitHelmertparams(aGeorefHandle, params)

        Try
            Call m_GeneralFR.GWTTransformGRID(aGeorefHandle, prj1, prj2, 6)
        Catch e As System.Exception
            MsgBox(e.ToString)
            ' Exit Sub skips Me.Close, so the wizard stays open for another try.
            lResult = MsgBox(StdMessage130, MsgBoxStyle.Critical + MsgBoxStyle.OkCancel + MsgBoxStyle.DefaultButton2, StdTitle066)
            prgDialog.Close()
            Exit Sub
        End Try

        ' Lets pending window messages run before the progress dialog and the form close.
        System.Windows.Forms.Application.DoEvents()
        prgDialog.Close()

        Me.Close()

    End Sub
    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged

        Dim rsProj As String
        Dim rcmult As Double
        Dim min1 As Double
        Dim sec1 As Double
        Dim lQ As Integer
        Dim paramsI As System.String()
        If Me.cmbLay.SelectedIndex >= 0 Then
            ' Appending "|" makes sure a bar is always found. For "Alpha | note", lQ is 7 and Left
            ' gives "Alpha " before trimming. For "Alpha", lQ is 6 and the whole name is kept.
            lQ = InStr(Me.cmbLay.Text & "|", "|")
            rsProj = Trim(Strings.Left(Me.cmbLay.Text, lQ - 1))
            ' Kept in a shared variable rather than on the form, so other code can read the loaded
            ' input system.
            mCoord_Sys_Env_Loaded = Get_ProjParams(rsProj)
        End If

    End Sub

    Private Sub Wizard1_MoveNext(ByVal Page As NorlaTro.WizardPage) Handles Wizard1.OnMoveNext

        Select Case Page.Index

            ' Checks the output name first, then the input name. Each failure shows a message and
            ' ends the handler before the next check.
            Case 1
                If Me.cmbLay1.Text = "" Then
                    MsgBox("Projection name must be present!", MsgBoxStyle.Exclamation, StdTitle069)
                    Exit Sub
                End If
                If Me.txtResult.Text = "" Then
                    MsgBox("Input projection system name must be present!", MsgBoxStyle.Exclamation, StdTitle069)
                    Exit Sub
                End If

            Case 2

        End Select

    End Sub

    Private Sub cmdResultShape_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdResultShape.Click
        Dim lres As Object
        lres = Browse_Projections()
        ' A Nothing result leaves txtResult unchanged.
        If lres Is Nothing Then Exit Sub
        Me.txtResult.Text = lres

    End Sub

    Private Sub cmbLay1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLay1.SelectedIndexChanged

        Dim lIdx As Integer
        Dim sVal As String
        Dim rsProj As String
        Dim rcmult As Double
        Dim min1 As Double
        Dim sec1 As Double
        Dim lQ As Integer

        If Me.cmbLay1.SelectedIndex >= 0 Then
            ' The coordinate labels are cleared whenever a new output projection is chosen.
            Me.labX.Text = ""
            Me.labY.Text = ""
            ' Same parsing as in the cmbLay handler: only the text before the first "|" is used as
            ' the projection name.
            lQ = InStr(Me.cmbLay1.Text & "|", "|")
            rsProj = Trim(Strings.Left(Me.cmbLay1.Text, lQ - 1))
            mOutput_Coord_Sys_Env_Loaded = Get_ProjParams(rsProj)
        End If

    End Sub

    Private Sub txtPar3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtPar3.KeyPress, txtPar2.KeyPress, txtPar1.KeyPress, txtPar4.KeyPress
        ' Digits and the five listed character codes are let through. Any other key is marked
        ' Handled so it is not typed. Text that arrives another way is still checked in
        ' TextChanged.
        If Not (Char.IsDigit(e.KeyChar)) Then
            If System.Convert.ToInt32(e.KeyChar) = 8 _
            Or System.Convert.ToInt32(e.KeyChar) = 45 _
            Or System.Convert.ToInt32(e.KeyChar) = 43 _
            Or System.Convert.ToInt32(e.KeyChar) = 101 _
            Or System.Convert.ToInt32(e.KeyChar) = 46 Then
                Exit Sub
            End If

            e.Handled = True
        End If

    End Sub

    Private Sub txtPar3_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPar3.TextChanged, txtPar2.TextChanged, txtPar1.TextChanged, txtPar4.TextChanged
        ' -- All we have to do is validate the text in the textbox.

        If Not IsNumeric(txtPar1.Text) Or Not IsNumeric(txtPar2.Text) Or _
            Not IsNumeric(txtPar3.Text) Or Not IsNumeric(txtPar4.Text) Then
            Me.Wizard1.NextEnabled = False
        Else
            Me.Wizard1.NextEnabled = True
        End If
    End Sub
    Private Sub Op1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles op2.Click, op3.Click, op1.Click
        ' op1 and op2 use only the first two parameters, so the other two boxes are disabled.
        If op1.Checked Or op2.Checked Then

            Me.txtPar3.Enabled = False
            Me.txtPar4.Enabled = False

        ElseIf Me.op3.Checked Then

            Me.txtPar3.Enabled = True
            Me.txtPar4.Enabled = True

        End If
    End Sub

    Private Sub FrmTransformation_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        ' Enter is turned into a Tab keystroke, so focus moves to the next control.
        If e.KeyCode = Keys.Return Then
            SendKeys.SendWait("{Tab}")
        End If
    End Sub
End Class
End Namespace
