' Runs text queries and opens connections over OLE DB, in the same way as the ODBC variant.
' BuildConnection returns an opened OleDbConnection, and Read fills a DataTable through it without
' closing it.
Imports System.Data.OleDb

Friend Class DatabaseOleDb
    Implements IDatabase

    Public Function Read(cn As System.Data.IDbConnection, sql As String, commandTimeout As Integer) As DataTable Implements IDatabase.Read
        Dim dt As New DataTable

        dt.ExtendedProperties.Add("SELECT", sql)

        Using cmd As New OleDbCommand
            Using da As New OleDbDataAdapter

                ' cn must be an OleDbConnection, or this narrowing assignment fails at run time.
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
        Dim cn As New OleDbConnection
        Dim builder As New OleDbConnectionStringBuilder

        builder.PersistSecurityInfo = True
        builder.Provider = provider
        builder.DataSource = server
        ' Optional keywords are written only when a value is given, so an empty database, user or
        ' password leaves that keyword out of the connection string. When integratedSecurity is
        ' true, SSPI is added alongside any user and password.
        If Not String.IsNullOrEmpty(database) Then builder("Initial Catalog") = database
        If Not String.IsNullOrEmpty(user) Then builder("User ID") = user
        If Not String.IsNullOrEmpty(password) Then builder("Password") = password
        If integratedSecurity Then builder("Integrated Security") = "SSPI"

        cn.ConnectionString = builder.ConnectionString
        cn.Open()

        builder = Nothing
        Return cn
    End Function
End Class
