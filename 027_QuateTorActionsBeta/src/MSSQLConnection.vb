' Wraps one SQL Server connection created through the ADO.NET provider factory and exposes it as a
' shared instance. Initialize or CreateFromConnectionString builds the object. CheckConnection
' then opens and closes the connection once, so only a reachable connection string yields an
' instance. Afterwards callers use Open, CreateCommand and Close on the kept, closed connection.
Imports System.Data.Common

Partial Class MSSQLConnection

    ''' <summary>
    ''' Set by Initialize; stays Nothing when the connection check fails.
    ''' </summary>
    Public Shared ConnectionInstance As MSSQLConnection = Nothing

    Public m_DBFactory As DbProviderFactory = Nothing
    Public m_DbConnection As DbConnection = Nothing
    Private m_SQLConnectionString As String = ""

    Public Shared Function Initialize(ConnectionString As String) As Boolean
        ConnectionInstance = CreateFromConnectionString(ConnectionString)
        Return (ConnectionInstance IsNot Nothing)
    End Function

    Public Shared Function CreateFromConnectionString(ConnectionString As String) As MSSQLConnection
        Try
            ' The connection string must be in place before CheckConnection runs, because that is
            ' the only value it reads.
            Dim loTmp As New MSSQLConnection With {.m_SQLConnectionString = ConnectionString}
            If loTmp.CheckConnection() Then
                Return loTmp
            End If
            Return Nothing
        Catch ex As Exception
            LogException(ex, "MSSQLConnection:CreateFromConnectionString")
            Return Nothing
        End Try
    End Function

    Public Function CreateCommand() As DbCommand
        Try
            If m_DbConnection IsNot Nothing Then
                Return m_DbConnection.CreateCommand
            End If
            Return Nothing
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    Public Function Open() As Boolean
        Try
            ' Returns True only when this call moved the connection from Closed to Open; an
            ' already open or missing connection gives False.
            If (m_DbConnection IsNot Nothing) AndAlso ( _
                m_DbConnection.State = ConnectionState.Closed) Then
                m_DbConnection.Open()
                Return True
            End If
            Return False
        Catch ex As Exception
            LogException(ex, "MSSQLConnection:Open")
            Return False
        End Try
    End Function

    Public Function Close() As Boolean
        Try
            If m_DbConnection IsNot Nothing Then
                m_DbConnection.Close()
            End If
            ' Reports True even when no connection was ever created.
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Private Function CheckConnection() As Boolean
        Try
            If (m_SQLConnectionString Is Nothing) OrElse (m_SQLConnectionString = "") Then
                Return False
            End If

            m_DBFactory = DbProviderFactories.GetFactory("System.Data.SqlClient")
            ' Disposes any earlier connection so that repeated checks don't leave one behind.
            If m_DbConnection IsNot Nothing Then m_DbConnection.Dispose()
            m_DbConnection = m_DBFactory.CreateConnection()

            m_DbConnection.ConnectionString = m_SQLConnectionString
            m_DbConnection.Open()
            ' The test connection is closed again, so it stays created but closed, ready for Open.
            If m_DbConnection.State = ConnectionState.Open Then
                m_DbConnection.Close()
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            LogException(ex, "CheckConnection")
            Return False
        End Try

    End Function

    Friend Sub TestConnection()
        Try
            ' Shows "SQL True" or "SQL False".
            MsgBox("SQL " & CheckConnection())
        Catch ex As Exception

        End Try

    End Sub

End Class
