' Gives the job list its SQL Server access: connection settings, database checks through the
' shared SOLROTIA database tools, and helpers to list tables, read, execute, count and write back
' DataTables. The methods that run SQL share one cached SqlConnection from Connection(), which is
' kept closed between calls; each opens it, runs its command and closes it again in a Finally
' block. Write uses a SqlCommandBuilder over an empty SELECT and falls back to BuildUpdateDelete,
' which builds key-based UPDATE and DELETE commands from the schema that Fields reads. Errors are
' reported by message boxes and signalled by Nothing, -1, -2 or False.
Imports SOLROTIA.FrameWork.Common.SOLROTIATools

Public Class DataSourceJobList
    ''' <summary>
    ''' Full column set; FixedTableColumns is a subset of it, and NotVisibleTableColumns is a subset
    ''' of FixedTableColumns.
    ''' </summary>
    Public Shared ReadOnly StandardTableColumns As List(Of String) = {"GUID", "User", "Connecttype", "JobGuid", "Job", "FileID", "FolderID", "FileVersion", "FileName", "FolderPath", "JobId", "Priority", "QuateTorServer"}.ToList
    Public Shared ReadOnly FixedTableColumns As List(Of String) = {"GUID", "User", "Connecttype", "JobGuid", "JobId"}.ToList
    Public Shared ReadOnly NotVisibleTableColumns As List(Of String) = {"GUID", "JobGuid", "JobId"}.ToList

#Region "Properties"
    ''' <summary>
    ''' Cached by Connection() after one successful test open; it stays Nothing until then and is
    ''' normally closed between calls.
    ''' </summary>
    Private _connection As SqlClient.SqlConnection = Nothing ' Database connection
    Private _Server As String
    Private _Database As String
    Private _WindowsAuthentication As Boolean
    Private _User As String
    Private _Password As String

    ''' <summary>
    ''' Assigns the local database defaults first and then the saved global settings to the same
    ''' five properties, so the global values are the ones the instance ends up with.
    ''' </summary>
    Sub New()

        Server = Standard.LocalDb.Server
        Database = Standard.LocalDb.Database
        WindowsAuthentication = Standard.LocalDb.IntegradedSecurity
        User = Standard.LocalDb.User
        Password = Standard.LocalDb.Password

        Server = JobListSettings.GlobalSettings.Server
        Database = JobListSettings.GlobalSettings.Database
        WindowsAuthentication = JobListSettings.GlobalSettings.WindowsAuthentication
        User = JobListSettings.GlobalSettings.User
        Password = JobListSettings.GlobalSettings.Password

    End Sub

    Public Property Server() As String
        Get
            Return _Server
        End Get
        Set(ByVal value As String)
            _Server = value
        End Set
    End Property
    Public Property Database() As String
        Get
            Return _Database
        End Get
        Set(ByVal value As String)
            _Database = value
        End Set
    End Property
    Public Property WindowsAuthentication() As Boolean
        Get
            Return _WindowsAuthentication
        End Get
        Set(ByVal value As Boolean)
            _WindowsAuthentication = value
        End Set
    End Property
    Public Property User() As String
        Get
            Return _User
        End Get
        Set(ByVal value As String)
            _User = value
        End Set
    End Property
    Public Property Password() As String
        Get
            Return _Password
        End Get
        Set(ByVal value As String)
            _Password = value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Returns table and view names only, without the type column; if the query fails, Read shows
    ''' the error and an empty list is returned.
    ''' </summary>
    Public Function Tables() As List(Of String)
        Dim returnList As New List(Of String)
        ' SQL-Command
        Dim commandText As String = "SELECT name, [type] FROM sys.views "
        commandText &= " UNION "
        commandText &= " SELECT name, [type] FROM sys.tables "
        ' UNION also drops duplicate rows; ordering on the type code puts user tables ('U') before
        ' views ('V'), each group alphabetical.
        commandText &= " ORDER BY [type] ASC, name ASC "
        Dim dataTable As DataTable = Read(commandText, True)
        If dataTable IsNot Nothing Then
            returnList.AddRange((From row As DataRow In dataTable.Rows Select row.Item(0)).Cast(Of String))
        End If
        Return returnList
    End Function

