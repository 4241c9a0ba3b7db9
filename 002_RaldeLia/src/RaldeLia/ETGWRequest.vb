' Defines the license request command. When m_isPropertyCreated is True, a click shows
' ETGWRequestForm and then runs a license check through WGTEGeneralFRClass, writing a valid or
' invalid message into the form's key box; otherwise it shows the VelriVanRequestForm request
' form. The flag is read separately by the constructor, which picks the caption, and by OnClick.
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.esriSystem
Imports etgw_100_92
Namespace RaldeLia
<ComClass(ETGWRequest.ClassId, ETGWRequest.InterfaceId, ETGWRequest.EventsId), _
 ProgId("VelriVan.ETGWRequest")> _
Public NotInheritable Class ETGWRequest
    Inherits BaseCommand

#Region "COM GUIDs"
    Public Const ClassId As String = "207b9e81-3f1a-4238-a7f2-d044055b3a01"
    Public Const InterfaceId As String = "c5d70a1b-0f2e-4872-b028-221598669327"
    Public Const EventsId As String = "ae24b87b-410c-4729-acdc-7c36d2a6fe42"
#End Region
    Private m_pApp As IApplication

    Public Sub New()
        MyBase.m_category = ets_resourceManager.GetString("STR54") '"VelriVan" 'localizable text 
        ' The caption is chosen here, once per instance, from m_isPropertyCreated between two
        ' resource strings.
        If m_isPropertyCreated = True Then
            MyBase.m_caption = ets_resourceManager.GetString("STR691") '"Get IsLicensed Key"
            MyBase.m_message = ets_resourceManager.GetString("STR691") '"Get IsLicensed Key"
            MyBase.m_toolTip = ets_resourceManager.GetString("STR691") '"Get IsLicensed Key"
        Else
            MyBase.m_caption = ets_resourceManager.GetString("STR549") '"VelriVan" 'localizable text 
            MyBase.m_message = ets_resourceManager.GetString("STR549") '"VelriVan" 'localizable text 
            MyBase.m_toolTip = ets_resourceManager.GetString("STR549") '"VelriVan" 'localizable text 
        End If
        MyBase.m_name = ets_resourceManager.GetString("STR655") ' "VelriVan_Request"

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
        Dim IsLic As Boolean
        ' Both strings start empty and are passed to IsLicensed; neither is read afterwards.
        Dim ErrMsg As String = String.Empty
        Dim LicPath As String = String.Empty
        ' Any exception in either branch is caught and dropped, so a failure gives no feedback.
        Try

            If m_isPropertyCreated = True Then


                Dim RequestForm As New WGTEGeneralFRClass
                Dim ETGWRequestForm As New ETGWRequestForm
                ' ShowDialog blocks until the form closes, so the IsLicensed check below runs only
                ' after that, and dr is not consulted.
                Dim dr As DialogResult = ETGWRequestForm.ShowDialog
                ' The result picks one of two resource strings for txtKey, and both paths then
                ' leave through Exit Sub.
                IsLic = RequestForm.IsLicensed(LicPath, ErrMsg)
                If IsLic = True Then
                    ETGWRequestForm.txtKey.Text = ets_resourceManager.GetString("STR671") '"Valid License Key"
                    Exit Sub
                Else
                    ETGWRequestForm.txtKey.Text = ets_resourceManager.GetString("STR73") '"Invalid License Key"
                    Exit Sub
                End If
            Else
                Dim sForm As New VelriVanRequestForm() ' Request key form 
                Dim f As DialogResult = sForm.ShowDialog()
                ' Dispose follows the modal dialog, and the result f is not used.
                sForm.Dispose()

            End If

        Catch Ex As Exception

        End Try



    End Sub

End Class
End Namespace
