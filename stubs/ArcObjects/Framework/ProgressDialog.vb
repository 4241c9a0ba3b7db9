' Stand-in for the host's progress dialog: ESRI.ArcGIS.Framework.IProgressDialogFactory
' (ProgressDialogFactoryClass), IProgressDialog2 and esriProgressAnimationTypes, and the step
' progressor ESRI.ArcGIS.esriSystem.IStepProgressor that the dialog is. The dialog keeps its title,
' description, message and position; no window is shown (a tool runs without one here).
Imports ESRI.ArcGIS.esriSystem

Namespace ESRI.ArcGIS.Framework
    Public Enum esriProgressAnimationTypes
        esriProgressSpiral = 0
        esriProgressGlobe = 1
    End Enum

    Public Interface IProgressDialog2
        Property CancelEnabled() As Boolean
        Property Title() As String
        Property Description() As String
        Property Animation() As esriProgressAnimationTypes
        Sub HideDialog()
    End Interface

    Public Interface IProgressDialogFactory
        Function Create(ByVal trackCancel As ITrackCancel, ByVal hWnd As Integer) As IProgressDialog2
    End Interface

    Public Class ProgressDialogFactoryClass
        Implements IProgressDialogFactory

        ''' <summary>
        ''' trackCancel and hWnd are ignored and no window is shown, so nothing here can make
        ''' trackCancel.Continue return False. In ArcObjects the dialog's Cancel button, when
        ''' CancelEnabled is set, cancels the tracker it was given.
        ''' </summary>
        Public Function Create(ByVal trackCancel As ITrackCancel, ByVal hWnd As Integer) As IProgressDialog2 Implements IProgressDialogFactory.Create
            Return New ProgressDialog
        End Function
    End Class

    Friend Class ProgressDialog
        Implements IProgressDialog2, IStepProgressor

        Public Property CancelEnabled() As Boolean Implements IProgressDialog2.CancelEnabled
        Public Property Title() As String Implements IProgressDialog2.Title
        Public Property Description() As String Implements IProgressDialog2.Description
        Public Property Animation() As esriProgressAnimationTypes Implements IProgressDialog2.Animation
        Public Property MinRange() As Integer Implements IStepProgressor.MinRange
        Public Property MaxRange() As Integer Implements IStepProgressor.MaxRange
        Public Property StepValue() As Integer Implements IStepProgressor.StepValue
        Public Property Message() As String Implements IStepProgressor.Message
        Public Property Position() As Integer

        Public Sub [Step]() Implements IStepProgressor.Step
            Position = Math.Min(Position + StepValue, MaxRange)
        End Sub

        Public Sub HideDialog() Implements IProgressDialog2.HideDialog
        End Sub
    End Class
End Namespace

Namespace ESRI.ArcGIS.esriSystem
    Public Interface IStepProgressor
        Property MinRange() As Integer
        Property MaxRange() As Integer
        Property StepValue() As Integer
        Property Message() As String
        Sub [Step]()
    End Interface
End Namespace
