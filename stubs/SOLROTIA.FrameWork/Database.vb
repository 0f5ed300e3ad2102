' Stand-in for the maker framework's database helper (DPS.FrameWork.Common.DPSTools.Database, also
' SOLROTIA.FrameWork.Common.SOLROTIATools.Database): lists, checks and creates a tool's database on a
' SQL Server. The tables come from the schema files that ship with the main code beside the programs
' (out/*.sql, batches split by GO lines).
Imports System.Data.SqlClient
Imports System.IO

Namespace SOLROTIA.FrameWork.Common.DPSTools

    Public Class Database

        Public Enum Result
            OK = 0
            Success = OK
            Created = OK
            ErrorConnecting = 1
            FailedConnectingDatabase = ErrorConnecting
            ErrorDatabase = ErrorConnecting
            ErrorConnect = ErrorConnecting
            ErrorCreating = 2
            FailedCreatingDatabase = ErrorCreating
            ErrorDatabaseCreating = ErrorCreating
            ErrorCreatingTables = 3
            FailedCreatingDbTables = ErrorCreatingTables
            ErrorDatabaseTables = ErrorCreatingTables
            NotExists = 4
            DatabaseNotExists = NotExists
            ErrorDatabaseNotExists = NotExists
            TablesNotExists = 5
            ErrorTablesNotExists = TablesNotExists
        End Enum

        ''' <summary>How a check reports. The extended kinds create what is missing.</summary>
        Public Enum Message
            None = 0
            Simple = None
            Application = None
            ShowErrors = None
            Extended = 1
            LocalDB = Extended
            Start = Extended
            ShowAll = Extended
        End Enum

        Public Enum SolrotiaTool
            Server = 1
            QuateTorJobList = 2
        End Enum

        <Flags>
        Public Enum DpsTool
            Base = 1
            Swood = 4
            DataSource = 8
        End Enum

        ''' <summary>The schema files of each tool, found beside the program.</summary>
        Private Shared Function SchemaFiles(tool As Integer) As List(Of String)
            Dim files As New List(Of String)
            ' The SWOOD tables first: they are the server's temp tables with more attribute columns.
            If (tool And DpsTool.Swood) <> 0 Then files.Add("Swood.sql")
            If (tool And SolrotiaTool.Server) <> 0 Then files.AddRange({"QuateTorServer.sql", "TempTables.sql"})
            If (tool And SolrotiaTool.QuateTorJobList) <> 0 Then files.Add("JobList.sql")
            If (tool And DpsTool.DataSource) <> 0 Then files.Add("ViewBox.sql")
            Return files.Select(Function(f) Path.Combine(AppDomain.CurrentDomain.BaseDirectory, f)).ToList
        End Function

        Private Shared Function ConnectionString(server As String, database As String, integratedSecurity As Boolean, user As String, password As String) As String
            Dim sb As New SqlConnectionStringBuilder With {.DataSource = server, .InitialCatalog = database, .ConnectTimeout = 15}
            If integratedSecurity Then
                sb.IntegratedSecurity = True
            Else
                sb.UserID = user
                sb.Password = password
            End If
            Return sb.ConnectionString
        End Function

        Private Shared Function Batches(file As String) As List(Of String)
            Dim list As New List(Of String), current As New Text.StringBuilder
            For Each line In System.IO.File.ReadAllLines(file)
                If line.Trim.Equals("GO", StringComparison.OrdinalIgnoreCase) Then
                    list.Add(current.ToString) : current.Clear()
                Else
                    current.AppendLine(line)
                End If
            Next
            list.Add(current.ToString)
            Return list.Where(Function(b) b.Trim.Length > 0).ToList
        End Function

        Private Shared Function TableNames(file As String) As List(Of String)
            Return Text.RegularExpressions.Regex.Matches(System.IO.File.ReadAllText(file), "CREATE\s+TABLE\s+(?:\[?dbo\]?\.)?\[?([^\]\s(]+)", Text.RegularExpressions.RegexOptions.IgnoreCase).
                Cast(Of Text.RegularExpressions.Match).Select(Function(m) m.Groups(1).Value).ToList
        End Function

        Public Shared Function GetList(server As String, integratedSecurity As Boolean, user As String, password As String, ByRef exception As Exception) As List(Of String)
            Dim list As New List(Of String)
            exception = Nothing
            Try
                Using cn As New SqlConnection(ConnectionString(server, "master", integratedSecurity, user, password))
                    cn.Open()
                    Using cmd As New SqlCommand("SELECT name FROM sys.databases ORDER BY name", cn), rd = cmd.ExecuteReader()
                        While rd.Read()
                            list.Add(rd.GetString(0))
                        End While
                    End Using
                End Using
            Catch ex As Exception
                exception = ex
            End Try
            Return list
        End Function

        Public Shared Function Create(server As String, database As String, integratedSecurity As Boolean, user As String, password As String, tool As SolrotiaTool, ByRef exception As Exception) As Result
            Return CreateTables(server, database, integratedSecurity, user, password, tool, exception)
        End Function

        Public Shared Function Create(server As String, database As String, integratedSecurity As Boolean, user As String, password As String, tool As DpsTool, ByRef exception As Exception) As Result
            Return CreateTables(server, database, integratedSecurity, user, password, tool, exception)
        End Function

        Public Shared Function Check(server As String, database As String, integratedSecurity As Boolean, user As String, password As String, tool As SolrotiaTool, msg As Message, ByRef exception As Exception) As Result
            Return CheckTables(server, database, integratedSecurity, user, password, tool, msg, exception)
        End Function

        Public Shared Function Check(server As String, database As String, integratedSecurity As Boolean, user As String, password As String, tool As DpsTool, msg As Message, ByRef exception As Exception) As Result
            Return CheckTables(server, database, integratedSecurity, user, password, tool, msg, exception)
        End Function

        Private Shared Function CreateTables(server As String, database As String, integratedSecurity As Boolean, user As String, password As String, tool As Integer, ByRef exception As Exception) As Result
            exception = Nothing
            Dim databases = GetList(server, integratedSecurity, user, password, exception)
            If exception IsNot Nothing Then Return Result.ErrorConnecting
            If Not databases.Contains(database, StringComparer.OrdinalIgnoreCase) Then
                Try
                    Using cn As New SqlConnection(ConnectionString(server, "master", integratedSecurity, user, password))
                        cn.Open()
                        Using cmd As New SqlCommand("CREATE DATABASE [" & database.Replace("]", "]]") & "]", cn)
                            cmd.ExecuteNonQuery()
                        End Using
                    End Using
                Catch ex As Exception
                    exception = ex
                    Return Result.ErrorCreating
                End Try
            End If
            Try
                Using cn As New SqlConnection(ConnectionString(server, database, integratedSecurity, user, password))
                    cn.Open()
                    Dim existing = ExistingTables(cn)
                    For Each file In SchemaFiles(tool)
                        ' A file whose tables all stand already is not run again.
                        If TableNames(file).All(Function(t) existing.Contains(t, StringComparer.OrdinalIgnoreCase)) Then Continue For
                        For Each batch In Batches(file)
                            Using cmd As New SqlCommand(batch, cn)
                                cmd.ExecuteNonQuery()
                            End Using
                        Next
                    Next
                End Using
            Catch ex As Exception
                exception = ex
                Return Result.ErrorCreatingTables
            End Try
            Return Result.OK
        End Function

        Private Shared Function ExistingTables(cn As SqlConnection) As List(Of String)
            Dim list As New List(Of String)
            Using cmd As New SqlCommand("SELECT name FROM sys.tables", cn), rd = cmd.ExecuteReader()
                While rd.Read()
                    list.Add(rd.GetString(0))
                End While
            End Using
            Return list
        End Function

        Private Shared Function CheckTables(server As String, database As String, integratedSecurity As Boolean, user As String, password As String, tool As Integer, msg As Message, ByRef exception As Exception) As Result
            exception = Nothing
            Dim databases = GetList(server, integratedSecurity, user, password, exception)
            If exception IsNot Nothing Then Return Result.ErrorConnecting
            Dim missing As Result = Result.OK
            If Not databases.Contains(database, StringComparer.OrdinalIgnoreCase) Then
                missing = Result.NotExists
            Else
                Try
                    Using cn As New SqlConnection(ConnectionString(server, database, integratedSecurity, user, password))
                        cn.Open()
                        Dim existing = ExistingTables(cn)
                        If SchemaFiles(tool).SelectMany(Function(f) TableNames(f)).Any(Function(t) Not existing.Contains(t, StringComparer.OrdinalIgnoreCase)) Then missing = Result.TablesNotExists
                    End Using
                Catch ex As Exception
                    exception = ex
                    Return Result.ErrorConnecting
                End Try
            End If
            If missing <> Result.OK AndAlso msg = Message.Extended Then Return CreateTables(server, database, integratedSecurity, user, password, tool, exception)
            Return missing
        End Function

    End Class

End Namespace

Namespace SOLROTIA.FrameWork.Common.SOLROTIATools

    ''' <summary>The same helper under the framework's other name.</summary>
    Public Class Database
        Inherits DPSTools.Database
    End Class

End Namespace
