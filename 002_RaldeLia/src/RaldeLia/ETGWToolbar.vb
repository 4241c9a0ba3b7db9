' Defines the VelriVan toolbar for ArcMap: two commands named through the resource manager, split
' into groups and registered in the ArcMap command bars category.
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.ADF.CATIDs
Namespace RaldeLia
<ComClass(ETGWToolbar.ClassId, ETGWToolbar.InterfaceId, ETGWToolbar.EventsId), _
 ProgId("VelriVan.ETGWToolbar")> _
Public NotInheritable Class ETGWToolbar
    Inherits BaseToolbar

#Region "COM GUIDs"
    Public Const ClassId As String = "8d95e2b8-46cc-46a5-91a1-e877cd1535e0"
    Public Const InterfaceId As String = "4f008282-ee7d-4cea-bf5e-633f5ead698d"
    Public Const EventsId As String = "a48a5700-a3b9-4bb4-9fe2-a504d3393434"
#End Region

    Public Sub New()
        MyBase.AddItem(ets_resourceManager.GetString("STR297")) '"VelriVan_Help"
        ' The separator goes before the request command, putting it in its own group after the
        ' help command.
        MyBase.BeginGroup() 'Separator
        MyBase.AddItem(ets_resourceManager.GetString("STR548")) '"VelriVan_ETGRequest"  

    End Sub

    <ComRegisterFunction(), ComVisible(False)> _
    Public Shared Sub RegisterFunction(ByVal registerType As Type)
        ' Required for ArcGIS Component Category Registrar support

        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        ' Registers the CLSID key, with literal braces around the GUID, as a command bar rather
        ' than a command.
        MxCommandBars.Register(regKey)

    End Sub

    <ComUnregisterFunction(), ComVisible(False)> _
    Public Shared Sub UnregisterFunction(ByVal registerType As Type)
        ' Required for ArcGIS Component Category Registrar support

        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        MxCommandBars.Unregister(regKey)

    End Sub

    'remark: this name should match the toolbar name in the Registry entry ("HKEY_CURRENT_USER\Software\ESRI\ArcGIS\10\ArcMap\Toolbars")
    Public Overrides ReadOnly Property Caption() As String
        Get
            Return ets_resourceManager.GetString("STR54") '"VelriVan" 
        End Get
    End Property
    Public Overrides ReadOnly Property Name() As String
        Get
            ' Name and Caption use different resource strings, STR1525 and STR54, each read on
            ' every access.
            Return ets_resourceManager.GetString("STR1525") '"VelriVan_Toolbar"
        End Get
    End Property
End Class
End Namespace
