' Defines the Purchase command for ArcMap, enabled only under an ArcMap host. Clicking it starts a
' new process whose file name is the purchase address from ETGWUrls and whose arguments come from
' the resource manager.
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports System.Diagnostics
Namespace RaldeLia
<ComClass(ETGWPurchase.ClassId, ETGWPurchase.InterfaceId, ETGWPurchase.EventsId), ProgId("VelriVan.ETGWPurchase")> _
Public NotInheritable Class ETGWPurchase
    Inherits BaseCommand


#Region "COM GUIDs"
    Public Const ClassId As String = "a2005cb9-f452-472b-9e15-36b052c0fa9c"
    Public Const InterfaceId As String = "e2846bf3-36e0-4b98-a1ea-6f9c9573eadd"
    Public Const EventsId As String = "d0270315-3620-46b4-9de7-c0165c3b10f6"
#End Region
    ''' <summary>
    ''' Set from the hook in OnCreate; OnClick does not use it.
    ''' </summary>
    Private m_pApp As IApplication

    Public Sub New()
        MyBase.m_category = ets_resourceManager.GetString("STR54") '"VelriVan" 'localizable text
        MyBase.m_caption = ets_resourceManager.GetString("STR1221") '"Purchase"
        MyBase.m_message = ets_resourceManager.GetString("STR1221") '"Purchase" 
        MyBase.m_toolTip = ets_resourceManager.GetString("STR1221") '"Purchase" 
        MyBase.m_name = ets_resourceManager.GetString("STR1222") '"VelriVan_purchase" 

    End Sub

    <ComRegisterFunction(), ComVisible(False)> _
    Public Shared Sub RegisterFunction(ByVal registerType As Type)
        ' Required for ArcGIS Component Category Registrar support

        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        MxCommands.Register(regKey)

    End Sub

    <ComUnregisterFunction(), ComVisible(False)> _
    Public Shared Sub UnregisterFunction(ByVal registerType As Type)
        ' Required for ArcGIS Component Category Registrar support

        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        MxCommands.Unregister(regKey)

    End Sub

    Public Overrides Sub OnCreate(ByVal hook As Object)
        ' With a Nothing hook neither m_pApp nor m_enabled is changed.
        If Not hook Is Nothing Then
            m_pApp = hook
            Dim mxApp As IMxApplication = TryCast(hook, IMxApplication)
            ' TryCast yields Nothing for any host that is not ArcMap, and that disables the
            ' command.
            If mxApp Is Nothing Then
                MyBase.m_enabled = False
            Else
                MyBase.m_enabled = True

            End If
        End If

    End Sub

    Public Overrides Sub OnClick()
        ' A new Process is built on each click; under the .NET Framework default of
        ' UseShellExecute set to True, the shell opens the address given as the file name with its
        ' associated handler.
        Dim p As Process = New Process()
        p.StartInfo.FileName = ETGWUrls.PurchaseURL() 'Launch internet browser to the purchase page
        p.StartInfo.Arguments = ets_resourceManager.GetString("STR1226") 'additional parameters for default browser (IE)
        ' Start returns whether a new process was started; the value goes into s and the click
        ' ends.
        Dim s As Boolean = p.Start()
    End Sub

End Class
End Namespace
