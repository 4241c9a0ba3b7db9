' Stand-in for the host's application object (ArcMap's AppRef: IApplication, IMxApplication) with its
' editor extension, and its document (IMxDocument) with the map in focus.
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.Framework

Public Class MxApplication
    Implements IApplication, IMxApplication

    Public ReadOnly Property Document() As Object Implements IApplication.Document
        Get
            Return MxDocument
        End Get
    End Property

    Public ReadOnly Property MxDocument() As New MxDocument

    Private ReadOnly m_editor As New EditorClass

    Public Function FindExtensionByName(ByVal extensionName As String) As Object Implements IApplication.FindExtensionByName
        Return If(extensionName = "ESRI Object Editor", m_editor, Nothing)
    End Function
End Class

Public Class MxDocument
    Implements IMxDocument

    Public ReadOnly Property FocusMap() As IMap = New MapClass Implements IMxDocument.FocusMap
End Class
