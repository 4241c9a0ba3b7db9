Imports System
Imports System.Collections
Imports System.Windows.Forms
Imports System.Windows.Forms.Design
Imports System.ComponentModel
Imports System.ComponentModel.Design

''' <summary>
''' Designer for the Wizard control. It adds the Add Page and Remove Page verbs and lets clicks
''' reach the navigation buttons. It also repaints the wizard when a page's selection changes.
''' </summary>
Public Class WizardDesigner
    Inherits System.Windows.Forms.Design.ControlDesigner
    ' this is the object that we are designing
    Private wiz As Wizard = Nothing


    ' We need to override the constructor, because it
    ' must be set as public or it cannot be created 
    ' by the framework.
    Public Sub New()
        ' Initialize adds the two verbs to this collection, so it must exist first. The field
        ' initializer runs before this line, so this assignment is the one that stands.
        m_verbs = New DesignerVerbCollection
    End Sub 'New
    Public Overrides Sub Initialize(ByVal component As IComponent)
        ' This method is called after the control 
        ' has been constructed and sited, 
        ' but before it has been loaded.
        ' The Component will be your control.
        ' Create two design verbs ("Add page" and "Remove page"). 
        ' Put them into a local collection
        ' These show up in the context menu at design time.
        MyBase.Initialize(component)
        Dim selSvc As ISelectionService
        ' Any failure here is swallowed. That leaves the designer with no wizard reference and
        ' no verbs.
        Try
            selSvc = CType(GetService(GetType(ISelectionService)),  _
                ISelectionService)
            ' Add an event handler for SelectionChanged events
            AddHandler selSvc.SelectionChanged, _
                New EventHandler(AddressOf OnSelectionChanged)
            ' This is the control we're designing.
            wiz = CType(component, Wizard)
            ' Add the verbs to the verb list
            Dim iActionVerb As Integer = Verbs.Add(New DesignerVerb(("Add Page"), New EventHandler(AddressOf AddPage)))
            ' Remove Page is added second, so it sits at index 1. The Verbs getter relies on
            ' that position.
            Dim iActionRemove As Integer = Verbs.Add(New DesignerVerb(("Remove Page"), New EventHandler(AddressOf RemovePage)))
        Catch ex As Exception
        End Try
    End Sub 'Initialize
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            Dim selSvc As ISelectionService = CType(GetService(GetType(ISelectionService)), ISelectionService)
            If Not selSvc Is Nothing Then
                RemoveHandler selSvc.SelectionChanged, AddressOf OnSelectionChanged
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub 'Dispose
    ' This overrides the HitTest method in the base class
    ' Only the navigation buttons receive the mouse
    Protected Overrides Function GetHitTest(ByVal point As Point) As Boolean
        ' The point arrives in screen coordinates, hence the PointToClient on the navigation
        ' panel. Returning True hands the click to the control. That way Next and Back work at
        ' design time while the rest of the wizard stays selectable.
        Dim btnTest As Button
        btnTest = CType(wiz.pnlNav.GetChildAtPoint(wiz.pnlNav.PointToClient(point)), Button)
        If Not btnTest Is Nothing Then
            Return True
        End If
        Return False
    End Function 'GetHitTest
    Private m_bIsSelected As Boolean
    Private Sub OnSelectionChanged(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Dim svc As ISelectionService = CType(GetService(GetType(ISelectionService)), ISelectionService)
            Dim bIsSelected As Boolean = False
            If svc Is Nothing Then Exit Sub
            ' Only pages of this wizard count. Selecting any other component leaves
            ' bIsSelected False.
            For Each pg As WizardPage In wiz.Pages
                If svc.GetComponentSelected(pg) Then
                    bIsSelected = True
                End If
            Next
            ' Repaints when the selection moves onto or off the pages. It also repaints on
            ' every change while a page stays selected, since a different page may now be
            ' selected.
            If bIsSelected <> m_bIsSelected OrElse bIsSelected = True Then
                m_bIsSelected = bIsSelected
                wiz.Invalidate()
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub 'OnSelectionChanged
    ''' <summary>
    ''' Creates the page through the designer host, so the page is sited in the form's container
    ''' and written into its code.
    ''' </summary>
    Friend Sub AddPage(ByVal sender As Object, ByVal e As EventArgs)
        Try
            ' Grab the container and the component change service
            Dim host As IDesignerHost = CType(GetService(GetType(IDesignerHost)), IDesignerHost)
            Dim changeSvc As IComponentChangeService = _
                CType(GetService(GetType(IComponentChangeService)), _
                IComponentChangeService)
            ' The order is Changing, the change, Changed, then Commit. This lets undo treat
            ' the new page as one step under the transaction's name.
            Dim trans As DesignerTransaction = _
                host.CreateTransaction("Add WizardPage")
            ' Inform the changeService that changes are about to
            ' occur
            changeSvc.OnComponentChanging(wiz, Nothing)

            ' Create a new wizard page
            Dim p As WizardPage = CType(host.CreateComponent( _
                GetType(WizardPage)), WizardPage)

            ' Find a page name that doesn't exist
            Dim name As String = "WizardPage"
            Dim i As Integer = 1
            ' The first free number wins. For example, with WizardPage1 and WizardPage2 taken,
            ' i stops at 3.
            Do While ContainsWizardPage(name & i.ToString)
                ' Only the increment matters; the result of Math.Min is discarded.
                Math.Min(System.Threading.Interlocked.Increment(i), i - 1)
            Loop
            p.Text = ""
            
            ' Add new page to the control
            Dim ItemAdded As Integer = wiz.Pages.Add(p)
            ' Commit the action
            changeSvc.OnComponentChanged(wiz, Nothing, Nothing, Nothing)
            ' Commit the transaction.
            trans.Commit()
            ' Invalidate the control.
            wiz.Invalidate(True)
            ' Runs after the commit, so the layout sees the new page already in the
            ' collection.
            wiz.ArrangePages()
        Catch Ex As Exception
            Throw Ex
        End Try
    End Sub 'AddPage

    ''' <summary>
    ''' Removes the selected page. The page is taken out of Pages before the host destroys it,
    ''' so the wizard never lists a disposed component.
    ''' </summary>
    Friend Sub RemovePage(ByVal sender As Object, _
        ByVal e As EventArgs)
        Try
            ' Grab the designer host 
            Dim host As IDesignerHost = _
                CType(GetService(GetType(IDesignerHost)), _
                IDesignerHost)
            ' Grab the component change service 
            Dim changeSvc As IComponentChangeService = _
                CType(GetService(GetType( _
                IComponentChangeService)),  _
                IComponentChangeService)
            ' Grab the selection service.    
            Dim selSvc As ISelectionService = _
                CType(GetService(GetType(ISelectionService)), _
                ISelectionService)
            ' Grab the selected page.
            Dim page As WizardPage = wiz.SelectedPage
            ' Do we have one selected?
            If page Is Nothing Then
                ' no page selected 
                MsgBox("No page selected")
                ' No transaction has been opened yet, so leaving here changes nothing.
                Exit Sub
            End If
            ' Create a designer transaction
            Dim trans As DesignerTransaction = _
                host.CreateTransaction( _
                "Delete WizardPage")
            ' Inform the change Service that we're about to make 
            ' a change.
            changeSvc.OnComponentChanging(wiz, Nothing)

            ' Remove the page from the control.
            wiz.Pages.Remove(page)

            ' destroy selected page.
            host.DestroyComponent(page)

            ' Inform the change service that the change
            ' has been made.
            changeSvc.OnComponentChanged(wiz, Nothing, Nothing, Nothing)
            ' Commit the transaction.
            trans.Commit()

            ' Shows the first remaining page. With none left, there is nothing to show.
            If wiz.Pages.Count > 0 Then
                wiz.ShowFirstPage()
            End If
        Catch ex As Exception
            ' An empty wizard gets a fixed message instead of the exception text.
            If wiz.Pages.Count <= 0 Then
                MsgBox("Could not delete page", MsgBoxStyle.Information, Application.ProductName)
            Else
                MsgBox(ex.Message, MsgBoxStyle.Information, Application.ProductName)
            End If
        End Try
    End Sub 'RemovePage


    ''' <summary>
    ''' Compares against each page's Text, not its component name. Returns False before
    ''' Initialize has set the wizard.
    ''' </summary>
    Public Function ContainsWizardPage(ByVal name As String) As Boolean
        Dim p As WizardPage
        If wiz Is Nothing Then Return False
        For Each p In wiz.Pages
            If p.Text = name Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Listing the pages lets the designer treat them as part of the wizard when it is copied
    ''' or deleted.
    ''' </summary>
    Public Overrides ReadOnly Property AssociatedComponents() As System.Collections.ICollection
        Get
            Return wiz.Pages
        End Get
    End Property 'AssociatedComponents
    Dim m_verbs As System.ComponentModel.Design.DesignerVerbCollection = Nothing
    ' The two verbs are in the collection
    ' of verbs so that they show up in the menu
    ' It is important to disable Remove Page if the
    ' wizard has no pages.
    <System.Runtime.InteropServices.ComVisible(True)> _
    Public Overrides ReadOnly Property Verbs() As DesignerVerbCollection
        Get
            ' Take the controls entire list 
            ' of verbs and enable/disable the menu items
            Try
                ' Disables Remove Page on an empty wizard. An error, such as having no wizard
                ' yet, leaves the verbs as they are.
                If wiz.Pages.Count = 0 Then
                    m_verbs(1).Enabled = False
                Else
                    m_verbs(1).Enabled = True
                End If
            Catch ex As Exception
            End Try
            Return m_verbs
        End Get
    End Property 'Verbs

End Class 'WizardDesigner
