Imports System.IO
Imports System.Net
Imports System.Net.Sockets

''' <summary>A small SMTP server on 127.0.0.1 that takes one mail and keeps the recipients and the data.</summary>
Friend Class SmtpListener
    ''' <summary>
    ''' Port 0 lets the system choose a free port. The Port property reads the port actually bound.
    ''' </summary>
    Private ReadOnly _listener As New TcpListener(IPAddress.Loopback, 0)
    Private ReadOnly _session As Task
    Public ReadOnly Recipients As New List(Of String)
    Public ReadOnly Data As New Text.StringBuilder

    Public Sub New()
        _listener.Start()
        ' The single session runs on a pool thread. The returned task is what Wait blocks on.
        _session = Task.Run(Sub() Serve())
    End Sub

    Public ReadOnly Property Port As Integer
        Get
            Return DirectCast(_listener.LocalEndpoint, IPEndPoint).Port
        End Get
    End Property

    Private Sub Serve()
        ' Only one client is accepted. AutoFlush sends each reply at once, and the CR LF newline
        ' matches SMTP line endings.
        Using client = _listener.AcceptTcpClient(), stream = client.GetStream(), reader As New StreamReader(stream), writer As New StreamWriter(stream) With {.AutoFlush = True, .NewLine = vbCrLf}
            writer.WriteLine("220 localhost")
            Do
                Dim line As String = reader.ReadLine()
                If line Is Nothing Then Exit Do
                ' Only the uppercase copy is used for matching, so the recipient address keeps its
                ' original case.
                Dim command As String = line.ToUpperInvariant()
                ' "RCPT TO:" has 8 characters. The rest is stripped of angle brackets and spaces.
                If command.StartsWith("RCPT TO:") Then Recipients.Add(line.Substring(8).Trim("<"c, ">"c, " "c))
                If command = "DATA" Then
                    writer.WriteLine("354 go on")
                    Do
                        line = reader.ReadLine()
                        ' A line holding only a dot ends the data. The lines before it are kept as
                        ' received.
                        If line = "." Then Exit Do
                        Data.AppendLine(line)
                    Loop
                    writer.WriteLine("250 queued")
                ElseIf command = "QUIT" Then
                    writer.WriteLine("221 bye")
                    Exit Do
                Else
                    ' Every other command, such as the greeting or the sender, gets a plain 250
                    ' reply.
                    writer.WriteLine("250 ok")
                End If
            Loop
        End Using
        ' The listener stops after its one session, so no further mail can be taken.
        _listener.Stop()
    End Sub

    ''' <summary>Waits for the mail session to end.</summary>
    Public Sub Wait(Optional timeout As Integer = 5000)
        ' Wait returns after the timeout even if the session has not ended (5 seconds by default).
        _session.Wait(timeout)
    End Sub
End Class
