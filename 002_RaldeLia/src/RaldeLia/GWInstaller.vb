Imports System.ComponentModel
Imports System.Configuration.Install
Imports System.Runtime.InteropServices

Namespace RaldeLia
<RunInstaller(True)> Public Class GWInstaller
    Inherits System.Configuration.Install.Installer

#Region " nothing special... "
    Sub New()
        MyBase.New()

        'This call is required by the Component Designer.
        InitializeComponent()

        'Add any initialization after the InitComponent() call

    End Sub

    'Installer overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Component Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Component Designer
    'It can be modified using the Component Designer.  Do not modify it
    'using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
    End Sub

    ''' <summary>
    ''' The base installer runs first. The assembly's COM-visible types are then registered with
    ''' SetCodeBase, so the registry records the assembly's file path. COM can then load it from the
    ''' install folder without the global assembly cache.
    ''' </summary>
    Public Overloads Overrides Sub Install(ByVal stateSaver As System.Collections.IDictionary)
        MyBase.Install(stateSaver)

        Dim appReg As RegistrationServices = New RegistrationServices()

        Dim regStatus As Boolean = appReg.RegisterAssembly(Me.GetType().Assembly, AssemblyRegistrationFlags.SetCodeBase)

    End Sub


    ''' <summary>
    ''' This removes the COM registrations that Install added.
    ''' </summary>
    Public Overloads Overrides Sub Uninstall(ByVal savedState As System.Collections.IDictionary)
        MyBase.Uninstall(savedState)

        Dim appReg As RegistrationServices = New RegistrationServices()

        Dim regStatus As Boolean = appReg.UnregisterAssembly(Me.GetType().Assembly)

    End Sub
#End Region

End Class
End Namespace
