' Defines a COM-visible ArcMap command that also serves as a tool control, putting a panel of a
' shared main form onto a toolbar. OnCreate decides once, from the hook and from the license
' checks in ETGWSystem, what m_enabled holds, but the Enabled property overrides that and reports
' True. The hWnd property hands the framework the panel's window handle, and OnDrop allows
' placement only on toolbars. Registration adds the class's CLSID key to the ArcMap commands
' category.
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Namespace RaldeLia
<ComClass(ETGWCommand.ClassId, ETGWCommand.InterfaceId, ETGWCommand.EventsId), _
 ProgId("VelriVan.ETGWCommand")> _
Public NotInheritable Class ETGWCommand
    Inherits BaseCommand
    Implements IToolControl

#Region "COM GUIDs"
    Public Const ClassId As String = "2258066f-27c7-4cc4-8ffc-d321a661dc6a"
    Public Const InterfaceId As String = "b3e4613e-87e5-4606-9824-8af44a15f8be"
    Public Const EventsId As String = "eb7e279d-f3ea-4d3e-830c-25858c3731c2"
#End Region
    ''' <summary>
    ''' Set from the hook in OnCreate and Nothing until the framework calls OnCreate with a non-null
    ''' hook.
    ''' </summary>
    Private m_pApp As IApplication

    Public Sub New()
        Application.DoEvents()
        MyBase.m_category = ets_resourceManager.GetString("STR54") '"VelriVan" 'localizable text
        MyBase.m_caption = ets_resourceManager.GetString("STR54") '"VelriVan" 'localizable text
        MyBase.m_message = ets_resourceManager.GetString("STR167") '"Settings"  'localizable text
        MyBase.m_toolTip = ets_resourceManager.GetString("STR167") '"Settings"  'localizable text
        MyBase.m_name = ets_resourceManager.GetString("STR56") '"VelriVan_cmd"  'localizable text 
    End Sub

    <ComRegisterFunction()> _
    <ComVisible(False)> _
    Public Shared Sub RegisterFunction(ByVal registerType As Type)
        ' Required for ArcGIS Component Category Registrar support

        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        ' The doubled braces in the format string become literal braces, so a GUID g gives the key
        ' HKEY_CLASSES_ROOT\CLSID\{g}; this runs during COM registration of the assembly.
        MxCommands.Register(regKey)

    End Sub

    <ComUnregisterFunction()> _
    <ComVisible(False)> _
    Public Shared Sub UnregisterFunction(ByVal registerType As Type)
        ' Required for ArcGIS Component Category Registrar support

        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        MxCommands.Unregister(regKey)

    End Sub

    Public Overrides Sub OnCreate(ByVal hook As Object)
        'enable the command based on whether a valid license exists
        If Not hook Is Nothing Then
            Me.m_pApp = hook
            m_application = hook
            'Disable if it is not ArcMap
            Dim mxApp As IMxApplication = TryCast(hook, IMxApplication)
            ' A host that is not ArcMap leaves the command disabled and skips the license checks
            ' entirely.
            If mxApp Is Nothing Then
                m_enabled = False
            Else
                ' Runs on each OnCreate call, ahead of the GetLincenseCode and IsPropertyCreated
                ' reads below.
                ETGWSystem.ETGWststem()
                Dim x As Boolean = False
                ' An empty license code enables the command only when IsPropertyCreated returns
                ' True; any other code enables it outright.
                Select Case ETGWSystem.GetLincenseCode
                    Case Is = String.Empty
                        x = ETGWSystem.IsPropertyCreated()
                        If (x = True) Then
                            m_enabled = True
                        Else
                            m_enabled = False
                        End If
                    Case Else
                        m_enabled = True
                End Select
            End If
        End If

    End Sub

    Public ReadOnly Property hWnd() As Integer Implements ESRI.ArcGIS.SystemUI.IToolControl.hWnd
        Get
            'Return the form's handle
            Dim f_hwnd As Integer = m_mainForm.Handle.ToInt32
            ' Only the panCYVOVO panel's handle is returned, so that panel, not the whole form, is
            ' the window the toolbar hosts; reading Handle creates the window if it does not exist
            ' yet.
            Return m_mainForm.panCYVOVO.Handle.ToInt32
        End Get
    End Property

    Public Function OnDrop(ByVal barType As ESRI.ArcGIS.SystemUI.esriCmdBarType) As Boolean Implements ESRI.ArcGIS.SystemUI.IToolControl.OnDrop
        ' Returns True only for a toolbar; for any other bar type no Return runs, so the function
        ' yields the Boolean default False and the control cannot be dropped there.
        Select Case barType

            Case esriCmdBarType.esriCmdBarTypeToolbar
                Return True

        End Select

    End Function

    ''' <summary>
    ''' Left empty: the control does nothing on focus and never uses the completion notifier.
    ''' </summary>
    Public Sub OnFocus(ByVal complete As ESRI.ArcGIS.SystemUI.ICompletionNotify) Implements ESRI.ArcGIS.SystemUI.IToolControl.OnFocus


    End Sub

    ''' <summary>
    ''' Returns True whatever OnCreate stored in m_enabled.
    ''' </summary>
    Public Overrides ReadOnly Property Enabled() As Boolean
        Get
            Return True
        End Get
    End Property

    Public Overrides Sub OnClick()

    End Sub

End Class
End Namespace
