' Holds one wizard page's settings: its help text and whether the Next, Back and Finish buttons
' should be enabled. Each property setter stores the new value in its backing field first and then
' raises a matching event through a Protected Friend On... method, so a listener reading the
' property inside its handler already sees the new value. The Boolean events pass the new state
' directly as bEnabled.
Imports System
Imports System.Drawing
Imports System.ComponentModel
Imports System.Windows.Forms

<Serializable(), ToolboxBitmap(GetType(WizardPage))>
Partial Public Class WizardPage

    ' state of the control
    Private m_bSelected As Boolean = False
    Private m_bVisible As Boolean = False
    ''' <summary>
    ''' Backs HelpText, not the control's Text, and reads "Page" until HelpText is set.
    ''' </summary>
    Private m_sText As String = "Page"          
    Private m_bNext As Boolean = False      ' Next button initial state
    Private m_bBack As Boolean = False      ' Back button initial state
    Private m_bFinish As Boolean = False    ' Finish button initial state

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub


#Region "Properties"
    <Description("Help text for the page")> Public Property HelpText() As String
        Get
            Return Me.m_sText
        End Get
        Set(ByVal Value As String)
            Me.m_sText = Value
            ' Raised on every assignment, even when the value is unchanged.
            Me.OnItemChanged(Me, New EventArgs)
        End Set
    End Property
    <Description("Next button is enabled")> Public Property NextEnabled() As Boolean
        Get
            Return Me.m_bNext
        End Get
        Set(ByVal Value As Boolean)
            ' Each button setter follows this pattern: store the value, then raise the event
            ' carrying the same value, e.g. NextEnabled = True raises NextButtonStateChange(Me,
            ' True).
            Me.m_bNext = Value
            Me.OnNextButtonStateChange(Me, Value)
        End Set
    End Property
    <Description("Back button is enabled")> Public Property BackEnabled() As Boolean
        Get
            Return Me.m_bBack
        End Get
        Set(ByVal Value As Boolean)
            Me.m_bBack = Value
            Me.OnBackButtonStateChange(Me, Value)
        End Set
    End Property
    <Description("Finish button is enabled")> Public Property FinishEnabled() As Boolean
        Get
            Return Me.m_bFinish
        End Get
        Set(ByVal Value As Boolean)
            Me.m_bFinish = Value
            Me.OnFinishButtonStateChange(Me, Value)
        End Set
    End Property
#End Region

Public Event ItemChanged(ByVal sender As Object, ByVal e As EventArgs)
''' <summary>
''' Protected Friend lets other code in the same assembly raise these events for the page; sender is
''' forwarded as given rather than forced to Me.
''' </summary>
Protected Friend Sub [OnItemChanged](ByVal sender As Object, ByVal e As EventArgs)
    RaiseEvent ItemChanged(sender, e)
End Sub
Public Event NextButtonStateChange(ByVal sender As Object, ByVal bEnabled As Boolean)
Protected Friend Sub [OnNextButtonStateChange](ByVal sender As Object, ByVal bEnabled As Boolean)
    RaiseEvent NextButtonStateChange(sender, bEnabled)
End Sub
Public Event BackButtonStateChange(ByVal sender As Object, ByVal bEnabled As Boolean)
Protected Friend Sub [OnBackButtonStateChange](ByVal sender As Object, ByVal bEnabled As Boolean)
    RaiseEvent BackButtonStateChange(sender, bEnabled)
End Sub
Public Event FinishButtonStateChange(ByVal sender As Object, ByVal bEnabled As Boolean)
Protected Friend Sub [OnFinishButtonStateChange](ByVal sender As Object, ByVal bEnabled As Boolean)
    RaiseEvent FinishButtonStateChange(sender, bEnabled)
End Sub

End Class 'WizardPage
