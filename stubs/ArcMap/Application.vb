' Stand-in for the host's application object (ArcMap's AppRef: IApplication, IMxApplication) and its
' document (IMxDocument) with the map in focus.
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Framework

Public Class MxApplication
    Implements IApplication, IMxApplication

    Public ReadOnly Property Document() As Object Implements IApplication.Document
        Get
            Return MxDocument
        End Get
    End Property

    Public ReadOnly Property MxDocument() As New MxDocument
End Class

Public Class MxDocument
    Implements IMxDocument

    Public ReadOnly Property FocusMap() As IMap = New MapClass Implements IMxDocument.FocusMap
End Class
