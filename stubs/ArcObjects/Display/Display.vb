' Stand-in for the host's ESRI.ArcGIS.Display colour and cancel tracker: IColor with RgbColor
' (RgbColorClass; RGB is the colour as a Win32 RGB value, red in the lowest byte) and CancelTracker
' (CancelTrackerClass: an ITrackCancel that goes on until Cancel is called).
Imports ESRI.ArcGIS.esriSystem

Namespace ESRI.ArcGIS.Display
    Public Interface IColor
        Property RGB() As Integer
    End Interface

    Public Class RgbColor
        Implements IColor
        Public Property RGB() As Integer Implements IColor.RGB
    End Class

    Public Class RgbColorClass
        Inherits RgbColor
    End Class

    Public Class CancelTracker
        Implements ITrackCancel

        Private m_cancelled As Boolean

        Public Property CheckTime() As Integer Implements ITrackCancel.CheckTime

        Public Sub Cancel()
            m_cancelled = True
        End Sub

        Public Function [Continue]() As Boolean Implements ITrackCancel.Continue
            Return Not m_cancelled
        End Function
    End Class

    Public Class CancelTrackerClass
        Inherits CancelTracker
    End Class
End Namespace
