<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class WizardPage
    Inherits System.Windows.Forms.GroupBox

    ' Required by Windows.Forms Class Composition Designer 
    Private components As System.ComponentModel.IContainer

    ' This method is overidden for the Windows.Forms Class Composition
    ' designer. Do not make changes by hand.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)

        Try

            If disposing Then
                If Not (Me.components Is Nothing) Then
                    Me.components.Dispose()
                End If
            End If
        Finally

            MyBase.Dispose(disposing)

        End Try
    End Sub

    ' Component needs InitializeComponent to compile
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
    End Sub

End Class
