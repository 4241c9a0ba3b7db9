' Stand-in for the host's ESRI.ArcGIS.esriSystem.IArray and its class Array (ArrayClass): an ordered
' list of objects.
Namespace ESRI.ArcGIS.esriSystem
    ''' <summary>
    ''' Unlike ESRI's IArray, this stub has no Insert, Remove or RemoveAll.
    ''' </summary>
    Public Interface IArray
        ReadOnly Property Count() As Integer
        ReadOnly Property Element(ByVal index As Integer) As Object
        Sub Add(ByVal unk As Object)
    End Interface

    Public Class Array
        Implements IArray

        Private ReadOnly m_items As New List(Of Object)

        Public ReadOnly Property Count() As Integer Implements IArray.Count
            Get
                Return m_items.Count
            End Get
        End Property

        Public ReadOnly Property Element(ByVal index As Integer) As Object Implements IArray.Element
            Get
                Return m_items(index)
            End Get
        End Property

        Public Sub Add(ByVal unk As Object) Implements IArray.Add
            m_items.Add(unk)
        End Sub
    End Class

    Public Class ArrayClass
        Inherits Array
    End Class
End Namespace
