' Defines the ArcMap Help command, which registers in the ArcMap commands category, enables itself
' only under an ArcMap host and opens help through ETGWAppSc when clicked.
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Namespace RaldeLia
<ComClass(ETGWHelp.ClassId, ETGWHelp.InterfaceId, ETGWHelp.EventsId), ProgId("VelriVan.ETGWHelp")> _
Public NotInheritable Class ETGWHelp
    Inherits BaseCommand
#Region "COM GUIDs"
    Public Const ClassId As String = "fa57b444-4fd7-4892-93f8-6d9f08378016"
    Public Const InterfaceId As String = "293941d6-a862-491c-a972-7be410616733"
    Public Const EventsId As String = "34838641-3dde-4861-a12a-dc1f3bb435ec"
#End Region
    Private m_pApp As IApplication

    Public Sub New()
        MyBase.m_category = ets_resourceManager.GetString("STR54") '"VelriVan" 'localizable text
        MyBase.m_caption = ets_resourceManager.GetString("STR227") ' "Help"
        MyBase.m_message = ets_resourceManager.GetString("STR227") '"Help"
        MyBase.m_toolTip = ets_resourceManager.GetString("STR227") '"Help"
        MyBase.m_name = ets_resourceManager.GetString("STR297") '"VelriVan_Help"
    End Sub

    <ComRegisterFunction(), ComVisible(False)> _
    Public Shared Sub RegisterFunction(ByVal registerType As Type)
        ' Required for ArcGIS Component Category Registrar support

        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        ' Formats the CLSID key with literal braces around the GUID, for example
        ' HKEY_CLASSES_ROOT\CLSID\{g}, and registers it as an ArcMap command.
        MxCommands.Register(regKey)

    End Sub

    <ComUnregisterFunction(), ComVisible(False)> _
    Public Shared Sub UnregisterFunction(ByVal registerType As Type)
        ' Required for ArcGIS Component Category Registrar support

        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        MxCommands.Unregister(regKey)

    End Sub

    Public Overrides Sub OnCreate(ByVal hook As Object)
        ' A Nothing hook leaves both m_pApp and m_enabled as they were.
        If Not hook Is Nothing Then
            m_pApp = hook
            ' Only an IMxApplication host, that is ArcMap, enables the command.
            If TypeOf hook Is IMxApplication Then
                MyBase.m_enabled = True
            Else
                MyBase.m_enabled = False
            End If
        End If

    End Sub

    ''' <summary>
    ''' Calls ETGWAppSc.NewHelp with zero and an empty string on every click and reads no other
    ''' state.
    ''' </summary>
    Public Overrides Sub OnClick()
        'Open the help
        Call ETGWAppSc.NewHelp(0, "")
    End Sub

End Class
End Namespace
