' Defines a command that either releases the current license or opens the commercial key
' registration form, depending on m_isPropertyCreated. The constructor reads that flag once to
' pick the caption, while OnClick reads it again on every click, so the caption and the action can
' differ if the flag changes in between.
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.esriSystem

Imports etgw_100_92
Namespace RaldeLia
<ComClass(ETGWRegister.ClassId, ETGWRegister.InterfaceId, ETGWRegister.EventsId), _
 ProgId("VelriVan.ETGWRegister")> _
Public NotInheritable Class ETGWRegister
    Inherits BaseCommand

#Region "COM GUIDs"
    Public Const ClassId As String = "5d8c6a22-cf8e-42b3-8999-f503102f9a7d"
    Public Const InterfaceId As String = "3143caa1-57d9-4620-9622-20e2c2d0fe6e"
    Public Const EventsId As String = "a5acdabb-b7c9-4ee2-a867-5dcee4d25d27"
#End Region
    Private m_pApp As IApplication

    Public Sub New()
        MyBase.m_category = ets_resourceManager.GetString("STR54") '"VelriVan" 'localizable text 
        ' True selects the release-license captions; False selects the registration captions,
        ' which use two different resource strings.
        If m_isPropertyCreated = True Then
            MyBase.m_caption = ets_resourceManager.GetString("STR664") '"Release VelriVan License"
            MyBase.m_message = ets_resourceManager.GetString("STR664") '"Release VelriVan License"
            MyBase.m_toolTip = ets_resourceManager.GetString("STR664") '"Release VelriVan License"
        Else
            MyBase.m_caption = ets_resourceManager.GetString("STR250") '"ETGWRegister" 
            MyBase.m_message = ets_resourceManager.GetString("STR673") '"ETGWRegister" 
            MyBase.m_toolTip = ets_resourceManager.GetString("STR673") '"ETGWRegister" 
        End If
        MyBase.m_name = ets_resourceManager.GetString("STR709") ' "VelriVan_Register"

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
            Me.m_pApp = hook

            'Disable if it is not ArcMap
            If TypeOf hook Is IMxApplication Then
                MyBase.m_enabled = True
            Else
                MyBase.m_enabled = False
            End If
        End If
    End Sub

    Public Overrides Sub OnClick()
        ' The Try covers both branches, and any exception is caught and discarded, ending the
        ' click with no message.
        Try
            If m_isPropertyCreated = True Then

                Dim IsRelReg As Boolean
                Dim m_pETGWRegisterFr As New WGTEGeneralFRClass
                ' ETFReleaseLicense on a new WGTEGeneralFRClass decides the outcome; only a True
                ' result shows the confirmation, and False ends the click silently.
                IsRelReg = m_pETGWRegisterFr.ETFReleaseLicense
                If IsRelReg = True Then
                    MsgBox("License Released", MsgBoxStyle.OkOnly)
                End If
            Else
                'Open Commercial Key
                Dim sForm As New VelriVanRegisterForm() 'Commercial key
                ' The form is shown modally, so Dispose runs only after the user closes it.
                sForm.ShowDialog()
                sForm.Dispose()
            End If
        Catch Ex As Exception
        End Try
    End Sub

End Class
End Namespace
