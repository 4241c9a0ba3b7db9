' Stand-in for the host's geoprocessing messages, ESRI.ArcGIS.Geodatabase.IGPMessage, IGPMessages,
' esriGPMessageType and the classes GPMessage and GPMessages (GPMessagesClass): the messages a tool's
' Validate and Execute give, kept in order.
Namespace ESRI.ArcGIS.Geodatabase
    Public Enum esriGPMessageType
        esriGPMessageTypeInformative = 0
        esriGPMessageTypeProcessDefinition = 1
        esriGPMessageTypeProcessStart = 2
        esriGPMessageTypeProcessStop = 3
        esriGPMessageTypeWarning = 50
        esriGPMessageTypeError = 100
        esriGPMessageTypeEmpty = 101
        esriGPMessageTypeGDBError = 102
        esriGPMessageTypeAbort = 200
    End Enum

    ''' <summary>
    ''' Unlike ArcObjects' IGPMessage, this one has no IsWarning, IsInformational or IsAbort, so
    ''' callers here can test only IsError or compare Type.
    ''' </summary>
    Public Interface IGPMessage
        Property Type() As esriGPMessageType
        Property Description() As String
        Property ErrorCode() As Integer
        ReadOnly Property IsError() As Boolean
    End Interface

    ''' <summary>
    ''' Unlike ArcObjects' IGPMessages, this interface has no AddMessage, AddAbort or MaxSeverity,
    ''' so code that calls them does not compile against this stub.
    ''' </summary>
    Public Interface IGPMessages
        ReadOnly Property Count() As Integer
        Function GetMessage(ByVal index As Integer) As IGPMessage
        Sub Add(ByVal message As IGPMessage)
        Sub AddError(ByVal errorCode As Integer, ByVal description As String)
        Sub AddWarning(ByVal description As String)
        Sub ReplaceError(ByVal index As Integer, ByVal errorCode As Integer, ByVal description As String)
        Sub ReplaceWarning(ByVal index As Integer, ByVal description As String)
        Sub ReplaceMessage(ByVal index As Integer, ByVal description As String)
    End Interface

    Public Class GPMessage
        Implements IGPMessage

        Public Property Type() As esriGPMessageType = esriGPMessageType.esriGPMessageTypeEmpty Implements IGPMessage.Type
        Public Property Description() As String = "" Implements IGPMessage.Description
        Public Property ErrorCode() As Integer Implements IGPMessage.ErrorCode

        Public ReadOnly Property IsError() As Boolean Implements IGPMessage.IsError
            Get
                Return Type = esriGPMessageType.esriGPMessageTypeError
            End Get
        End Property
    End Class

    Public Class GPMessages
        Implements IGPMessages

        Private ReadOnly m_messages As New List(Of IGPMessage)

        Public ReadOnly Property Count() As Integer Implements IGPMessages.Count
            Get
                Return m_messages.Count
            End Get
        End Property

        Public Function GetMessage(ByVal index As Integer) As IGPMessage Implements IGPMessages.GetMessage
            Return m_messages(index)
        End Function

        Public Sub Add(ByVal message As IGPMessage) Implements IGPMessages.Add
            m_messages.Add(message)
        End Sub

        Public Sub AddError(ByVal errorCode As Integer, ByVal description As String) Implements IGPMessages.AddError
            Add(New GPMessage With {.Type = esriGPMessageType.esriGPMessageTypeError, .ErrorCode = errorCode, .Description = description})
        End Sub

        Public Sub AddWarning(ByVal description As String) Implements IGPMessages.AddWarning
            Add(New GPMessage With {.Type = esriGPMessageType.esriGPMessageTypeWarning, .Description = description})
        End Sub

        ''' <summary>Makes the message at the index an error with this code and text.</summary>
        Public Sub ReplaceError(ByVal index As Integer, ByVal errorCode As Integer, ByVal description As String) Implements IGPMessages.ReplaceError
            m_messages(index) = New GPMessage With {.Type = esriGPMessageType.esriGPMessageTypeError, .ErrorCode = errorCode, .Description = description}
        End Sub

        ''' <summary>Makes the message at the index an informative one (neither error nor warning) with this text.</summary>
        Public Sub ReplaceMessage(ByVal index As Integer, ByVal description As String) Implements IGPMessages.ReplaceMessage
            m_messages(index) = New GPMessage With {.Type = esriGPMessageType.esriGPMessageTypeInformative, .Description = description}
        End Sub

        ''' <summary>Makes the message at the index a warning with this text.</summary>
        Public Sub ReplaceWarning(ByVal index As Integer, ByVal description As String) Implements IGPMessages.ReplaceWarning
            m_messages(index) = New GPMessage With {.Type = esriGPMessageType.esriGPMessageTypeWarning, .Description = description}
        End Sub
    End Class

    Public Class GPMessagesClass
        Inherits GPMessages
    End Class
End Namespace
