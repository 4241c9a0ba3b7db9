''' <summary>
''' The wizard: its pages on the left, the help panel (title and the current page's help text) on
''' the right, the navigation buttons at the bottom. Only the current page is visible; its
''' Next/Back/Finish flags drive the buttons.
''' </summary>
<System.ComponentModel.Designer(GetType(WizardDesigner))>
Public Class Wizard
    Inherits UserControl

    ' pages start below this line, left of the help panel and above the navigation panel
    Private Const PageTop As Integer = 50

    Public pnlHelp As New Panel
    Public labTitle As New Label
    Public labDescription As New Label
    Public pnlNav As New Panel
    Friend WithEvents btnHelp As New Button
    Friend WithEvents btnBack As New Button
    Friend WithEvents btnNext As New Button
    Friend WithEvents btnFinish As New Button
    Friend WithEvents btnCancel As New Button

    Private m_Pages As WizardPageCollection
    Private m_CurrentPage As WizardPage = Nothing
    Private m_iStart As Integer = 0

    Public Event NextClick()
    Public Event BackClick()
    Public Event FinishClick()
    Public Event CancelClick()
    Public Event HelpClick()
    ''' <summary>Raised after a move, with the page moved to (now the current page).</summary>
    Public Event OnMoveNext(ByVal page As WizardPage)
    Public Event OnMoveBack(ByVal page As WizardPage)

    Public Sub New()
        MyBase.New()
        m_Pages = New WizardPageCollection(Me)
        Me.Size = New Size(460, 290)

        labTitle.Font = New Font(Me.Font, FontStyle.Bold)
        labTitle.SetBounds(8, 8, 159, 34)
        labDescription.SetBounds(8, 46, 159, 196)
        pnlHelp.SetBounds(285, 0, 175, 250)
        pnlHelp.Controls.Add(labTitle)
        pnlHelp.Controls.Add(labDescription)

        pnlNav.Height = 40
        pnlNav.Dock = DockStyle.Bottom
        Dim x As Integer = 137
        For Each btn As Button In New Button() {btnBack, btnNext, btnFinish, btnCancel}
            btn.SetBounds(x, 9, 75, 23)
            btn.Anchor = AnchorStyles.Top Or AnchorStyles.Right
            x += 80
        Next
        btnHelp.SetBounds(8, 9, 75, 23)
        btnBack.Text = "< Back"
        btnNext.Text = "Next >"
        btnFinish.Text = "Finish"
        btnCancel.Text = "Cancel"
        btnHelp.Text = "Help"
        pnlNav.Controls.AddRange(New Control() {btnHelp, btnBack, btnNext, btnFinish, btnCancel})

        Me.Controls.Add(pnlHelp)
        Me.Controls.Add(pnlNav)
        ShowPageState()
    End Sub

#Region "Properties"
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Content)>
    Public ReadOnly Property Pages() As WizardPageCollection
        Get
            Return m_Pages
        End Get
    End Property
    Public ReadOnly Property CurrentPage() As WizardPage
        Get
            Return m_CurrentPage
        End Get
    End Property
    ''' <summary>The page the designer works on: the one on display.</summary>
    Public ReadOnly Property SelectedPage() As WizardPage
        Get
            Return m_CurrentPage
        End Get
    End Property
    ''' <summary>Index in Pages of the page shown first; setting it shows that page.</summary>
    Public Property StartItemIndex() As Integer
        Get
            Return m_iStart
        End Get
        Set(ByVal Value As Integer)
            m_iStart = Value
            If Value >= 0 AndAlso Value < m_Pages.Count Then ShowPage(m_Pages(Value))
        End Set
    End Property
    Public Property HelpTitle() As String
        Get
            Return labTitle.Text
        End Get
        Set(ByVal Value As String)
            labTitle.Text = Value
        End Set
    End Property
    ''' <summary>The current page's help text.</summary>
    Public ReadOnly Property HelpText() As String
        Get
            Return m_CurrentPage.HelpText
        End Get
    End Property
    ''' <summary>The current page's Next flag.</summary>
    Public Property NextEnabled() As Boolean
        Get
            Return m_CurrentPage.NextEnabled
        End Get
        Set(ByVal Value As Boolean)
            m_CurrentPage.NextEnabled = Value
        End Set
    End Property
