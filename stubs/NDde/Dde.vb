' Stand-in for the NDde library (DDE conversations), which is not served here and DDE is Windows
' only: a server registers its service name in this process, a client connects to a registered
' service and hands each Execute command to that server.
Namespace Client

    Public Class DdeClient
        Implements IDisposable

        Private _server As Server.DdeServer
        Private _conversation As DdeConversation

        Public Sub New(service As String, topic As String)
            Me.Service = service
            Me.Topic = topic
        End Sub

        Public ReadOnly Property Service As String
        Public ReadOnly Property Topic As String
        Public ReadOnly Property IsConnected As Boolean
            Get
                Return _server IsNot Nothing
            End Get
        End Property

        Public Sub Connect()
            SyncLock Server.DdeServer.Registered
                If Not Server.DdeServer.Registered.TryGetValue(Service, _server) Then Throw New DdeException("The client failed to connect to " & Service & "|" & Topic & ".")
            End SyncLock
            _conversation = New DdeConversation(Service, Topic)
        End Sub

        ''' <summary>
        ''' The timeout argument is ignored in this stub: the server's OnExecute runs at once on the
        ''' calling thread, and the call returns only when it has finished. NDde instead waits at
        ''' most timeout milliseconds for the server to reply.
        ''' </summary>
        Public Sub Execute(command As String, timeout As Integer)
            If _server Is Nothing Then Throw New DdeException("The client is not connected.")
            If _server.Execute(_conversation, command) <> Server.ExecuteResult.Processed Then Throw New DdeException("The server did not process the command: " & command)
        End Sub

        Public Sub Disconnect()
            _server = Nothing
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Disconnect()
        End Sub

    End Class

End Namespace

Namespace Server

    Public Enum ExecuteResult
        Processed
        NotProcessed
        TooBusy
    End Enum

    Public MustInherit Class DdeServer
        Implements IDisposable

        Friend Shared ReadOnly Registered As New Dictionary(Of String, DdeServer)(StringComparer.OrdinalIgnoreCase)

        Public Sub New(service As String)
            Me.Service = service
        End Sub

        Public ReadOnly Property Service As String

        Public Sub Register()
            SyncLock Registered
                Registered(Service) = Me
            End SyncLock
        End Sub

        Public Sub Unregister()
            SyncLock Registered
                If Registered.ContainsKey(Service) AndAlso Registered(Service) Is Me Then Registered.Remove(Service)
            End SyncLock
        End Sub

        Friend Function Execute(conversation As DdeConversation, command As String) As ExecuteResult
            SyncLock Me
                Return OnExecute(conversation, command)
            End SyncLock
        End Function

        Protected MustOverride Function OnExecute(conversation As DdeConversation, command As String) As ExecuteResult

        Public Sub Dispose() Implements IDisposable.Dispose
            Unregister()
        End Sub

    End Class

End Namespace

Public Class DdeConversation
    Public Sub New(service As String, topic As String)
        Me.Service = service
        Me.Topic = topic
    End Sub
    Public ReadOnly Property Service As String
    Public ReadOnly Property Topic As String
End Class

Public Class DdeException
    Inherits Exception
    Public Sub New(message As String)
        MyBase.New(message)
    End Sub
End Class
