' A wizard window that restores its last layout from My.Settings when built and saves that layout
' again whenever it loses focus. The constructor first builds the controls and bands, then applies
' the saved help-panel state. Next it asks the etgw_100_92 component whether a licence is present,
' reselects the saved band and category, and opens the help browser. OnDeactivate writes back the
' same settings the constructor reads, so the two must stay in step.
Namespace GeoWizards
Partial Friend Class UI_Wizard

    Private m_GeneralFR As etgw_100_92.WGTEGeneralFR
    Private m_IsLicensed As Boolean
    ''' <summary>
    ''' A value of -1 means no grid row is current. The constructor sets it back to -1 after filling
    ''' the grid.
    ''' </summary>
    Private m_CurrentRow As Integer = -1
    Private m_HelpFolder As String = My.Application.Info.DirectoryPath & ""
    Private m_Wizards As New Dictionary(Of String, String)
    Private m_HelpDisplay As Boolean
    ''' <summary>
    ''' This default of 1 stays in place unless a positive saved index replaces it.
    ''' </summary>
    Private m_ActiveIndex As Integer = 1
    Private m_ActiveCategory As String = ""
    Private m_ImageNormal As System.Drawing.Image = My.Resources.btn15
    Private m_ImageHover As System.Drawing.Image = My.Resources.btn25
    Private m_ImageGrey As System.Drawing.Image = My.Resources.btnGrey
    Private m_ToolTip As New ToolTip()
    Private m_DefaultWidth As Integer = 100
    Private m_DefaultHeight As Integer = 100

    Public Sub New()
        ' InitializeComponent has to run before InitializeBands and before anything touches a
        ' control.
        Application.DoEvents()
        InitializeComponent()
        InitializeBands()

        m_HelpDisplay = My.Settings.helpDisplay
        If m_HelpDisplay Then
            btnExpand.Image = My.Resources.arrows_close
            m_ToolTip.SetToolTip(btnExpand, "")
        Else
            btnExpand.Image = My.Resources.arrows_open
            m_ToolTip.SetToolTip(btnExpand, "")
        End If
        m_ToolTip.SetToolTip(btnAbout, "")
        m_ToolTip.SetToolTip(btnSettings, "")
        m_ToolTip.SetToolTip(btnLog, "")

        If Globals.IsRegistered Then
            btnRequest.Text = ""
            btnRegister.Text = ""
            m_ToolTip.SetToolTip(btnRequest, "")
            m_ToolTip.SetToolTip(btnRegister, "")
        Else
            btnRequest.Text = ""
            btnRegister.Text = ""
            m_ToolTip.SetToolTip(btnRequest, "")
            m_ToolTip.SetToolTip(btnRegister, "")
        End If

        m_GeneralFR = New etgw_100_92.WGTEGeneralFRClass()
        Dim licenseInfo As String = String.Empty
        Dim errorMessage As String = String.Empty
        ' The result is kept in m_IsLicensed, and both strings are passed to the call.
        m_IsLicensed = m_GeneralFR.IsLicensed(licenseInfo, errorMessage)

        ' A saved index of zero or less skips all band and category restoring, so the default
        ' index stays.
        If My.Settings.activeIndex > 0 Then
            m_ActiveIndex = My.Settings.activeIndex
            If My.Settings.activeCategory <> String.Empty Then
                m_ActiveCategory = My.Settings.activeCategory
            End If
            SetActiveBand(m_ActiveIndex)
            m_CurrentRow = -1
            ' The band is set first and then the category is shown. After that the grid selection
            ' is cleared so that no wizard row starts out selected.
            ShowCategory(m_ActiveCategory)
            dgvWizards.Dock = DockStyle.Fill
            dgvWizards.BringToFront()
            dgvWizards.Refresh()
            If dgvWizards.SelectedRows.Count > 0 Then
                dgvWizards.SelectedRows(0).Selected = False
            End If
            dgvWizards.Refresh()
            m_CurrentRow = -1
        End If

        Dim helpUrl As String = "" & m_HelpFolder & ""
        helpBrowser.Navigate(helpUrl)

        Me.Left = My.Settings.wizLeft
        Me.Top = My.Settings.wizTop
        Me.Height = My.Settings.wizHeight
        If m_HelpDisplay Then
            Me.Width = My.Settings.wizWidth
        Else
            ' When help is collapsed, the saved width is ignored. Equal minimum and maximum widths
            ' lock the form at 215 wide, while its height can still range from 450 to 1500.
            Me.MaximumSize = New Size(215, 1500)
            Me.MinimumSize = New Size(215, 450)
            Me.Width = 215
            btnExpand.Image = My.Resources.arrows_open
            m_ToolTip.SetToolTip(btnExpand, Nothing)
            m_ToolTip.SetToolTip(btnExpand, "")
        End If
    End Sub

    Protected Overrides Sub OnDeactivate(ByVal e As System.EventArgs)
        MyBase.OnDeactivate(e)
        ' This runs each time the form loses activation. In the collapsed state the width saved
        ' here is 215.
        My.Settings.wizLeft = Me.Left
        My.Settings.wizTop = Me.Top
        My.Settings.wizWidth = Me.Width
        My.Settings.wizHeight = Me.Height
        My.Settings.activeIndex = m_ActiveIndex
        My.Settings.activeCategory = m_ActiveCategory
        My.Settings.helpDisplay = m_HelpDisplay
        My.Settings.Save()
    End Sub

End Class
End Namespace
