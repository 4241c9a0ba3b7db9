' Builds the VelriVan menu for ArcMap from command names held in the resource manager. The item
' list is fixed when the constructor runs, so the optional last entry reflects m_isPropertyCreated
' only at that moment.
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports System.Runtime.InteropServices
Namespace RaldeLia
<ComClass(ETGWMenu.ClassId, ETGWMenu.InterfaceId, ETGWMenu.EventsId), _
 ProgId("VelriVan.ETGWMenu")> _
Public NotInheritable Class ETGWMenu
    Inherits BaseMenu

#Region "COM GUIDs"
    Public Const ClassId As String = "560ded33-ec28-4c41-8f4a-28d30d2e789d"
    Public Const InterfaceId As String = "88289926-f52f-4128-902b-dc686257953f"
    Public Const EventsId As String = "cc6f12a6-cbba-4800-b93a-30cea5d34b71"
#End Region

    'class constructor
    Public Sub New()
        'base class supports item collection
        MyBase.AddItem(ets_resourceManager.GetString("STR297")) '"VelriVan_Help" 'sub type
        MyBase.AddItem(ets_resourceManager.GetString("STR451")) '"ETGWPurchase" Purcharse        
        MyBase.AddItem(ets_resourceManager.GetString("STR500")) '"VelriVanSettings" 'sub type
        ' BeginGroup puts a separator ahead of the next item added, so the register entry starts
        ' its own group, as does the request entry below.
        MyBase.BeginGroup() 'separator
        MyBase.AddItem(ets_resourceManager.GetString("STR250")) '"ETGWregister" 'sub type 
        MyBase.BeginGroup() 'separator
        MyBase.AddItem(ets_resourceManager.GetString("STR549")) '"ETGWRequest" 'sub type 
        MyBase.AddItem(ets_resourceManager.GetString("STR594")) '"VelriVan Toolbar" 
        ' The extra command is listed only while m_isPropertyCreated is False; changing the flag
        ' later does not alter a menu that has already been built.
        If m_isPropertyCreated = False Then
            MyBase.AddItem(ets_resourceManager.GetString("STR645")) '"ETGWCommand" 'sub type 
        End If

    End Sub

    <ComVisible(False), ComRegisterFunction()> _
    Public Shared Sub RegisterFunction(ByVal registerType As Type)

        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        ' Registers the menu in the ArcMap command bars category rather than the commands
        ' category, using the CLSID key with literal braces around the GUID.
        MxCommandBars.Register(regKey)

    End Sub

    <ComVisible(False), ComUnregisterFunction()> _
    Public Shared Sub UnregisterFunction(ByVal registerType As Type)

        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        MxCommandBars.Unregister(regKey)

    End Sub

    Public Overrides ReadOnly Property Caption() As String
        Get
            ' Read from the resource manager on every call rather than cached.
            Return ets_resourceManager.GetString("STR482") '"VelriVan"
        End Get
    End Property
    Public Overrides ReadOnly Property Name() As String
        Get
            Return ets_resourceManager.GetString("STR491") '"VelriVan_Menu" 
        End Get
    End Property
End Class

End Namespace
