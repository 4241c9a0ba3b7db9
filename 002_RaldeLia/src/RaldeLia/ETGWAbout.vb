' Adds an about command to ArcMap that shows a dialog with the component's licensing details. The
' COM registration hooks build the class's CLSID registry key and register it in the ArcMap
' command category through MxCommands, so the command can be found there. OnCreate keeps the hook
' as the application and enables the command when the hook is an IMxApplication. OnClick builds
' the form, queries the license, fills the labels, shows the form modally and then disposes it.
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.ArcMapUI
Imports System.Windows.Forms
Imports etgw_100_92

Namespace RaldeLia

    <ComClass(ETGWAbout.ClassId, ETGWAbout.InterfaceId, ETGWAbout.EventsId), _
    ProgId("VelriVan.ETGWAbout")> _
    Public NotInheritable Class ETGWAbout
        Inherits BaseCommand

#Region "COM GUIDs"
        ''' <summary>
        ''' These GUIDs, passed to ComClass above, fix the class's COM identity, so changing them
        ''' makes registrations made with the old values stop matching.
        ''' </summary>
        Public Const ClassId As String = "ac658b72-0dbd-43cc-9e19-0a49915cfa83"
        Public Const InterfaceId As String = "20b43b78-9aa5-46b1-81d8-331651e945d5"
        Public Const EventsId As String = "12043a94-3017-4c63-a5f7-4c33491d12fa"
#End Region

#Region "COM Registration Function(s)"
        <ComRegisterFunction(), ComVisible(False)> _
        Public Shared Sub RegisterFunction(ByVal registerType As Type)
            ' Required for ArcGIS Component Category Registrar support
            ArcGISCategoryRegistration(registerType)

        End Sub

        <ComUnregisterFunction(), ComVisible(False)> _
        Public Shared Sub UnregisterFunction(ByVal registerType As Type)
            ' Required for ArcGIS Component Category Registrar support
            ArcGISCategoryUnregistration(registerType)

        End Sub

        Private Shared Sub ArcGISCategoryRegistration(ByVal registerType As Type)
            ' The doubled braces in the format string are escaped literal braces, so a type with
            ' GUID ac658b72-0dbd-43cc-9e19-0a49915cfa83 gives
            ' HKEY_CLASSES_ROOT\CLSID\{ac658b72-0dbd-43cc-9e19-0a49915cfa83}.
            Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
            MxCommands.Register(regKey)
        End Sub

        Private Shared Sub ArcGISCategoryUnregistration(ByVal registerType As Type)
            Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
            MxCommands.Unregister(regKey)
        End Sub

#End Region

        Dim App As IApplication

        Public Sub New()
            ' localizable string 
            m_category = "VelriVan"
            ' localizable string 
            m_caption = "VelriVan"
            ' localizable string 
            m_message = "VelriVan"
            ' localizable string 
            m_toolTip = "VelriVan"
            ' localizable string 
            m_name = "VelriVan"
        End Sub

        Public Overrides Sub OnCreate(ByVal hook As Object)
            ' A Nothing hook leaves both App and m_enabled untouched.
            If Not hook Is Nothing Then
                App = CType(hook, IApplication)

                If TypeOf hook Is IMxApplication Then
                    m_enabled = True
                Else
                    m_enabled = False
                End If

            End If

        End Sub

        Public Overrides Sub OnClick()

            Dim myframe As New AboutForm
            Dim UserInfo As String = String.Empty
            Dim CorpInfo As String = String.Empty
            Dim pWGT As WGTEGeneralFR = New WGTEGeneralFRClass
            ' UserInfo and CorpInfo start empty and are passed to IsLicensed; whatever they hold
            ' after the call is what the non-CN branch shows.
            Dim Islicensed As Boolean = pWGT.IsLicensed(UserInfo, CorpInfo)
            ' With IsArcGISCN set, the three link labels are hidden and Label4 reflects the
            ' license result; otherwise the user and company text is shown and Label4 reads as
            ' installed whatever Islicensed returned.
            If IsArcGISCN Then
                myframe.LinkLabel1.Text = myframe.LinkLabel1.Text + "CN"
                myframe.LinkLabel2.Visible = False
                myframe.LinkLabel3.Visible = False
                myframe.LinkLabel4.Visible = False
                If (Islicensed) Then
                    myframe.Label4.Text = "VelriVan Desktop Component Installed"
                Else
                    myframe.Label4.Text = "VelriVan Desktop Component. Unregistered"
                End If
            Else
                myframe.LinkLabel2.Text = UserInfo
                myframe.LinkLabel3.Text = CorpInfo
                myframe.Label4.Text = "VelriVan Desktop Component Installed"

                myframe.LinkLabel2.Visible = True
                myframe.LinkLabel3.Visible = True
                myframe.LinkLabel4.Visible = True


            End If
            ' ShowDialog blocks until the form closes, and a form shown modally is not disposed on
            ' close, so the Dispose call releases it.
            myframe.ShowDialog()
            myframe.Dispose()
        End Sub


    End Class
End Namespace
