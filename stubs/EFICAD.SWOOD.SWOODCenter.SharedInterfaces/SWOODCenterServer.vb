' Plain stand-in for the SWOOD Center server (a host program, not rebuilt): it serves
' ICommunicationService as "SWOODCenterObj" over TCP on 127.0.0.1 and keeps what it is sent.
Imports System.Runtime.Remoting
Imports System.Runtime.Remoting.Channels
Imports System.Runtime.Remoting.Channels.Tcp

Namespace EFICAD.SWOOD.SWOODCenter.SharedInterfaces

    Public Class SWOODCenterServer
        Inherits MarshalByRefObject
        Implements ICommunicationService

        ''' <summary>The queries received, in order.</summary>
        Public Shared ReadOnly Received As New List(Of SharedJobQuery)
        Private Shared _channel As TcpServerChannel

        ''' <summary>Starts serving on the port (once per process).</summary>
        Public Shared Sub Start(Optional port As Integer = 9000)
            If _channel IsNot Nothing Then Return
            Dim props As New Hashtable From {{"name", "SWOODCenter"}, {"port", port}, {"bindTo", "127.0.0.1"}}
            _channel = New TcpServerChannel(props, Nothing)
            ChannelServices.RegisterChannel(_channel, False)
            RemotingConfiguration.RegisterWellKnownServiceType(GetType(SWOODCenterServer), "SWOODCenterObj", WellKnownObjectMode.Singleton)
        End Sub

        ''' <summary>Records each query and marks it as handled, with the status "Created". A call holding a
        ''' query without article code is refused whole: 1, nothing created.</summary>
        Public Function ExecuteJobsQueries(ByRef queries As SharedJobsQueries) As Integer Implements ICommunicationService.ExecuteJobsQueries
            If queries Is Nothing Then Return 0
            For i As Integer = 1 To queries.Count
                If String.IsNullOrEmpty(queries(i).m_JobData.m_SCJobArtCode) Then Return 1
            Next
            SyncLock Received
                For i As Integer = 1 To queries.Count
                    queries(i).m_QueryStatus = 1
                    queries(i).m_JobData.m_SCStatus = "Created"
                    Received.Add(queries(i))
                Next
            End SyncLock
            Return 0
        End Function

        Public Overrides Function InitializeLifetimeService() As Object
            Return Nothing
        End Function

    End Class

End Namespace
