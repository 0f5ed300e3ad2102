' Stand-in for Microsoft SQL Server: one client session. Runs the T-SQL batches of the project on the
' session's SQLite database (one file <name>.db per database in the data folder) and writes the
' results as TDS tokens.
Imports System.IO
Imports System.Text
Imports Mono.Data.Sqlite

Namespace SqlServer

    ''' <summary>An error that ends the batch and goes back to the client as an ERROR token.</summary>
    Public Class SqlError
        Inherits Exception
        Public ReadOnly Number As Integer
        Public Sub New(number As Integer, message As String)
            MyBase.New(message)
            Me.Number = number
        End Sub
    End Class

    Public Class Session
        Implements IDisposable

        Private ReadOnly _folder As String
        Private _cn As SqliteConnection
        Public DatabaseName As String = ""
        Private _noCount, _fmtOnly, _browse As Boolean
        Private _tranCount As Integer
        Private _tranId As Long
        Private Shared _nextTranId As Long

        Shared Sub New()
            XmlFunctions.Register()
        End Sub

        Public Sub New(folder As String)
            _folder = folder
        End Sub

        Private Function FileOf(name As String) As String
            Return Path.Combine(_folder, name & ".db")
        End Function

        Private Shared Function ValidName(name As String) As Boolean
            Return name.Length > 0 AndAlso name.IndexOfAny(Path.GetInvalidFileNameChars()) < 0 AndAlso Not name.StartsWith(".")
        End Function

        ''' <summary>The databases: master and one file per database.</summary>
        Public Function DatabaseNames() As List(Of String)
            ' Only master and the .db files in the data folder are listed. SQL Server also has
            ' tempdb, model and msdb.
            Dim names = Directory.GetFiles(_folder, "*.db").Select(Function(f) Path.GetFileNameWithoutExtension(f)).ToList()
            If Not names.Contains("master", StringComparer.OrdinalIgnoreCase) Then names.Insert(0, "master")
            Return names
        End Function

        ''' <summary>Opens a database; the error text when it does not exist.</summary>
        Public Function Use(name As String) As String
            Dim file = FileOf(name)
            If Not ValidName(name) OrElse (Not name.Equals("master", StringComparison.OrdinalIgnoreCase) AndAlso Not IO.File.Exists(file)) Then
                Return "Cannot open database """ & name & """ requested by the login. The login failed."
            End If
            If _cn IsNot Nothing Then _cn.Dispose()
            _cn = New SqliteConnection("Data Source=" & file & ";Version=3;Default Timeout=60;Journal Mode=WAL")
            _cn.Open()
            Using cmd = _cn.CreateCommand()
                cmd.CommandText = "PRAGMA busy_timeout=60000;"
                cmd.ExecuteNonQuery()
            End Using
            DatabaseName = DatabaseNames().First(Function(n) n.Equals(name, StringComparison.OrdinalIgnoreCase))
            _tranCount = 0
            Return Nothing
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            If _cn IsNot Nothing Then _cn.Dispose()
            _cn = Nothing
        End Sub

#Region "Batches"

        ''' <summary>Runs a batch; an error ends it. inProc: the batch of an RPC (sp_executesql).</summary>
        Public Sub ExecuteBatch(sql As String, parameters As Dictionary(Of String, Object), w As TokenWriter, inProc As Boolean)
            Dim doneToken As Byte = If(inProc, CByte(&HFF), CByte(&HFD))
            Try
                Dim statements = Translator.Split(Translator.Tokenize(sql))
                Dim i = 0
                While i < statements.Count
                    Run(statements, i, True, parameters, w, doneToken)
                End While
            Catch ex As Exception
                If Environment.GetEnvironmentVariable("SQLSERVER_TRACE") IsNot Nothing Then Console.Error.WriteLine(sql & vbLf & ex.ToString())
                Dim number = 50000
                If TypeOf ex Is SqlError Then
                    number = DirectCast(ex, SqlError).Number
                ElseIf TypeOf ex Is SqliteException Then
                    number = ErrorNumber(ex.Message)
                End If
                ' Every error goes to the client with severity 16. SQL Server sends some of these
                ' numbers with a lower severity, such as 15 for syntax error 102 and 14 for
                ' duplicate key 2627.
                w.Error(number, 16, ErrorText(ex.Message))
                w.Done(If(inProc, CByte(&HFE), CByte(&HFD)), 2 Or If(_tranCount > 0, 4, 0), 0, 0)
                Return
            End Try
            If inProc Then
                w.W.Write(CByte(&H79)) : w.W.Write(0)
                w.Done(&HFE, If(_tranCount > 0, 4, 0), &HE0, 0)
            Else
                w.Done(&HFD, If(_tranCount > 0, 4, 0), 0, 0)
            End If
        End Sub

        ''' <summary>SQLite's message in SQL Server's words where they are known.</summary>
        Private Shared Function ErrorText(message As String) As String
            message = message.Replace("SQLite error" & vbLf, "").Replace(vbCrLf, " ").Replace(vbLf, " ")
            Dim m = Text.RegularExpressions.Regex.Match(message, "no such (table|column): (.+)$")
            If m.Success Then Return "Invalid " & If(m.Groups(1).Value = "table", "object", "column") & " name '" & m.Groups(2).Value & "'."
            Return message
        End Function

        Private Shared Function ErrorNumber(message As String) As Integer
            If message.Contains("no such table") Then Return 208
            If message.Contains("no such column") Then Return 207
            If message.Contains("syntax error") Then Return 102
            If message.Contains("UNIQUE constraint") Then Return 2627
            If message.Contains("NOT NULL constraint") Then Return 515
            If message.Contains("already exists") Then Return 2714
            Return 50000
        End Function

        ''' <summary>Runs the statement at i (an IF with its branches, a BEGIN..END block or one statement).</summary>
        Private Sub Run(statements As List(Of List(Of Token)), ByRef i As Integer, execute As Boolean, parameters As Dictionary(Of String, Object), w As TokenWriter, doneToken As Byte)
            Dim s = statements(i)
            i += 1
            Dim first = s(0).Upper
            If first = "IF" Then
                Dim cond = execute AndAlso Condition(s.Skip(1).ToList(), parameters)
                If i < statements.Count Then Run(statements, i, execute AndAlso cond, parameters, w, doneToken)
                If i < statements.Count AndAlso statements(i)(0).Upper = "ELSE" Then
                    i += 1
                    If i < statements.Count Then Run(statements, i, execute AndAlso Not cond, parameters, w, doneToken)
                End If
            ElseIf first = "BEGIN" AndAlso Not Translator.IsTransaction(s) Then
                While i < statements.Count AndAlso statements(i)(0).Upper <> "END"
                    Run(statements, i, execute, parameters, w, doneToken)
                End While
                i += 1
            ElseIf execute Then
                Simple(s, parameters, w, doneToken)
            End If
        End Sub

        Private Function Condition(tokens As List(Of Token), parameters As Dictionary(Of String, Object)) As Boolean
            Dim sql = "SELECT CASE WHEN " & Translator.Translate(tokens, Me) & " THEN 1 ELSE 0 END"
            Using cmd = Command(sql, tokens, parameters)
                Return Convert.ToInt64(cmd.ExecuteScalar()) = 1
            End Using
        End Function

        Private Function Command(sql As String, tokens As List(Of Token), parameters As Dictionary(Of String, Object)) As SqliteCommand
            Dim cmd = _cn.CreateCommand()
            cmd.CommandText = sql
            For Each name In tokens.Where(Function(t) t.Kind = TokenKind.Param AndAlso Not t.Text.StartsWith("@@")).Select(Function(t) t.Text).Distinct(StringComparer.OrdinalIgnoreCase)
                Dim value As Object = Nothing
                If parameters Is Nothing OrElse Not parameters.TryGetValue(name, value) Then Throw New SqlError(137, "Must declare the scalar variable """ & name & """.")
                cmd.Parameters.AddWithValue(name, Translator.ToSqlite(value))
            Next
            Return cmd
        End Function

        ''' <summary>One plain statement: session settings, database and transaction statements, or SQL.</summary>
        Private Sub Simple(s As List(Of Token), parameters As Dictionary(Of String, Object), w As TokenWriter, doneToken As Byte)
            Dim first = s(0).Upper
            Dim second = If(s.Count > 1, s(1).Upper, "")
            Select Case first
                Case "SET"
                    Dim value = s.Last().Upper = "ON"
                    Select Case second
                        Case "NOCOUNT" : _noCount = value
                        Case "FMTONLY" : _fmtOnly = value
                        Case "NO_BROWSETABLE" : _browse = value
                        Case Else
                            ' SET with a variable is refused, unlike SQL Server, which assigns the
                            ' variable. Any SET option other than these three is accepted and
                            ' ignored, while SQL Server applies its options.
                            If s(1).Kind = TokenKind.Param Then Throw New SqlError(40000, "Variables are not supported.")
                    End Select
                    w.Done(doneToken, 1, 0, 0) : Return
                Case "USE"
                    Dim old = DatabaseName
                    Dim err = Use(s(1).Name)
                    If err IsNot Nothing Then Throw New SqlError(911, err)
                    w.EnvChange(1, DatabaseName, old)
                    w.Done(doneToken, 1, 0, 0) : Return
                ' PRINT sends no INFO token here, so its text never reaches the client, whereas
                ' SQL Server sends it as an informational message. DECLARE is refused even though
                ' SQL Server supports variables.
                Case "PRINT", "DECLARE", "RETURN"
                    If first = "DECLARE" Then Throw New SqlError(40000, "Variables are not supported.")
                    w.Done(doneToken, 1, 0, 0) : Return
            End Select
            If (first = "CREATE" OrElse first = "DROP") AndAlso second = "DATABASE" Then
                DatabaseStatement(first = "CREATE", s(2).Name)
                w.Done(doneToken, 1, 0, 0) : Return
            End If
            If Translator.IsTransaction(s) Then
                Transaction(first, w)
                w.Done(doneToken, 1 Or If(_tranCount > 0, 4, 0), 0, 0) : Return
            End If
            ' Under FMTONLY, statements other than SELECT are skipped. A SELECT still runs in this
            ' stub, and ResultSet then drops its rows. SQL Server returns only the column metadata
            ' without running the statement.
            If _fmtOnly AndAlso first <> "SELECT" Then
                w.Done(doneToken, 1, 0, 0) : Return
            End If
            For Each statementText In Translator.Statements(s, Me)
                Using cmd = Command(statementText, s, parameters), rd = cmd.ExecuteReader(If(_browse, CommandBehavior.KeyInfo, CommandBehavior.Default))
                    Dim curCmd = 0
                    Select Case If(first = "WITH", Translator.MainVerb(s), first)
                        Case "SELECT", "WITH" : curCmd = &HC1
                        Case "INSERT" : curCmd = &HC3
                        Case "DELETE", "TRUNCATE" : curCmd = &HC4
                        Case "UPDATE" : curCmd = &HC5
                    End Select
                    If rd.FieldCount > 0 Then
                        Dim count = ResultSet(rd, w)
                        w.Done(doneToken, 1 Or If(_noCount, 0, &H10) Or If(_tranCount > 0, 4, 0), &HC1, count)
                    Else
                        Dim count = rd.RecordsAffected
                        w.Done(doneToken, 1 Or If(_noCount OrElse curCmd = 0, 0, &H10) Or If(_tranCount > 0, 4, 0), curCmd, Math.Max(count, 0))
                    End If
                End Using
            Next
        End Sub

        Private Sub DatabaseStatement(create As Boolean, name As String)
            Dim file = FileOf(name)
            If Not ValidName(name) OrElse name.Equals("master", StringComparison.OrdinalIgnoreCase) Then Throw New SqlError(1801, "Database '" & name & "' cannot be created or dropped.")
            If create Then
                If IO.File.Exists(file) Then Throw New SqlError(1801, "Database '" & name & "' already exists. Choose a different database name.")
                Using cn As New SqliteConnection("Data Source=" & file & ";Version=3;Journal Mode=WAL")
                    cn.Open()
                End Using
            Else
                If Not IO.File.Exists(file) Then Throw New SqlError(3701, "Cannot drop the database '" & name & "', because it does not exist.")
                If DatabaseName.Equals(name, StringComparison.OrdinalIgnoreCase) Then Use("master")
                SqliteConnection.ClearAllPools()
                For Each f In {file, file & "-wal", file & "-shm"}
                    If IO.File.Exists(f) Then IO.File.Delete(f)
                Next
            End If
        End Sub

#End Region

#Region "Transactions"

        Private Sub Transaction(kind As String, w As TokenWriter)
            Dim id = BitConverter.GetBytes(_tranId)
            Using cmd = _cn.CreateCommand()
                Select Case kind
                    Case "BEGIN"
                        If _tranCount = 0 Then
                            cmd.CommandText = "BEGIN" : cmd.ExecuteNonQuery()
                            _tranId = Threading.Interlocked.Increment(_nextTranId)
                            w.EnvChangeBytes(8, BitConverter.GetBytes(_tranId), New Byte() {})
                        End If
                        _tranCount += 1
                    Case "COMMIT"
                        If _tranCount = 0 Then Throw New SqlError(3902, "The COMMIT TRANSACTION request has no corresponding BEGIN TRANSACTION.")
                        _tranCount -= 1
                        If _tranCount = 0 Then
                            cmd.CommandText = "COMMIT" : cmd.ExecuteNonQuery()
                            w.EnvChangeBytes(9, New Byte() {}, id)
                        End If
                    Case Else
                        If _tranCount = 0 Then Throw New SqlError(3903, "The ROLLBACK TRANSACTION request has no corresponding BEGIN TRANSACTION.")
                        _tranCount = 0
                        cmd.CommandText = "ROLLBACK" : cmd.ExecuteNonQuery()
                        w.EnvChangeBytes(10, New Byte() {}, id)
                End Select
            End Using
        End Sub

        ''' <summary>Transaction manager request: 5 begin, 7 commit, 8 rollback.</summary>
        Public Sub TransactionRequest(p As Byte(), position As Integer, w As TokenWriter)
            Dim request = BitConverter.ToUInt16(p, position)
            Try
                Select Case request
                    Case 5 : Transaction("BEGIN", w)
                    Case 7
                        _tranCount = Math.Min(_tranCount, 1)
                        Transaction("COMMIT", w)
                    Case 8 : Transaction("ROLLBACK", w)
                    Case Else : Throw New SqlError(40000, "Transaction request " & request & " is not supported.")
                End Select
                w.Done(&HFD, If(_tranCount > 0, 4, 0), 0, 0)
            Catch ex As Exception
                w.Error(If(TypeOf ex Is SqlError, DirectCast(ex, SqlError).Number, 50000), 16, ex.Message)
                w.Done(&HFD, 2, 0, 0)
            End Try
        End Sub

#End Region

#Region "Result sets"

        Private Enum Kind
            Int
            BigInt
            Bit
            Float
            [Decimal]
            DateTime
            Guid
            Text
            Binary
        End Enum

        Private Class Column
            Public Name, BaseTable, BaseColumn As String
            Public Type As Kind
            Public Size As Integer = 4000 ' characters or bytes, -1 = max
            Public Precision As Byte = 18, Scale As Byte = 0
            Public Nullable As Boolean = True, Identity As Boolean, Key As Boolean
        End Class

        Private Shared Function KindOfDeclared(declared As String, c As Column) As Kind?
            Dim d = declared.ToLowerInvariant().Replace("[", "").Replace("]", "").Trim()
            Dim args As String() = {}
            Dim p = d.IndexOf("("c)
            If p >= 0 Then
                args = d.Substring(p + 1).TrimEnd(")"c).Split(","c).Select(Function(a) a.Trim()).ToArray()
                d = d.Substring(0, p).Trim()
            End If
            Dim n As Integer = 0
            Dim hasSize = args.Length > 0 AndAlso Integer.TryParse(args(0), n)
            Select Case d
                ' smallint and tinyint go out as 4-byte int, and money and smallmoney go out as
                ' decimal(19,4). SQL Server sends smallint and tinyint with their own 2- and
                ' 1-byte sizes and sends money with its own money types.
                Case "int", "integer", "smallint", "tinyint" : Return Kind.Int
                Case "bigint" : Return Kind.BigInt
                Case "bit", "boolean" : Return Kind.Bit
                Case "float", "real", "double" : Return Kind.Float
                Case "decimal", "numeric", "money", "smallmoney"
                    If d.EndsWith("money") Then
                        c.Precision = 19 : c.Scale = 4
                    ElseIf hasSize Then
                        c.Precision = CByte(Math.Min(38, Math.Max(1, n)))
                        c.Scale = If(args.Length > 1, CByte(Math.Min(CInt(c.Precision), CInt(args(1)))), CByte(0))
                    End If
                    Return Kind.Decimal
                ' date, datetime2 and datetimeoffset all go out as the old 8-byte datetime, and
                ' time falls to text further down. To TDS 7.3 or later clients, SQL Server sends
                ' each of these with its own date, datetime2, datetimeoffset or time type.
                Case "datetime", "datetime2", "smalldatetime", "date", "datetimeoffset" : Return Kind.DateTime
                Case "uniqueidentifier", "guid" : Return Kind.Guid
                ' timestamp and rowversion become varbinary(max) here, whereas SQL Server sends
                ' them as binary(8).
                Case "varbinary", "binary", "image", "blob", "timestamp", "rowversion"
                    c.Size = If(hasSize AndAlso n > 0 AndAlso n <= 8000, n, -1)
                    Return Kind.Binary
                ' varchar, char, text, ntext and xml all go out as nvarchar (with max for the
                ' large ones). SQL Server sends non-Unicode strings as varchar or char and keeps
                ' its text, ntext and xml types.
                Case "nvarchar", "varchar", "nchar", "char", "text", "ntext", "xml", "sysname", "time"
                    c.Size = If(hasSize AndAlso n > 0 AndAlso n <= 4000, n, If(d = "sysname", 128, If(d = "time", 16, -1)))
                    Return Kind.Text
            End Select
            Return Nothing
        End Function

        Private Shared Function KindOfValues(rows As List(Of Object()), i As Integer, c As Column) As Kind
            Dim values = rows.Select(Function(r) r(i)).Where(Function(v) v IsNot Nothing AndAlso Not IsDBNull(v)).ToList()
            If values.Count = 0 Then Return Kind.Int
            If values.All(Function(v) TypeOf v Is Long OrElse TypeOf v Is Integer) Then
                Return If(values.All(Function(v) Convert.ToInt64(v) >= Integer.MinValue AndAlso Convert.ToInt64(v) <= Integer.MaxValue), Kind.Int, Kind.BigInt)
            End If
            If values.All(Function(v) TypeOf v Is Double OrElse TypeOf v Is Long OrElse TypeOf v Is Integer) Then Return Kind.Float
            If values.All(Function(v) TypeOf v Is Byte()) Then c.Size = -1 : Return Kind.Binary
            If values.All(Function(v) TypeOf v Is DateTime) Then Return Kind.DateTime
            c.Size = If(values.Any(Function(v) Convert.ToString(v, Globalization.CultureInfo.InvariantCulture).Length > 4000), -1, 4000)
            Return Kind.Text
        End Function

        ''' <summary>Writes COLMETADATA (with TABNAME/COLINFO in browse mode) and the rows; the row count.</summary>
        Private Function ResultSet(rd As SqliteDataReader, ByVal w As TokenWriter) As Integer
            Dim schema = rd.GetSchemaTable()
            Dim rows As New List(Of Object())
            Dim raw As New List(Of Object())
            While rd.Read()
                Dim values(rd.FieldCount - 1) As Object
                For i = 0 To rd.FieldCount - 1
                    Try
                        values(i) = rd.GetValue(i)
                    Catch ex As Exception
                        ' A value that does not fit its declared type is handed on as it is stored.
                        values(i) = rd.GetString(i)
                    End Try
                Next
                If Not _fmtOnly Then rows.Add(values)
            End While
            Dim columns As New List(Of Column)
            For i = 0 To rd.FieldCount - 1
                Dim row = schema.Rows(i)
                Dim c As New Column With {.Name = rd.GetName(i)}
                Dim declared = rd.GetDataTypeName(i)
                Dim k = KindOfDeclared(If(declared, ""), c)
                c.Type = If(k.HasValue, k.Value, KindOfValues(rows, i, c))
                ' An expression without alias has no name in SQL Server.
                If Not k.HasValue AndAlso (c.Name.Contains(" ") OrElse c.Name.Contains("(")) Then c.Name = ""
                If Not k.HasValue AndAlso c.Type = Kind.Text AndAlso rows.Count > 0 AndAlso rows.All(Function(r) TypeOf r(i) Is String AndAlso Text.RegularExpressions.Regex.IsMatch(CStr(r(i)), "^\d{4}-\d\d-\d\d \d\d:\d\d:\d\d(\.\d+)?$")) Then c.Type = Kind.DateTime
                If Not IsDBNull(row("BaseTableName")) AndAlso CStr(row("BaseTableName")) <> "" Then
                    c.BaseTable = CStr(row("BaseTableName"))
                    c.BaseColumn = CStr(row("BaseColumnName"))
                    c.Nullable = Not row("AllowDBNull").Equals(False)
                    c.Identity = row("IsAutoIncrement").Equals(True)
                    c.Key = row("IsKey").Equals(True)
                End If
                columns.Add(c)
            Next

            Dim meta As New TokenWriter
            w = New TokenWriter With {.Into = w}
            meta.W.Write(CByte(&H81)) : meta.W.Write(CUShort(columns.Count))
            For Each c In columns
                meta.W.Write(0) ' user type
                meta.W.Write(CUShort(If(c.Nullable, 1, 0) Or If(c.Identity, &H10, 8)))
                TypeInfo(meta, c)
                meta.BVarchar(c.Name)
            Next
            w.W.Write(meta.Buffer.ToArray())
            If _browse Then BrowseInfo(columns, w)
            For Each values In rows
                w.W.Write(CByte(&HD1))
                For i = 0 To columns.Count - 1
                    Value(w, columns(i), values(i))
                Next
            Next
            w.Into.W.Write(w.Buffer.ToArray())
            Return rows.Count
        End Function

        Private Shared Sub BrowseInfo(columns As List(Of Column), w As TokenWriter)
            Dim tables = columns.Where(Function(c) c.BaseTable IsNot Nothing).Select(Function(c) c.BaseTable).Distinct(StringComparer.OrdinalIgnoreCase).ToList()
            Dim tab As New TokenWriter
            For Each t In tables
                tab.W.Write(CByte(1)) : tab.UsVarchar(t)
            Next
            w.Token(&HA4, tab)
            Dim info As New TokenWriter
            For i = 0 To columns.Count - 1
                Dim c = columns(i)
                info.W.Write(CByte(i + 1))
                If c.BaseTable Is Nothing Then
                    info.W.Write(CByte(0)) : info.W.Write(CByte(4))
                Else
                    info.W.Write(CByte(tables.FindIndex(Function(t) t.Equals(c.BaseTable, StringComparison.OrdinalIgnoreCase)) + 1))
                    Dim different = Not c.BaseColumn.Equals(c.Name)
                    info.W.Write(CByte(If(c.Key, 8, 0) Or If(different, &H20, 0)))
                    If different Then info.BVarchar(c.BaseColumn)
                End If
            Next
            w.Token(&HA5, info)
        End Sub

        Private Shared Sub TypeInfo(m As TokenWriter, c As Column)
            If Not c.Nullable Then
                ' NOT NULL columns of fixed size go with the fixed-length types, as SQL Server sends them.
                Select Case c.Type
                    Case Kind.Int : m.W.Write(CByte(&H38)) : Return
                    Case Kind.BigInt : m.W.Write(CByte(&H7F)) : Return
                    Case Kind.Bit : m.W.Write(CByte(&H32)) : Return
                    Case Kind.Float : m.W.Write(CByte(&H3E)) : Return
                    Case Kind.DateTime : m.W.Write(CByte(&H3D)) : Return
                End Select
            End If
            Select Case c.Type
                Case Kind.Int : m.W.Write(New Byte() {&H26, 4})
                Case Kind.BigInt : m.W.Write(New Byte() {&H26, 8})
                Case Kind.Bit : m.W.Write(New Byte() {&H68, 1})
                Case Kind.Float : m.W.Write(New Byte() {&H6D, 8})
                ' Every decimal is declared, and later written in Value, with 17 bytes whatever
                ' its precision. SQL Server uses 5, 9, 13 or 17 bytes depending on the precision.
                Case Kind.Decimal : m.W.Write(New Byte() {&H6A, 17, c.Precision, c.Scale})
                Case Kind.DateTime : m.W.Write(New Byte() {&H6F, 8})
                Case Kind.Guid : m.W.Write(New Byte() {&H24, 16})
                Case Kind.Binary
                    m.W.Write(CByte(&HA5)) : m.W.Write(CUShort(If(c.Size < 0, &HFFFF, c.Size)))
                Case Else
                    m.W.Write(CByte(&HE7)) : m.W.Write(CUShort(If(c.Size < 0, &HFFFF, c.Size * 2)))
                    m.W.Write(TdsConnection.Collation)
            End Select
        End Sub

        Private Shared ReadOnly Invariant As Globalization.CultureInfo = Globalization.CultureInfo.InvariantCulture

        Private Shared Sub Value(w As TokenWriter, c As Column, v As Object)
            Dim isNull = v Is Nothing OrElse IsDBNull(v)
            Dim fixedSize = Not c.Nullable AndAlso c.Type <> Kind.Decimal AndAlso c.Type <> Kind.Guid
            Select Case c.Type
                Case Kind.Int, Kind.BigInt, Kind.Bit, Kind.Float, Kind.Decimal, Kind.DateTime, Kind.Guid
                    If isNull AndAlso fixedSize Then v = 0
                    If isNull AndAlso Not fixedSize Then w.W.Write(CByte(0)) : Return
            End Select
            Dim size = Sub(n As Byte)
                           If Not fixedSize Then w.W.Write(n)
                       End Sub
            Select Case c.Type
                Case Kind.Int : size(4) : w.W.Write(Convert.ToInt32(v, Invariant))
                Case Kind.BigInt : size(8) : w.W.Write(Convert.ToInt64(v, Invariant))
                Case Kind.Bit : size(1) : w.W.Write(If(Convert.ToBoolean(If(TypeOf v Is String, CObj(CStr(v) <> "0" AndAlso CStr(v).ToLower <> "false"), v), Invariant), CByte(1), CByte(0)))
                Case Kind.Float : size(8) : w.W.Write(Convert.ToDouble(v, Invariant))
                Case Kind.Decimal
                    Dim d = Math.Round(Convert.ToDecimal(v, Invariant), c.Scale)
                    Dim scaled = Math.Abs(d) * CDec(Math.Pow(10, c.Scale))
                    Dim bits = Decimal.GetBits(Decimal.Truncate(scaled))
                    w.W.Write(CByte(17)) : w.W.Write(If(d < 0, CByte(0), CByte(1)))
                    w.W.Write(bits(0)) : w.W.Write(bits(1)) : w.W.Write(bits(2)) : w.W.Write(0)
                Case Kind.DateTime
                    Dim d = If(TypeOf v Is DateTime, CDate(v), If(isNull, New DateTime(1900, 1, 1), DateTime.Parse(CStr(v), Invariant)))
                    Dim baseDate = New DateTime(1900, 1, 1)
                    size(8) : w.W.Write(CInt((d.Date - baseDate).TotalDays))
                    w.W.Write(CUInt(Math.Round((d - d.Date).TotalMilliseconds * 0.3)))
                Case Kind.Guid
                    w.W.Write(CByte(16)) : w.W.Write(If(TypeOf v Is Guid, CType(v, Guid), Guid.Parse(CStr(v))).ToByteArray())
                Case Kind.Binary
                    Dim b = If(isNull, Nothing, If(TypeOf v Is Byte(), DirectCast(v, Byte()), Encoding.UTF8.GetBytes(Convert.ToString(v, Invariant))))
                    Bytes(w, c, b)
                Case Else
                    Dim s As String = Nothing
                    If Not isNull Then
                        If TypeOf v Is DateTime Then
                            s = CDate(v).ToString("yyyy-MM-dd HH:mm:ss.fff", Invariant)
                        ElseIf TypeOf v Is Guid Then
                            s = v.ToString().ToUpperInvariant()
                        ElseIf TypeOf v Is Boolean Then
                            s = If(CBool(v), "1", "0")
                        Else
                            s = Convert.ToString(v, Invariant)
                        End If
                    End If
                    Bytes(w, c, If(s Is Nothing, Nothing, Encoding.Unicode.GetBytes(s)))
            End Select
        End Sub

        Private Shared Sub Bytes(w As TokenWriter, c As Column, b As Byte())
            If c.Size >= 0 AndAlso (b Is Nothing OrElse b.Length <= 8000) Then
                If b Is Nothing Then w.W.Write(CUShort(&HFFFF)) : Return
                w.W.Write(CUShort(b.Length)) : w.W.Write(b)
            ElseIf b Is Nothing Then
                w.W.Write(ULong.MaxValue)
            Else
                w.W.Write(CULng(b.Length))
                If b.Length > 0 Then w.W.Write(b.Length) : w.W.Write(b)
                w.W.Write(0)
            End If
        End Sub

#End Region

    End Class

End Namespace
