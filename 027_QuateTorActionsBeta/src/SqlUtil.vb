' Runs text SQL against SQL Server and saves DataTable changes back through data adapters. A
' connection string comes from either explicit settings or a datasource dictionary. It feeds one
' lazily created SqlConnection that Read, Execute, Write and Fields share. Each of them opens that
' connection at the start and closes it in Finally, so these calls must not overlap while it is
' open. Read records its query on the returned table so Insert can rebuild an adapter from it.
' Write generates its commands from the table name and falls back to hand-built UPDATE and DELETE
' statements keyed by the caller's primary columns.
Imports Newtonsoft.Json
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.Linq
Imports System.Net

Public Class SqlUtil

    ''' <summary>
    ''' Describes one column as reported by a reader's schema table; all values are fixed at
    ''' construction. The constructor reads type.Name, so type must not be Nothing.
    ''' </summary>
    Public Class Field
        Public Sub New(name As String, type As Type, dataTypeName As String, size As Long, [readOnly] As Boolean, allowDbNull As Boolean)
            Me.Name = name
            Me.Type = type
            Me.Size = size
            Me.ReadOnly = [readOnly]
            Me.AllowDbNull = allowDbNull
            Me.DataTypeName = dataTypeName
            TypeName = type.Name
        End Sub
        Public ReadOnly Name As String = ""
        Public ReadOnly TypeName As String = ""
        Public ReadOnly Type As Type = Nothing
        Public ReadOnly Size As Long = 0
        Public ReadOnly [ReadOnly] As Boolean = False
        Public ReadOnly AllowDbNull As Boolean = True
        Public ReadOnly DataTypeName As String = ""
    End Class
    Private _connection As SqlConnection = Nothing

    Private _ConnectionString As String

    Private ReadOnly Property ConnectionString As String
        Get
            Return _ConnectionString
        End Get
    End Property

#Region "SQL information"

    Private _SqlUser As String
    Private Property SqlUser As String
        Get
            Return _SqlUser
        End Get
        Set(value As String)
            _SqlUser = value
        End Set
    End Property

    Private _SqlDatabase As String
    Private Property SqlDatabase As String
        Get
            Return _SqlDatabase
        End Get
        Set(value As String)
            _SqlDatabase = value
        End Set
    End Property

    Private _SqlServer As String
    Private Property SqlServer As String
        Get
            Return _SqlServer
        End Get
        Set(value As String)
            _SqlServer = value
        End Set
    End Property

    Private _SqlPwd As String
    Private Property SqlPwd As String
        Get
            Return _SqlPwd
        End Get
        Set(value As String)
            _SqlPwd = value
        End Set
    End Property

    Private _SqlIntegratedSecurity As Boolean
    Private Property SqlIntegratedSecurity As Boolean
        Get
            Return _SqlIntegratedSecurity
        End Get
        Set(value As Boolean)
            _SqlIntegratedSecurity = value
        End Set
    End Property

