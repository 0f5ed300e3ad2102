Imports System.Data.SqlClient

''' <summary>
''' Microsoft SQL Server implementation of IDatabase.
''' </summary>
Friend Class DatabaseMsSql
    Implements IDatabase

    Public Function Read(cn As System.Data.IDbConnection, sql As String, commandTimeout As Integer) As DataTable Implements IDatabase.Read
        Dim dt As New DataTable

        ' The SQL text is kept in the table under the key "SELECT" so callers can see which
        ' query produced it.
        dt.ExtendedProperties.Add("SELECT", sql)

        Using cmd As New System.Data.SqlClient.SqlCommand
            Using da As New SqlDataAdapter

                cmd.Connection = cn
                cmd.CommandTimeout = commandTimeout
                cmd.CommandType = CommandType.Text
                cmd.CommandText = sql

                da.SelectCommand = cmd
                da.Fill(dt)

            End Using
        End Using

        Return dt
    End Function

    ''' <summary>
    ''' Without integrated security the user and password go into the connection string. The
    ''' connection is returned open, and the caller must close it.
    ''' </summary>
    Public Function BuildConnection(provider As String, server As String, database As String, user As String, password As String, integratedSecurity As Boolean) As IDbConnection Implements IDatabase.BuildConnection
        Dim builder As New SqlConnectionStringBuilder

        builder.DataSource = server
        builder.InitialCatalog = database
        builder.IntegratedSecurity = integratedSecurity
        If Not integratedSecurity Then
            builder.UserID = user
            builder.Password = password
        End If

        Dim cn As New SqlConnection(builder.ConnectionString)
        cn.Open()
        Return cn
    End Function
End Class
