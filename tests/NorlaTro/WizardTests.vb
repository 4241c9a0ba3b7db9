Imports System.ComponentModel.Design
Imports System.Drawing
Imports System.Reflection
Imports NorlaTro

Namespace NorlaTroTests
''' <summary>
''' Tests the Wizard control and its WizardDesigner: moving between pages and the events raised,
''' Back/Next/Finish following the flags of the current page, StartItemIndex, layout after widening
''' and scaling, and the designer's verbs and hit test. ShowWizard builds each form in the order a
''' designer-generated InitializeComponent uses: pages added as child controls, then to Pages, sizes
''' set, and the wizard placed on a form that is then shown. Page flags are set after the form is
''' shown, so the tests also check that the buttons follow changes made on the page already current.
''' </summary>
Public Class WizardTests

    ' Lays out a form the way the wizards' InitializeComponent does, then shows it.
    Private Shared Function ShowWizard(ByVal wiz As Wizard, ByVal ParamArray pages() As WizardPage) As Form
        Dim frm As New Form
        For Each p As WizardPage In pages
            ' Pages become child controls before they are added to Pages, as in the wizards'
            ' designer code.
            wiz.Controls.Add(p)
        Next
        wiz.HelpTitle = "Wizard Page"
        For Each p As WizardPage In pages
            wiz.Pages.Add(p)
        Next
        wiz.Size = New Size(460, 290)
        ' Index 0 makes the first page current.
        wiz.StartItemIndex = 0
        For Each p As WizardPage In pages
            ' These are the same bounds, (0, 50) at 285 by 200, that Pages.Add gives a page not
            ' placed by its form (checked at the end of the scaling test).
            p.Location = New Point(0, 50)
            p.Size = New Size(285, 200)
        Next
        frm.Controls.Add(wiz)
        ' Showing the form creates the handles, so Visible and the layout reflect what is on
        ' screen.
        frm.Show()
        Return frm
    End Function

    <Fact>
    Public Sub Wizard_MovesThroughPagesAndRaisesItsEvents()
        Dim wiz As New Wizard, p1 As New WizardPage, p2 As New WizardPage
        Dim moved As New List(Of WizardPage), clicks As New List(Of String)
        ' OnMoveNext receives the page moved to, so after one Next the list holds only p2.
        AddHandler wiz.OnMoveNext, Sub(pg As WizardPage) moved.Add(pg)
        AddHandler wiz.NextClick, Sub() clicks.Add("next")
        AddHandler wiz.FinishClick, Sub() clicks.Add("finish")
        AddHandler wiz.CancelClick, Sub() clicks.Add("cancel")
        AddHandler wiz.HelpClick, Sub() clicks.Add("help")
        Using frm As Form = ShowWizard(wiz, p1, p2)
            p1.HelpText = "first"
            p2.HelpText = "second"
            ' as the wizard forms' constructors do
            wiz.CurrentPage.NextEnabled = True
            Assert.Same(p1, wiz.CurrentPage)
            Assert.True(wiz.btnNext.Enabled)
            Assert.False(wiz.btnFinish.Enabled)
            ' labDescription shows the HelpText of the current page.
            Assert.Equal("first", wiz.labDescription.Text)

            wiz.btnNext.PerformClick()
            Assert.Same(p2, wiz.CurrentPage)
            Assert.Equal(New WizardPage() {p2}, moved)
            Assert.True(p2.Visible)
            Assert.False(p1.Visible)
            Assert.Equal("second", wiz.labDescription.Text)

            wiz.CurrentPage.FinishEnabled = True
            ' Each button raises its own event, and the list records them in the order they were
            ' pressed.
            wiz.btnFinish.PerformClick()
            wiz.btnCancel.PerformClick()
            wiz.btnHelp.PerformClick()
            Assert.Equal(New String() {"next", "finish", "cancel", "help"}, clicks)
        End Using
    End Sub

    <Fact>
    Public Sub NextOnLastPageAndBackOnFirstPageDoNotMove()
        Dim wiz As New Wizard, p1 As New WizardPage, p2 As New WizardPage
        Dim moves As Integer = 0
        AddHandler wiz.OnMoveNext, Sub(pg As WizardPage) moves += 1
        AddHandler wiz.OnMoveBack, Sub(pg As WizardPage) moves += 1
        Using frm As Form = ShowWizard(wiz, p1, p2)
            For Each p As WizardPage In New WizardPage() {p1, p2}
                p.NextEnabled = True
                p.BackEnabled = True
            Next
            ' Back on the first page and a second Next on the last page do not move, so of three
            ' presses only one counts, and moves ends at 1.
            wiz.btnBack.PerformClick()
            Assert.Same(p1, wiz.CurrentPage)
            wiz.btnNext.PerformClick()
            wiz.btnNext.PerformClick()
            Assert.Same(p2, wiz.CurrentPage)
            Assert.Equal(1, moves)
        End Using
    End Sub

    <Fact>
    Public Sub ButtonsFollowOnlyTheCurrentPage()
        Dim wiz As New Wizard, p1 As New WizardPage, p2 As New WizardPage
        Dim backTo As WizardPage = Nothing
        AddHandler wiz.OnMoveBack, Sub(pg As WizardPage) backTo = pg
        Using frm As Form = ShowWizard(wiz, p1, p2)
            p1.NextEnabled = True
            p2.BackEnabled = True
            p2.FinishEnabled = True
            ' p2's flags leave the buttons alone while p1 is shown
            Assert.Equal({False, True, False}, {wiz.btnBack.Enabled, wiz.btnNext.Enabled, wiz.btnFinish.Enabled})
            wiz.btnNext.PerformClick()
            ' On p2, the buttons take p2's flags: Back on, Next off and Finish on.
            Assert.Equal({True, False, True}, {wiz.btnBack.Enabled, wiz.btnNext.Enabled, wiz.btnFinish.Enabled})
            wiz.btnBack.PerformClick()
            ' OnMoveBack receives the page moved back to, p1.
            Assert.Same(p1, backTo)
            Assert.Equal({False, True, False}, {wiz.btnBack.Enabled, wiz.btnNext.Enabled, wiz.btnFinish.Enabled})
        End Using
    End Sub

    <Fact>
    Public Sub StartItemIndexChoosesTheFirstPageShown()
        Dim wiz As New Wizard, p1 As New WizardPage, p2 As New WizardPage
        p2.HelpText = "second"
        Using frm As Form = ShowWizard(wiz, p1, p2)
            ' Setting StartItemIndex after the form is shown switches the current page at once and
            ' hides p1.
            wiz.StartItemIndex = 1
            Assert.Same(p2, wiz.CurrentPage)
            Assert.False(p1.Visible)
            Assert.Equal("second", wiz.labDescription.Text)
        End Using
    End Sub

    ' a wizard widened at load (as ExportToGoogleWizard does) keeps its help panel at the right edge
    <Fact>
    Public Sub HelpPanelStaysAtTheRightEdge()
        Dim wiz As New Wizard
        Using frm As Form = ShowWizard(wiz, New WizardPage)
            wiz.Width = 680
            wiz.pnlHelp.Width = 380
            ' With the wizard 680 wide and the panel 380 wide, the panel's Right is 680, so its
            ' Left is 300.
            Assert.Equal(680, wiz.pnlHelp.Right)
        End Using
    End Sub

    ' A form scaled to its font (as on Mono) scales the wizard, whose size limits its form fixes, and
    ' the five buttons and the help panel stay inside it, clear of the page; a page that its form
    ' adds only to Pages goes into the page area.
    <Fact>
    Public Sub ScaledWizardKeepsItsButtonsAndHelpPanelInside()
        ' The form fixes both size limits at 460 by 290. Scaling by 1.25 and 1.1 gives 575 (460 ×
        ' 1.25) by 319 (290 × 1.1).
        Dim wiz As New Wizard With {.MinimumSize = New Size(460, 290), .MaximumSize = New Size(460, 290)}
        Dim page As New WizardPage
        Using frm As Form = ShowWizard(wiz, page)
            frm.Scale(New SizeF(1.25F, 1.1F))
            Assert.Equal(New Size(575, 319), wiz.Size)
            For Each b As Button In {wiz.btnHelp, wiz.btnBack, wiz.btnNext, wiz.btnFinish, wiz.btnCancel}
                ' The failure message gives the button's text and bounds.
                Assert.True(wiz.pnlNav.ClientRectangle.Contains(b.Bounds), b.Text & " " & b.Bounds.ToString())
            Next
            ' The help button lies wholly to the left of Back, with no overlap.
            Assert.True(wiz.btnHelp.Right < wiz.btnBack.Left)
            ' The help panel starts at or right of the page's right edge and reaches the wizard's
            ' client width.
            Assert.True(wiz.pnlHelp.Left >= page.Right AndAlso wiz.pnlHelp.Right = wiz.ClientSize.Width)
        End Using
        ' This wizard is never shown, and its page is only added to Pages. Pages.Add alone parents
        ' the page and gives it the default bounds.
        Dim unplaced As New Wizard With {.Size = New Size(460, 290)}
        Dim p As New WizardPage
        unplaced.Pages.Add(p)
        Assert.Same(unplaced, p.Parent)
        Assert.Equal(New Rectangle(0, 50, 285, 200), p.Bounds)
    End Sub

    ' WizardDesigner on the framework's own designer host: its verbs and its hit test
    <Fact>
    Public Sub Designer_AddsAndRemovesPagesAndLetsOnlyButtonsTakeClicks()
        ' A DesignSurface with a Form root supplies the designer host. CreateComponent makes the
        ' Wizard together with its WizardDesigner.
        Using surface As New DesignSurface(GetType(Form))
            Dim host As IDesignerHost = CType(surface.GetService(GetType(IDesignerHost)), IDesignerHost)
            Dim wiz As Wizard = CType(host.CreateComponent(GetType(Wizard)), Wizard)
            Dim designer As WizardDesigner = CType(host.GetDesigner(wiz), WizardDesigner)
            Assert.Equal({"Add Page", "Remove Page"}, designer.Verbs.Cast(Of DesignerVerb).Select(Function(v) v.Text))
            ' With no pages, Remove Page is disabled.
            Assert.False(designer.Verbs(1).Enabled)

            ' Add Page creates a page, parents it, makes it current and gives it the default
            ' bounds.
            designer.Verbs(0).Invoke()
            Dim page As WizardPage = wiz.Pages(0)
            Assert.Same(wiz, page.Parent)
            Assert.Same(page, wiz.CurrentPage)
            Assert.Equal(New Rectangle(0, 50, 285, 200), page.Bounds)
            Assert.True(designer.Verbs(1).Enabled)

            ' GetHitTest is protected, so it is reached through reflection. It takes screen
            ' points, hence PointToScreen. True means the designer passes the click on to the
            ' control: a point 5 px inside Next gives True, a point on the page gives False.
            Dim hitTest As MethodInfo = GetType(WizardDesigner).GetMethod("GetHitTest", BindingFlags.Instance Or BindingFlags.NonPublic)
            Dim onNext As Point = wiz.pnlNav.PointToScreen(New Point(wiz.btnNext.Left + 5, wiz.btnNext.Top + 5))
            Dim onPage As Point = page.PointToScreen(New Point(5, 5))
            Assert.True(CBool(hitTest.Invoke(designer, New Object() {onNext})))
            Assert.False(CBool(hitTest.Invoke(designer, New Object() {onPage})))

            ' Removing the only page leaves Pages empty and CurrentPage Nothing.
            designer.Verbs(1).Invoke()
            Assert.Equal(0, wiz.Pages.Count)
            Assert.Null(wiz.CurrentPage)
        End Using
    End Sub

End Class
End Namespace
