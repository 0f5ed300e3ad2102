' Stand-in for Microsoft SQL Server: the TDS 7.4 protocol as far as System.Data.SqlClient uses it
' (prelogin without encryption, login7, SQL batches, RPC / sp_executesql, transaction manager
' requests, attention), answering with result sets, row counts and ERROR tokens.
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text

Namespace SqlServer

    ''' <summary>Listens on a port; one thread and one Session per client connection.</summary>
    Public Class TdsServer
        Private ReadOnly _listener As TcpListener
        Public ReadOnly DataFolder As String

        Public Sub New(port As Integer, dataFolder As String)
            Me.DataFolder = dataFolder
            Directory.CreateDirectory(dataFolder)
            _listener = New TcpListener(IPAddress.Loopback, port)
        End Sub

        Public ReadOnly Property Port As Integer
            Get
                Return DirectCast(_listener.LocalEndpoint, IPEndPoint).Port
            End Get
        End Property

        Public Sub Start()
            _listener.Start()
            Dim t As New Threading.Thread(AddressOf AcceptLoop) With {.IsBackground = True}
            t.Start()
        End Sub

        Public Sub [Stop]()
            _listener.Stop()
        End Sub

        Private Sub AcceptLoop()
            Do
                Dim client As TcpClient
                Try
                    client = _listener.AcceptTcpClient()
                Catch ex As Exception
                    Return
                End Try
                Dim t As New Threading.Thread(Sub() Call New TdsConnection(client, Me).Run()) With {.IsBackground = True}
                t.Start()
            Loop
        End Sub
    End Class

    ''' <summary>Token stream of one response message.</summary>
    Public Class TokenWriter
        Public ReadOnly Buffer As New MemoryStream
        Public ReadOnly W As New BinaryWriter(Buffer, Encoding.Unicode)
        ''' <summary>The writer that a finished result set is copied into.</summary>
        Public Into As TokenWriter

        Public Sub BVarchar(s As String)
            s = If(s, "")
            W.Write(CByte(s.Length)) : W.Write(Encoding.Unicode.GetBytes(s))
        End Sub

        Public Sub UsVarchar(s As String)
            s = If(s, "")
            W.Write(CUShort(s.Length)) : W.Write(Encoding.Unicode.GetBytes(s))
        End Sub

        Public Sub EnvChange(type As Byte, newValue As String, oldValue As String)
            Dim body As New TokenWriter
            body.W.Write(type) : body.BVarchar(newValue) : body.BVarchar(oldValue)
            Token(&HE3, body)
        End Sub

        Public Sub EnvChangeBytes(type As Byte, newValue As Byte(), oldValue As Byte())
            Dim body As New TokenWriter
            body.W.Write(type)
            body.W.Write(CByte(newValue.Length)) : body.W.Write(newValue)
            body.W.Write(CByte(oldValue.Length)) : body.W.Write(oldValue)
            Token(&HE3, body)
        End Sub

        ''' <summary>A token with a USHORT length before its body.</summary>
        Public Sub Token(type As Byte, body As TokenWriter)
            W.Write(type) : W.Write(CUShort(body.Buffer.Length)) : W.Write(body.Buffer.ToArray())
        End Sub

        Public Sub Done(token As Byte, status As Integer, curCmd As Integer, count As Long)
            W.Write(token) : W.Write(CUShort(status)) : W.Write(CUShort(curCmd)) : W.Write(count)
        End Sub

        Public Sub [Error](number As Integer, severity As Byte, message As String, Optional info As Boolean = False)
            Dim body As New TokenWriter
            body.W.Write(number) : body.W.Write(CByte(1)) : body.W.Write(severity)
            body.UsVarchar(message) : body.BVarchar("SqlServer") : body.BVarchar("") : body.W.Write(1)
            Token(If(info, CByte(&HAB), CByte(&HAA)), body)
        End Sub
    End Class

    ''' <summary>One client connection: reads request messages and writes the answers.</summary>
    Public Class TdsConnection
        Private ReadOnly _client As TcpClient
        Private ReadOnly _stream As NetworkStream
        Private ReadOnly _session As Session
        Private _packetSize As Integer = 4096
        ' The default collation sent to the client: Latin1_General_CI_AS.
        Friend Shared ReadOnly Collation As Byte() = {&H9, &H4, &HD0, &H0, &H34}

        Public Sub New(client As TcpClient, server As TdsServer)
            _client = client
            _stream = client.GetStream()
            _session = New Session(server.DataFolder)
        End Sub

        Public Sub Run()
            Try
                Do
                    Dim type As Byte
                    Dim payload = ReadMessage(type)
                    If payload Is Nothing Then Exit Do
                    Dim w As New TokenWriter
                    Select Case type
                        Case &H12 : Send(PreloginResponse()) : Continue Do
                        Case &H10 : Login(payload, w)
                        Case &H1 : _session.ExecuteBatch(Encoding.Unicode.GetString(payload, SkipHeaders(payload), payload.Length - SkipHeaders(payload)), Nothing, w, False)
                        Case &H3 : Rpc(payload, w)
                        Case &HE : _session.TransactionRequest(payload, SkipHeaders(payload), w)
                        ' An attention request gets a DONE with the attention flag at once. The
                        ' request it targets has already run to its end when it was read, so
                        ' nothing is cancelled here, whereas SQL Server stops the batch that is
                        ' still running.
                        Case &H6 : w.Done(&HFD, &H20, 0, 0)
                        Case Else
                            ' Every other request type gets error 4002 here, including the
                            ' bulk-load data that SqlBulkCopy sends, whereas SQL Server accepts
                            ' bulk loads.
                            w.Error(4002, 16, "The incoming request type " & type & " is not supported.")
                            w.Done(&HFD, 2, 0, 0)
                    End Select
                    Send(w.Buffer.ToArray())
                Loop
            Catch ex As IOException
            Catch ex As ObjectDisposedException
            Finally
                _session.Dispose()
                _client.Close()
            End Try
        End Sub

        Private Function ReadExactly(count As Integer) As Byte()
            Dim buf(count - 1) As Byte, read = 0
            While read < count
                Dim n = _stream.Read(buf, read, count - read)
                If n = 0 Then Return Nothing
                read += n
            End While
            Return buf
        End Function

        ''' <summary>Reads packets up to the end of message; Nothing when the client has gone.</summary>
        Private Function ReadMessage(ByRef type As Byte) As Byte()
            Dim ms As New MemoryStream
            Do
                Dim header = ReadExactly(8)
                If header Is Nothing Then Return Nothing
                type = header(0)
                Dim length = (CInt(header(2)) << 8) Or header(3)
                Dim body = ReadExactly(length - 8)
                If body Is Nothing Then Return Nothing
                ms.Write(body, 0, body.Length)
                If (header(1) And 1) <> 0 Then Return ms.ToArray()
            Loop
        End Function

        Private Sub Send(data As Byte())
            Dim offset = 0, packetId As Byte = 1
            Do
                Dim size = Math.Min(_packetSize - 8, data.Length - offset)
                Dim last = offset + size >= data.Length
                Dim packet(size + 7) As Byte
                packet(0) = 4 : packet(1) = If(last, CByte(1), CByte(0))
                packet(2) = CByte((size + 8) >> 8) : packet(3) = CByte((size + 8) And &HFF)
                packet(6) = packetId : packetId = CByte((packetId + 1) And &HFF)
                Array.Copy(data, offset, packet, 8, size)
                _stream.Write(packet, 0, packet.Length)
                offset += size
                If last Then Exit Do
            Loop
        End Sub

        Private Shared Function SkipHeaders(payload As Byte()) As Integer
            ' ALL_HEADERS: a DWORD total length that counts itself.
            If payload.Length < 4 Then Return 0
            Dim total = BitConverter.ToInt32(payload, 0)
            Return If(total >= 4 AndAlso total <= payload.Length, total, 0)
        End Function

        Private Shared Function PreloginResponse() As Byte()
            ' Options: VERSION, ENCRYPTION (not supported), INSTOPT, THREADID, MARS (off).
            Dim options = {New Byte() {0, 14, 0, 0, 0, 0}, New Byte() {2}, New Byte() {0}, New Byte() {0, 0, 0, 0}, New Byte() {0}}
            Dim ms As New MemoryStream
            Dim offset = options.Length * 5 + 1
            For i = 0 To options.Length - 1
                ms.WriteByte(CByte(i)) : ms.WriteByte(CByte(offset >> 8)) : ms.WriteByte(CByte(offset And &HFF))
                ms.WriteByte(0) : ms.WriteByte(CByte(options(i).Length))
                offset += options(i).Length
            Next
            ms.WriteByte(&HFF)
            For Each o In options
                ms.Write(o, 0, o.Length)
            Next
            Return ms.ToArray()
        End Function

        Private Shared Function LoginString(p As Byte(), pos As Integer) As String
            Dim offset = BitConverter.ToUInt16(p, pos), length = BitConverter.ToUInt16(p, pos + 2)
            Return Encoding.Unicode.GetString(p, offset, length * 2)
        End Function

        Private Sub Login(p As Byte(), w As TokenWriter)
            Dim requested = BitConverter.ToInt32(p, 8)
            Dim database = LoginString(p, 68)
            If database = "" Then database = "master"
            ' SQL logins and integrated security are both accepted: the stand-in keeps no logins.
            Dim err = _session.Use(database)
            If err IsNot Nothing Then
                w.Error(4060, 11, err)
                w.Done(&HFD, 2, 0, 0)
                Return
            End If
            w.EnvChange(1, _session.DatabaseName, "master")
            w.EnvChangeBytes(7, Collation, New Byte() {})
            Dim ack As New TokenWriter
            ack.W.Write(CByte(1)) : ack.W.Write(New Byte() {&H74, 0, 0, 4})
            ack.BVarchar("Microsoft SQL Server") : ack.W.Write(New Byte() {14, 0, 0, 0})
            w.Token(&HAD, ack)
            If requested >= 512 AndAlso requested <= 32767 Then _packetSize = requested
            w.EnvChange(4, _packetSize.ToString(), "4096")
            w.Done(&HFD, 0, 0, 0)
        End Sub

        ''' <summary>RPC: sp_executesql (statement, declarations, values) or a named procedure.</summary>
        Private Sub Rpc(p As Byte(), w As TokenWriter)
            Dim r As New TdsReader(p, SkipHeaders(p))
            Dim nameLength = r.UShort()
            Dim procName As String
            If nameLength = &HFFFF Then
                Dim id = r.UShort()
                ' Of the procedure ids only 10 is given a name. Others, such as sp_prepare and
                ' sp_execute, reach error 2812 below, though SQL Server runs them.
                procName = If(id = 10, "sp_executesql", "proc#" & id)
            Else
                procName = r.Chars(nameLength)
            End If
            r.UShort() ' option flags
            Dim values As New List(Of KeyValuePair(Of String, Object))
            While r.Position < p.Length AndAlso p(r.Position) <> &H80 AndAlso p(r.Position) <> &HFF
                Dim name = r.Chars(r.Byte())
                ' The status byte that marks a parameter as by-reference is dropped, so output
                ' parameters act as plain inputs, whereas SQL Server sends their values back after
                ' the call.
                r.Byte() ' status flags
                values.Add(New KeyValuePair(Of String, Object)(name, r.TypedValue()))
            End While
            If procName.Equals("sp_executesql", StringComparison.OrdinalIgnoreCase) AndAlso values.Count > 0 Then
                Dim parameters As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
                For Each v In values.Skip(2)
                    parameters(v.Key) = v.Value
                Next
                _session.ExecuteBatch(CStr(values(0).Value), parameters, w, True)
            Else
                ' Every call by name except sp_executesql ends here as a missing procedure, as
                ' with CommandType.StoredProcedure, whereas SQL Server runs any stored procedure
                ' that exists.
                w.Error(2812, 16, "Could not find stored procedure '" & procName & "'.")
                w.Done(&HFE, 2, 0, 0)
            End If
        End Sub
    End Class

    ''' <summary>Reads the typed values of RPC parameters.</summary>
    Public Class TdsReader
        Private ReadOnly _p As Byte()
        Public Position As Integer

        Public Sub New(p As Byte(), position As Integer)
            _p = p : Me.Position = position
        End Sub

        Public Function [Byte]() As Byte
            Position += 1 : Return _p(Position - 1)
        End Function
        Public Function [UShort]() As Integer
            Position += 2 : Return BitConverter.ToUInt16(_p, Position - 2)
        End Function
        Public Function Int() As Integer
            Position += 4 : Return BitConverter.ToInt32(_p, Position - 4)
        End Function
        Public Function Bytes(count As Integer) As Byte()
            Dim b(count - 1) As Byte
            Array.Copy(_p, Position, b, 0, count) : Position += count
            Return b
        End Function
        Public Function Chars(count As Integer) As String
            Return Encoding.Unicode.GetString(Bytes(count * 2))
        End Function

        Private Function Plp() As Byte()
            Dim total = BitConverter.ToUInt64(_p, Position) : Position += 8
            If total = ULong.MaxValue Then Return Nothing
            Dim ms As New MemoryStream
            Do
                Dim chunk = Int()
                If chunk = 0 Then Exit Do
                ms.Write(_p, Position, chunk) : Position += chunk
            Loop
            Return ms.ToArray()
        End Function

        ''' <summary>TYPE_INFO followed by the value, as a .NET value or DBNull.</summary>
        Public Function TypedValue() As Object
            Dim type = [Byte]()
            Select Case type
                Case &H26, &H68, &H6D, &H6F, &H6E, &H24 ' INTN BITN FLTN DATETIMN MONEYN GUID
                    [Byte]()
                    Dim len = [Byte]()
                    If len = 0 Then Return DBNull.Value
                    Dim b = Bytes(len)
                    Select Case type
                        Case &H26 : Return If(len = 1, CLng(b(0)), If(len = 2, CLng(BitConverter.ToInt16(b, 0)), If(len = 4, CLng(BitConverter.ToInt32(b, 0)), BitConverter.ToInt64(b, 0))))
                        Case &H68 : Return b(0) <> 0
                        Case &H6D : Return If(len = 4, CDbl(BitConverter.ToSingle(b, 0)), BitConverter.ToDouble(b, 0))
                        Case &H6F
                            If len = 4 Then Return New DateTime(1900, 1, 1).AddDays(BitConverter.ToUInt16(b, 0)).AddMinutes(BitConverter.ToUInt16(b, 2))
                            Return New DateTime(1900, 1, 1).AddDays(BitConverter.ToInt32(b, 0)).AddMilliseconds(Math.Round(BitConverter.ToUInt32(b, 4) * 10 / 3.0))
                        Case &H6E
                            Dim v = If(len = 4, CLng(BitConverter.ToInt32(b, 0)), (CLng(BitConverter.ToInt32(b, 0)) << 32) Or BitConverter.ToUInt32(b, 4))
                            Return v / 10000D
                        Case Else : Return New Guid(b)
                    End Select
                Case &H30, &H34, &H38, &H7F, &H32, &H3B, &H3E ' fixed-length types
                    Select Case type
                        Case &H30 : Return CLng([Byte]())
                        Case &H34 : Return CLng(BitConverter.ToInt16(Bytes(2), 0))
                        Case &H38 : Return CLng(Int())
                        Case &H7F : Return BitConverter.ToInt64(Bytes(8), 0)
                        Case &H32 : Return [Byte]() <> 0
                        Case &H3B : Return CDbl(BitConverter.ToSingle(Bytes(4), 0))
                        Case Else : Return BitConverter.ToDouble(Bytes(8), 0)
                    End Select
                Case &H6A, &H6C ' DECIMALN NUMERICN
                    [Byte]() : [Byte]()
                    Dim scale = [Byte]()
                    Dim len = [Byte]()
                    If len = 0 Then Return DBNull.Value
                    Dim sign = [Byte]()
                    Dim b = Bytes(len - 1)
                    Dim ints(3) As Integer
                    For i = 0 To Math.Min(3, b.Length \ 4 - 1)
                        ints(i) = BitConverter.ToInt32(b, i * 4)
                    Next
                    Return New Decimal(ints(0), ints(1), ints(2), sign = 0, scale)
                Case &H28 ' DATEN
                    Dim len = [Byte]()
                    If len = 0 Then Return DBNull.Value
                    Dim b = Bytes(3)
                    Return New DateTime(1, 1, 1).AddDays(b(0) Or (CInt(b(1)) << 8) Or (CInt(b(2)) << 16))
                Case &H29, &H2A, &H2B ' TIMEN DATETIME2N DATETIMEOFFSETN
                    Dim scale = [Byte]()
                    Dim len = [Byte]()
                    If len = 0 Then Return DBNull.Value
                    Dim b = Bytes(len)
                    Dim timeLen = If(scale <= 2, 3, If(scale <= 4, 4, 5))
                    Dim ticks As Long = 0
                    For i = timeLen - 1 To 0 Step -1
                        ticks = (ticks << 8) Or b(i)
                    Next
                    ticks *= CLng(Math.Pow(10, 7 - scale))
                    If type = &H29 Then Return New DateTime(ticks)
                    Dim days = b(timeLen) Or (CInt(b(timeLen + 1)) << 8) Or (CInt(b(timeLen + 2)) << 16)
                    Dim value = New DateTime(1, 1, 1).AddDays(days).AddTicks(ticks)
                    If type = &H2B Then value = value.AddMinutes(BitConverter.ToInt16(b, timeLen + 3))
                    Return value
                Case &HE7, &HA7, &HEF, &HAF, &HA5, &HAD ' character and binary types with USHORT length
                    Dim maxLen = [UShort]()
                    Dim isText = type <> &HA5 AndAlso type <> &HAD
                    If isText Then Bytes(5)
                    Dim b As Byte()
                    If maxLen = &HFFFF Then
                        b = Plp()
                    Else
                        Dim len = [UShort]()
                        b = If(len = &HFFFF, Nothing, Bytes(len))
                    End If
                    If b Is Nothing Then Return DBNull.Value
                    If Not isText Then Return b
                    Return If(type = &HE7 OrElse type = &HEF, Encoding.Unicode.GetString(b), Encoding.GetEncoding(1252).GetString(b))
                Case &H63, &H23, &H22 ' NTEXT TEXT IMAGE
                    Int()
                    If type <> &H22 Then Bytes(5)
                    Dim len = Int()
                    If len = -1 Then Return DBNull.Value
                    Dim b = Bytes(len)
                    Return If(type = &H63, Encoding.Unicode.GetString(b), If(type = &H23, Encoding.GetEncoding(1252).GetString(b), CObj(b)))
                Case &HF1 ' XML
                    [Byte]()
                    Dim b = Plp()
                    Return If(b Is Nothing, DBNull.Value, CObj(Encoding.Unicode.GetString(b)))
                Case Else
                    Throw New NotSupportedException("Parameter type 0x" & type.ToString("X2") & " is not supported.")
            End Select
        End Function
    End Class

End Namespace