#End Region

    Public Sub SetHelpTitle(ByVal text As String)
        labTitle.Text = text
    End Sub
    Public Sub SetHelpForeColor(ByVal color As Color)
        labTitle.ForeColor = color
    End Sub

    ''' <summary>
    ''' Puts every page into the page area of this control (adding the ones not yet among its
    ''' controls) and shows only the current one.
    ''' </summary>
    Public Sub ArrangePages()
        For Each p As WizardPage In m_Pages
            If p.Parent IsNot Me Then Me.Controls.Add(p)
            p.SetBounds(0, PageTop, pnlHelp.Left, Me.ClientSize.Height - pnlNav.Height - PageTop)
            p.Visible = p Is m_CurrentPage
        Next
    End Sub
    Public Sub ShowFirstPage()
        ShowPage(m_Pages(0))
    End Sub

    ' called by the pages collection
    Friend Sub PageAdded(ByVal page As WizardPage)
        ' a page that its form did not place goes into the page area
        If page.Parent IsNot Me Then
            Me.Controls.Add(page)
            page.SetBounds(0, PageTop, pnlHelp.Left, Me.ClientSize.Height - pnlNav.Height - PageTop)
        End If
        AddHandler page.ItemChanged, AddressOf ShowPageState
        AddHandler page.NextButtonStateChange, AddressOf ShowPageState
        AddHandler page.BackButtonStateChange, AddressOf ShowPageState
        AddHandler page.FinishButtonStateChange, AddressOf ShowPageState
        If m_CurrentPage Is Nothing Then
            ShowPage(page)
        Else
            page.Visible = False
        End If
    End Sub
    Friend Sub PageRemoved(ByVal page As WizardPage)
        If page Is m_CurrentPage Then
            m_CurrentPage = Nothing
            ShowPageState()
        End If
    End Sub

    Private Sub ShowPage(ByVal page As WizardPage)
        m_CurrentPage = page
        For Each p As WizardPage In m_Pages
            p.Visible = p Is page
        Next
        ShowPageState()
    End Sub
    ' the buttons and the description follow the current page (whichever page raised a change);
    ' with no page only Help and Cancel work
    Private Sub ShowPageState()
        Dim p As WizardPage = m_CurrentPage
        btnBack.Enabled = p IsNot Nothing AndAlso p.BackEnabled
        btnNext.Enabled = p IsNot Nothing AndAlso p.NextEnabled
        btnFinish.Enabled = p IsNot Nothing AndAlso p.FinishEnabled
        labDescription.Text = If(p Is Nothing, "", p.HelpText)
    End Sub

    ' the help panel keeps to the right edge, and the navigation buttons but Help line up from the
    ' right edge of the navigation panel, whatever width the wizard or the panel is given
    Protected Overrides Sub OnLayout(ByVal e As LayoutEventArgs)
        pnlHelp.Left = Me.ClientSize.Width - pnlHelp.Width
        Dim x As Integer = Me.ClientSize.Width
        For Each btn As Button In New Button() {btnCancel, btnFinish, btnNext, btnBack}
            x -= btn.Width + btnHelp.Left
            btn.Left = x
        Next
        MyBase.OnLayout(e)
    End Sub

    ' the size limits scale with the wizard's size, so that a form scaled to its font scales the
    ' wizard with the rest
    Protected Overrides Sub ScaleControl(ByVal factor As SizeF, ByVal specified As BoundsSpecified)
        Dim fx As Single = If((specified And BoundsSpecified.Width) <> 0, factor.Width, 1.0F)
        Dim fy As Single = If((specified And BoundsSpecified.Height) <> 0, factor.Height, 1.0F)
        Dim min As Size = Me.MinimumSize, max As Size = Me.MaximumSize
        Me.MinimumSize = Size.Empty
        Me.MaximumSize = Size.Empty
        MyBase.ScaleControl(factor, specified)
        Me.MaximumSize = New Size(CInt(max.Width * fx), CInt(max.Height * fy))
        Me.MinimumSize = New Size(CInt(min.Width * fx), CInt(min.Height * fy))
    End Sub

    Private Sub btnNext_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnNext.Click
        RaiseEvent NextClick()
        Dim i As Integer = m_Pages.IndexOf(m_CurrentPage)
        If i >= m_Pages.Count - 1 Then Exit Sub
        ShowPage(m_Pages(i + 1))
        RaiseEvent OnMoveNext(m_CurrentPage)
    End Sub
    Private Sub btnBack_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnBack.Click
        RaiseEvent BackClick()
        Dim i As Integer = m_Pages.IndexOf(m_CurrentPage)
        If i <= 0 Then Exit Sub
        ShowPage(m_Pages(i - 1))
        RaiseEvent OnMoveBack(m_CurrentPage)
    End Sub
    Private Sub btnFinish_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnFinish.Click
        RaiseEvent FinishClick()
    End Sub
    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
        RaiseEvent CancelClick()
    End Sub
    Private Sub btnHelp_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnHelp.Click
        RaiseEvent HelpClick()
    End Sub

End Class 'Wizard
