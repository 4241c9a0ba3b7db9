Imports System
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.ADF.CATIDs
Imports System.Windows.Forms

Namespace RaldeLia
''' <summary>
''' The three GUIDs here must stay identical to ClassId, InterfaceId and EventsId below, since the
''' attribute and the constants are declared separately.
''' </summary>
<ComClass("ED1CAC19-15D2-4912-9271-5EEC6B6C2396", "6B1BCD13-FEB9-4176-B4B4-D5641C1DE94D", "1076D69D-2BCE-4c7c-947C-71DC7C96DE9D"), ProgId("VelriVan.ETGWViewlog")> _
Public NotInheritable Class ETGWViewlog
    Inherits BaseCommand

#Region "COM GUIDs"
    ' These  GUIDs provide the COM identity for this class 
    ' and its COM interfaces. If you change them, existing 
    ' clients will no longer be able to access the class.
    Public Const ClassId As String = "ED1CAC19-15D2-4912-9271-5EEC6B6C2396"
    Public Const InterfaceId As String = "6B1BCD13-FEB9-4176-B4B4-D5641C1DE94D"
    Public Const EventsId As String = "1076D69D-2BCE-4c7c-947C-71DC7C96DE9D"
#End Region

#Region "COM Registration Function(s)"
    ''' <summary>
    ''' ComVisible False keeps these registration helpers out of the class's COM interface.
    ''' </summary>
    <ComRegisterFunction(), ComVisibleAttribute(False)> _
    Public Shared Sub RegisterFunction(ByVal registerType As Type)
        ' Required for ArcGIS Component Category Registrar support
        ArcGISCategoryRegistration(registerType)

        'Add any COM registration code after the ArcGISCategoryRegistration() call

    End Sub

    <ComUnregisterFunction(), ComVisibleAttribute(False)> _
    Public Shared Sub UnregisterFunction(ByVal registerType As Type)
        ' Required for ArcGIS Component Category Registrar support
        ArcGISCategoryUnregistration(registerType)

        'Add any COM unregistration code after the ArcGISCategoryUnregistration() call

    End Sub

#Region "ArcGIS Component Category Registrar generated code"
    Private Shared Sub ArcGISCategoryRegistration(ByVal registerType As Type)
        ' Doubled braces emit literal braces, e.g.
        ' "HKEY_CLASSES_ROOT\CLSID\{ED1CAC19-15D2-4912-9271-5EEC6B6C2396}".
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        MxCommands.Register(regKey)

    End Sub
    Private Shared Sub ArcGISCategoryUnregistration(ByVal registerType As Type)
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        MxCommands.Unregister(regKey)

    End Sub

#End Region
#End Region

#Region "Local Variables"
    Private m_pApp As IApplication
#End Region

#Region "COM Class Constructor"
    Public Sub New()
        m_category = "VelriVan" ' localizable text 
        m_caption = "VelriVan View Log" ' localizable text 
        m_message = "VelriVan View Log" ' localizable text 
        m_toolTip = "VelriVan View Log" ' localizable text 
        ' Not localizable, unlike the texts above, because it identifies the command rather than
        ' being displayed.
        m_name = "VelriVan_View_Log"
    End Sub
#End Region

#Region "Overridden Class Methods"
    Public Overrides Sub OnCreate(ByVal hook As Object)
        ' This function obtains the pointer to the AppRef object (hook)
        ' and enables/disables the control based on this pointer.

        If Not hook Is Nothing Then

            'get handle to ArcMap Application
            m_pApp = CType(hook, IApplication)
            'get handle to MxApplication
            Dim pmxApp As IMxApplication = TryCast(hook, IMxApplication)
            ' Hosts whose hook is not an IMxApplication leave the command disabled, so it only
            ' runs inside ArcMap.
            If Not pmxApp Is Nothing Then
                m_enabled = True
            Else
                m_enabled = False
            End If

        End If
    End Sub

    Public Overrides Sub OnClick()

        ' A new form is built on every click, so nothing carries over between openings.
        Dim viewLogForm As New a.frmViewLog
        If Not viewLogForm Is Nothing And Not viewLogForm.IsDisposed Then
            ' ShowDialog is modal and blocks here until the log dialog closes.
            Dim result As DialogResult = viewLogForm.ShowDialog
            viewLogForm.Dispose()


        End If

    End Sub

#End Region


End Class
End Namespace
