' Stand-in for the host's application interfaces: ESRI.ArcGIS.Framework.IApplication and
' ESRI.ArcGIS.ArcMapUI.IMxApplication.
Namespace ESRI.ArcGIS.Framework
    Public Interface IApplication
        ReadOnly Property Document() As Object
        Function FindExtensionByName(ByVal extensionName As String) As Object
    End Interface
End Namespace

Namespace ESRI.ArcGIS.ArcMapUI
    Public Interface IMxApplication
    End Interface
End Namespace
