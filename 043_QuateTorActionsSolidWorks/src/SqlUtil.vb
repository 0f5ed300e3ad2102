' Wraps one SQL Server connection for reading, executing and writing DataTables. A constructor
' stores server, database, credentials and the integrated-security flag, then builds the
' connection string once. Connection creates the SqlConnection lazily and reuses it, and each
' public method opens it, runs its command and closes it in a Finally block. Read tags the
' returned table with its SELECT text, which Insert reuses so a command builder can derive an
' INSERT. Write derives its commands from the table name and falls back to BuildUpdateDelete,
' which reads column schema through Fields, when the builder cannot produce UPDATE or DELETE.
Imports System.Data.SqlClient
Imports System.ComponentModel
Imports System.Net
Imports System.Security

Public Class SqlUtil
  ''' <summary>
  ''' Created on the first call to Connection and kept for the object's lifetime; every method opens
  ''' and closes this same instance.
  ''' </summary>
  Private _connection As SqlConnection = Nothing
  ''' <summary>
  ''' Set once by each constructor from GetConnectionString; it is empty if building the string
  ''' failed.
  ''' </summary>
  Private ReadOnly Property ConnectionString As String
  Private Property SqlUser As String
  Private Property SqlDatabase As String
  Private Property SqlServer As String
  Private Property SqlPwd As String
  Private Property SqlIntegratedSecurity As Boolean

  ''' <summary>
  ''' Column description taken from one schema-table row; BuildUpdateDelete uses Name, DataTypeName,
  ''' Size and ReadOnly to build command parameters.
  ''' </summary>
  Class Field
    Public ReadOnly Name As String = ""
    Public ReadOnly TypeName As String = ""
    Public ReadOnly Type As Type = Nothing
    Public ReadOnly Size As Long = 0
    Public ReadOnly [ReadOnly] As Boolean = False
    Public ReadOnly AllowDbNull As Boolean = True
    Public ReadOnly DataTypeName As String = ""

    Public Sub New(ByVal name As String, ByVal type As Type, ByVal dataTypeName As String, ByVal size As Long, ByVal [readonly] As Boolean, ByVal allowDbNull As Boolean)
      Me.Name = name
      Me.Type = type
      Me.Size = size
      Me.ReadOnly = [readonly]
      Me.AllowDbNull = allowDbNull
      Me.DataTypeName = dataTypeName
      ' TypeName is the short CLR name, e.g. Int32 for System.Int32.
      Me.TypeName = type.Name
    End Sub

  End Class

  Public Sub New(server As String, database As String, user As String, password As String, integratedSecurity As Boolean)
    Me.SqlUser = user
    Me.SqlDatabase = database
    Me.SqlServer = server
    Me.SqlPwd = password
    Me.SqlIntegratedSecurity = integratedSecurity
    _ConnectionString = GetConnectionString()
  End Sub

  ''' <summary>
  ''' Item throws KeyNotFoundException for a missing key, so CheckDatasource can confirm the six
  ''' keys first. Only a Connector value of "1" is accepted.
  ''' </summary>
  Public Sub New(datasource As Dictionary(Of String, Object))
    If Not datasource.Item("Connector").ToString().Equals("1") Then Throw New ApplicationException(My.Resources.Language.Global_Msg_OnlyMicrosoftSql)

    Me.SqlServer = CStr(datasource.Item("Server"))
    Me.SqlDatabase = CStr(datasource.Item("Database"))
    Me.SqlIntegratedSecurity = CBool(datasource.Item("IntegratedSecurity"))
    Me.SqlUser = CStr(datasource.Item("User"))
    Dim password As SecureString = CType(datasource.Item("Password"), SecureString)
    ' NetworkCredential turns the SecureString into a plain string so it can go into the
    ' connection string builder.
    Me.SqlPwd = New NetworkCredential(String.Empty, password).Password

    _ConnectionString = GetConnectionString()
  End Sub

  ''' <summary>
  ''' True only when every key the dictionary constructor reads is present; the values themselves
  ''' are not checked.
  ''' </summary>
  Public Shared Function CheckDatasource(datasource As Dictionary(Of String, Object)) As Boolean
    Dim keys As New List(Of String) From {
              "Connector",
              "Server",
              "Database",
              "IntegratedSecurity",
              "User",
              "Password"
          }

    For Each key As String In keys
      If Not datasource.Keys.Contains(key) Then Return False
    Next
    Return True
  End Function

  ''' <summary>
  ''' With integrated security, user and password are left out. Any exception from the builder
  ''' yields an empty string instead of an error, which then surfaces when a connection is opened.
  ''' </summary>
  Private Function GetConnectionString() As String
    Try
      Dim builder = New SqlConnectionStringBuilder
      builder.IntegratedSecurity = SqlIntegratedSecurity
      If Not SqlIntegratedSecurity Then
        builder.UserID = SqlUser
        builder.Password = SqlPwd
      End If
      builder.InitialCatalog = SqlDatabase
      builder.DataSource = SqlServer
      builder.ConnectTimeout = 15

      builder.MultipleActiveResultSets = True
      Return builder.ConnectionString
    Catch ex As Exception
    End Try
    Return String.Empty
  End Function

  ''' <summary>
  ''' Makes a bracketed identifier and doubles closing brackets: a]b becomes [a]]b] and Nothing
  ''' becomes []. A dotted name such as dbo.T becomes [dbo.T], a single identifier.
  ''' </summary>
  Private Shared Function QuoteName(name As String) As String
    Return "[" & If(name, String.Empty).Replace("]", "]]") & "]"
  End Function

  ''' <summary>
  ''' Maps schema type names to SqlDbType member names so the enum converter in BuildUpdateDelete
  ''' can parse them. Other names pass through unchanged and match ignoring case, e.g. int to Int.
  ''' </summary>
  Private Shared Function SqlTypeName(dataTypeName As String) As String
    ' Schema type names whose SqlDbType member is spelled differently.
    Select Case If(dataTypeName, String.Empty).ToLowerInvariant()
      Case "numeric" : Return "Decimal"
      Case "sql_variant" : Return "Variant"
    End Select
    Return dataTypeName
  End Function

  Public Function Read(command As String, Optional errorMsg As Boolean = False) As DataTable
    Dim table = New DataTable
    ' Insert later reads this property to rebuild an adapter for the same query.
    table.ExtendedProperties.Add("SELECT", command)
    Try
      Connection.Open()
      Using cmd = New SqlCommand
        Using adapter = New SqlDataAdapter
          cmd.Connection = Connection
          cmd.CommandTimeout = 3600
          cmd.CommandType = CommandType.Text
          cmd.CommandText = command

          adapter.SelectCommand = cmd

          adapter.Fill(table)
        End Using
      End Using
    Catch ex As Exception
      table = Nothing
      ' The message box is optional, but the exception is always rethrown, so callers never
      ' receive a Nothing table.
      If errorMsg Then
        MsgBox(ex.ToString, MsgBoxStyle.Critical)
      End If
      Throw ex
    Finally
      Connection.Close()
    End Try

    Return table
  End Function

  Public Function Execute(command As String) As Integer
    Dim ret = -2
    Try
      Connection.Open()
      Using cmd = New SqlCommand
        cmd.Connection = Connection
        cmd.CommandTimeout = 3600
        cmd.CommandType = CommandType.Text
        cmd.CommandText = command

        ' ExecuteNonQuery returns the rows affected, or -1 for statements other than INSERT,
        ' UPDATE and DELETE.
        ret = cmd.ExecuteNonQuery()

      End Using
    Catch ex As Exception

      Throw ex
    Finally
      Connection.Close()
    End Try

    Return ret
  End Function

  ''' <summary>
  ''' Needs a table that came from Read. Only InsertCommand is set, so only rows in Added state have
  ''' a command. The adapter opens and closes the closed connection itself during Update.
  ''' </summary>
  Public Function Insert(table As DataTable) As Boolean
    Using cmd = New SqlCommand
      Using adapter = New SqlDataAdapter
        Using builder = New SqlCommandBuilder(adapter)
          Try
            cmd.Connection = Connection
            cmd.CommandTimeout = 3600
            cmd.CommandType = CommandType.Text
            cmd.CommandText = CStr(table.ExtendedProperties("SELECT"))

            adapter.SelectCommand = cmd
            adapter.InsertCommand = builder.GetInsertCommand

            ' add the new rows from the dataset to the database
            adapter.Update(table)
          Catch ex As Exception
            Throw ex
          End Try
        End Using
      End Using
    End Using
    Return True
  End Function

  ''' <summary>
  ''' Returns the number of rows Update applied. The WHERE 1=0 select returns no rows but gives the
  ''' builder the column schema of tableName. OverwriteChanges limits the WHERE of the generated
  ''' UPDATE and DELETE to key columns rather than all original values.
  ''' </summary>
  Public Function Write(table As DataTable, tableName As String, primary As List(Of String)) As Integer
    Using cmd = New SqlCommand
      Using adapter = New SqlDataAdapter
        Using builder = New SqlCommandBuilder(adapter)
          Try
            Connection.Open()

            cmd.Connection = Connection
            cmd.CommandTimeout = 3600
            cmd.CommandType = CommandType.Text
            cmd.CommandText = "SELECT * FROM " & QuoteName(tableName) & " WHERE 1=0"
            adapter.SelectCommand = cmd

            builder.ConflictOption = ConflictOption.OverwriteChanges
            adapter.InsertCommand = builder.GetInsertCommand
            ' The builder throws when the select carries no key information; the commands are then
            ' built by hand from the caller's key list.
            Try
              adapter.UpdateCommand = builder.GetUpdateCommand
              adapter.DeleteCommand = builder.GetDeleteCommand
            Catch ex As Exception
              ' Closed first because Fields opens the shared connection itself, then reopened for
              ' Update.
              Connection.Close()
              BuildUpdateDelete(tableName, primary, adapter)
              Connection.Open()
            End Try

            ' add the new rows from the dataset to the database
            Return adapter.Update(table)
          Catch ex As Exception
            Throw ex
          Finally
            Connection.Close()
          End Try
        End Using
      End Using
    End Using
  End Function

  Private Sub BuildUpdateDelete(tableName As String, primary As List(Of String), da As SqlDataAdapter)
    Dim updateCmd As New SqlCommand("", Connection)
    Dim deleteCmd As New SqlCommand("", Connection)
    Dim update = "UPDATE " & QuoteName(tableName) & " SET "
    Dim delete = "DELETE FROM " & QuoteName(tableName) & " "
    Dim where = " WHERE "

    Dim tableFields = Me.Fields(tableName)

    ' The join keeps only keys matching a real column ignoring case, so a key with no matching
    ' column is left out of WHERE.
    Dim primaryFields = (From key In primary
             Join f In tableFields On key.ToLower() Equals
              f.Name.ToLower() Select key, index = primary.IndexOf(key) + 1, field = f).ToList()

    For Each n In primaryFields
      If where <> " WHERE " Then
        where &= " AND "
      End If
      where &= QuoteName(n.key) & "=@primary" & n.index.ToString()
    Next

    ' Typekonvertieren SQLDbType -> DBTyp
    Dim sqlDbTypeConverter As TypeConverter = TypeDescriptor.GetConverter(GetType(SqlDbType))

    Dim i = 0
    For Each fld In tableFields
      ' Keys match case-insensitively here as well, so they appear only in WHERE and never in SET.
      If Not primary.Contains(fld.Name, StringComparer.OrdinalIgnoreCase) AndAlso Not fld.ReadOnly Then
        i += 1
        update &= " " & QuoteName(fld.Name) & "=@v" & i.ToString() & ","
        updateCmd.Parameters.Add("@v" & i.ToString(), CType(CInt(sqlDbTypeConverter.ConvertFrom(SqlTypeName(fld.DataTypeName))), SqlDbType), CInt(fld.Size), fld.Name)
      End If
    Next

    ' Drops the comma after the last SET item.
    If update.Last = "," Then
      update = update.Substring(0, update.Length - 1)
    End If

    updateCmd.CommandText = update & where


    For Each n In primaryFields
      updateCmd.Parameters.Add("@primary" & n.index.ToString(), CType(CInt(sqlDbTypeConverter.ConvertFrom(SqlTypeName(n.field.DataTypeName))), SqlDbType), CInt(n.field.Size), n.key)
    Next

    deleteCmd.CommandText = delete & where

    For Each n In primaryFields
      ' Delete gets its own parameter objects because a SqlParameter cannot belong to two
      ' commands' collections.
      deleteCmd.Parameters.Add("@primary" & n.index.ToString(), CType(CInt(sqlDbTypeConverter.ConvertFrom(SqlTypeName(n.field.DataTypeName))), SqlDbType), CInt(n.field.Size), n.key)
    Next

    da.UpdateCommand = updateCmd
    da.DeleteCommand = deleteCmd
  End Sub

  ''' <summary>
  ''' An empty table name returns an empty list without touching the database. Otherwise a zero-row
  ''' select's schema table is read by position: column 0 gives the name, 12 the type, 24 the type
  ''' name, 2 the size, 22 the read-only flag and 13 the null flag.
  ''' </summary>
  Private Function Fields(tableName As String) As List(Of Field)
    Dim f As New List(Of Field)()
    If Not String.IsNullOrEmpty(tableName) Then
      Try
        Connection.Open()
        Using cmd = New SqlCommand
          cmd.Connection = Connection
          cmd.CommandTimeout = 3600
          cmd.CommandType = CommandType.Text
          cmd.CommandText = "SELECT * FROM " & QuoteName(tableName) & " WHERE 1=0"
          Dim r As SqlDataReader = cmd.ExecuteReader
          If r IsNot Nothing Then
            Dim table = r.GetSchemaTable()
            For Each row As DataRow In table.Rows
              Dim ci As New Field(CStr(row(0)), CType(row(12), Type), CStr(row(24)), CLng(row(2)), CBool(row(22)), CBool(row(13)))
              f.Add(ci)
            Next
          End If
        End Using
      Catch ex As Exception
        Throw ex
      Finally
        Connection.Close()
      End Try
    End If
    Return f
  End Function

  ''' <summary>
  ''' The new connection is test-opened before it is cached, so a failing connection string throws
  ''' here and is retried on the next call. A cached instance is returned in whatever state the last
  ''' caller left it.
  ''' </summary>
  Private Function Connection() As SqlConnection
    If _connection Is Nothing Then
      Dim conn = New SqlConnection(ConnectionString)
      Try
        conn.Open()
        conn.Close()
        _connection = conn
      Catch ex As Exception
        Throw ex
      End Try

    End If
    Return _connection
  End Function

  ''' <summary>
  ''' The connection string already names SqlDatabase as the initial catalog. If that database does
  ''' not exist, opening fails with a SqlException and the result is False, just as for an
  ''' unreachable server.
  ''' </summary>
  Public Function CheckDatabaseExists() As Boolean
    Dim strSQL = "select * from master.dbo.sysdatabases where name=@name"
    Dim ret = False
    Try
      Dim conn = Me.Connection()
      Try
        conn.Open()
        Using cmd = New SqlCommand(strSQL, conn)
          cmd.Parameters.AddWithValue("@name", If(SqlDatabase, String.Empty))
          Using msdr As SqlDataReader = cmd.ExecuteReader
            ret = msdr.HasRows()
          End Using
        End Using
      Finally
        conn.Close()
      End Try


    Catch ex As SqlException
      ret = False
    End Try
    Return ret
  End Function
End Class
