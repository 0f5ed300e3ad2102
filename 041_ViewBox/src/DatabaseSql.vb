Imports System.ComponentModel
Imports SOLROTIA.FrameWork.Common
Imports SOLROTIA.FrameWork.Common.SOLROTIATools.Standard

''' <summary>
''' SQL Server data source. The connection settings are plain properties with category, display-name
''' and description attributes, the private ConnectionString property turns them into a connection
''' string on every use, and each public operation opens its own SqlConnection, runs text SQL and
''' disposes it. View names, WHERE clauses and ORDER BY text are pasted into the SQL as given.
''' </summary>
Public Class DatabaseSql : Implements IDatasource, System.ICloneable
    ''' <summary>
    ''' Database field
    ''' </summary>
    Private Class Field
        Implements IField

        ''' <summary>
        ''' Built by Fields from one row of a reader's schema table; every value is fixed here and
        ''' later read by BuildUpdateDelete to type command parameters.
        ''' </summary>
        Public Sub New(name As String,
                       type As System.Type,
                       dataTypeName As String,
                       size As Long,
                       [readonly] As Boolean,
                       allowDbNull As Boolean)
            MyBase.New()

            _Name = name
            _Type = type
            _Size = size
            _ReadOnly = [readonly]
            _AllowDbNull = allowDbNull
            _DataTypeName = dataTypeName

            ' TypeName is the CLR short name, e.g. String for System.String, so a Nothing type
            ' throws here.
            _TypeName = type.Name
        End Sub
        Public ReadOnly Property Name As String = "" Implements IField.Name
        Public ReadOnly Property TypeName As String = "" Implements IField.TypeName
        Public ReadOnly Property Type As System.Type = Nothing Implements IField.Type
        Public ReadOnly Property Size As Long = 0 Implements IField.Size
        Public ReadOnly Property [ReadOnly] As Boolean = False Implements IField.ReadOnly
        Public ReadOnly Property AllowDbNull As Boolean = True Implements IField.AllowDbNull
        Public ReadOnly Property DataTypeName As String = "" Implements IField.DataTypeName

    End Class

    ''' <summary>
    ''' Primary key field
    ''' </summary>
    Public Property Guid As String Implements IDatasource.Guid
    ''' <summary>
    ''' Name of the database
    ''' </summary>
    Public Property Name As String Implements IDatasource.Name
    ''' <summary>
    ''' Description of the database
    ''' </summary>
    Public Property Description As String Implements IDatasource.Description

    ''' <summary>
    ''' Guid, Name and Description start empty, while server, database, authentication mode, user
    ''' and password start as copies of the LocalDb values, so a fresh instance connects where
    ''' LocalDb points until the properties are changed.
    ''' </summary>
    Public Sub New()
        Me.Guid = ""
        Me.Name = ""
        Me.Description = ""

        Server = LocalDb.Server
        Database = LocalDb.Database
        WindowsAuthentication = LocalDb.IntegradedSecurity
        Me.User = LocalDb.User
        Password = LocalDb.Password

    End Sub

    <Category("DatabaseSql_Category_Database"),
     DisplayName("DatabaseSql_Server_DisplayName"),
     Description("DatabaseSql_Server_Description"),
     DefaultValue(""),
     Required()>
    Public Property Server As String

    <Category("DatabaseSql_Category_Database"),
     DisplayName("DatabaseSql_Database_DisplayName"),
     Description("DatabaseSql_Database_Description"),
     DefaultValue("")>
    Public Property Database As String

    <Category("DatabaseSql_Category_Authenticate"),
     DisplayName("DatabaseSql_WindowsAuthentication_DisplayName"),
     Description("DatabaseSql_WindowsAuthentication_Description")>
    Public Property WindowsAuthentication As Boolean

    <Category("DatabaseSql_Category_Authenticate"),
     DisplayName("DatabaseSql_User_DisplayName"),
     Description("DatabaseSql_User_Description"),
     DefaultValue("")>
    Public Property User As String

    ''' <summary>
    ''' PasswordPropertyText makes property-grid style editors mask the value; the object itself,
    ''' and any clone, still holds it as plain text.
    ''' </summary>
    <Category("DatabaseSql_Category_Authenticate"),
     DisplayName("DatabaseSql_Password_DisplayName"),
     Description("DatabaseSql_Password_Description"),
     DefaultValue(""),
     PasswordPropertyText(True)>
    Public Property Password As String

    ''' <summary>
    ''' Rebuilt on each access from the current properties, so changes take effect on the next
    ''' operation. When WindowsAuthentication is True, integrated security is used and User and
    ''' Password are left out. Any exception from the builder is swallowed and an empty string is
    ''' returned; opening a SqlConnection with it then fails inside the caller's error handling.
    ''' </summary>
    Private ReadOnly Property ConnectionString As String
        Get
            Dim ret As String = ""
            Try
                With New System.Data.SqlClient.SqlConnectionStringBuilder
                    ' PersistSecurityInfo keeps the password in the connection's ConnectionString
                    ' after it is opened.
                    .PersistSecurityInfo = True
                    If Not WindowsAuthentication Then
                        .UserID = Me.User
                        .Password = Password
                    Else
                        .IntegratedSecurity = WindowsAuthentication
                    End If
                    .InitialCatalog = Database
                    .DataSource = Server
                    .ConnectTimeout = 15
                    .MultipleActiveResultSets = True
                    ret = .ConnectionString
                End With

            Catch ex As System.Exception

            End Try

            Return ret

        End Get

    End Property


    ''' <summary>
    ''' Runs a non-query statement and returns ExecuteNonQuery's affected-row count (-1 for
    ''' statements such as DDL that report none). On error with errorMsg True a message box is shown
    ''' and -2 is returned; with errorMsg False the exception is rethrown.
    ''' </summary>
    Public Function Execute(command As String, Optional errorMsg As Boolean = True) As System.Int32 Implements IDatasource.Execute
        Dim ret As System.Int32 = (-2)

        Try
            Using cn = New System.Data.SqlClient.SqlConnection(ConnectionString)
                Using cmd = New System.Data.SqlClient.SqlCommand
                    cn.Open()
                    cmd.Connection = cn
                    cmd.CommandTimeout = 60 * 60
                    cmd.CommandType = System.Data.CommandType.Text
                    cmd.CommandText = command

                    ret = cmd.ExecuteNonQuery()

                    cn.Close()
                End Using
            End Using

        Catch ex As System.Exception
            If errorMsg Then
                MsgBox(My.Resources.Language.Msg_ErrorExecutingSqlOnDatabase & " (Execute)" & vbNewLine & vbNewLine & ex.Message,
                       MsgBoxStyle.Critical, My.Resources.Language.Global_Title)
            Else
                Throw ex
            End If

        End Try

        Return ret

    End Function

    ''' <summary>
    ''' Fills a new DataTable with the result of any SQL text and records that text under the
    ''' extended property SELECT. On failure with errorMsg True the message is shown and Nothing is
    ''' returned, so callers must check for Nothing; with False the exception propagates.
    ''' </summary>
    Public Function Read(command As String, errorMsg As Boolean) As System.Data.DataTable Implements IDatasource.Read
        Dim ret As New System.Data.DataTable
        ret.ExtendedProperties.Add("SELECT", command)

        Try
            Using cn = New System.Data.SqlClient.SqlConnection(ConnectionString)
                Using cmd = New System.Data.SqlClient.SqlCommand
                    Using da = New System.Data.SqlClient.SqlDataAdapter
                        cn.Open()
                        cmd.Connection = cn
                        cmd.CommandTimeout = 60 * 60
                        cmd.CommandType = System.Data.CommandType.Text
                        cmd.CommandText = command
                        da.SelectCommand = cmd
                        da.Fill(ret)
                        cn.Close()

                    End Using

                End Using

            End Using

        Catch ex As System.Exception
            ret = Nothing
            If errorMsg Then
                MsgBox(My.Resources.Language.Msg_ErrorExecutingSqlOnDatabase & " (Read)" & vbNewLine & vbNewLine & ex.Message,
                   MsgBoxStyle.Critical, My.Resources.Language.Global_Title)
            Else
                Throw ex
            End If

        End Try

        Return ret

    End Function

    ''' <summary>
    ''' Reads a view or table with an optional row limit, filter and sort; where is appended
    ''' verbatim and must carry its own WHERE keyword. With maxRows &gt; 0 two queries run, a
    ''' COUNT(*) over the same FROM and WHERE, then the TOP query. E.g. view Orders, maxRows 100,
    ''' where "WHERE State=1", order "Date" gives SELECT COUNT(*) FROM Orders WHERE State=1 and
    ''' SELECT TOP 100 * FROM Orders WHERE State=1 ORDER BY Date.
    ''' </summary>
    Public Function Read(view As String,
                         Optional maxRows As ULong = 0,
                         Optional where As String = "",
                         Optional order As String = "") As System.Data.DataTable Implements IDatasource.Read

        Dim sqlFrom As String = " FROM " & view

        If where.Length > 0 Then
            sqlFrom &= " " & where
        End If

        Dim absoluteCount As System.Int32 = 0

        If maxRows > 0 Then
            Dim sqlOver As String = "SELECT COUNT(*) "
            Using dt = Read(sqlOver & sqlFrom, True)
                If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                    absoluteCount = dt.Rows(0)(0)
                End If
            End Using
        End If

        Dim sql As String = "SELECT "
        If maxRows > 0 Then
            sql &= " TOP " & maxRows.ToString
        End If
        sql &= " * "

        Dim sqlOrder As String = order.Trim
        ' A bare column list gets the ORDER BY prefix; text already starting with ORDER BY, in any
        ' case, is used as is, and empty text adds no sort.
        If Not String.IsNullOrEmpty(sqlOrder) AndAlso Not sqlOrder.StartsWith("ORDER BY", StringComparison.OrdinalIgnoreCase) Then
            sqlOrder = " ORDER BY " & sqlOrder
        End If

        Dim dt1 = Read(sql & sqlFrom & sqlOrder, True)
        ' TABLE lets Write find the target view when it is called with an empty view name.
        If dt1 IsNot Nothing Then dt1.ExtendedProperties.Add("TABLE", view)

        ' ABSOLUTECOUNT is the number of matching rows regardless of TOP: the COUNT(*) result when
        ' limited, else the rows read. In the example above it may be 250 while the table holds
        ' 100 rows.
        If maxRows = 0 AndAlso dt1 IsNot Nothing Then
            absoluteCount = dt1.Rows.Count
        End If
        If dt1 IsNot Nothing Then dt1.ExtendedProperties.Add("ABSOLUTECOUNT", absoluteCount)
        Return dt1

    End Function

    ''' <summary>
    ''' Pushes the added, changed and deleted rows of table back to view through
    ''' SqlDataAdapter.Update. The SELECT with WHERE 1=0 returns no rows but gives SqlCommandBuilder
    ''' the schema it needs to generate commands, and OverwriteChanges makes the generated UPDATE
    ''' and DELETE match rows by key columns only. errorMsg chooses between a message box and
    ''' rethrowing, as in Execute.
    ''' </summary>
    Public Sub Write(table As System.Data.DataTable,
                     view As String,
                     primary As System.Collections.Generic.List(Of String),
                     errorMsg As Boolean) Implements IDatasource.Write
        Using cmd = New System.Data.SqlClient.SqlCommand
            Using da = New System.Data.SqlClient.SqlDataAdapter
                Using custCB = New System.Data.SqlClient.SqlCommandBuilder(da)
                    Try
                        Using cn = New System.Data.SqlClient.SqlConnection(ConnectionString)
                            cn.Open()
                            cmd.Connection = cn
                            cmd.CommandTimeout = 60 * 60
                            cmd.CommandType = System.Data.CommandType.Text
                            ' An empty view falls back to the TABLE property that Read(view, ...)
                            ' stored on the table.
                            If String.IsNullOrEmpty(view) Then
                                view = table.ExtendedProperties("TABLE")
                            End If
                            cmd.CommandText = "SELECT * FROM " & view & " WHERE 1=0"
                            da.SelectCommand = cmd
                            custCB.ConflictOption = ConflictOption.OverwriteChanges

                            da.InsertCommand = custCB.GetInsertCommand

                            Try
                                ' When the builder throws here, both commands are replaced by
                                ' BuildUpdateDelete, which matches rows on the caller's primary
                                ' column names instead.
                                da.UpdateCommand = custCB.GetUpdateCommand
                                da.DeleteCommand = custCB.GetDeleteCommand
                            Catch ex As System.Exception
                                'Paradox-Tabellen besitzen keinen primären Index. 
                                'Diese sind für den automatischen Update-Builder 
                                'unlösbar. 
                                cn.Close()
                                ' The connection is closed during the rebuild and reopened before
                                ' Update runs; BuildUpdateDelete reads the column schema through
                                ' Fields on a separate connection.
                                BuildUpdateDelete(view, primary, da, cn)
                                cn.Open()

                            End Try

                            ' Update runs the insert, update or delete command for each row by its
                            ' row state; any error, including a concurrency error when a command
                            ' affects no row, goes to the outer handler.
                            da.Update(table)
                            cn.Close()

                        End Using

                    Catch ex As System.Exception
                        If errorMsg Then
                            MsgBox(String.Format(My.Resources.Language.Msg_ErrorWritingToDatabase,
                                                                          Environment.NewLine + Environment.NewLine + ex.Message),
                               MsgBoxStyle.Critical, My.Resources.Language.Global_Title)
                        Else
                            Throw ex
                        End If

                    End Try

                End Using
            End Using
        End Using

    End Sub
    ''' <summary>
    ''' Builds parameterized UPDATE and DELETE commands whose WHERE clause compares the columns
    ''' named in primary. Primary names are matched to the view's fields case-insensitively; each
    ''' match gets its 1-based position in primary as parameter suffix, and only matched names enter
    ''' the WHERE clause.
    ''' </summary>
    Private Sub BuildUpdateDelete(view As String,
                                  primary As System.Collections.Generic.List(Of String),
                                  da As System.Data.SqlClient.SqlDataAdapter,
                                  cn As System.Data.SqlClient.SqlConnection)

        'Diese Funktion muss hergenommen werden, 
        'da einige Datenbanken wie zum Beispiel 
        'Paradox keine primären Keys besitzen. 
        'AFAIK kann weder Paradox noch Advantage 
        'DB einen UpdateBuildr generieren. 
        'Stattdessen müssen wir ein Update-/
        'Delete-Command manuell erstellen

        '_______________________________
        'UPDATE
        Dim cmdUpdate As New System.Data.SqlClient.SqlCommand("", cn)

        '_______________________________
        'DELETE
        Dim cmdDelete As New System.Data.SqlClient.SqlCommand("", cn)

        Dim up As String = "UPDATE [" & view & "] SET "
        Dim dl As String = If("DELETE FROM " & view, "")
        Dim w As String = " WHERE "

        Dim values = Fields(view)
        ' E.g. primary {"Id","Sub"} against fields id, sub, Name gives entries (Id,1) and (Sub,2),
        ' and the loop below builds [Id]=@primary1 AND [Sub]=@primary2.
        Dim index = primary.Join(values,
                                 Function(x) x.ToLower,
                                 Function(f) f.Name.ToLower, Function(k, f) New With {.key = k, .index = primary.IndexOf(k) + 1, .field = f}).ToList

        '_______________________________
        'WHERE - Bedingung
        For Each idx In index
            If idx.index > 1 Then w &= " AND "
            w &= "[" & idx.key & "]=@primary" & idx.index.ToString
        Next

        ' Turns schema type names such as nvarchar or int into SqlDbType values; the enum
        ' converter parses case-insensitively, so nvarchar becomes SqlDbType.NVarChar.
        Dim converter As System.ComponentModel.TypeConverter = System.ComponentModel.TypeDescriptor.GetConverter(GetType(System.Data.SqlDbType))
        Dim i As System.Int32 = 0
        For Each val As IField In values
            ' Key and read-only columns are never assigned; every other column gets its own @vN
            ' parameter, numbered from 1 in schema order.
            If (primary.Contains(val.Name, StringComparer.OrdinalIgnoreCase)) OrElse val.ReadOnly Then
            Else
                i = i + 1
                up &= " [" & val.Name & "]=@v" & i.ToString & ","
                If True Then
                    ' The last argument is the source column, so when the adapter runs the command
                    ' each parameter takes its value from that column of the row being saved.
                    cmdUpdate.Parameters.Add("@v" & i.ToString,
                                        converter.ConvertFrom(val.DataTypeName),
                                        val.Size,
                                        val.Name)
                End If
            End If

        Next
        ' Drops the trailing comma: with fields Id, Sub, Name, Qty and key Id, Sub on view T, the
        ' text becomes UPDATE [T] SET [Name]=@v1, [Qty]=@v2 followed by the WHERE clause.
        If up.Last = "," Then up = up.Substring(0, up.Length - 1)

        cmdUpdate.CommandText = up & w

        For Each idx In index
            cmdUpdate.Parameters.Add("@primary" & idx.index.ToString,
                                converter.ConvertFrom(idx.field.DataTypeName),
                                idx.field.Size,
                                idx.key)
        Next

        ' The DELETE reuses the same WHERE text but needs its own parameter objects, since an
        ' SqlParameter can belong to only one collection.
        cmdDelete.CommandText = dl & w
        For Each idx In index
            cmdDelete.Parameters.Add("@primary" & idx.index.ToString,
                                converter.ConvertFrom(idx.field.DataTypeName),
                                idx.field.Size,
                                idx.key)
        Next

        da.UpdateCommand = cmdUpdate
        da.DeleteCommand = cmdDelete

    End Sub
    ''' <summary>
    ''' Lists the columns of view by running a query that returns no rows and reading the reader's
    ''' schema table. An empty view name returns an empty list without touching the database; errors
    ''' are always shown in a message box and the list gathered so far is returned.
    ''' </summary>
    Public Function Fields(view As String) As System.Collections.Generic.List(Of IField) Implements IDatasource.Fields
        Dim ret = New System.Collections.Generic.List(Of IField)

        If Not String.IsNullOrEmpty(view) Then
            Try
                Using cn = New System.Data.SqlClient.SqlConnection(ConnectionString)
                    Using cmd = New System.Data.SqlClient.SqlCommand
                        Dim drd As System.Data.SqlClient.SqlDataReader

                        cn.Open()
                        cmd.Connection = cn
                        cmd.CommandTimeout = 60 * 60
                        cmd.CommandType = System.Data.CommandType.Text
                        cmd.CommandText = "SELECT * FROM " & view & " WHERE 1=0"
                        drd = cmd.ExecuteReader
                        If drd IsNot Nothing Then
                            Dim schemaTable As DataTable = drd.GetSchemaTable()

                            For Each row As DataRow In schemaTable.Rows
                                ' Schema rows are read by fixed ordinal into the name, type, data
                                ' type name, size, read-only and nullable arguments, so these
                                ' positions must match the provider's schema table layout.
                                ret.Add(New Field(row(0), row(12), row(24), row(2), row(22), row(13)))
                            Next
                        End If

                        cn.Close()
                    End Using
                End Using

            Catch ex As System.Exception
                MsgBox(My.Resources.Language.Msg_ErrorExecutingSqlOnDatabase & " (Fields)" & vbNewLine & vbNewLine & ex.Message,
                   MsgBoxStyle.Critical, My.Resources.Language.Global_Title)

            End Try
        End If
        Return ret

    End Function

    ''' <summary>
    ''' Returns the first cell of a COUNT(*) query, or -1 when Read failed and showed its message;
    ''' where is appended verbatim and must include WHERE.
    ''' </summary>
    Public Function Count(view As String,
                          Optional where As String = "") As System.Int32 Implements IDatasource.Count

        Dim sql = "SELECT COUNT(*) AS rows FROM " & view
        If where.Length > 0 Then
            sql &= " " & where
        End If

        Dim dt = Read(sql, True)
        If dt IsNot Nothing Then
            Return dt.Rows(0)(0)
        Else
            Return (-1)
        End If

    End Function

    ''' <summary>
    ''' Names of all views and tables in the current database. UNION drops duplicate name and type
    ''' pairs, and sorting by type descending puts views (type V) before tables (type U), each
    ''' alphabetical.
    ''' </summary>
    Public Function Views() As System.Collections.Generic.List(Of String) Implements IDatasource.Views
        Dim ret = New System.Collections.Generic.List(Of String)
        Dim sql = "SELECT name, [type] FROM sys.views "

        sql &= " UNION "
        sql &= " SELECT name, [type] FROM sys.tables "

        sql &= " ORDER BY [type] DESC, name ASC "

        Dim dt = Read(sql, True)
        If dt IsNot Nothing Then
            ret.AddRange(dt.Rows.Cast(Of DataRow).Select(Function(row) row(0)).Cast(Of String))
        End If

        Return ret
    End Function

    ''' <summary>
    ''' Clone
    ''' </summary>
    ''' <returns>cloned Instance</returns>
    ''' <remarks></remarks>
    Private Function CloneIntern() As Object Implements System.ICloneable.Clone
        ' MemberwiseClone copies every property value, so the clone starts with the same
        ' connection settings and later changes to either instance stay separate.
        Return Me.MemberwiseClone
    End Function

    Public Function Clone() As IViewBox Implements IDatasource.Clone
        Return CloneIntern()
    End Function

    ''' <summary>
    ''' Opens and immediately closes a connection to test the current settings; any failure gives
    ''' False, with a message box only when errorMsg is True.
    ''' </summary>
    Public Function TryConnect(errorMsg As Boolean) As Boolean Implements IDatasource.TryConnect
        Try
            Using cn = New System.Data.SqlClient.SqlConnection(ConnectionString)
                cn.Open()
                cn.Close()
            End Using

        Catch ex As System.Exception
            If errorMsg Then
                MsgBox(My.Resources.Language.Msg_ErrorConnectingDatabase & vbNewLine & vbNewLine & ex.Message,
                       MsgBoxStyle.Critical, My.Resources.Language.Global_Title)
            End If
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Returns the distinct non-null values of column, sorted, as a List(Of Object). Any ] in the
    ''' column name is doubled before bracketing, e.g. a]b becomes [a]]b]; view and where are
    ''' inserted as given, and where must begin with WHERE because AND NOT ... IS NULL is appended
    ''' to it. Read runs with errorMsg False, so query errors propagate to the caller.
    ''' </summary>
    Public Function GetDistinctColumnValues(view As String,
                                            column As String,
                                            Optional where As String = "") As Object Implements IDatasource.GetDistinctColumnValues
        Dim ret As New List(Of Object)
        Dim safeColumn As String = If(column, "").Replace("]", "]]")
        Dim sql As String = String.Format("SELECT DISTINCT [{0}] AS Col FROM {1} ", safeColumn, view)
        If String.IsNullOrEmpty(where) Then
            sql &= String.Format(" WHERE NOT [{0}] IS NULL", safeColumn)
        Else
            sql &= where & String.Format(" AND NOT [{0}] IS NULL", safeColumn)
        End If
        sql &= " ORDER BY Col"

        Dim dt As DataTable = Read(sql, False)
        If dt IsNot Nothing Then
            ret.AddRange(From row As DataRow In dt.Rows Select row.Item(0))
        End If
        Return ret
    End Function

End Class

'************************** eof
