' Stand-in for Microsoft SQL Server: splits T-SQL batches into statements and translates the T-SQL
' forms that the project uses (TOP, GETDATE, ISNULL, SCOPE_IDENTITY, CONVERT, N'..', dbo., sys.tables,
' alias = expr, IDENTITY columns, (max) types, ...) into SQLite's SQL.
Imports System.Text

Namespace SqlServer

    Public Enum TokenKind
        Word
        Quoted
        Str
        Num
        Param
        Op
    End Enum

    Public Class Token
        Public Kind As TokenKind
        Public Text As String
        Public Sub New(kind As TokenKind, text As String)
            Me.Kind = kind : Me.Text = text
        End Sub
        ''' <summary>The keyword in upper case; "" for anything but a bare word.</summary>
        Public ReadOnly Property Upper As String
            Get
                Return If(Kind = TokenKind.Word, Text.ToUpperInvariant(), "")
            End Get
        End Property
        ''' <summary>The identifier without brackets or quotes.</summary>
        Public ReadOnly Property Name As String
            Get
                If Kind <> TokenKind.Quoted Then Return Text
                Return Text.Substring(1, Text.Length - 2).Replace("]]", "]").Replace("""""", """")
            End Get
        End Property
        Public Function IsOp(s As String) As Boolean
            Return Kind = TokenKind.Op AndAlso Text = s
        End Function
    End Class

    Public Module Translator

        Private ReadOnly StartWords As New HashSet(Of String)({"SELECT", "INSERT", "UPDATE", "DELETE", "CREATE", "DROP", "ALTER", "TRUNCATE", "IF", "ELSE", "BEGIN", "END", "COMMIT", "ROLLBACK", "SET", "DECLARE", "USE", "EXEC", "EXECUTE", "PRINT", "WITH", "RETURN"})
        Private ReadOnly TextTypes As New HashSet(Of String)({"nvarchar", "varchar", "nchar", "char", "text", "ntext", "xml", "uniqueidentifier", "sysname"})

        Public Function Tokenize(sql As String) As List(Of Token)
            Dim list As New List(Of Token)
            Dim i = 0, n = sql.Length
            While i < n
                Dim c = sql(i)
                If Char.IsWhiteSpace(c) Then
                    i += 1
                ElseIf c = "-"c AndAlso i + 1 < n AndAlso sql(i + 1) = "-"c Then
                    While i < n AndAlso sql(i) <> vbLf : i += 1 : End While
                ElseIf c = "/"c AndAlso i + 1 < n AndAlso sql(i + 1) = "*"c Then
                    Dim e = sql.IndexOf("*/", i + 2)
                    i = If(e < 0, n, e + 2)
                ElseIf c = "'"c OrElse ((c = "N"c OrElse c = "n"c) AndAlso i + 1 < n AndAlso sql(i + 1) = "'"c) Then
                    If c <> "'"c Then i += 1
                    Dim start = i
                    i += 1
                    Do
                        If i >= n Then Throw New SqlError(105, "Unclosed quotation mark after the character string '" & sql.Substring(start) & "'.")
                        If sql(i) = "'"c Then
                            If i + 1 < n AndAlso sql(i + 1) = "'"c Then
                                i += 2
                            Else
                                Exit Do
                            End If
                        Else
                            i += 1
                        End If
                    Loop
                    i += 1
                    list.Add(New Token(TokenKind.Str, sql.Substring(start, i - start)))
                ElseIf c = "["c OrElse c = """"c Then
                    Dim close = If(c = "["c, "]"c, """"c)
                    Dim start = i
                    i += 1
                    While i < n AndAlso Not (sql(i) = close AndAlso Not (i + 1 < n AndAlso sql(i + 1) = close))
                        i += If(sql(i) = close, 2, 1)
                    End While
                    i += 1
                    list.Add(New Token(TokenKind.Quoted, sql.Substring(start, Math.Min(i, n) - start)))
                ElseIf c = "@"c Then
                    Dim start = i
                    i += 1
                    While i < n AndAlso (Char.IsLetterOrDigit(sql(i)) OrElse sql(i) = "_"c OrElse sql(i) = "@"c OrElse sql(i) = "#"c OrElse sql(i) = "$"c)
                        i += 1
                    End While
                    list.Add(New Token(TokenKind.Param, sql.Substring(start, i - start)))
                ElseIf Char.IsDigit(c) OrElse (c = "."c AndAlso i + 1 < n AndAlso Char.IsDigit(sql(i + 1))) Then
                    Dim start = i
                    If c = "0"c AndAlso i + 1 < n AndAlso (sql(i + 1) = "x"c OrElse sql(i + 1) = "X"c) Then
                        i += 2
                        While i < n AndAlso Uri.IsHexDigit(sql(i)) : i += 1 : End While
                        list.Add(New Token(TokenKind.Str, "X'" & sql.Substring(start + 2, i - start - 2) & "'"))
                        Continue While
                    End If
                    While i < n AndAlso (Char.IsDigit(sql(i)) OrElse sql(i) = "."c OrElse ((sql(i) = "e"c OrElse sql(i) = "E"c) AndAlso i + 1 < n AndAlso (Char.IsDigit(sql(i + 1)) OrElse sql(i + 1) = "-"c OrElse sql(i + 1) = "+"c)))
                        i += If(sql(i) = "e"c OrElse sql(i) = "E"c, 2, 1)
                    End While
                    list.Add(New Token(TokenKind.Num, sql.Substring(start, i - start)))
                ElseIf Char.IsLetter(c) OrElse c = "_"c OrElse c = "#"c Then
                    Dim start = i
                    While i < n AndAlso (Char.IsLetterOrDigit(sql(i)) OrElse sql(i) = "_"c OrElse sql(i) = "#"c OrElse sql(i) = "$"c)
                        i += 1
                    End While
                    list.Add(New Token(TokenKind.Word, sql.Substring(start, i - start)))
                Else
                    Dim two = If(i + 1 < n, sql.Substring(i, 2), "")
                    If two = "<>" OrElse two = "<=" OrElse two = ">=" OrElse two = "!=" OrElse two = "||" OrElse two = "!<" OrElse two = "!>" Then
                        list.Add(New Token(TokenKind.Op, two)) : i += 2
                    Else
                        list.Add(New Token(TokenKind.Op, c.ToString())) : i += 1
                    End If
                End If
            End While
            Return list
        End Function

        ''' <summary>Splits at ';' and where a statement keyword begins a new statement.</summary>
        Public Function Split(tokens As List(Of Token)) As List(Of List(Of Token))
            Dim result As New List(Of List(Of Token))
            Dim current As New List(Of Token)
            Dim depth = 0, cases = 0
            Dim main = "" ' the statement that a WITH's tables are for, once reached
            For Each t In tokens
                If t.IsOp(";") AndAlso depth = 0 Then
                    If current.Count > 0 Then result.Add(current)
                    current = New List(Of Token) : cases = 0 : main = ""
                    Continue For
                End If
                If t.IsOp("(") Then depth += 1
                If t.IsOp(")") Then depth -= 1
                Dim u = t.Upper
                If u = "CASE" Then cases += 1
                Dim starts = depth = 0 AndAlso current.Count > 0 AndAlso StartWords.Contains(u)
                If starts Then
                    Dim first = If(main = "", current(0).Upper, main)
                    Dim prev = current.Last().Upper
                    Select Case u
                        Case "END", "ELSE" : starts = cases = 0
                        Case "SELECT" : starts = Not ({"UNION", "ALL", "EXCEPT", "INTERSECT", "AS"}.Contains(prev) OrElse
                                           ((first = "INSERT" OrElse first = "WITH") AndAlso Not current.Any(Function(x) x.Upper = "SELECT" OrElse x.Upper = "VALUES")))
                        Case "SET" : starts = Not (first = "UPDATE" AndAlso Not current.Any(Function(x) x.Upper = "SET"))
                        Case "DELETE", "UPDATE" : starts = prev <> "ON"
                        Case "WITH" : starts = False
                        Case "DROP" : starts = first <> "ALTER"
                        Case "IF" : starts = Not {"TABLE", "INDEX", "VIEW"}.Contains(prev)
                    End Select
                    If first = "WITH" AndAlso {"SELECT", "INSERT", "UPDATE", "DELETE"}.Contains(u) Then starts = False : main = u
                End If
                If u = "END" AndAlso cases > 0 Then cases -= 1
                If starts Then
                    result.Add(current)
                    current = New List(Of Token) : main = ""
                End If
                current.Add(t)
            Next
            If current.Count > 0 Then result.Add(current)
            Return result
        End Function

        Public Function IsTransaction(s As List(Of Token)) As Boolean
            Dim first = s(0).Upper
            Dim second = If(s.Count > 1, s(1).Upper, "")
            Return first = "COMMIT" OrElse first = "ROLLBACK" OrElse (first = "BEGIN" AndAlso (second = "TRAN" OrElse second = "TRANSACTION"))
        End Function

        ''' <summary>The statement that a WITH's tables are for: SELECT, INSERT, UPDATE or DELETE.</summary>
        Public Function MainVerb(s As List(Of Token)) As String
            Dim depth = 0
            For Each t In s
                If t.IsOp("(") Then depth += 1
                If t.IsOp(")") Then depth -= 1
                If depth = 0 AndAlso {"SELECT", "INSERT", "UPDATE", "DELETE"}.Contains(t.Upper) Then Return t.Upper
            Next
            Return "SELECT"
        End Function

        ''' <summary>A parameter value as SQLite keeps it: dates and GUIDs as text.</summary>
        Public Function ToSqlite(value As Object) As Object
            ' Dates keep only milliseconds in this text, so the finer ticks of a datetime2 are
            ' lost, and a Decimal becomes a Double with about 15 significant digits, whereas SQL
            ' Server keeps full datetime2 precision and up to 38 decimal digits.
            If TypeOf value Is DateTime Then Return CDate(value).ToString("yyyy-MM-dd HH:mm:ss.fff", Globalization.CultureInfo.InvariantCulture)
            If TypeOf value Is Guid Then Return value.ToString().ToUpperInvariant()
            If TypeOf value Is Boolean Then Return If(CBool(value), 1L, 0L)
            If TypeOf value Is Decimal Then Return CDbl(value)
            Return value
        End Function

        Private Function Closing(t As List(Of Token), open As Integer) As Integer
            Dim depth = 0
            For i = open To t.Count - 1
                If t(i).IsOp("(") Then depth += 1
                If t(i).IsOp(")") Then
                    depth -= 1
                    If depth = 0 Then Return i
                End If
            Next
            Return t.Count - 1
        End Function

        ''' <summary>Splits t(from..to-1) at commas outside parentheses.</summary>
        Private Function Items(t As List(Of Token), from As Integer, [to] As Integer) As List(Of List(Of Token))
            Dim result As New List(Of List(Of Token)) From {New List(Of Token)}
            Dim depth = 0
            For i = from To [to] - 1
                If t(i).IsOp("(") Then depth += 1
                If t(i).IsOp(")") Then depth -= 1
                If depth = 0 AndAlso t(i).IsOp(",") Then
                    result.Add(New List(Of Token))
                Else
                    result.Last().Add(t(i))
                End If
            Next
            Return result
        End Function

        ''' <summary>The SQLite statements for one T-SQL statement.</summary>
        Public Function Statements(s As List(Of Token), session As Session) As List(Of String)
            Dim first = s(0).Upper
            Dim second = If(s.Count > 1, s(1).Upper, "")
            If first = "CREATE" AndAlso second = "TABLE" Then Return New List(Of String) From {Translate(CreateTable(s), session)}
            If first = "CREATE" AndAlso s.Take(4).Any(Function(x) x.Upper = "INDEX") Then
                Dim cut = s.Where(Function(x) x.Upper <> "CLUSTERED" AndAlso x.Upper <> "NONCLUSTERED").ToList()
                Dim open = cut.FindIndex(Function(x) x.IsOp("("))
                Return New List(Of String) From {Translate(cut.Take(Closing(cut, open) + 1).ToList(), session)}
            End If
            ' DELETE FROM leaves the counter of an AUTOINCREMENT table in sqlite_sequence, so new
            ' ids carry on after TRUNCATE here, whereas SQL Server's TRUNCATE TABLE reseeds the
            ' identity.
            If first = "TRUNCATE" Then Return New List(Of String) From {"DELETE FROM " & Translate(s.Skip(2).ToList(), session)}
            Dim add = s.FindIndex(Function(x) x.Upper = "ADD")
            If first = "ALTER" AndAlso second = "TABLE" AndAlso add > 2 Then
                Dim head = Translate(s.Take(add).ToList(), session)
                Dim list As New List(Of String)
                For Each def In Items(s, add + 1, s.Count)
                    ' Constraints added through ALTER TABLE ... ADD are dropped without an error,
                    ' whereas SQL Server creates them.
                    If def.Count = 0 OrElse {"CONSTRAINT", "PRIMARY", "UNIQUE", "FOREIGN", "CHECK"}.Contains(def(0).Upper) Then Continue For
                    list.Add(head & " ADD COLUMN " & Translate(ColumnDef(def, Nothing), session))
                Next
                Return list
            End If
            If first = "UPDATE" Then s = UpdateFrom(s)
            Return New List(Of String) From {Translate(s, session)}
        End Function

        ''' <summary>T-SQL's "UPDATE x SET .. FROM a x [INNER] JOIN b y ON c [WHERE w]", x a table of the FROM (by its
        ''' alias or name), as SQLite's "UPDATE a AS x SET .. FROM b AS y WHERE (c) AND (w)": x leaves the FROM, the ON
        ''' conditions of inner joins go to the WHERE, and the SET columns lose their "x." prefix.</summary>
        Private Function UpdateFrom(s As List(Of Token)) As List(Of Token)
            Dim depth = 0, setAt = -1, fromAt = -1, whereAt = s.Count
            For i = 1 To s.Count - 1
                If s(i).IsOp("(") Then depth += 1
                If s(i).IsOp(")") Then depth -= 1
                If depth <> 0 Then Continue For
                If s(i).Upper = "SET" AndAlso setAt < 0 Then setAt = i
                If s(i).Upper = "FROM" AndAlso setAt > 0 AndAlso fromAt < 0 Then fromAt = i
                If s(i).Upper = "WHERE" AndAlso fromAt > 0 AndAlso whereAt = s.Count Then whereAt = i
            Next
            If setAt < 2 OrElse fromAt < 0 Then Return s
            ' the FROM's tables, each with the join words before it and its ON condition
            Dim joins = {"INNER", "LEFT", "RIGHT", "FULL", "CROSS", "OUTER", "JOIN"}
            Dim sources As New List(Of (Join As List(Of Token), Table As List(Of Token), [On] As List(Of Token)))
            sources.Add((New List(Of Token), New List(Of Token), Nothing))
            depth = 0
            For i = fromAt + 1 To whereAt - 1
                Dim t = s(i), cur = sources.Last()
                If t.IsOp("(") Then depth += 1
                If t.IsOp(")") Then depth -= 1
                Dim joinWord = depth = 0 AndAlso (t.IsOp(",") OrElse joins.Contains(t.Upper))
                If joinWord AndAlso cur.Table.Count = 0 Then
                    cur.Join.Add(t)
                ElseIf joinWord AndAlso t.Upper <> "OUTER" Then
                    sources.Add((New List(Of Token) From {t}, New List(Of Token), Nothing))
                ElseIf depth = 0 AndAlso t.Upper = "ON" AndAlso cur.On Is Nothing Then
                    sources(sources.Count - 1) = (cur.Join, cur.Table, New List(Of Token))
                Else
                    Call If(cur.On, cur.Table).Add(t)
                End If
            Next
            Dim target = s(setAt - 1).Name
            Dim k = sources.FindIndex(Function(x) x.Table.Count > 0 AndAlso x.Table.Last().Name.Equals(target, StringComparison.OrdinalIgnoreCase))
            If k < 0 Then Return s
            Dim inner = Function(j As List(Of Token)) Not j.Any(Function(x) {"LEFT", "RIGHT", "FULL"}.Contains(x.Upper))
            Dim conditions As New List(Of List(Of Token))
            Dim result = Words("UPDATE")
            Dim table = sources(k).Table
            result.AddRange(table)
            If table.Count > 1 AndAlso Not table(table.Count - 2).IsOp(".") AndAlso table(table.Count - 2).Upper <> "AS" Then result.Insert(result.Count - 1, New Token(TokenKind.Word, "AS"))
            If sources(k).On IsNot Nothing Then conditions.Add(sources(k).On)
            sources.RemoveAt(k)
            result.Add(s(setAt))
            For Each item In Items(s, setAt + 1, fromAt)
                If result.Last().Upper <> "SET" Then result.Add(New Token(TokenKind.Op, ","))
                result.AddRange(If(item.Count > 2 AndAlso item(0).Name.Equals(target, StringComparison.OrdinalIgnoreCase) AndAlso item(1).IsOp("."), item.Skip(2), item))
            Next
            For i = 0 To sources.Count - 1
                result.AddRange(If(i = 0, Words("FROM"), If(inner(sources(i).Join), Words(","), sources(i).Join)))
                result.AddRange(sources(i).Table)
                If sources(i).On Is Nothing Then Continue For
                If i > 0 AndAlso Not inner(sources(i).Join) Then
                    result.AddRange(Words("ON"))
                    result.AddRange(sources(i).On)
                Else
                    conditions.Add(sources(i).On)
                End If
            Next
            If whereAt < s.Count Then conditions.Add(s.Skip(whereAt + 1).ToList())
            For i = 0 To conditions.Count - 1
                result.AddRange(Words(If(i = 0, "WHERE", "AND"), "("))
                result.AddRange(conditions(i))
                result.Add(New Token(TokenKind.Op, ")"))
            Next
            Return result
        End Function

        Private Function Words(ParamArray texts As String()) As List(Of Token)
            Return texts.Select(Function(x) New Token(If(Char.IsLetter(x(0)), TokenKind.Word, If(Char.IsDigit(x(0)), TokenKind.Num, TokenKind.Op)), x)).ToList()
        End Function

        ''' <summary>A column definition: IDENTITY becomes an AUTOINCREMENT key, (max) a length of -1,
        ''' and text columns compare without case, as SQL Server's default collation does.</summary>
        Private Function ColumnDef(def As List(Of Token), ByRef identity As String) As List(Of Token)
            Dim name = def(0)
            Dim typeEnd = 2
            If def.Count > 2 AndAlso def(2).IsOp("(") Then typeEnd = Closing(def, 2) + 1
            Dim type = def.Skip(1).Take(typeEnd - 1).Select(Function(x) If(x.Upper = "MAX", New Token(TokenKind.Num, "-1"), x)).ToList()
            Dim rest As New List(Of Token)
            Dim isIdentity = False, primary = False, collate = False
            Dim i = typeEnd
            While i < def.Count
                Dim u = def(i).Upper
                If u = "IDENTITY" Then
                    isIdentity = True
                    ' The seed and increment in IDENTITY(seed, increment) are skipped, and
                    ' AUTOINCREMENT counts from 1 in steps of 1. So IDENTITY(100, 10) gives 1, 2,
                    ' 3 here but 100, 110, 120 in SQL Server.
                    If i + 1 < def.Count AndAlso def(i + 1).IsOp("(") Then i = Closing(def, i + 1)
                ElseIf u = "PRIMARY" AndAlso i + 1 < def.Count AndAlso def(i + 1).Upper = "KEY" Then
                    primary = True : i += 1
                ElseIf {"CLUSTERED", "NONCLUSTERED", "ROWGUIDCOL", "SPARSE"}.Contains(u) Then
                ElseIf u = "COLLATE" Then
                    collate = True : rest.AddRange(Words("COLLATE", "NOCASE")) : i += 1
                Else
                    rest.Add(def(i))
                End If
                i += 1
            End While
            Dim result As New List(Of Token) From {name}
            If isIdentity Then
                identity = name.Name
                result.AddRange(Words("INTEGER", "PRIMARY", "KEY", "AUTOINCREMENT"))
            Else
                result.AddRange(type)
                If type.Count > 0 AndAlso TextTypes.Contains(type(0).Name.ToLowerInvariant()) AndAlso Not collate Then result.AddRange(Words("COLLATE", "NOCASE"))
                If primary Then result.AddRange(Words("PRIMARY", "KEY"))
            End If
            result.AddRange(rest)
            Return result
        End Function

        Private Function CreateTable(s As List(Of Token)) As List(Of Token)
            Dim open = s.FindIndex(Function(x) x.IsOp("("))
            If open < 0 Then Return s
            Dim close = Closing(s, open)
            Dim identity As String = Nothing
            Dim defs As New List(Of List(Of Token))
            Dim constraints As New List(Of List(Of Token))
            For Each def In Items(s, open + 1, close)
                If def.Count = 0 Then Continue For
                If {"CONSTRAINT", "PRIMARY", "UNIQUE", "FOREIGN", "CHECK"}.Contains(def(0).Upper) Then
                    constraints.Add(def)
                Else
                    defs.Add(ColumnDef(def, identity))
                End If
            Next
            For Each def In constraints
                Dim kept As New List(Of Token)
                Dim i = 0
                While i < def.Count
                    Dim u = def(i).Upper
                    If u = "WITH" AndAlso i + 1 < def.Count AndAlso def(i + 1).IsOp("(") Then
                        i = Closing(def, i + 1)
                    ElseIf u = "ON" AndAlso i + 1 < def.Count AndAlso def(i + 1).Name.ToUpperInvariant() = "PRIMARY" Then
                        i += 1
                    ElseIf u <> "CLUSTERED" AndAlso u <> "NONCLUSTERED" Then
                        kept.Add(def(i))
                    End If
                    i += 1
                End While
                Dim keyColumns = kept.SkipWhile(Function(x) Not x.IsOp("(")).Where(Function(x) x.Kind = TokenKind.Word OrElse x.Kind = TokenKind.Quoted).Where(Function(x) x.Upper <> "ASC" AndAlso x.Upper <> "DESC").ToList()
                Dim isPrimary = kept.Any(Function(x) x.Upper = "PRIMARY")
                If isPrimary AndAlso identity IsNot Nothing AndAlso keyColumns.Count = 1 AndAlso keyColumns(0).Name.Equals(identity, StringComparison.OrdinalIgnoreCase) Then Continue For
                defs.Add(kept)
            Next
            Dim result = s.Take(open + 1).ToList()
            For i = 0 To defs.Count - 1
                If i > 0 Then result.Add(New Token(TokenKind.Op, ","))
                result.AddRange(defs(i))
            Next
            result.Add(New Token(TokenKind.Op, ")"))
            Return result
        End Function

        Private Function SqliteType(typeTokens As IEnumerable(Of Token)) As String
            Dim t = typeTokens.FirstOrDefault()
            Dim n = If(t Is Nothing, "", t.Name.ToLowerInvariant())
            If TextTypes.Contains(n) OrElse n.StartsWith("date") OrElse n = "time" Then Return "TEXT"
            If n.EndsWith("int") OrElse n = "bit" Then Return "INTEGER"
            If n = "float" OrElse n = "real" Then Return "REAL"
            ' Precision and scale are lost with the type name, so CAST(1.234 AS decimal(10,2))
            ' stays 1.234 here, whereas SQL Server rounds it to 1.23.
            If n = "decimal" OrElse n = "numeric" OrElse n.EndsWith("money") Then Return "NUMERIC"
            If n.EndsWith("binary") OrElse n = "image" Then Return "BLOB"
            Return "TEXT"
        End Function

        ''' <summary>CONVERT(type, expr[, style]) as CAST(expr AS type), and CAST types as SQLite's.</summary>
        Private Function Casts(t As List(Of Token)) As List(Of Token)
            t = New List(Of Token)(t)
            Dim i = 0
            While i < t.Count - 1
                Dim u = t(i).Upper
                If (u = "CONVERT" OrElse u = "CAST" OrElse u = "TRY_CONVERT" OrElse u = "TRY_CAST") AndAlso t(i + 1).IsOp("(") Then
                    Dim close = Closing(t, i + 1)
                    Dim args = Items(t, i + 2, close)
                    Dim expr As List(Of Token), type As List(Of Token)
                    If u.EndsWith("CONVERT") Then
                        ' A third CONVERT argument, the style, is ignored. So CONVERT(varchar, d,
                        ' 103) returns the date text unchanged here rather than the day/month/year
                        ' form SQL Server gives.
                        type = args(0) : expr = If(args.Count > 1, args(1), New List(Of Token))
                    Else
                        Dim inner = args(0)
                        Dim depth = 0, asAt = -1
                        For k = 0 To inner.Count - 1
                            If inner(k).IsOp("(") Then depth += 1
                            If inner(k).IsOp(")") Then depth -= 1
                            If depth = 0 AndAlso inner(k).Upper = "AS" Then asAt = k
                        Next
                        If asAt < 0 Then i += 1 : Continue While
                        expr = inner.Take(asAt).ToList() : type = inner.Skip(asAt + 1).ToList()
                    End If
                    Dim replacement = Words("CAST")
                    replacement.Add(New Token(TokenKind.Op, "("))
                    replacement.AddRange(expr)
                    replacement.AddRange(Words("AS", SqliteType(type)))
                    replacement.Add(New Token(TokenKind.Op, ")"))
                    If type.Count > 0 AndAlso type(0).Name.Equals("time", StringComparison.OrdinalIgnoreCase) Then
                        replacement.InsertRange(0, Words("sql_time", "("))
                        replacement.Add(New Token(TokenKind.Op, ")"))
                    End If
                    t.RemoveRange(i, close - i + 1)
                    t.InsertRange(i, replacement)
                End If
                i += 1
            End While
            Return t
        End Function

        Private Function IsName(t As Token) As Boolean
            Return t.Kind = TokenKind.Word OrElse t.Kind = TokenKind.Quoted
        End Function

        ''' <summary>The xml type's methods: "CROSS|OUTER APPLY x.nodes(path) A(C)" as a join over
        ''' json_each(xml_nodes(x, path)), whose value column stands for C; x.value(path, type) and
        ''' x.exist(path) as xml_value and xml_exist (XmlFunctions).</summary>
        Private Function XmlForms(t As List(Of Token)) As List(Of Token)
            Dim columns As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
            Dim applied As New List(Of Token)
            Dim i = 0
            While i < t.Count
                If i + 1 < t.Count AndAlso (t(i).Upper = "CROSS" OrElse t(i).Upper = "OUTER") AndAlso t(i + 1).Upper = "APPLY" Then
                    Dim open = t.FindIndex(i + 2, Function(x) x.IsOp("("))
                    Dim close = If(open < 0, -1, Closing(t, open))
                    Dim a = close + 1
                    If a > 0 AndAlso a < t.Count AndAlso t(a).Upper = "AS" Then a += 1
                    If open >= i + 5 AndAlso t(open - 1).Name.Equals("nodes", StringComparison.OrdinalIgnoreCase) AndAlso t(open - 2).IsOp(".") AndAlso a + 3 < t.Count AndAlso t(a + 1).IsOp("(") Then
                        columns(t(a + 2).Name) = t(a).Text
                        applied.AddRange(If(t(i).Upper = "CROSS", Words("JOIN"), Words("LEFT", "JOIN")))
                        applied.AddRange(Words("json_each", "(", "xml_nodes", "("))
                        applied.AddRange(t.Skip(i + 2).Take(open - 4 - i))
                        applied.Add(New Token(TokenKind.Op, ","))
                        applied.AddRange(t.Skip(open + 1).Take(close - open - 1))
                        applied.AddRange(Words(")", ")", "AS"))
                        applied.Add(t(a))
                        If t(i).Upper = "OUTER" Then applied.AddRange(Words("ON", "1"))
                        i = a + 4
                        Continue While
                    End If
                End If
                applied.Add(t(i))
                i += 1
            End While
            t = applied
            Dim k = 0
            While k < t.Count
                If IsName(t(k)) AndAlso columns.ContainsKey(t(k).Name) Then
                    Dim join = columns(t(k).Name)
                    t(k) = New Token(TokenKind.Word, "value")
                    If Not (k > 0 AndAlso t(k - 1).IsOp(".")) Then t.InsertRange(k, Words(join, ".")) : k += 2
                End If
                k += 1
            End While
            k = 1
            While k < t.Count - 2
                Dim u = t(k + 1).Upper
                If t(k).IsOp(".") AndAlso (u = "VALUE" OrElse u = "EXIST") AndAlso t(k + 2).IsOp("(") Then
                    Dim r = k - 1
                    While r >= 2 AndAlso t(r - 1).IsOp(".") AndAlso IsName(t(r - 2)) : r -= 2 : End While
                    Dim close = Closing(t, k + 2)
                    Dim method = Words(If(u = "VALUE", "xml_value", "xml_exist"), "(")
                    method.AddRange(t.Skip(r).Take(k - r))
                    method.Add(New Token(TokenKind.Op, ","))
                    method.AddRange(t.Skip(k + 3).Take(close - k - 3))
                    method.Add(New Token(TokenKind.Op, ")"))
                    t.RemoveRange(r, close - r + 1)
                    t.InsertRange(r, method)
                    k = r
                End If
                k += 1
            End While
            Return t
        End Function

        ''' <summary>T-SQL's "SELECT name = expr" as "SELECT expr AS name".</summary>
        Private Function AliasAssignments(t As List(Of Token)) As List(Of Token)
            Dim result As New List(Of Token)
            Dim i = 0
            While i < t.Count
                result.Add(t(i))
                If t(i).Upper <> "SELECT" Then i += 1 : Continue While
                i += 1
                Dim start = i, depth = 0
                While i < t.Count
                    If t(i).IsOp("(") Then depth += 1
                    If t(i).IsOp(")") Then depth -= 1
                    If depth < 0 OrElse (depth = 0 AndAlso {"FROM", "WHERE", "GROUP", "ORDER", "HAVING", "UNION", "INTO", "EXCEPT", "INTERSECT"}.Contains(t(i).Upper)) Then Exit While
                    i += 1
                End While
                Dim items = Me_Items(t, start, i)
                For k = 0 To items.Count - 1
                    If k > 0 Then result.Add(New Token(TokenKind.Op, ","))
                    Dim item = items(k)
                    If item.Count > 2 AndAlso (item(0).Kind = TokenKind.Word OrElse item(0).Kind = TokenKind.Quoted) AndAlso item(1).IsOp("=") AndAlso Not {"TOP", "DISTINCT"}.Contains(item(0).Upper) Then
                        result.AddRange(AliasAssignments(item.Skip(2).ToList()))
                        result.Add(New Token(TokenKind.Word, "AS"))
                        result.Add(item(0))
                    Else
                        result.AddRange(AliasAssignments(item))
                    End If
                Next
            End While
            Return result
        End Function

        Private Function Me_Items(t As List(Of Token), from As Integer, [to] As Integer) As List(Of List(Of Token))
            Dim list = Items(t, from, [to])
            If list.Count = 1 AndAlso list(0).Count = 0 Then list.Clear()
            Return list
        End Function

        Private Const LocalNow As String = "strftime('%Y-%m-%d %H:%M:%f','now','localtime')"
        Private Const UtcNow As String = "strftime('%Y-%m-%d %H:%M:%f','now')"
        Private Const NewGuid As String = "(SELECT substr(h,1,8)||'-'||substr(h,9,4)||'-4'||substr(h,14,3)||'-'||substr('89AB',1+abs(random())%4,1)||substr(h,18,3)||'-'||substr(h,21,12) FROM (SELECT hex(randomblob(16)) AS h))"

        Private Function SystemView(name As String, session As Session) As String
            Select Case name.ToUpperInvariant()
                ' Only name, type and type_desc are present. Columns of SQL Server's sys.tables
                ' such as object_id and create_date are missing.
                Case "TABLES" : Return "(SELECT name, 'U' AS type, 'USER_TABLE' AS type_desc FROM sqlite_master WHERE type='table' AND name NOT LIKE 'sqlite!_%' ESCAPE '!')"
                Case "VIEWS" : Return "(SELECT name, 'V' AS type, 'VIEW' AS type_desc FROM sqlite_master WHERE type='view')"
                Case "OBJECTS", "SYSOBJECTS" : Return "(SELECT name, CASE type WHEN 'view' THEN 'V' ELSE 'U' END AS type, CASE type WHEN 'view' THEN 'VIEW' ELSE 'USER_TABLE' END AS type_desc, CASE type WHEN 'view' THEN 'V' ELSE 'U' END AS xtype FROM sqlite_master WHERE type IN ('table','view') AND name NOT LIKE 'sqlite!_%' ESCAPE '!')"
                Case "DATABASES", "SYSDATABASES"
                    Return "(" & String.Join(" UNION ALL ", session.DatabaseNames().Select(Function(n, k) "SELECT '" & n.Replace("'", "''") & "' AS name, " & (k + 1) & " AS database_id, " & (k + 1) & " AS dbid")) & ")"
            End Select
            Return Nothing
        End Function

        ''' <summary>One T-SQL statement (or expression) as SQLite text.</summary>
        Public Function Translate(tokens As List(Of Token), session As Session) As String
            Dim t = AliasAssignments(Casts(XmlForms(tokens)))
            Dim out As New List(Of String)
            Dim limits As New Dictionary(Of Integer, String)
            Dim depth = 0
            Dim i = 0
            Dim nextIs = Function(k As Integer, s As String) i + k < t.Count AndAlso (t(i + k).IsOp(s) OrElse t(i + k).Upper = s)
            While i < t.Count
                Dim tok = t(i)
                Dim u = tok.Upper
                If tok.IsOp("(") Then
                    depth += 1 : out.Add("(")
                ElseIf tok.IsOp(")") Then
                    If limits.ContainsKey(depth) Then out.Add("LIMIT " & limits(depth)) : limits.Remove(depth)
                    depth -= 1 : out.Add(")")
                ElseIf tok.IsOp("+") AndAlso ((i > 0 AndAlso t(i - 1).Kind = TokenKind.Str) OrElse (i + 1 < t.Count AndAlso t(i + 1).Kind = TokenKind.Str)) Then
                    out.Add("||")
                ElseIf u = "SELECT" Then
                    out.Add("SELECT")
                    If nextIs(1, "DISTINCT") OrElse nextIs(1, "ALL") Then i += 1 : out.Add(t(i).Text)
                    If nextIs(1, "TOP") Then
                        i += 2
                        Dim count As String
                        If t(i).IsOp("(") Then
                            Dim close = Closing(t, i)
                            count = Translate(t.Skip(i + 1).Take(close - i - 1).ToList(), session)
                            i = close
                        Else
                            count = t(i).Text
                        End If
                        ' TOP n PERCENT becomes LIMIT -1, which SQLite reads as no limit, so all
                        ' rows come back rather than n percent of them.
                        If nextIs(1, "PERCENT") Then i += 1 : count = "-1"
                        ' WITH TIES is dropped, so exactly the limit comes back even when further
                        ' rows tie with the last one, unlike SQL Server.
                        If nextIs(1, "WITH") AndAlso nextIs(2, "TIES") Then i += 2
                        limits(depth) = count
                    End If
                ElseIf (u = "GETDATE" OrElse u = "SYSDATETIME" OrElse u = "GETUTCDATE" OrElse u = "SYSUTCDATETIME" OrElse u = "NEWID" OrElse u = "SCOPE_IDENTITY") AndAlso nextIs(1, "(") AndAlso nextIs(2, ")") Then
                    ' last_insert_rowid() gives 0 rather than NULL when the connection has
                    ' inserted nothing. It also reflects inserts into tables without an identity
                    ' column, where SQL Server's SCOPE_IDENTITY and @@IDENTITY do not.
                    out.Add(If(u = "NEWID", NewGuid, If(u = "SCOPE_IDENTITY", "last_insert_rowid()", If(u.Contains("UTC"), UtcNow, LocalNow))))
                    i += 2
                ElseIf u = "CURRENT_TIMESTAMP" Then
                    out.Add(LocalNow)
                ElseIf (u = "ISNULL" OrElse u = "LEN") AndAlso nextIs(1, "(") Then
                    ' SQLite's LENGTH counts trailing spaces, which SQL Server's LEN leaves out,
                    ' so LEN('ab  ') gives 4 here and 2 there.
                    out.Add(If(u = "ISNULL", "IFNULL", "LENGTH"))
                ElseIf u = "WITH" AndAlso nextIs(1, "(") AndAlso i + 2 < t.Count AndAlso {"NOLOCK", "ROWLOCK", "UPDLOCK", "READPAST", "HOLDLOCK", "TABLOCK", "TABLOCKX", "READUNCOMMITTED", "XLOCK", "PAGLOCK"}.Contains(t(i + 2).Upper) Then
                    i = Closing(t, i + 1)
                ElseIf tok.Name.Equals("dbo", StringComparison.OrdinalIgnoreCase) AndAlso nextIs(1, ".") Then
                    ' schema (and database) prefixes: master.dbo.x and dbo.x are x
                    If out.Count >= 2 AndAlso out.Last() = "." Then out.RemoveRange(out.Count - 2, 2)
                    i += 1
                ElseIf tok.Name.Equals("master", StringComparison.OrdinalIgnoreCase) AndAlso nextIs(1, ".") AndAlso nextIs(2, ".") Then
                    i += 2
                ElseIf (tok.Name.Equals("sys", StringComparison.OrdinalIgnoreCase) OrElse tok.Name.Equals("INFORMATION_SCHEMA", StringComparison.OrdinalIgnoreCase)) AndAlso nextIs(1, ".") AndAlso i + 2 < t.Count AndAlso SystemView(t(i + 2).Name, session) IsNot Nothing Then
                    out.Add(SystemView(t(i + 2).Name, session)) : i += 2
                ElseIf (tok.Name.Equals("sysdatabases", StringComparison.OrdinalIgnoreCase) OrElse tok.Name.Equals("sysobjects", StringComparison.OrdinalIgnoreCase)) AndAlso Not nextIs(1, "(") Then
                    out.Add(SystemView(tok.Name, session))
                ElseIf u = "COLLATE" AndAlso i + 1 < t.Count Then
                    ' Whatever collation is named, even a case-sensitive one, NOCASE is used here,
                    ' whereas SQL Server applies the collation that is named.
                    out.Add("COLLATE NOCASE") : i += 1
                ElseIf tok.Kind = TokenKind.Param AndAlso tok.Text.StartsWith("@@") Then
                    Select Case tok.Text.ToUpperInvariant()
                        Case "@@IDENTITY" : out.Add("last_insert_rowid()")
                        ' changes() counts only the rows that the last INSERT, UPDATE or DELETE
                        ' changed, whereas SQL Server's @@ROWCOUNT also counts the rows a SELECT
                        ' returned.
                        Case "@@ROWCOUNT" : out.Add("changes()")
                        ' A fixed text here, rather than SQL Server's description of its build and
                        ' platform.
                        Case "@@VERSION" : out.Add("'Microsoft SQL Server (SQLite stand-in)'")
                        ' Every other @@ function, such as @@TRANCOUNT, @@SPID or @@ERROR, reads
                        ' as 0 here instead of SQL Server's current value.
                        Case Else : out.Add("0")
                    End Select
                Else
                    out.Add(tok.Text)
                End If
                i += 1
            End While
            If limits.ContainsKey(0) Then out.Add("LIMIT " & limits(0))
            Return String.Join(" ", out)
        End Function

    End Module

End Namespace
