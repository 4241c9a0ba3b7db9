' Stand-in for the host's ESRI.ArcGIS.esriSystem.IName (a name object that stands for another
' object), UID (a class or interface key, IUID, UIDClass) and ITrackCancel (the progress and cancel tracker
' that a geoprocessing tool is given).
Namespace ESRI.ArcGIS.esriSystem
    Public Interface IName
    End Interface

    Public Interface ITrackCancel
        Property CheckTime() As Integer
        Function [Continue]() As Boolean
    End Interface

    Public Interface IUID
        Property Value() As Object
    End Interface

    Public Class UID
        Implements IUID

        ''' <summary>The key: a class id or ProgId.</summary>
        Public Property Value() As Object Implements IUID.Value
    End Class

    Public Class UIDClass
        Inherits UID
    End Class
End Namespace
