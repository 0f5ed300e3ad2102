' Obtains a .NET Remoting proxy to the ICommunicationService published as SWOODCenterObj, over a
' TCP or IPC client channel chosen by the shared connection settings. It also unregisters that
' channel on request. The shared m_Channel holds the channel in use: ConnectServer acts only while
' it is Nothing, and DisconnectConnectServer unregisters it and resets it.
Imports QuateTor.Actions.Import_Export
Imports QuateTor.Actions.SWOOD

Imports EFICAD.SWOOD.SWOODCenter.Interfaces
Imports EFICAD.SWOOD.SWOODCenter.SharedInterfaces

Imports System.Xml.Serialization
Imports System.Runtime.Remoting
Imports System.Runtime.Remoting.Channels
Imports System.Runtime.Remoting.Channels.Tcp
Imports System.Runtime.Remoting.Channels.Ipc

Friend Class SCServerConnexion

    'La methode de connexion par défaut ('TCP' / 'IPC') et paramètres de connexion
    Friend Shared SERVER_TYPE As String = "TCP"
    Friend Shared IPCNAME As String = "SWOODCenter"
    Friend Shared TCPPORT As Integer = 9000
    Friend Shared TCPHOST As String = "127.0.0.1"


    Private Shared m_Channel As Channels.IChannel = Nothing

    ''' <summary>
    ''' Returns the proxy, or Nothing when the type is neither TCP nor IPC, when a channel is
    ''' already held, or when proxy creation throws or yields Nothing. After a success m_Channel
    ''' stays set, so a later call returns Nothing until DisconnectConnectServer runs. For IPC, an
    ''' already registered "ipc client" channel is kept in m_Channel, but no proxy is made.
    ''' </summary>
    Friend Shared Function ConnectServer() As ICommunicationService
        Try
            Dim SWOODCenterServer As ICommunicationService = Nothing
            If m_Channel Is Nothing Then

                If SERVER_TYPE = "TCP" Then
                    ' A channel already registered under the name tcp is reused; a new client
                    ' channel is registered only when none exists.
                    m_Channel = ChannelServices.GetChannel("tcp")
                    If (m_Channel Is Nothing) Then
                        m_Channel = New TcpClientChannel()
                        ChannelServices.RegisterChannel(m_Channel, False)
                    End If
                    Try
                        ' Activator.GetObject builds the proxy locally without contacting the
                        ' server, so an unreachable server is not detected at this point.
                        SWOODCenterServer = CType(Activator.GetObject(GetType(ICommunicationService), "TCP://" & TCPHOST & ":" & TCPPORT & "/SWOODCenterObj"), ICommunicationService)
                        If (SWOODCenterServer IsNot Nothing) Then Return SWOODCenterServer
                    Catch

                    End Try
                    ' On failure the channel is unregistered and m_Channel cleared, so the next
                    ' call starts over.
                    ChannelServices.UnregisterChannel(m_Channel)
                    m_Channel = ChannelServices.GetChannel(m_Channel.ChannelName)
                    m_Channel = Nothing
                ElseIf SERVER_TYPE = "IPC" Then
                    m_Channel = ChannelServices.GetChannel("ipc client")
                    If m_Channel Is Nothing Then
                        m_Channel = New IpcClientChannel()
                        ChannelServices.RegisterChannel(m_Channel, False)
                        Try
                            SWOODCenterServer = CType(Activator.GetObject(GetType(ICommunicationService), "ipc://" & IPCNAME & "/SWOODCenterObj"), ICommunicationService)
                            If SWOODCenterServer IsNot Nothing Then Return SWOODCenterServer
                        Catch ex As Exception

                        End Try
                        ChannelServices.UnregisterChannel(m_Channel)
                        m_Channel = ChannelServices.GetChannel(m_Channel.ChannelName)
                        m_Channel = Nothing
                    End If
                End If
            End If
            Return Nothing
        Catch ex As Exception
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Unregisters the held channel and clears m_Channel. It returns True also when no channel was
    ''' held, and False only if unregistering throws.
    ''' </summary>
    Friend Shared Function DisconnectConnectServer() As Boolean
        Try
            If m_Channel IsNot Nothing Then
                ChannelServices.UnregisterChannel(m_Channel)
                m_Channel = ChannelServices.GetChannel(m_Channel.ChannelName)
                m_Channel = Nothing
            End If
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

End Class
