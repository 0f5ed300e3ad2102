' Runs SQL text against SQL Server through SqlClient, opening a new connection from the stored
' connection string for each call. The batch Execute wraps all its statements in one transaction,
' unlike the ODBC and Oracle classes. On failure, fRaiseDirectException chooses between rethrowing
' and raising ErrorRaised with a False or empty-table result.
Imports System
Imports System.Collections.ObjectModel
Imports System.Data
Imports System.Data.Odbc
Imports System.Data.OracleClient
Imports System.Data.SqlClient

Public Class clsSQLDatabase
    Implements clsIDatabaseInterface.IDatabaseConnection

    Dim msConnectionString As String = String.Empty

    Public Event ErrorRaised(ex As Exception) Implements clsIDatabaseInterface.IDatabaseConnection.ErrorRaised
    Sub New(ByVal sConnectionString As String)

        Try
            msConnectionString = sConnectionString

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Returns True only when ExecuteNonQuery finished without an exception; the affected-row count
    ''' is ignored.
    ''' </summary>
    Public Function Execute(ByVal sSQL As String, Optional ByVal fRaiseDirectException As Boolean = False) As Boolean Implements clsIDatabaseInterface.IDatabaseConnection.Execute
        Dim oConnection As SqlConnection = Nothing
        Try
            ' ConnectionObject erzeugen
            oConnection = New SqlConnection(msConnectionString)
            Dim oCmd As New SqlCommand()

            ' Verbindung aufbauen
            oConnection.Open()
            oCmd.Connection = oConnection

            oCmd.CommandText = sSQL
            oCmd.ExecuteNonQuery()

            ' Verbindung schliessen
            oConnection.Close()
            oCmd = Nothing
            oConnection = Nothing

            Execute = True

        Catch ex As Exception
            If fRaiseDirectException = True Then
                Throw ex
            Else
                RaiseEvent ErrorRaised(ex)
                Execute = False
            End If
        Finally
            ' Closes rather than disposes. On success the variable is already Nothing, so this
            ' runs only after a failure.
            If Not oConnection Is Nothing Then
                oConnection.Close()
            End If
        End Try

    End Function

    ''' <summary>
    ''' Commits all statements together or none, because any exception rolls the transaction back
    ''' before the error is reported or rethrown. With three statements where the second fails, the
    ''' first is undone and the third never runs. An empty collection commits an empty transaction
    ''' and returns True.
    ''' </summary>
    Public Function Execute(ByVal colSQL As Collection(Of String), Optional ByVal fRaiseDirectException As Boolean = False) As Boolean Implements clsIDatabaseInterface.IDatabaseConnection.Execute
        Dim oTransaction As SqlTransaction = Nothing
        Dim oConnection As SqlConnection = Nothing

        Try
            ' ConnectionObject erzeugen
            oConnection = New SqlConnection(msConnectionString)
            Dim oCmd As New SqlCommand()
            Dim sSQL As String = String.Empty

            ' Verbindung aufbauen
            oConnection.Open()
            ' The transaction can only begin after Open. It must also be attached to the command
            ' below, since SqlClient refuses to run a command on a connection with a pending
            ' transaction unless the command carries it.
            oTransaction = oConnection.BeginTransaction()
            oCmd.Connection = oConnection
            oCmd.Transaction = oTransaction

            For Each sSQL In colSQL
                oCmd.CommandText = sSQL
                oCmd.ExecuteNonQuery()
            Next

            oTransaction.Commit()

            ' Verbindung schliessen
            oConnection.Close()
            oCmd = Nothing
            oConnection = Nothing

            Execute = True

        Catch ex As Exception
            ' Stays Nothing when Open or BeginTransaction failed, and then there is nothing to
            ' roll back.
            If Not oTransaction Is Nothing Then
                oTransaction.Rollback()
            End If
            If fRaiseDirectException = True Then
                Throw ex
            Else
                RaiseEvent ErrorRaised(ex)
                Execute = False
            End If
        Finally
            If Not oConnection Is Nothing Then
                oConnection.Close()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Returns the first result table, or an empty one when the statement produces no result set. A
    ''' failure reported through the event also returns an empty table.
    ''' </summary>
    Public Function Select_Entitys(sSQL As String, Optional ByVal fRaiseDirectException As Boolean = False) As DataTable Implements clsIDatabaseInterface.IDatabaseConnection.Select_Entitys
        Dim oDataSet As New DataSet
        Dim oReturnTable As DataTable
        Dim oConnection As SqlConnection = Nothing
        Try
            ' ConnectionObject erzeugen
            oConnection = New SqlConnection(msConnectionString)
            Dim oCmd As New SqlCommand()
            Dim oDataAdapter As New SqlDataAdapter

            ' Verbindung aufbauen
            oConnection.Open()
            oCmd.Connection = oConnection

            oCmd.CommandText = sSQL
            oDataAdapter.SelectCommand = oCmd
            oDataAdapter.Fill(oDataSet)

            If oDataSet.Tables.Count > 0 Then
                oReturnTable = oDataSet.Tables(0)
            Else
                oReturnTable = New DataTable
            End If

            ' Verbindung schliessen
            oConnection.Close()
            oDataAdapter = Nothing
            oCmd = Nothing
            oConnection = Nothing

            Select_Entitys = oReturnTable

        Catch ex As Exception
            If fRaiseDirectException = True Then
                Throw ex
            Else
                RaiseEvent ErrorRaised(ex)
                Select_Entitys = New DataTable
            End If
        Finally
            If Not oConnection Is Nothing Then
                oConnection.Close()
            End If
        End Try
    End Function

End Class
