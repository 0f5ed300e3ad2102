' Stand-in for Microsoft SQL Server: the xml type's methods and the time type as SQLite functions.
' x.nodes(path) gives a JSON array of the selected nodes (for json_each), x.value(path, type) and
' x.exist(path) evaluate XPath with System.Xml, CAST/CONVERT to time gives comparable 'HH:mm:ss' text.
Imports System.Xml
Imports System.Xml.XPath
Imports Mono.Data.Sqlite

Namespace SqlServer

    Public Module XmlFunctions

        ''' <summary>Marks a node handed on by nodes(): its paths start at the node, not at the document.</summary>
        Private Const NodeMark As String = "<?sqlnode?>"
        Private ReadOnly Invariant As Globalization.CultureInfo = Globalization.CultureInfo.InvariantCulture

        Public Sub Register()
            For Each f In {GetType(XmlNodes), GetType(XmlValue), GetType(XmlExist), GetType(SqlTime)}
                SqliteFunction.RegisterFunction(f)
            Next
        End Sub

        ''' <summary>The context of a path: the document, or the node that nodes() handed on.</summary>
        Private Function Context(xml As Object) As XPathNavigator
            If xml Is Nothing OrElse IsDBNull(xml) Then Return Nothing
            Dim doc As XPathDocument
            Try
                ' The xml type also holds fragments: text, several elements or nothing.
                doc = New XPathDocument(XmlReader.Create(New IO.StringReader(CStr(xml)), New XmlReaderSettings With {.ConformanceLevel = ConformanceLevel.Auto}))
            Catch ex As XmlException
                Throw New SqlError(9400, "XML parsing: " & ex.Message)
            End Try
            Dim nav = doc.CreateNavigator()
            If CStr(xml).StartsWith(NodeMark) Then nav.MoveToChild(XPathNodeType.Element)
            Return nav
        End Function

        <SqliteFunction(Name:="xml_nodes", Arguments:=2, FuncType:=FunctionType.Scalar)>
        Public Class XmlNodes
            Inherits SqliteFunction
            Public Overrides Function Invoke(args As Object()) As Object
                Dim nav = Context(args(0))
                If nav Is Nothing Then Return DBNull.Value
                Dim items As New List(Of String)
                For Each node As XPathNavigator In nav.Select(CStr(args(1)))
                    items.Add("""" & Json(NodeMark & node.OuterXml) & """")
                Next
                Return "[" & String.Join(",", items) & "]"
            End Function
        End Class

        Private Function Json(s As String) As String
            Dim b As New Text.StringBuilder
            For Each c In s
                Select Case c
                    Case """"c, "\"c : b.Append("\"c).Append(c)
                    Case Is < " "c : b.Append("\u").Append(AscW(c).ToString("x4"))
                    Case Else : b.Append(c)
                End Select
            Next
            Return b.ToString()
        End Function

        <SqliteFunction(Name:="xml_value", Arguments:=3, FuncType:=FunctionType.Scalar)>
        Public Class XmlValue
            Inherits SqliteFunction
            Public Overrides Function Invoke(args As Object()) As Object
                Dim nav = Context(args(0))
                If nav Is Nothing Then Return DBNull.Value
                Dim result = nav.Evaluate(CStr(args(1)))
                Dim text As String
                If TypeOf result Is XPathNodeIterator Then
                    Dim nodes = DirectCast(result, XPathNodeIterator)
                    ' SQL Server rejects a value() path that can select more than one node and
                    ' asks for a singleton such as (/a)[1]; this stub quietly takes the first node
                    ' the path selects.
                    If Not nodes.MoveNext() Then Return DBNull.Value
                    text = nodes.Current.Value
                Else
                    text = Convert.ToString(result, Invariant)
                End If
                Dim type = CStr(args(2)).ToLowerInvariant().Split("("c)(0).Trim()
                Try
                    Select Case type
                        ' Long.Parse accepts numbers beyond the int, smallint and tinyint ranges,
                        ' which SQL Server refuses with a conversion error.
                        Case "int", "bigint", "smallint", "tinyint" : Return Long.Parse(text.Trim(), Invariant)
                        Case "bit" : Return If(text.Trim() = "1" OrElse text.Trim().ToLowerInvariant() = "true", 1L, 0L)
                        ' decimal, numeric and money come back as Double here, so they lose the
                        ' exact digits that SQL Server keeps.
                        Case "float", "real", "decimal", "numeric", "money" : Return Double.Parse(text.Trim(), Invariant)
                        Case "time" : Return TimeText(text)
                    End Select
                Catch ex As FormatException
                    Throw New SqlError(245, "Conversion failed when converting the value '" & text & "' to data type " & type & ".")
                End Try
                Return text
            End Function
        End Class

        <SqliteFunction(Name:="xml_exist", Arguments:=2, FuncType:=FunctionType.Scalar)>
        Public Class XmlExist
            Inherits SqliteFunction
            Public Overrides Function Invoke(args As Object()) As Object
                Dim nav = Context(args(0))
                If nav Is Nothing Then Return DBNull.Value
                Dim result = nav.Evaluate(CStr(args(1)))
                If TypeOf result Is XPathNodeIterator Then Return If(DirectCast(result, XPathNodeIterator).MoveNext(), 1L, 0L)
                Return 1L
            End Function
        End Class

        ''' <summary>The time of day of a date, a time or a text holding one.</summary>
        Private Function TimeText(value As Object) As Object
            If value Is Nothing OrElse IsDBNull(value) Then Return DBNull.Value
            Dim d As DateTime
            If Not DateTime.TryParse(CStr(value), Invariant, Globalization.DateTimeStyles.AllowWhiteSpaces Or Globalization.DateTimeStyles.NoCurrentDateDefault, d) Then Throw New SqlError(241, "Conversion failed when converting date and/or time from character string.")
            ' SQL Server's time text always carries seven fraction digits, as in 12:00:00.0000000;
            ' here whole seconds come out without them.
            Return d.ToString(If(d.Ticks Mod TimeSpan.TicksPerSecond = 0, "HH:mm:ss", "HH:mm:ss.fffffff"), Invariant)
        End Function

        <SqliteFunction(Name:="sql_time", Arguments:=1, FuncType:=FunctionType.Scalar)>
        Public Class SqlTime
            Inherits SqliteFunction
            Public Overrides Function Invoke(args As Object()) As Object
                Return TimeText(args(0))
            End Function
        End Class

    End Module

End Namespace