#Region "Connections"

    Private ReadOnly Property ConnectionString() As String ' Connection string for SQL connection
        Get
            ' Built from the current properties each time it is read, but the cached connection
            ' keeps the string it was created with, so changing Server or Database later only
            ' affects a connection made afterwards; any builder error yields an empty string.
            Dim returnValue As String = ""
            Try
                Dim sb As New SqlClient.SqlConnectionStringBuilder
                ' SQL login credentials are set only without Windows authentication; otherwise
                ' user and password are left out of the string.
                If Not WindowsAuthentication Then
                    sb.UserID = User
                    sb.Password = Password
                Else
                    sb.IntegratedSecurity = WindowsAuthentication
                End If
                sb.InitialCatalog = Database
                sb.DataSource = Server
                ' ConnectTimeout is in seconds; MultipleActiveResultSets allows more than one open
                ' reader on the same connection.
                sb.ConnectTimeout = 15
                sb.MultipleActiveResultSets = True
                returnValue = sb.ConnectionString
                sb = Nothing
            Catch ex As Exception
                Return returnValue
            End Try
            Return returnValue
        End Get
    End Property

    ''' <summary>
    ''' Selects the action of DbCheckOrCreate: CreateDb creates the database, the other two only
    ''' check it and differ in the message detail passed to the check.
    ''' </summary>
    Public Enum DbCheck
        CheckWithMessage = 0
        CreateDb = 1
        CheckAndCreateWithMessage = 2
    End Enum

    ''' <summary>
    ''' Returns True only when the tool reports Success; each listed failure shows a critical
    ''' message and returns False, and any other result returns False silently. Example:
    ''' CheckAndCreateWithMessage calls Check with Message.Extended, and a TablesNotExists result
    ''' shows the tables message with the database name filled in.
    ''' </summary>
    Public Function DbCheckOrCreate(msg As DbCheck) As Boolean
        Dim returnBool As Boolean = False
        Dim dbErrorResult As SOLROTIA.FrameWork.Common.SOLROTIATools.Database.Result = SOLROTIA.FrameWork.Common.SOLROTIATools.Database.Result.Success
        Dim dbErrorException As Exception = Nothing
        Dim caller As SOLROTIA.FrameWork.Common.SOLROTIATools.Database.SolrotiaTool = SOLROTIA.FrameWork.Common.SOLROTIATools.Database.SolrotiaTool.QuateTorJobList
        If msg = DbCheck.CreateDb Then '(falls keine Datenbank vorhanden) -> eine neue Datenbank erstellen 
            dbErrorResult = SOLROTIA.FrameWork.Common.SOLROTIATools.Database.Create(Server, Database, WindowsAuthentication, User, Password, caller, dbErrorException)

        Else
            Dim messageType As SOLROTIA.FrameWork.Common.SOLROTIATools.Database.Message = SOLROTIA.FrameWork.Common.SOLROTIATools.Database.Message.Simple
            If msg = DbCheck.CheckAndCreateWithMessage Then
                messageType = SOLROTIA.FrameWork.Common.SOLROTIATools.Database.Message.Extended
            End If
            dbErrorResult = SOLROTIA.FrameWork.Common.SOLROTIATools.Database.Check(Server, Database, WindowsAuthentication, User, Password, caller, messageType, dbErrorException)

        End If

        ' Fehlerbehandlung und Rückgabe der Funktion bestimmen
        Select Case dbErrorResult
            Case SOLROTIA.FrameWork.Common.SOLROTIATools.Database.Result.FailedConnectingDatabase
                MsgBox(My.Resources.Language.Msg_ErrorConnectingDatabase & System.Environment.NewLine & dbErrorException.Message, MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly, My.Resources.Language.Global_Title)
            Case SOLROTIA.FrameWork.Common.SOLROTIATools.Database.Result.FailedCreatingDatabase
                MsgBox(My.Resources.Language.Msg_ErrorCreatingDatabase & System.Environment.NewLine & dbErrorException.Message, MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly, My.Resources.Language.Global_Title)
            Case SOLROTIA.FrameWork.Common.SOLROTIATools.Database.Result.FailedCreatingDbTables
                MsgBox(My.Resources.Language.Msg_ErrorCreatingTables & System.Environment.NewLine & dbErrorException.Message, MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly, My.Resources.Language.Global_Title)
            Case SOLROTIA.FrameWork.Common.SOLROTIATools.Database.Result.DatabaseNotExists
                MsgBox(String.Format(My.Resources.Language.Msg_ErrorDatabaseNotExists, Database), MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly, My.Resources.Language.Global_Title)
            Case SOLROTIA.FrameWork.Common.SOLROTIATools.Database.Result.TablesNotExists
                MsgBox(String.Format(My.Resources.Language.Msg_ErrorTablesNotExists, Database), MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly, My.Resources.Language.Global_Title)
            Case SOLROTIA.FrameWork.Common.SOLROTIATools.Database.Result.Success
                returnBool = True
                ' Only a creation is confirmed to the user; a successful check stays silent.
                If msg = DbCheck.CreateDb Then
                    MsgBox(String.Format(My.Resources.Language.Msg_DatabaseSuccessfullyCreated, Database), MsgBoxStyle.Information Or MsgBoxStyle.OkOnly, My.Resources.Language.Global_Title)
                End If
            Case Else

        End Select
        Return returnBool
    End Function
    ''' <summary>
    ''' Never returns Nothing: a failed lookup shows the exception and still returns an empty list.
    ''' </summary>
    Public Function GetDatabases() As List(Of String)
        Dim dbException As Exception = Nothing
        Dim lstDatabases As List(Of String) = SOLROTIA.FrameWork.Common.SOLROTIATools.Database.GetList(Server, WindowsAuthentication, User,
            Password, dbException)
        If Not dbException Is Nothing Then
            MsgBox(dbException.Message, MsgBoxStyle.Critical, My.Resources.Language.Global_Title)
        End If
        If lstDatabases Is Nothing Then
            lstDatabases = New List(Of String)
        End If
        Return lstDatabases
    End Function

    ''' <summary>
    ''' Creates the connection on first use and tests it with an open and close, so it is handed
    ''' back closed and callers must open it themselves. If the test fails, the message is shown,
    ''' _connection stays Nothing and the next call tries again.
    ''' </summary>
    Private Function Connection() As SqlClient.SqlConnection
        If _connection Is Nothing Then
            Dim newConnection As New SqlClient.SqlConnection(ConnectionString) ' neue connection anlegen

            Try
                ' Connection testen.
                newConnection.Open()
                newConnection.Close()
                ' connection in Eigenschaft speichern
                _connection = newConnection
            Catch ex As Exception
                MsgBox(My.Resources.Language.Msg_ErrorConnectingDatabase & vbNewLine & vbNewLine & ex.Message, MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly, My.Resources.Language.Global_Title)
            End Try
        End If
        Return _connection
    End Function

    ''' <summary>Daten aus SQL-Tabelle(n) abrufen.</summary>
    ''' <param name="command">SQL-Command.</param>
    ''' <returns>Ergebnistabelle.</returns>
    Public Function Read(command As String, errorMsg As Boolean) As DataTable
        ' Neue Ergebnistabelle erzeugen.
        Dim dataTable As New DataTable()
        ' Stores the SQL text on the result under the key SELECT, so the table carries the query
        ' that produced it.
        dataTable.ExtendedProperties.Add("SELECT", command)
        Try
            ' Opened here so Fill leaves the connection open and the Finally block closes it; the
            ' command timeout set below is one hour (3600 seconds).
            Connection.Open()
            Using sqlCmd As New SqlClient.SqlCommand
                Using sqlDap As New SqlClient.SqlDataAdapter
                    sqlCmd.Connection = Connection()
                    sqlCmd.CommandTimeout = 3600
                    sqlCmd.CommandType = CommandType.Text
                    sqlCmd.CommandText = command
                    sqlDap.SelectCommand = sqlCmd
                    sqlDap.Fill(dataTable)
                End Using
            End Using
        Catch ex As Exception
            ' A failed query returns Nothing rather than an empty table, which lets callers such
            ' as Tables and Count tell the two apart.
            dataTable = Nothing
            If errorMsg Then
                MsgBox(My.Resources.Language.Msg_ErrorExecutingSqlOnDatabase & " (Read)" & vbNewLine & vbNewLine & ex.Message, MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly, My.Resources.Language.Global_Title)
            End If
        Finally
            If _connection IsNot Nothing Then _connection.Close()
        End Try

        Return dataTable
    End Function

    ''' <summary>
    ''' Returns the affected-row count from ExecuteNonQuery; -2 marks failure, since ExecuteNonQuery
    ''' itself returns -1 for statements that affect no rows.
    ''' </summary>
    Public Function Execute(command As String, Optional ByVal errorMsg As Boolean = True) As Integer
        Dim returnValue As Integer = -2
        Try
            Connection.Open()
            Using sqlCmd As New SqlClient.SqlCommand
                sqlCmd.Connection = Connection()
                sqlCmd.CommandTimeout = 3600
                sqlCmd.CommandType = CommandType.Text
                sqlCmd.CommandText = command
                returnValue = sqlCmd.ExecuteNonQuery()
            End Using
        Catch ex As Exception
            If errorMsg Then
                MsgBox(My.Resources.Language.Msg_ErrorExecutingSqlOnDatabase & " (Execute)" & vbNewLine & vbNewLine & ex.Message, MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly, My.Resources.Language.Global_Title)
            End If
        Finally
            If _connection IsNot Nothing Then _connection.Close()
        End Try
        Return returnValue
    End Function

    ''' <summary>
    ''' Saves the Added, Modified and Deleted rows of dataTable into tableName, or into the table
    ''' named by the TABLE extended property when tableName is empty. primary names the key columns,
    ''' used only when the command builder cannot derive key-based commands itself.
    ''' </summary>
    Public Sub Write(dataTable As DataTable, tableName As String, primary As List(Of String), errorMsg As Boolean)
        Using sqlCmd = New SqlClient.SqlCommand
            Using sqlDap = New SqlClient.SqlDataAdapter
                Using sqlCommandBuilder = New SqlClient.SqlCommandBuilder(sqlDap)
                    Try
                        Connection.Open()
                        sqlCmd.Connection = Connection()
                        sqlCmd.CommandTimeout = 3600
                        sqlCmd.CommandType = CommandType.Text
                        If String.IsNullOrEmpty(tableName) Then
                            tableName = CType(dataTable.ExtendedProperties("TABLE"), String)
                        End If
                        ' WHERE 1=0 returns no rows but the full schema, which the command builder
                        ' needs to derive the insert, update and delete commands; doubling "]"
                        ' keeps the name one bracketed identifier.
                        sqlCmd.CommandText = "SELECT * FROM [" & tableName.Replace("]", "]]") & "] WHERE 1=0"
                        sqlDap.SelectCommand = sqlCmd
                        ' OverwriteChanges makes the generated UPDATE and DELETE match rows by
                        ' primary key only, not by all original column values.
                        sqlCommandBuilder.ConflictOption = ConflictOption.OverwriteChanges

                        sqlDap.InsertCommand = sqlCommandBuilder.GetInsertCommand()
                        ' The builder cannot derive UPDATE and DELETE without key information in
                        ' the schema, such as for a table with no primary key; the catch then
                        ' builds them from the given primary columns.
                        Try
                            sqlDap.UpdateCommand = sqlCommandBuilder.GetUpdateCommand()
                            sqlDap.DeleteCommand = sqlCommandBuilder.GetDeleteCommand()

                        Catch ex As Exception
                            ' BuildUpdateDelete reads the schema through Fields, which opens and
                            ' closes the shared connection itself; closing first avoids opening an
                            ' already open connection, and reopening restores the open state this
                            ' block started with.
                            Connection.Close()
                            BuildUpdateDelete(tableName, primary, sqlDap)
                            Connection.Open()
                        End Try

                        ' Sends each changed row through the matching command; rows left Unchanged
                        ' send nothing.
                        sqlDap.Update(dataTable)
                    Catch ex As Exception
                        If errorMsg Then
                            ' Shows the full exception text including the stack trace, not only
                            ' its message.
                            Dim msg As String = "Es ist ein Fehler beim Schreiben in die JobList-Datenbank aufgetreten. Bitte kontaktieren Sie ihren Administrator und zeigen Sie diese Meldung. " &
                           vbNewLine & vbNewLine & ex.ToString
                            MsgBox(msg, MsgBoxStyle.OkOnly)
                        End If
                    Finally
                        If _connection IsNot Nothing Then _connection.Close()
                    End Try

                End Using
            End Using
        End Using
    End Sub

    Private Sub BuildUpdateDelete(tableName As String, primary As List(Of String), da As SqlClient.SqlDataAdapter)

        ' Update Command anpassen, wenn ein oder mehrere Schlüssel Felder vorhanden sind
        Dim up As New SqlClient.SqlCommand("", Connection)
        Dim dl As New SqlClient.SqlCommand("", Connection)
        Dim cmdUp As String = "UPDATE [" & tableName.Replace("]", "]]") & "] SET "
        Dim cmdDl As String = "DELETE FROM [" & tableName.Replace("]", "]]") & "] "
        Dim cmdW As String = " WHERE "

        Dim fieldList = Fields(tableName)
        ' index is the key's position in primary plus one and becomes the @primaryN parameter
        ' number, so numbering follows the caller's list order.
        Dim pfields = (From key In primary Join fld In fieldList On key.ToLower Equals fld.Name.ToLower Select key, index = primary.IndexOf(key) + 1, field = fld).ToList

        ' Primary args anhängen
        For Each item In pfields
            ' AND is placed before every key whose position in primary is past the first.
            If item.index > 1 Then
                cmdW &= " AND "
            End If
            cmdW &= "[" & item.key.Replace("]", "]]") & "]=@primary" & item.index.ToString()
        Next

        ' Type umwandeln.
        Dim typeConverter As ComponentModel.TypeConverter = ComponentModel.TypeDescriptor.GetConverter(GetType(SqlDbType))
        ' Update Statement for editable columns only
        Dim i As Integer = 0
        For Each fld In fieldList
            ' Key columns and columns the schema marks read-only are left out of SET; the rest are
            ' numbered @v1, @v2 and so on in schema order.
            If Not primary.Contains(fld.Name, StringComparer.OrdinalIgnoreCase) AndAlso Not fld.ReadOnly Then
                i += 1
                cmdUp &= " [" & fld.Name.Replace("]", "]]") & "]=@v" & i.ToString & ","
                ' The converter turns the server type name from the schema, such as nvarchar, into
                ' the SqlDbType member; the last argument is the source column, so the adapter
                ' fills each parameter from that DataRow column.
                up.Parameters.Add("@v" & i.ToString, CType(typeConverter.ConvertFrom(fld.DataTypeName), SqlDbType), CInt(fld.Size), fld.Name)
            End If
        Next
        ' Get rid of the last comma
        If cmdUp.Last = "," Then
            ' Every SET item is added with a trailing comma, so only the last one is removed here.
            cmdUp = cmdUp.Substring(0, cmdUp.Length - 1)
        End If
        ' Assign SQL statement Primary argument
        up.CommandText = cmdUp & cmdW
        For Each item In pfields
            ' Key parameters are filled from the key columns of each row being written.
            up.Parameters.Add("@primary" & item.index.ToString, CType(typeConverter.ConvertFrom(item.field.DataTypeName), SqlDbType), CInt(item.field.Size), item.key)
        Next
        da.UpdateCommand = up

        ' Delete Statement
        dl.CommandText = cmdDl & cmdW
        ' DELETE gets its own parameter objects, since a SqlParameter cannot belong to two
        ' commands' collections at once.
        For Each item In pfields
            dl.Parameters.Add("@primary" & item.index.ToString, CType(typeConverter.ConvertFrom(item.field.DataTypeName), SqlDbType), CInt(item.field.Size), item.key)
        Next
        da.DeleteCommand = dl

    End Sub

    ''' <summary>Feldliste von Tabelle oder View.</summary>
    ''' <param name="tableName">Tabelle- oder view-Name.</param>
    ''' <returns>Liste von Field-Objekten.</returns>
    Public Function Fields(tableName As String) As List(Of Field)
        ' Neue Ergebnis-Liste erzeugen.
        Dim fieldList As New List(Of Field)

        ' An empty or Nothing name returns an empty list without touching the database.
        If Not String.IsNullOrEmpty(tableName) Then
            Try
                Connection.Open()
                Using cmd As New SqlClient.SqlCommand

                    cmd.Connection = Connection()
                    cmd.CommandTimeout = 3600
                    cmd.CommandType = CommandType.Text
                    ' No rows are read; the reader only supplies the column schema.
                    cmd.CommandText = "SELECT * FROM [" & tableName.Replace("]", "]]") & "] WHERE 1=0"
                    Dim rd As SqlClient.SqlDataReader = cmd.ExecuteReader()
                    If Not rd Is Nothing Then
                        Dim tableSchema As DataTable = rd.GetSchemaTable
                        For Each row As DataRow In tableSchema.Rows
                            ' Schema table columns are read by fixed position and passed in the
                            ' constructor's order: name, .NET type, server type name, size,
                            ' read-only flag, allow-null flag.
                            Dim dataTypeName = CStr(row.Item(24))
                            Dim field As New Field(CStr(row.Item(0)),
                                                   CType(row.Item(12), Type),
                                                   dataTypeName,
                                                   CLng(row.Item(2)),
                                                   CBool(row.Item(22)),
                                                   CBool(row.Item(13)))
                            fieldList.Add(field)
                        Next
                    End If

                End Using
            Catch ex As Exception
                ' The list is still returned after an error, holding whatever fields were added
                ' before the failure.
                MsgBox(My.Resources.Language.Msg_ErrorExecutingSqlOnDatabase & " (Fields)" & vbNewLine & vbNewLine & ex.Message, MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly, My.Resources.Language.Global_Title)
            Finally
                If _connection IsNot Nothing Then _connection.Close()
            End Try
        End If

        Return fieldList
    End Function

    ''' <summary>
    ''' where is appended as-is after a space, so it must carry its own WHERE keyword: Count("Jobs",
    ''' "WHERE [User]='x'") runs SELECT COUNT(*) AS rows FROM [Jobs] WHERE [User]='x'. A failed
    ''' query returns -1, which a real count can never be.
    ''' </summary>
    Public Function Count(tableName As String, Optional ByVal where As String = "") As Integer
        Dim sql As String = "SELECT COUNT(*) AS rows FROM [" & If(tableName, "").Replace("]", "]]") & "]"
        If where.Length > 0 Then
            sql &= " " & where
        End If
        Dim dataTable As DataTable = Read(sql, True)
        If dataTable IsNot Nothing Then
            Return CInt(dataTable.Rows(0).Item(0))
        Else
            Return -1
        End If
    End Function

    ''' <summary>Connection Settings speichern.</summary>
    Public Sub Save()
        ' Daten speichern.
        JobListSettings.GlobalSettings.Server = Me.Server
        JobListSettings.GlobalSettings.Database = Me.Database
        JobListSettings.GlobalSettings.WindowsAuthentication = Me.WindowsAuthentication
        JobListSettings.GlobalSettings.User = Me.User
        JobListSettings.GlobalSettings.Password = Me.Password
        ' Persists the five connection properties just copied, so the next new DataSourceJobList
        ' picks them up in its constructor.
        JobListSettings.GlobalSettings.Save()

    End Sub

#End Region

End Class
