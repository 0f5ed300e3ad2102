' Runs text queries and opens connections over ODBC for the IDatabase abstraction. BuildConnection
' returns an already opened OdbcConnection, which the caller passes to Read. Read fills a new
' DataTable and leaves the connection open for the caller to close.
Imports System.Data.Odbc

Friend Class DatabaseOdbc
    Implements IDatabase

    Public Function Read(cn As System.Data.IDbConnection, sql As String, commandTimeout As Integer) As DataTable Implements IDatabase.Read
        Dim dt As New DataTable

        ' Keeps the query text on the returned table under the key SELECT, so whoever holds the
        ' result can see which statement produced it.
        dt.ExtendedProperties.Add("SELECT", sql)

        Using cmd As New OdbcCommand
            Using da As New OdbcDataAdapter

                ' cn must really be an OdbcConnection, because assigning the interface to this
                ' typed property narrows it at run time.
                cmd.Connection = cn
                cmd.CommandTimeout = commandTimeout

                ' get
                cmd.CommandType = CommandType.Text
                cmd.CommandText = sql

                da.SelectCommand = cmd
                da.Fill(dt)

            End Using
        End Using

        Return dt
    End Function

    Public Function BuildConnection(provider As String, server As String, database As String, user As String, password As String, integratedSecurity As Boolean) As IDbConnection Implements IDatabase.BuildConnection
        Dim cn As New OdbcConnection
        Dim builder As New OdbcConnectionStringBuilder

        builder.Driver = server
        builder.Dsn = database
        If Not String.IsNullOrEmpty(user) Then builder.Add("Uid", user)
        If Not String.IsNullOrEmpty(password) Then builder.Add("Pwd", password)

        cn.ConnectionString = builder.ConnectionString
        cn.Open()

        builder = Nothing
        Return cn
    End Function
End Class