#End Region

    Public Sub New(server As String, database As String, user As String, password As String, integratedSecurity As Boolean)
        SqlUser = user
        SqlDatabase = database
        SqlServer = server
        SqlPwd = password
        SqlIntegratedSecurity = integratedSecurity
        _ConnectionString = GetConnectionString()
    End Sub

    ''' <summary>
    ''' Expects a dictionary whose Connector value is "1"; any other value throws with a localized
    ''' message. A missing key throws on lookup, which CheckDatasource can rule out beforehand. The
    ''' password must be a SecureString, and NetworkCredential turns it into plain text for the
    ''' connection string builder.
    ''' </summary>
    Public Sub New(datasource As Dictionary(Of String, Object))
        If Not datasource("Connector").ToString().Equals("1") Then
            Throw New ApplicationException(My.Resources.Language.Global_Msg_OnlyMicrosoftSql)
        End If
        SqlServer = datasource("Server")
        SqlDatabase = datasource("Database")
        SqlIntegratedSecurity = datasource("IntegratedSecurity")
        SqlUser = datasource("User")
        Dim secure As System.Security.SecureString = DirectCast(datasource("Password"), System.Security.SecureString)
        SqlPwd = New NetworkCredential(String.Empty, secure).Password
        _ConnectionString = GetConnectionString()
    End Sub

    Public Shared Function CheckDatasource(datasource As Dictionary(Of String, Object)) As Boolean
        ' Checks only that each key is present, not the types of the values.
        Dim parts = New List(Of String) From {"Connector", "Server", "Database", "IntegratedSecurity", "User", "Password"}
        For Each p In parts
            If Not datasource.Keys.Contains(p) Then Return False
        Next
        Return True
    End Function

    ''' <summary>
    ''' User and password are set only when integrated security is off. If the builder fails, the
    ''' error is passed on to the caller.
    ''' </summary>
    Private Function GetConnectionString() As String
        Try
            Dim sqlBuilder = New System.Data.SqlClient.SqlConnectionStringBuilder With {
                .IntegratedSecurity = SqlIntegratedSecurity
            }
            If Not SqlIntegratedSecurity Then
                sqlBuilder.UserID = SqlUser
                sqlBuilder.Password = SqlPwd
            End If
            sqlBuilder.InitialCatalog = SqlDatabase
            sqlBuilder.DataSource = SqlServer
            ' Timeout in seconds; MARS lets several open readers share one connection.
            sqlBuilder.ConnectTimeout = 15
            sqlBuilder.MultipleActiveResultSets = True
            Return sqlBuilder.ConnectionString
        Catch ex As Exception
            Throw
        End Try
        Return String.Empty
    End Function

    ''' <summary>
    ''' Maps schema type names to SqlDbType member names for the enum converter in
    ''' BuildUpdateDelete. For example, "numeric" becomes "Decimal", while names such as "int" or
    ''' "nvarchar" pass through unchanged.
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
        Dim dt = New DataTable
        ' Keeps the query with the table so that Insert can later regenerate an INSERT command
        ' from the same SELECT.
        dt.ExtendedProperties.Add("SELECT", command)
        Try
            Connection.Open()
            Using cmd As New SqlCommand
                Using da = New SqlDataAdapter
                    cmd.Connection = Connection()
                    ' 3600 seconds; the other commands in this class use the same limit.
                    cmd.CommandTimeout = 3600
                    cmd.CommandType = CommandType.Text
                    cmd.CommandText = command
                    da.SelectCommand = cmd
                    da.Fill(dt)
                End Using
            End Using
        Catch ex As Exception
            ' On failure the table is dropped and the full exception is optionally shown before it
            ' is rethrown; Finally still closes the shared connection.
            dt = Nothing
            If errorMsg Then
                MsgBox(ex.ToString(), vbCritical)
            End If
            Throw ex
        Finally
            Connection.Close()
        End Try
        Return dt
    End Function

    Public Function Execute(command As String) As Integer
        Execute = -2
        Try
            Connection.Open()
            Using cmd As New SqlCommand
                cmd.Connection = Connection()
                cmd.CommandTimeout = 3600
                cmd.CommandType = CommandType.Text
                cmd.CommandText = command
                Execute = cmd.ExecuteNonQuery()
            End Using
        Catch ex As Exception
            Throw ex
        Finally
            Connection.Close()
        End Try
    End Function

    ''' <summary>
    ''' Works only on tables produced by Read, because the SELECT text stored there drives
    ''' SqlCommandBuilder. Update opens the closed shared connection itself. Returns True or throws.
    ''' </summary>
    Public Function Insert(table As DataTable) As Boolean
        Using cmd As New SqlCommand
            Using da = New SqlDataAdapter
                Using builder = New SqlCommandBuilder(da)
                    Try
                        cmd.Connection = Connection()
                        cmd.CommandTimeout = 3600
                        cmd.CommandType = CommandType.Text
                        cmd.CommandText = table.ExtendedProperties("SELECT")
                        da.SelectCommand = cmd

                        ' Only an InsertCommand is set, so the table is expected to carry added
                        ' rows.
                        da.InsertCommand = builder.GetInsertCommand()
                        da.Update(table)
                    Catch ex As Exception
                        Throw ex
                    End Try
                End Using
            End Using
        End Using
        Return True
    End Function

    Public Function Write(table As DataTable, tableName As String, primary As List(Of String)) As Integer
        Using cmd As New SqlCommand
            Using da = New SqlDataAdapter
                Using builder = New SqlCommandBuilder(da)
                    Try
                        Connection().Open()
                        cmd.Connection = Connection()
                        cmd.CommandTimeout = 3600
                        cmd.CommandType = CommandType.Text
                        ' WHERE 1=0 returns no rows but gives the command builder the table's
                        ' column schema.
                        cmd.CommandText = "SELECT * FROM [" + tableName.Replace("]", "]]") + "] WHERE 1=0"
                        da.SelectCommand = cmd

                        ' With OverwriteChanges the generated UPDATE and DELETE match rows by key
                        ' only, so the table's values replace whatever is stored.
                        builder.ConflictOption = ConflictOption.OverwriteChanges
                        da.InsertCommand = builder.GetInsertCommand()
                        Try
                            ' The builder cannot generate these when the table has no primary key
                            ' or unique column, and then the fallback builds them from the
                            ' caller's key list. Fields opens the shared connection itself, so it
                            ' is closed first and reopened afterwards.
                            da.UpdateCommand = builder.GetUpdateCommand()
                            da.DeleteCommand = builder.GetDeleteCommand()
                        Catch ex As Exception
                            Connection().Close()
                            BuildUpdateDelete(tableName, primary, da)
                            Connection().Open()
                        End Try

                        ' Returns the number of rows changed across inserts, updates and deletes.
                        Return da.Update(table)
                    Catch ex As Exception
                        Throw ex
                    Finally
                        Connection().Close()
                    End Try
                End Using
            End Using
        End Using
    End Function

    Private Sub BuildUpdateDelete(tableName As String, primary As List(Of String), da As SqlDataAdapter)
        Dim cmdUpdate As SqlCommand = New SqlCommand("", Connection)
        Dim cmdDelete As SqlCommand = New SqlCommand("", Connection)

        Dim sqlUpdate = "UPDATE [" + tableName.Replace("]", "]]") + "] SET "
        Dim sqlDelete = "DELETE FROM [" + tableName.Replace("]", "]]") + "] "
        Dim sqlCondition = " WHERE "
        Dim fieldList = Fields(tableName)
        ' Key names are matched to columns case-insensitively. The index is the key's position in
        ' the caller's list plus one, and it numbers the @primary parameters.
        Dim keyFields = (From key In primary
                 Join col In fieldList On key.ToLower() Equals col.Name.ToLower()
                 Select key, index = primary.IndexOf(key) + 1, field = col).ToList()
        For Each f In keyFields
            If f.index > 1 Then sqlCondition = sqlCondition + " AND "
            sqlCondition = sqlCondition + "[" + f.key.Replace("]", "]]") + "]=@primary" + f.index.ToString
        Next
        Dim typeConverter = TypeDescriptor.GetConverter(GetType(SqlDbType))
        Dim paramIndex As Integer = 0
        For Each f As SqlUtil.Field In fieldList
            ' Key columns and columns the schema reports as read-only are left out of the SET
            ' list.
            If Not primary.Contains(f.Name, StringComparer.OrdinalIgnoreCase) AndAlso f.ReadOnly = False Then
                paramIndex = paramIndex + 1
                sqlUpdate = sqlUpdate + " [" + f.Name.Replace("]", "]]") + "]=@v" + paramIndex.ToString + ","
                ' The type name is turned into a SqlDbType by the enum converter, and the size
                ' comes from the schema's column size.
                cmdUpdate.Parameters.Add("@v" + paramIndex.ToString, typeConverter.ConvertFrom(SqlTypeName(f.DataTypeName)), f.Size, f.Name)
            End If
        Next
        ' Drops the comma after the last SET entry.
        If sqlUpdate.Last() = "," Then sqlUpdate = sqlUpdate.Substring(0, sqlUpdate.Length - 1)
        cmdUpdate.CommandText = sqlUpdate + sqlCondition
        For Each f In keyFields
            cmdUpdate.Parameters.Add("@primary" + f.index.ToString, typeConverter.ConvertFrom(SqlTypeName(f.field.DataTypeName)), f.field.Size, f.key)
        Next
        cmdDelete.CommandText = sqlDelete + sqlCondition
        For Each f In keyFields
            cmdDelete.Parameters.Add("@primary" + f.index.ToString, typeConverter.ConvertFrom(SqlTypeName(f.field.DataTypeName)), f.field.Size, f.key)
        Next
        da.UpdateCommand = cmdUpdate
        da.DeleteCommand = cmdDelete
    End Sub

    Private Function Fields(tableName As String) As List(Of Field)
        Dim list As New List(Of Field)
        If Not String.IsNullOrEmpty(tableName) Then
            Try
                Connection().Open()
                Using cmd As New SqlCommand
                    cmd.Connection = Connection()
                    cmd.CommandTimeout = 3600
                    cmd.CommandType = CommandType.Text
                    ' No rows come back, only the result schema of the table.
                    cmd.CommandText = "SELECT * FROM [" + tableName.Replace("]", "]]") + "] WHERE 1=0"
                    Dim reader = cmd.ExecuteReader()
                    If reader IsNot Nothing Then
                        Dim schema = reader.GetSchemaTable()
                        For Each row As DataRow In schema.Rows
                            ' Reads name, .NET type, SQL type name, size, read-only flag and
                            ' nullability from fixed positions of the schema row, in the order the
                            ' Field constructor takes them.
                            Dim newField = New SqlUtil.Field(CType(row(0), String), CType(row(12), Type), CType(row(24), String), CLng(row(2)), CBool(row(22)), CBool(row(13)))
                            list.Add(newField)
                        Next
                    End If
                End Using
            Catch ex As Exception
                Throw ex
            Finally
                Connection().Close()
            End Try
        End If
        Return list
    End Function

    ''' <summary>
    ''' Creates the shared connection on first use and tests it by opening and closing it once. It
    ''' is cached only after that test succeeds, so a failed attempt throws and the next call tries
    ''' again. The first call returns it closed, and callers open and close it around each
    ''' operation.
    ''' </summary>
    Private Function Connection() As SqlConnection
        If Me._connection Is Nothing Then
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
    ''' Uses its own short-lived connection rather than the shared one and looks up the configured
    ''' database name in master's sysdatabases; any row means True. A SqlException, such as a failed
    ''' login, gives False, and other exceptions propagate.
    ''' </summary>
    Public Function CheckDatabaseExists() As Boolean
        Dim sqlCheckDBQuery As String
        Dim res = False
        sqlCheckDBQuery = "select * from master.dbo.sysdatabases where name=@name"

        Try
            Using tmpConn = New SqlConnection(ConnectionString)
                tmpConn.Open()
                Using cmd As SqlCommand = New SqlCommand(sqlCheckDBQuery, tmpConn)
                    cmd.Parameters.AddWithValue("@name", If(SqlDatabase, String.Empty))
                    Using rdr As SqlDataReader = cmd.ExecuteReader()
                        res = rdr.HasRows
                    End Using
                End Using
            End Using
        Catch ex As SqlException
            res = False
        End Try

        Return res
    End Function

End Class
