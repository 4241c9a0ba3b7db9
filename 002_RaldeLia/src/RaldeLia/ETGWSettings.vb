' Defines the Settings command, which is enabled only under an ArcMap host and opens
' VelriVanSettingsForm modally on each click, disposing of it when the dialog returns.
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Namespace RaldeLia
<ProgId("VelriVan.ETGWSettings"), ComClass(ETGWSettings.ClassId, ETGWSettings.InterfaceId, ETGWSettings.EventsId)> _
Public NotInheritable Class ETGWSettings
    Inherits BaseCommand

#Region "COM GUIDs"
    Public Const ClassId As String = "365D7217-8802-4bdf-985A-59EDF76295AE"
    Public Const InterfaceId As String = "FAA48E7D-1560-41ea-B61A-A838916A91C2"
    Public Const EventsId As String = "BF28E768-37A1-4aeb-8BE2-2763EDA82868"
#End Region
    ''' <summary>
    ''' Holds the hook from OnCreate; no other member reads it.
    ''' </summary>
    Private m_pApp As IApplication

    Public Sub New()
        MyBase.m_category = ets_resourceManager.GetString("STR54") '"VelriVan" 'localizable text
        ' Caption, message and tooltip come from different resource strings: STR56 for the caption
        ' and STR500 for the other two.
        MyBase.m_caption = ets_resourceManager.GetString("STR56") '"Settings"
        MyBase.m_message = ets_resourceManager.GetString("STR500") '"Settings" 
        MyBase.m_toolTip = ets_resourceManager.GetString("STR500") '"Settings" 
        MyBase.m_name = ets_resourceManager.GetString("STR545") '"Settings"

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
        If Not hook Is Nothing Then
            m_pApp = hook
            ' Any host that is not IMxApplication disables the command; a Nothing hook leaves the
            ' earlier state.
            If TypeOf hook Is IMxApplication Then
                MyBase.m_enabled = True
            Else
                MyBase.m_enabled = False
            End If
        End If

    End Sub

    Public Overrides Sub OnClick()
        Dim sForm As New VelriVanSettingsForm()
        ' VB's And evaluates both sides; a form just created with New is neither Nothing nor
        ' disposed, so the dialog path is taken.
        If Not sForm Is Nothing And Not sForm.IsDisposed Then
            Dim dr As DialogResult
            dr = sForm.ShowDialog()
            ' Disposed right after ShowDialog returns, so a new form is created on every click.
            sForm.Dispose()
        End If
    End Sub

End Class
End Namespace
